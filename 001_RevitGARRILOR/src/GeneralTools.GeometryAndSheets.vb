Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System
Imports System.IO
Imports System.Runtime.CompilerServices

Imports System.Drawing

Partial Public Class GeneralTools

    Dim GlobalSheetElementResult As ICollection(Of Element)

#Region "View Related below"

    ''' <summary>
    ''' Averages the de-duplicated vertices of the element's coarse geometry, which is a vertex
    ''' average and not a volume centroid, so a side with more corners pulls the result toward
    ''' itself. For example, the points (0,0,0), (2,0,0) and (2,4,0) give (4/3, 4/3, 0). The origin
    ''' is returned when no points are found or when anything throws.
    ''' </summary>
    Public Function GetCenterOfObjectGeometry(ByVal currentElement As Element, ByVal MyDoc As Document) As XYZ
        Dim TheCenter As New XYZ(0, 0, 0)
        Dim MyGeometryElement As GeometryElement
        Dim MyGeometryOptions As Options
        Try
            MyGeometryOptions = MyDoc.Application.Create.NewGeometryOptions
            MyGeometryOptions.ComputeReferences = True
            MyGeometryOptions.DetailLevel = ViewDetailLevel.Coarse
            ' Hidden geometry is included, so its points also count toward the average.
            MyGeometryOptions.IncludeNonVisibleObjects = True
            MyGeometryElement = currentElement.Geometry(MyGeometryOptions)
            Dim ElementPoints As New List(Of XYZ)
            ElementPoints = GetGeometryVertices(MyGeometryElement)

            'average the collection of points obtained from the geometry
            'by summing each coordinate and dividing by the number of points

            Dim x As Double = 0
            Dim y As Double = 0
            Dim z As Double = 0
            For Each thePoint As XYZ In ElementPoints
                x += thePoint.X
                y += thePoint.Y
                z += thePoint.Z
            Next
            ' Guards the division by zero. With no vertices the centre stays at (0,0,0), which
            ' callers cannot tell apart from a real centre at the origin.
            If ElementPoints.Count > 0 Then
                TheCenter = New XYZ(x / ElementPoints.Count, y / ElementPoints.Count, z / ElementPoints.Count)
            End If

        Catch ex As Exception
            ' The error is swallowed, so a failure before the average is taken returns the origin.
            Dim estr As String = ex.Message
            Dim lala As String = estr

        End Try
        Return TheCenter
    End Function
    ''' <summary>
    ''' Walks the geometry tree recursively. Solids contribute the endpoints of every edge, loose
    ''' curves contribute their own endpoints, and geometry instances are expanded through
    ''' GetInstanceGeometry before the same walk is applied to them.
    ''' </summary>
    Public Function GetGeometryVertices(ByVal geoElement As GeometryElement) As List(Of XYZ)
        Dim aList As New List(Of XYZ)
        Try
            For Each geoObject As GeometryObject In geoElement
                'true if object is an 3d item/group
                Dim geoSolid As Solid = TryCast(geoObject, Solid)
                If geoSolid IsNot Nothing Then
                    For Each geoEdge As Edge In geoSolid.Edges
                        Dim geoCurve As Curve = geoEdge.AsCurve()
                        aList.AddRange(GetCurveEndpoints(geoCurve))
                    Next
                End If

                'true if object is a flat plane or a mark or line...?
                Dim g As Curve = TryCast(geoObject, Curve)
                If g IsNot Nothing Then
                    aList.AddRange(GetCurveEndpoints(g))
                End If

                Dim geoInstance As GeometryInstance = TryCast(geoObject, GeometryInstance)
                If geoInstance IsNot Nothing Then
                    'here we see it's a group item we reference the embedded geometry object to get the values
                    aList.AddRange(GetGeometryVertices(geoInstance.GetInstanceGeometry))
                End If
            Next
        Catch ex As Exception
            ' Points gathered before an exception are kept and still go through the de-duplication
            ' below.
            Dim estr As String = ex.Message
            Dim lala As String = estr
        End Try

        'now, we don't really need duplicates here so we will go through and remove those possibly added by joined 'walls 3d items etc
        Dim NoRepitions As New List(Of XYZ)
        ' Compares each point against every point already kept, so the cost grows with the square
        ' of the point count. The first of any near-equal pair is kept, so a corner shared by two
        ' joined walls appears once.
        For Each thing As XYZ In aList
            Dim AlreadyHave As Boolean = False
            For Each ThingCompare As XYZ In NoRepitions
                If ThingCompare.IsAlmostEqualTo(thing) Then AlreadyHave = True
            Next
            If AlreadyHave = False Then
                NoRepitions.Add(thing)
            End If
        Next

        Return NoRepitions
    End Function

    ''' <summary>
    ''' Returns endpoint(s) of a Revit curve including Lines, Arcs, Ellipses and Splines
    ''' </summary>
    ''' <param name="geoCurve">The geometry element (curve) to be evaluated</param>
    ''' <returns>The start point and, where available, the end point of the curve. Returns empty list if geometry element is not a recognized curve.</returns>
    Public Function GetCurveEndpoints(ByVal geoCurve As Curve) As List(Of XYZ)
        ' Curve types other than the five checked below fall through every branch and give an
        ' empty list.
        Dim aList As New List(Of XYZ)

        If TypeOf geoCurve Is Line Then
            Dim aLine As Line = CType(geoCurve, Line)
            aList.Add(aLine.GetEndPoint(0))
            ' Only the end-point read is guarded, so the start point survives a failure there. A
            ' failure reading the start point is not caught here and goes to the caller's handler.
            Try
                aList.Add(aLine.GetEndPoint(1))
            Catch ex As Exception

            End Try

        ElseIf TypeOf geoCurve Is Arc Then
            Dim anArc As Arc = CType(geoCurve, Arc)
            aList.Add(anArc.GetEndPoint(0))
            Try
                aList.Add(anArc.GetEndPoint(1))
            Catch ex As Exception

            End Try
        ElseIf TypeOf geoCurve Is Ellipse Then
            Dim anEllipse As Ellipse = CType(geoCurve, Ellipse)
            aList.Add(anEllipse.GetEndPoint(0))
            Try
                aList.Add(anEllipse.GetEndPoint(1))
            Catch ex As Exception

            End Try
        ElseIf TypeOf geoCurve Is NurbSpline Then
            Dim nurbsSpline As NurbSpline = CType(geoCurve, NurbSpline)
            aList.Add(nurbsSpline.GetEndPoint(0))
            Try
                aList.Add(nurbsSpline.GetEndPoint(1))
            Catch ex As Exception

            End Try
        ElseIf TypeOf geoCurve Is HermiteSpline Then
            Dim aHermiteSpline As HermiteSpline = CType(geoCurve, HermiteSpline)
            aList.Add(aHermiteSpline.GetEndPoint(0))
            Try
                aList.Add(aHermiteSpline.GetEndPoint(1))
            Catch ex As Exception

            End Try
        End If
        Return aList
    End Function

    ''' <summary>
    ''' Reads the sheet number and sheet name from the viewport's instance parameters, looked up by
    ''' their display labels, then returns the first sheet matching both. It returns Nothing when no
    ''' sheet matches.
    ''' </summary>
    Public Function GetViewSheetFromViewport(ByVal MyTempViewPortElement As Element, ByVal MyDoc As Document) As ViewSheet
        Dim MySheet As ViewSheet = Nothing
        Dim SheetNo As String = GetParameterValuebyName(MyTempViewPortElement, LabelUtils.GetLabelFor(BuiltInParameter.VIEWPORT_SHEET_NUMBER), MyDoc, "Instance")
        Dim SheetName As String = GetParameterValuebyName(MyTempViewPortElement, LabelUtils.GetLabelFor(BuiltInParameter.SHEET_NAME), MyDoc, "Instance")
        ' The sheet list is gathered once per instance, and later calls reuse it without querying
        ' the document again.
        If GlobalSheetElementResult Is Nothing Then
            'if here get the data again!
            Dim collector As New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)

            Dim spfilter1 As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_Sheets)
            ' The True argument inverts the class filter, so element types are excluded and only
            ' sheet instances pass the category filter.
            Dim spfilter0 As ElementClassFilter = New ElementClassFilter(GetType(ElementType), True)
            Dim spfilter2 As LogicalAndFilter = New LogicalAndFilter(spfilter1, spfilter0)
            GlobalSheetElementResult = collector.WherePasses(spfilter2).ToElements()
        End If
        'now compare the sheet properties
        For Each candidate As Element In GlobalSheetElementResult
            Dim TempType As ViewSheet = TryCast(candidate, ViewSheet)
            ' A sheet must match on both name and number. Two sheets with the same name are told
            ' apart by number.
            If TempType.Name = SheetName And TempType.SheetNumber = SheetNo Then
                MySheet = TempType
                Exit For
            End If
        Next
        
       
        Return MySheet
    End Function

    ''' <summary>
    ''' For an element that is not a viewport, returns the minimum corner of its bounding box in the
    ''' sheet. For a viewport, it returns the minimum point of the box outline, shifted by the sheet
    ''' outline's lower-left corner unless the viewport box reaches negative coordinates. Z is
    ''' always 0 for viewports.
    ''' </summary>
    Public Function GetViewPositionOnSheet(ByVal CurrentViewElement As Element, ByVal MySheetView As ViewSheet, ByVal AsSubTransaction As Boolean, ByVal MyDoc As Document) As XYZ
        Dim MyBox As BoundingBoxXYZ = CurrentViewElement.BoundingBox(MySheetView)
        Dim AsNewPoint As XYZ = MyBox.Min
        Dim MyOutline = MySheetView.Outline
        Dim MySheetMinU As Double = MyOutline.Min.U
        Dim MySheetMinV As Double = MyOutline.Min.V
        Dim MyViewPort As Viewport = TryCast(CurrentViewElement, Viewport)

        ' Anything other than a viewport stops here with the raw bounding-box minimum.
        If MyViewPort Is Nothing Then Return AsNewPoint
        Dim PlacementElementOffset As Double = 0/12
        
        Dim RelocateBoxPoint As XYZ = MyViewPort.GetBoxOutline.MinimumPoint
        Dim BoxOutlinePosition As XYZ = MyViewPort.BoundingBox(MySheetView).Max

        Dim NewX As Double
        Dim NewY As Double

        ' If either maximum coordinate is negative, the outline point is used unshifted.
        If BoxOutlinePosition.X < 0 Or BoxOutlinePosition.Y < 0 Then
            NewX = RelocateBoxPoint.X+PlacementElementOffset
            NewY = RelocateBoxPoint.Y+PlacementElementOffset
        Else

            ' Makes the point relative to the sheet's lower-left corner. For example, an outline
            ' minimum of (0.10, 0.20) on a sheet whose outline starts at U=0.05, V=0.05 gives
            ' (0.05, 0.15, 0).
            NewX = RelocateBoxPoint.X - MySheetMinU+PlacementElementOffset
            NewY = RelocateBoxPoint.Y - MySheetMinV+PlacementElementOffset
        End If
        Dim AdjustedBasePoint As New XYZ(NewX, NewY, 0)
        Return AdjustedBasePoint
      
    End Function
#End Region ''end of moving things

    ''' <summary>
    ''' Looks up a parameter by name, ignoring case, and returns its value as text through
    ''' ReturnParameterValue. InstanceTypeEither must be exactly "Instance", "Type" or "Either". Any
    ''' other value returns "". An element of Nothing also returns "".
    ''' </summary>
    Public Function GetParameterValuebyName(ByVal currentElement As Element, ByVal ParameterName As String, ByVal MyDoc As Document, ByVal InstanceTypeEither As String) As String
        If currentElement Is Nothing Then Return ""
        Dim MyValue As String = ""
        If InstanceTypeEither = "Instance" Or InstanceTypeEither = "Either" Then
            'for templates
            Dim AlreadyCheckView As Boolean = False
            ' For a view template, the name is returned with a prefix and the parameter search is
            ' skipped. Views that are not templates go through the normal search.
            If ParameterName.ToLower = "view name" Then
                Dim CheckView As View = TryCast(currentElement, View)
                If Not CheckView Is Nothing Then
                    Try
                        If CheckView.IsTemplate Then
                            MyValue = "[VIEW TEMPLATE] " & CheckView.ViewName

                            AlreadyCheckView = True
                        End If
                    Catch ex As Exception
                    End Try

                End If
            End If

            If AlreadyCheckView = False Then
                'going to go on instance parameters
                Dim ScheduleParamIterator As ParameterSetIterator
                ' The first instance parameter whose name matches ends the search, so with
                ' duplicate names only the earliest in enumeration order is used.
                ScheduleParamIterator = currentElement.Parameters.GetEnumerator
                While ScheduleParamIterator.MoveNext
                    Dim TempParam As Parameter = ScheduleParamIterator.Current
                    ' Parameters with this id are passed over even when their name matches.
                    ' Because And does not short-circuit, Definition.Name is still read for them.
                    If Not TempParam.Id.ToString = "-1006601" And UCase(TempParam.Definition.Name) = UCase(ParameterName) Then 'the Sheet number throws the doors off.......
                        MyValue = ReturnParameterValue(TempParam, MyDoc)
                        Exit While
                    End If
                End While
            End If


        End If
        ' With "Either", type parameters are searched only when the instance pass left the value
        ' empty. An instance parameter whose value converts to "" therefore also falls through to
        ' the type parameters.
        If InstanceTypeEither = "Type" Or InstanceTypeEither = "Either" Then
            'if the param value is not found yet go to type parameters
            If MyValue = "" Then
                'no instance parameter found so try again for Type Parameters too
                Dim ScheduleTypeParamIterator As ParameterSetIterator
                ScheduleTypeParamIterator = GetTypeParameterSetIterator(currentElement, MyDoc)
                ' When GetTypeParameterSetIterator returns Nothing, the type pass is skipped and
                ' the value stays empty.
                If Not ScheduleTypeParamIterator Is Nothing Then
                    While ScheduleTypeParamIterator.MoveNext()
                        Dim TempParam As Parameter = ScheduleTypeParamIterator.Current
                        If UCase(TempParam.Definition.Name) = UCase(ParameterName) Then
                            MyValue = ReturnParameterValue(TempParam, MyDoc)
                            Exit While
                        End If

                    End While
                End If
            End If
        End If

        ' An empty string means no match or an empty value; the two cases are not distinguished.
        Return MyValue
    End Function


End Class
