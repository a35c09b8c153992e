Imports System
Imports Autodesk
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Collections
Imports System.Collections.Generic
Imports System.Management
Imports Microsoft.VisualBasic

Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

#Region "RevitDB"

    ''' <summary>
    ''' Returns the average of the element's distinct vertices. For example, vertices (0,0,0),
    ''' (2,0,0) and (2,4,0) give (4/3, 4/3, 0). With no vertices, or if any step throws, the origin
    ''' is returned, so a caller cannot tell a real origin centre from a failure.
    ''' </summary>
    Private Function GetCenterOfObjectGeometry(ByVal currentElement As Element, ByVal MyDoc As Document) As XYZ
        Dim myResult As New XYZ(0, 0, 0) 'start with dummy values
        Try
            Dim geo_Opt As Options = MyDoc.Application.Create.NewGeometryOptions()
            ' Non-visible objects are included, so hidden geometry also adds vertices to the
            ' average.
            geo_Opt.ComputeReferences = True
            geo_Opt.DetailLevel = ViewDetailLevel.Undefined
            geo_Opt.DetailLevel = ViewDetailLevel.Undefined
            geo_Opt.IncludeNonVisibleObjects = True

            ' If this returns Nothing, the For Each in GetGeometryVertices throws inside its Try,
            ' an empty list comes back, and the origin is returned.
            Dim geoElement As GeometryElement = currentElement.Geometry(geo_Opt)
            Dim geoResults As New List(Of XYZ)
            geoResults = GetGeometryVertices(geoElement)
            Dim sumX, sumY, sumZ As Double
            sumX = 0
            sumY = 0
            sumZ = 0
            For Each vert As XYZ In geoResults
                sumX = sumX + vert.X
                sumY = sumY + vert.Y
                sumZ = sumZ + vert.Z
            Next
            ' This guard avoids dividing by zero when no vertices were found.
            If geoResults.Count > 0 Then
                myResult = New XYZ(sumX / geoResults.Count, sumY / geoResults.Count, sumZ / geoResults.Count)
            End If
        Catch ex As Exception
            Dim errmsg As String = ex.Message
            Dim errmsgz = errmsg
        End Try
        Return myResult
    End Function

    ''' <summary>
    ''' Collects the endpoints of solid edges and of free curves, recursing into geometry instances,
    ''' then drops near-duplicates. Face interiors add nothing, so for a box its 12 edges give 24
    ''' endpoints, which dedupe to 8 corners.
    ''' </summary>
    Private Function GetGeometryVertices(ByVal geoElement As GeometryElement) As List(Of XYZ)
        Dim geoResults As New List(Of XYZ)
        Try
            ' Each object is tested against all three casts on its own. An exception partway
            ' through keeps the points gathered so far, and they are still deduplicated and
            ' returned.
            For Each geoObject As GeometryObject In geoElement
                Dim geoSolid As Solid = TryCast(geoObject, Solid)
                If geoSolid IsNot Nothing Then
                    Dim geoCurve As Curve
                    For Each geoEdge As Edge In geoSolid.Edges
                        geoCurve = geoEdge.AsCurve
                        geoResults.AddRange(GetCurveEndpoints(geoCurve))
                    Next
                End If
                Dim geoCurve1 As Curve = TryCast(geoObject, Curve)
                If geoCurve1 IsNot Nothing Then
                    geoResults.AddRange(GetCurveEndpoints(geoCurve1))
                End If
                Dim geoInstance As GeometryInstance = TryCast(geoObject, GeometryInstance)
                If geoInstance IsNot Nothing Then
                    ' The recursive call dedupes its own points, and the outer pass below dedupes
                    ' them again against everything else.
                    geoResults.AddRange(GetGeometryVertices(geoInstance.GetInstanceGeometry))
                End If
            Next
        Catch ex As Exception
            Dim errmsg As String = ex.Message
            Dim errmsgz = errmsg
        End Try
        ' Keeps a point only if no point already kept is IsAlmostEqualTo it, so first-seen order
        ' is kept. The cost grows with the square of the point count.
        Dim TempResults As New List(Of XYZ)
        For Each vert1 In geoResults
            Dim myMatch As Boolean = False
            For Each vert2 In TempResults
                If vert2.IsAlmostEqualTo(vert1) Then
                    myMatch = True
                End If
            Next
            If myMatch = False Then
                TempResults.Add(vert1)
            End If
        Next
        Return TempResults
    End Function

    ''' <summary>
    ''' Gives the start point and, when obtainable, the end point for the five listed curve types;
    ''' any other curve type gives an empty list. If GetEndPoint(1) throws, only the start point is
    ''' returned. A throw from GetEndPoint(0) is not caught here but by the caller's Try.
    ''' </summary>
    Private Function GetCurveEndpoints(ByVal geoCurve As Autodesk.Revit.DB.Curve) As List(Of XYZ)
        Dim pointList As New List(Of XYZ)
        If TypeOf geoCurve Is Autodesk.Revit.DB.Line Then
            Dim myCurve As Autodesk.Revit.DB.Line = TryCast(geoCurve, Autodesk.Revit.DB.Line)
            pointList.Add(myCurve.GetEndPoint(0))
            Try
                pointList.Add(myCurve.GetEndPoint(1))
            Catch ex As Exception
                'lines can go to infinity
            End Try
        ElseIf TypeOf geoCurve Is Autodesk.Revit.DB.Arc Then
            Dim myCurve As Autodesk.Revit.DB.Arc = TryCast(geoCurve, Autodesk.Revit.DB.Arc)
            pointList.Add(myCurve.GetEndPoint(0))
            Try
                pointList.Add(myCurve.GetEndPoint(1))
            Catch ex As Exception

            End Try
        ElseIf TypeOf geoCurve Is Autodesk.Revit.DB.Ellipse Then
            Dim myCurve As Autodesk.Revit.DB.Ellipse = TryCast(geoCurve, Autodesk.Revit.DB.Ellipse)
            pointList.Add(myCurve.GetEndPoint(0))
            Try
                pointList.Add(myCurve.GetEndPoint(1))
            Catch ex As Exception

            End Try
        ElseIf TypeOf geoCurve Is Autodesk.Revit.DB.NurbSpline Then
            Dim myCurve As Autodesk.Revit.DB.NurbSpline = TryCast(geoCurve, Autodesk.Revit.DB.NurbSpline)
            pointList.Add(myCurve.GetEndPoint(0))
            Try
                pointList.Add(myCurve.GetEndPoint(1))
            Catch ex As Exception

            End Try
        ElseIf TypeOf geoCurve Is Autodesk.Revit.DB.HermiteSpline Then
            Dim myCurve As Autodesk.Revit.DB.HermiteSpline = TryCast(geoCurve, Autodesk.Revit.DB.HermiteSpline)
            pointList.Add(myCurve.GetEndPoint(0))
            Try
                pointList.Add(myCurve.GetEndPoint(1))
            Catch ex As Exception

            End Try
        End If
        Return pointList
    End Function

    ''' <summary>
    ''' Reads the viewport's sheet number and sheet name through their display labels as instance
    ''' parameters. It returns the first sheet matching both, or Nothing when none does.
    ''' </summary>
    Private Function GetViewSheetFromViewport(ByVal MyTempViewPortElement As Element) As ViewSheet
        Dim MySheet As ViewSheet = Nothing
        Dim strSheetNumbervp As String = GetParameterValuebyName(MyTempViewPortElement, LabelUtils.GetLabelFor(BuiltInParameter.VIEWPORT_SHEET_NUMBER), MyDoc, "Instance", False)
        Dim strSheetNamevp As String = GetParameterValuebyName(MyTempViewPortElement, LabelUtils.GetLabelFor(BuiltInParameter.VIEWPORT_SHEET_NAME), MyDoc, "Instance", False)
        For Each SheetElement As Element In GlobalSheetElementResult
            Dim mySheet1 As ViewSheet = TryCast(SheetElement, ViewSheet)
            If mySheet1.Name = strSheetNamevp And mySheet1.SheetNumber = strSheetNumbervp Then
                MySheet = mySheet1
                Exit For
            End If
        Next
        Return MySheet
    End Function

    ''' <summary>
    ''' Returns the viewport's box-outline minimum relative to the sheet outline's minimum corner.
    ''' For example, a box minimum of (1.2, 0.5) on a sheet whose outline minimum is (0.1, 0.1)
    ''' gives (1.1, 0.4, 0).
    ''' </summary>
    Private Function GetViewPositionOnSheet(ByVal CurrentViewElement As Element, ByVal MySheetView As ViewSheet, ByVal AsSubTransaction As Boolean) As XYZ
        Dim PtOnView As XYZ
        Dim BboxZero As BoundingBoxXYZ = CurrentViewElement.BoundingBox(MySheetView)
        PtOnView = BboxZero.Min
        Dim mySheet As Viewport
        Dim PtOnSheetX As Double
        Dim PtOnSheetY As Double

        ' These values are kept when the transaction below fails to start; otherwise they are
        ' replaced by the outline measured with every viewport removed.
        Dim SheetViewBbox As BoundingBoxUV = MySheetView.Outline
        PtOnSheetX = SheetViewBbox.Min.U
        PtOnSheetY = SheetViewBbox.Min.V
        ' Pass True only when a transaction is already open, because a SubTransaction needs an
        ' open transaction and a new Transaction cannot start inside one.
        If AsSubTransaction = False Then
            Dim mytransaction As New Transaction(MyDoc, "SheetLocationFind")
            If mytransaction.Start = TransactionStatus.Started Then

                Dim myElement As ElementId
                For Each myElement In MySheetView.GetAllViewports
                    MyDoc.Delete(myElement)
                Next
                PtOnSheetX = MySheetView.Outline.Min.U
                PtOnSheetY = MySheetView.Outline.Min.V

                ' Rolling back restores the deleted viewports, so the document is left unchanged
                ' and only the measured outline is kept.
                mytransaction.RollBack()
            End If
        Else
            Dim mytransaction As New SubTransaction(MyDoc)
            If mytransaction.Start = TransactionStatus.Started Then

                Dim myElement As ElementId
                For Each myElement In MySheetView.GetAllViewports
                    MyDoc.Delete(myElement)
                Next
                PtOnSheetX = MySheetView.Outline.Min.U
                PtOnSheetY = MySheetView.Outline.Min.V

                mytransaction.RollBack()
            End If
        End If
        ' A non-viewport element returns Nothing, even after the transaction work above has run.
        mySheet = TryCast(CurrentViewElement, Viewport)
        If mySheet Is Nothing Then
            Return Nothing
        Else
            Dim newPointX As Double
            Dim newPointY As Double
            Dim offset As Double = 0
            Dim myOutline As Outline
            Dim myPointcheck As XYZ
            Dim teste As XYZ = BboxZero.Max
            myOutline = mySheet.GetBoxOutline
            myPointcheck = myOutline.MinimumPoint
            'check if the view has negative coordinates before adjusting the location
            teste = CurrentViewElement.BoundingBox(MySheetView).Max
            ' When the bounding-box maximum has a negative X or Y, the raw outline minimum is
            ' returned without subtracting the sheet corner. For example, a maximum of (-0.2, 3)
            ' takes this branch. The offset is zero, so it adds nothing in either branch.
            If teste.X < 0 Or teste.Y < 0 Then
                newPointX = myPointcheck.X + offset
                newPointY = myPointcheck.Y + offset
            Else
                newPointX = myPointcheck.X - PtOnSheetX + offset
                newPointY = myPointcheck.Y - PtOnSheetY + offset
            End If
            Return New XYZ(newPointX, newPointY, 0)
        End If
    End Function

    ''' <summary>
    ''' Looks up a parameter by case-insensitive name among instance parameters, then type
    ''' parameters. InstanceTypeEither must be "Instance", "Type" or "Either"; any other value
    ''' returns "". With "Either", the type search runs only when the instance result is "",
    ''' including when a matching instance parameter's value formats as empty.
    ''' </summary>
    Public Function GetParameterValuebyName(ByVal currentElement As Element, ByVal ParameterName As String, ByVal MyDoc As Document, _
                                            ByVal InstanceTypeEither As String, ByVal AddApostropheToNumberStringStartingWithZero As Boolean) As String
        GetParameterValuebyName = ""
        If InstanceTypeEither = "Instance" Or InstanceTypeEither = "Either" Then
            Dim tempParamVal As String = ""
            'special case for view name and view template names
            Dim IsViewTemplate As Boolean = False
            ' For "view name" on a template view, returns the name with a marker prefix and skips
            ' the parameter scan. For example, a template "Plan A" gives "[VIEW TEMPLATE] Plan A".
            If ParameterName.ToLower = "view name" Then
                'test if this view is a view template first
                Dim myView As View = TryCast(currentElement, View)
                If myView IsNot Nothing Then
                    Try
                        If myView.IsTemplate = True Then
                            tempParamVal = "[VIEW TEMPLATE] " & myView.ViewName
                            IsViewTemplate = True
                        End If
                    Catch ex As Exception

                    End Try
                End If
            End If
            If IsViewTemplate = False Then
                Dim myIterator As ParameterSetIterator = CType(currentElement.Parameters.GetEnumerator, ParameterSetIterator)
                While myIterator.MoveNext
                    Dim par As Parameter = CType(myIterator.Current, Parameter)
                    ' The first parameter whose name matches wins, but parameters with either of
                    ' the two listed Id values are skipped even when the name matches. Because And
                    ' does not short-circuit, all three tests are evaluated.
                    If par.Id.ToString <> "-1006601" And par.Id.ToString <> "-1007101" And UCase(par.Definition.Name) = UCase(ParameterName) Then
                        tempParamVal = ReturnParameterValue(par, MyDoc, AddApostropheToNumberStringStartingWithZero)
                        Exit While
                    End If
                End While
            End If
            GetParameterValuebyName = tempParamVal
        End If
        If GetParameterValuebyName = "" AndAlso (InstanceTypeEither = "Type" Or InstanceTypeEither = "Either") Then
            ' When no type iterator is returned, the type search is skipped and the result stays
            ' "".
            Dim myTypeIterator As ParameterSetIterator = GetTypeParameterSetIterator(currentElement, MyDoc)
            If myTypeIterator IsNot Nothing Then
                While myTypeIterator.MoveNext
                    Dim par As Parameter = CType(myTypeIterator.Current, Parameter)
                    If UCase(par.Definition.Name) = UCase(ParameterName) Then
                        ' The apostrophe flag is passed through unchanged, so instance and type
                        ' values are formatted the same way.
                        GetParameterValuebyName = ReturnParameterValue(par, MyDoc, AddApostropheToNumberStringStartingWithZero)
                        Exit While
                    End If
                End While
            End If
        End If
        Return GetParameterValuebyName
    End Function


#End Region 'RevitDB

End Class
