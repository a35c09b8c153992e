Imports System.IO
Imports System.Text
Imports System.Management

Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.Attributes
Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

#Region " Tools "

    ''' <summary>
    ''' Looks up the project's current length display unit on every call, then scales the value
    ''' passed in by a fixed factor for that unit. Because the lookup repeats per call, one row with
    ''' six coordinates reads the document's units six times. A unit that is not listed returns the
    ''' input unchanged.
    ''' </summary>
    Private Function ConvertFeetToProjectUnits(ByVal FeetInput As Double) As Double
        'get Display Units for project lengths
        Dim currentUnits As Units = MyDoc.GetUnits()
        Dim DBFormat As FormatOptions = currentUnits.GetFormatOptions(UnitType.UT_Length)
        Dim DisplayUnitForProjectLengthUnits As DisplayUnitType = DBFormat.DisplayUnits

        Select Case DisplayUnitForProjectLengthUnits
            Case DisplayUnitType.DUT_MILLIMETERS 'mm
                ' Worked example: an endpoint at X = 2.5 internal units in a millimetre project
                ' gives 2.5 × 304.8 = 762.
                Return (FeetInput * 304.8)
            Case DisplayUnitType.DUT_CENTIMETERS  'centimeter
                Return (FeetInput * 30.48)
            Case DisplayUnitType.DUT_DECIMETERS  'decimeter
                Return (FeetInput * 3.048)
            Case DisplayUnitType.DUT_METERS  'm
                Return (FeetInput * 0.3048)
            ' Metres-and-centimetres display uses the same factor as plain metres, so the value
            ' comes out as a single decimal metre number, e.g. 10 × 0.3048 = 3.048.
            Case DisplayUnitType.DUT_METERS_CENTIMETERS  'm
                Return (FeetInput * 0.3048)
            Case DisplayUnitType.DUT_DECIMAL_FEET ''feet
                Return (FeetInput)
            Case DisplayUnitType.DUT_FEET_FRACTIONAL_INCHES ''feet fractional inches
                Return (FeetInput)
            Case DisplayUnitType.DUT_FRACTIONAL_INCHES  'fractional inches
                Return (FeetInput * 12.0)
            Case DisplayUnitType.DUT_DECIMAL_INCHES 'inches
                Return (FeetInput * 12.0)
            ' Any display unit missing from the list, such as an imperial or metric unit not named
            ' here, passes the value through unscaled.
            Case Else
                Return (FeetInput)
        End Select

    End Function
    ''' <summary>
    ''' Reverses ConvertFeetToProjectUnits case by case by dividing by the same factor each branch
    ''' multiplies by. For every listed unit,
    ''' ConvertProjectUnitsToFeet(ConvertFeetToProjectUnits(x)) returns x. Example in millimetres:
    ''' 762 / 304.8 = 2.5. It reads the MyDoc field, so the same precondition applies.
    ''' </summary>
    Private Function ConvertProjectUnitsToFeet(ByVal FeetInput As Double) As Double
        'get Display Units for project lengths
        Dim currentUnits As Units = MyDoc.GetUnits()
        Dim DBFormat As FormatOptions = currentUnits.GetFormatOptions(UnitType.UT_Length)
        Dim DisplayUnitForProjectLengthUnits As DisplayUnitType = DBFormat.DisplayUnits

        Select Case DisplayUnitForProjectLengthUnits
            Case DisplayUnitType.DUT_MILLIMETERS 'mm
                Return (FeetInput / 304.8)
            Case DisplayUnitType.DUT_CENTIMETERS  'centimeter
                Return (FeetInput / 30.48)
            Case DisplayUnitType.DUT_DECIMETERS  'decimeter
                Return (FeetInput / 3.048)
            Case DisplayUnitType.DUT_METERS  'm
                Return (FeetInput / 0.3048)
            Case DisplayUnitType.DUT_METERS_CENTIMETERS  'm
                Return (FeetInput / 0.3048)
            Case DisplayUnitType.DUT_DECIMAL_FEET ''feet
                Return (FeetInput)
            Case DisplayUnitType.DUT_FEET_FRACTIONAL_INCHES ''feet fractional inches
                Return (FeetInput)
            Case DisplayUnitType.DUT_FRACTIONAL_INCHES  'fractional inches
                Return (FeetInput / 12.0)
            Case DisplayUnitType.DUT_DECIMAL_INCHES 'inches
                Return (FeetInput / 12.0)
            Case Else
                Return (FeetInput)
        End Select

    End Function

#Region " Get Type Lists "

    ''' <summary>
    ''' Builds one tab-separated row per distinct edge curve of an element. It requests the
    ''' element's geometry with the options below. It passes that geometry to
    ''' GetUniqueEdgeCurvesOfObject, which flattens solids, loose curves and nested instances into
    ''' one list with duplicates removed. It then formats each curve through GetCurveString. An
    ''' element with no solids or curves yields an empty list. Any exception is swallowed, and
    ''' whatever rows were added before it are returned.
    ''' </summary>
    Private Function GetEdgeStringListOfObject(ByVal currentElement As Element, ByVal MyDoc As Document) As List(Of String)
        'must be a solid containing object such as a mass
        Dim EdgeStringList As New List(Of String)
        Try
            'if object is family instance then get list of all edges
            Dim EdgeOptions As Options = MyDoc.Application.Create.NewGeometryOptions
            ' Asks the API to attach references to the returned geometry objects.
            EdgeOptions.ComputeReferences = True
            ' Fine detail level requests the most detailed representation the element offers, so
            ' the exported edges match the fullest geometry rather than a simplified one.
            EdgeOptions.DetailLevel = ViewDetailLevel.Fine
            ' Hidden geometry is included, so edges of objects that are not visible in a view
            ' still produce rows.
            EdgeOptions.IncludeNonVisibleObjects = True
            ' If the element has no geometry for these options, geoElement can be Nothing. The For
            ' Each in GetUniqueEdgeCurvesOfObject then throws, its own catch runs, and the result
            ' here is an empty list.
            Dim geoElement As GeometryElement = currentElement.Geometry(EdgeOptions)

            Dim UniqueEdgeCurveList As New List(Of Curve)
            UniqueEdgeCurveList = GetUniqueEdgeCurvesOfObject(geoElement)


            ' The id, family and type columns depend only on the element, so every row for the
            ' same element repeats identical text in its first three fields.
            For Each geoCurve As Curve In UniqueEdgeCurveList
                ' For a curve type GetCurveString does not handle, it returns an empty string, and
                ' that empty string is still added here, so it becomes a blank line if the list is
                ' written to a file.
                EdgeStringList.Add(Me.GetCurveString(geoCurve, currentElement.Id.IntegerValue.ToString, GetFamilyStringFromElement(currentElement, MyDoc), GetTypeStringFromElement(currentElement, MyDoc)))
            Next

        Catch ex As Exception
            ' Reaching this catch ends the loop early; the rows already built are returned and no
            ' error reaches the caller.
            Dim message As String = ex.Message
        End Try

        Return EdgeStringList
    End Function

    ''' <summary>
    ''' Writes an optional header line followed by each row, as UTF-16 text, to the given path. The
    ''' file is created, or overwritten if it exists. Any write failure is reported in a dialog
    ''' instead of being thrown, so the caller cannot tell from a return value whether the file was
    ''' written.
    ''' </summary>
    Private Sub WriteTextFileFromStringList(ByVal MyFileName As String, ByVal MyStringList As List(Of String), ByVal Header As String)
        ' VB's string inequality treats Nothing as equal to "", so both an empty header and a
        ' Nothing header are left out and the file starts directly with the first row.
        Dim TextStringList As New List(Of String)
        'write header, if there is one
        If Header <> "" Then
            TextStringList.Add(Header)
        End If

        'write rest of lines
        For Each LineString As String In MyStringList
            ' Rows are copied in list order, so file order matches the order the edges were found
            ' in the geometry walk.
            TextStringList.Add(LineString)
        Next

        'write desired columns
        Dim MyOutputList() As String
        MyOutputList = TextStringList.ToArray
        Try
            ' A String array always implements IEnumerable(Of String), so this TryCast does not
            ' return Nothing here.
            Dim MyText = TryCast(MyOutputList, System.Collections.Generic.IEnumerable(Of String))
            ' Encoding.Unicode is UTF-16 little-endian. The file therefore starts with a byte
            ' order mark, which a program opening it needs in order to read the tab-separated
            ' columns correctly.
            System.IO.File.WriteAllLines(MyFileName, MyText, System.Text.Encoding.Unicode)
        Catch ex As Exception
            'fails if excel spreadsheet or other conflicting file with same name and same extension is open
            'cannot save if file is open
            TaskDialog.Show("Unable to Write File", "Unable to Write File: " & MyFileName)
        End Try
    End Sub

    ''' <summary>
    ''' Walks a GeometryElement and collects each distinct curve. For a solid, it takes every edge
    ''' as a curve. A curve lying directly in the geometry, such as an import or CAD line, is taken
    ''' as it is. A GeometryInstance is handled by recursing into its instance geometry. Each new
    ''' curve is compared with every curve already kept, so the check grows quadratically with edge
    ''' count. Any exception stops the walk and returns the curves gathered so far.
    ''' </summary>
    Private Function GetUniqueEdgeCurvesOfObject(ByVal geoElement As GeometryElement) As List(Of Curve)
        Dim geoObjectUniqueEdgeCurveList As New List(Of Curve)
        Try
            'find all unique edge curves
            'good place for recursion
            For Each geoObject As GeometryObject In geoElement

                'check if geoObject instance is Solid (family)
                Dim geoSolid As Solid = TryCast(geoObject, Solid)
                ' A solid's edge list contains each boundary edge shared by two faces, and the
                ' duplicate test below runs across solids as well, so an edge that two solids have
                ' in common is kept once at this level.
                If geoSolid IsNot Nothing Then
                    For Each geoEdge As Edge In geoSolid.Edges
                        ' AsCurve returns the edge's geometry as a Curve, so the same Line, Arc,
                        ' Ellipse or spline types reach GetCurveString as for loose curves.
                        Dim geoCurve As Curve = geoEdge.AsCurve()

                        'check for intersection, add if no duplicate
                        Dim DuplicateFound As Boolean = False
                        For Each newCurve As Curve In geoObjectUniqueEdgeCurveList
                            ' Intersect returning Equal means the two curves coincide as point
                            ' sets. Curves that merely touch or overlap partly return other
                            ' results and are both kept.
                            Dim geoCompare As SetComparisonResult = geoCurve.Intersect(newCurve)
                            If geoCompare = SetComparisonResult.Equal Then
                                'do nothing with duplicate
                                DuplicateFound = True
                                ' One match is enough to reject the curve, so the scan stops at
                                ' the first Equal result.
                                Exit For
                            End If
                        Next
                        If DuplicateFound = False Then
                            geoObjectUniqueEdgeCurveList.Add(geoCurve)
                        End If
                    Next
                End If

                'check if geoObject instance is curve (CAD or import)
                Dim geoCurve2 As Curve = TryCast(geoObject, Curve)
                ' Loose curves get the same linear duplicate scan against the list as solid edges,
                ' so a line that matches a solid edge already collected is not added twice.
                If geoCurve2 IsNot Nothing Then
                    'check for intersection, add if no duplicate
                    Dim DuplicateFound As Boolean = False
                    For Each newCurve As Curve In geoObjectUniqueEdgeCurveList
                        Dim geoCompare As SetComparisonResult = geoCurve2.Intersect(newCurve)
                        If geoCompare = SetComparisonResult.Equal Then
                            'do nothing with duplicate
                            DuplicateFound = True
                            Exit For
                        End If
                    Next
                    If DuplicateFound = False Then
                        geoObjectUniqueEdgeCurveList.Add(geoCurve2)
                    End If

                End If

                'check if geoObject instance is a GeometryInstance
                Dim geoGeoInst As GeometryInstance = TryCast(geoObject, GeometryInstance)
                If geoGeoInst IsNot Nothing Then
                    ' GetInstanceGeometry returns the nested geometry with the instance's
                    ' transform applied. The recursion therefore yields curves in model
                    ' coordinates and not in the family's own coordinates.
                    Dim geoElement2 As GeometryElement = geoGeoInst.GetInstanceGeometry
                    ' The recursive call deduplicates only within its own list. Its results are
                    ' appended here without being compared to the curves already collected at this
                    ' level, so the same curve can appear once per nesting level.
                    geoObjectUniqueEdgeCurveList.AddRange(GetUniqueEdgeCurvesOfObject(geoElement2))
                End If

            Next
        Catch ex As Exception
            ' Ending here returns whatever was added before the failure; a partial list and a
            ' complete one look the same to the caller.
            Dim Message As String = ex.Message
        End Try

        Return geoObjectUniqueEdgeCurveList

    End Function

    ''' <summary>
    ''' Turns one curve into a 17-field tab-separated row: id, family, type, a curve label, start X
    ''' Y Z, end X Y Z, centre X Y Z, radius, length, X radius and Y radius. The Line, Arc, Ellipse,
    ''' NurbSpline and HermiteSpline branches each fill only the fields that apply and leave the
    ''' rest empty. The column count stays fixed, so a reader can address columns by position.
    ''' </summary>
    Private Function GetCurveString(ByVal geoCurve As Curve, ByVal ElementIDString As String, ByVal FamilyString As String, ByVal TypeString As String) As String
        'line
        If TypeOf geoCurve Is Line Then
            Dim CurveString As String = ""
            Dim line1Type As String = ""
            Dim line1X1 As String = ""
            Dim line1Y1 As String = ""
            Dim line1Z1 As String = ""
            Dim line1X2 As String = ""
            Dim line1Y2 As String = ""
            Dim line1Z2 As String = ""
            Dim line1Xc As String = ""
            Dim line1Yc As String = ""
            Dim line1Zc As String = ""

            Dim line1Radius As String = ""
            Dim line1Length As String = ""
            Dim line1RadiusX As String = ""
            Dim line1RadiusY As String = ""

            Dim geoLine As Line = TryCast(geoCurve, Line)
            line1Type = "LINE"
            ' Each coordinate triple has its own Try, so a failure while reading the start point
            ' still lets the end point be read. A throw part-way through a triple leaves the
            ' earlier coordinates filled and the later ones empty.
            Try
                ' Assigning the converted Double to a String uses the current culture's number
                ' format, so the decimal separator in the file follows the user's locale settings.
                line1X1 = ConvertFeetToProjectUnits(geoCurve.GetEndPoint(0).X)
                line1Y1 = ConvertFeetToProjectUnits(geoCurve.GetEndPoint(0).Y)
                line1Z1 = ConvertFeetToProjectUnits(geoCurve.GetEndPoint(0).Z)
            Catch ex As Exception
                'not required input so moving to next data
            End Try
            Try
                line1X2 = ConvertFeetToProjectUnits(geoCurve.GetEndPoint(1).X)
                line1Y2 = ConvertFeetToProjectUnits(geoCurve.GetEndPoint(1).Y)
                line1Z2 = ConvertFeetToProjectUnits(geoCurve.GetEndPoint(1).Z)
            Catch ex As Exception
                'not required input so moving to next data
            End Try
            'do not get non-defined data

            Dim geoModelCurveValuesFromTypeArray(Yearnum + 18) As String


            ' Worked example: a line from (0,0,0) to (10,0,0) in a millimetre project, element
            ' 123, gives 123, family, type, LINE, 0, 0, 0, 3048, 0, 0, then seven empty fields,
            ' all separated by tabs. Even with empty fields the row still holds 16 tabs.
            geoModelCurveValuesFromTypeArray(0) = ElementIDString
            geoModelCurveValuesFromTypeArray(1) = vbTab
            geoModelCurveValuesFromTypeArray(2) = FamilyString
            geoModelCurveValuesFromTypeArray(3) = vbTab
            geoModelCurveValuesFromTypeArray(4) = TypeString
            geoModelCurveValuesFromTypeArray(5) = vbTab

            geoModelCurveValuesFromTypeArray(6) = line1Type
            geoModelCurveValuesFromTypeArray(7) = vbTab
            geoModelCurveValuesFromTypeArray(8) = line1X1
            geoModelCurveValuesFromTypeArray(9) = vbTab
            geoModelCurveValuesFromTypeArray(10) = line1Y1
            geoModelCurveValuesFromTypeArray(11) = vbTab
            geoModelCurveValuesFromTypeArray(12) = line1Z1
            geoModelCurveValuesFromTypeArray(13) = vbTab
            geoModelCurveValuesFromTypeArray(14) = line1X2
            geoModelCurveValuesFromTypeArray(15) = vbTab
            geoModelCurveValuesFromTypeArray(16) = line1Y2
            geoModelCurveValuesFromTypeArray(17) = vbTab
            geoModelCurveValuesFromTypeArray(18) = line1Z2
            geoModelCurveValuesFromTypeArray(19) = vbTab
            ' Lines have no centre, radius or length set here, so the columns from centre X
            ' through Y radius stay empty.
            geoModelCurveValuesFromTypeArray(20) = line1Xc
            geoModelCurveValuesFromTypeArray(21) = vbTab
            geoModelCurveValuesFromTypeArray(22) = line1Yc
            geoModelCurveValuesFromTypeArray(23) = vbTab
            geoModelCurveValuesFromTypeArray(24) = line1Zc
            geoModelCurveValuesFromTypeArray(25) = vbTab

            geoModelCurveValuesFromTypeArray(26) = line1Radius
            geoModelCurveValuesFromTypeArray(27) = vbTab
            geoModelCurveValuesFromTypeArray(28) = line1Length
            geoModelCurveValuesFromTypeArray(29) = vbTab
            geoModelCurveValuesFromTypeArray(30) = line1RadiusX
            geoModelCurveValuesFromTypeArray(31) = vbTab
            geoModelCurveValuesFromTypeArray(32) = line1RadiusY

            ' String.Concat joins the 33 slots in index order; any Nothing slot contributes empty
            ' text.
            CurveString = String.Concat(geoModelCurveValuesFromTypeArray)
            Return CurveString

        ElseIf TypeOf geoCurve Is Arc Then
            ' Arc covers both bounded arcs and full circles. Unlike the line branch, this branch
            ' also fills the centre, radius and length columns.
            Dim geoArc As Arc = TryCast(geoCurve, Arc)

            Dim CurveString As String = ""
            Dim arc1Type As String = ""
            Dim arc1X1 As String = ""
            Dim arc1Y1 As String = ""
            Dim arc1Z1 As String = ""
            Dim arc1X2 As String = ""
            Dim arc1Y2 As String = ""
            Dim arc1Z2 As String = ""
            Dim arc1Xc As String = ""
            Dim arc1Yc As String = ""
            Dim arc1Zc As String = ""

            Dim arc1Radius As String = ""
            Dim arc1Length As String = ""
            Dim arc1RadiusX As String = ""
            Dim arc1RadiusY As String = ""

            ' An unbound Arc is a full circle, which has no endpoints, so it gets the CIRCLE label
            ' and only its centre, radius and length.
            If geoCurve.IsBound = True Then
                arc1Type = "ARC"
                Try
                    arc1X1 = ConvertFeetToProjectUnits(geoCurve.GetEndPoint(0).X)
                    arc1Y1 = ConvertFeetToProjectUnits(geoCurve.GetEndPoint(0).Y)
                    arc1Z1 = ConvertFeetToProjectUnits(geoCurve.GetEndPoint(0).Z)
                Catch ex As Exception
                    'not required input so moving to next data
                End Try
                Try
                    arc1X2 = ConvertFeetToProjectUnits(geoCurve.GetEndPoint(1).X)
                    arc1Y2 = ConvertFeetToProjectUnits(geoCurve.GetEndPoint(1).Y)
                    arc1Z2 = ConvertFeetToProjectUnits(geoCurve.GetEndPoint(1).Z)
                Catch ex As Exception
                    'not required input so moving to next data
                End Try
                Try
                    ' The centre is that of the underlying circle, and it is converted to display
                    ' units just like the endpoints.
                    arc1Xc = ConvertFeetToProjectUnits(geoArc.Center.X)
                    arc1Yc = ConvertFeetToProjectUnits(geoArc.Center.Y)
                    arc1Zc = ConvertFeetToProjectUnits(geoArc.Center.Z)
                Catch ex As Exception
                    'not required input so moving to next data
                End Try
            Else
                ' Example: a circle of radius 2 centred at the origin in a millimetre project
                ' gives CIRCLE, six empty endpoint fields, then 0, 0, 0 for the centre.
                arc1Type = "CIRCLE"
                Try
                    arc1Xc = ConvertFeetToProjectUnits(geoArc.Center.X)
                    arc1Yc = ConvertFeetToProjectUnits(geoArc.Center.Y)
                    arc1Zc = ConvertFeetToProjectUnits(geoArc.Center.Z)
                Catch ex As Exception
                    'not required input so moving to next data
                End Try
            End If
            Try
                ' Radius is converted to display units like the coordinates. In the circle
                ' example the radius column reads 609.6.
                arc1Radius = ConvertFeetToProjectUnits(geoArc.Radius).ToString
            Catch ex As Exception
                'not required input so moving to next data
            End Try
            Try
                ' Length is converted too. For a full circle of radius 2 it is the whole
                ' circumference, 2 × π × 2 ≈ 12.566 feet, 3830.2 in millimetres.
                arc1Length = ConvertFeetToProjectUnits(geoCurve.Length).ToString
            Catch ex As Exception
                'not required input so moving to next data
            End Try

            ' The same 33-slot layout as the line branch keeps each column in the same position
            ' for every curve type.
            Dim geoModelCurveValuesFromTypeArray(Yearnum + 18) As String

            geoModelCurveValuesFromTypeArray(0) = ElementIDString
            geoModelCurveValuesFromTypeArray(1) = vbTab
            geoModelCurveValuesFromTypeArray(2) = FamilyString
            geoModelCurveValuesFromTypeArray(3) = vbTab
            geoModelCurveValuesFromTypeArray(4) = TypeString
            geoModelCurveValuesFromTypeArray(5) = vbTab

            ' The label column is the only value that tells ARC and CIRCLE rows apart, because
            ' both come from the same curve class.
            geoModelCurveValuesFromTypeArray(6) = arc1Type
            geoModelCurveValuesFromTypeArray(7) = vbTab
            geoModelCurveValuesFromTypeArray(8) = arc1X1
            geoModelCurveValuesFromTypeArray(9) = vbTab
            geoModelCurveValuesFromTypeArray(10) = arc1Y1
            geoModelCurveValuesFromTypeArray(11) = vbTab
            geoModelCurveValuesFromTypeArray(12) = arc1Z1
            geoModelCurveValuesFromTypeArray(13) = vbTab
            geoModelCurveValuesFromTypeArray(14) = arc1X2
            geoModelCurveValuesFromTypeArray(15) = vbTab
            geoModelCurveValuesFromTypeArray(16) = arc1Y2
            geoModelCurveValuesFromTypeArray(17) = vbTab
            geoModelCurveValuesFromTypeArray(18) = arc1Z2
            geoModelCurveValuesFromTypeArray(19) = vbTab
            geoModelCurveValuesFromTypeArray(20) = arc1Xc
            geoModelCurveValuesFromTypeArray(21) = vbTab
            geoModelCurveValuesFromTypeArray(22) = arc1Yc
            geoModelCurveValuesFromTypeArray(23) = vbTab
            geoModelCurveValuesFromTypeArray(24) = arc1Zc
            geoModelCurveValuesFromTypeArray(25) = vbTab

            geoModelCurveValuesFromTypeArray(26) = arc1Radius
            geoModelCurveValuesFromTypeArray(27) = vbTab
            geoModelCurveValuesFromTypeArray(28) = arc1Length
            geoModelCurveValuesFromTypeArray(29) = vbTab
            geoModelCurveValuesFromTypeArray(30) = arc1RadiusX
            geoModelCurveValuesFromTypeArray(31) = vbTab
            geoModelCurveValuesFromTypeArray(32) = arc1RadiusY

            CurveString = String.Concat(geoModelCurveValuesFromTypeArray)
            Return CurveString

        ElseIf TypeOf geoCurve Is Ellipse Then
            ' Ellipse rows fill the X and Y radius columns and leave the single radius column
            ' empty.
            Dim geoEllipse As Ellipse = TryCast(geoCurve, Ellipse)
            Dim EllipseString As String = ""
            Dim ellipse1Type As String = ""
            Dim ellipse1X1 As String = ""
            Dim ellipse1Y1 As String = ""
            Dim ellipse1Z1 As String = ""
            Dim ellipse1X2 As String = ""
            Dim ellipse1Y2 As String = ""
            Dim ellipse1Z2 As String = ""
            Dim ellipse1Xc As String = ""
            Dim ellipse1Yc As String = ""
            Dim ellipse1Zc As String = ""
            Dim ellipse1Radius As String = ""
            Dim ellipse1Length As String = ""
            Dim ellipse1RadiusX As String = ""
            Dim ellipse1RadiusY As String = ""

            ' A bound ellipse is only part of an ellipse, so it has start and end points in
            ' addition to its centre.
            If geoCurve.IsBound = True Then
                'elliptical arc
                ellipse1Type = "ELLIPTICAL ARC"
                Try
                    ellipse1X1 = ConvertFeetToProjectUnits(geoCurve.GetEndPoint(0).X)
                    ellipse1Y1 = ConvertFeetToProjectUnits(geoCurve.GetEndPoint(0).Y)
                    ellipse1Z1 = ConvertFeetToProjectUnits(geoCurve.GetEndPoint(0).Z)
                Catch ex As Exception
                    'not required input so moving to next data
                End Try
                Try
                    ellipse1X2 = ConvertFeetToProjectUnits(geoCurve.GetEndPoint(1).X)
                    ellipse1Y2 = ConvertFeetToProjectUnits(geoCurve.GetEndPoint(1).Y)
                    ellipse1Z2 = ConvertFeetToProjectUnits(geoCurve.GetEndPoint(1).Z)
                Catch ex As Exception
                    'not required input so moving to next data
                End Try
                Try
                    ellipse1Xc = ConvertFeetToProjectUnits(geoEllipse.Center.X)
                    ellipse1Yc = ConvertFeetToProjectUnits(geoEllipse.Center.Y)
                    ellipse1Zc = ConvertFeetToProjectUnits(geoEllipse.Center.Z)
                Catch ex As Exception
                    'not required input so moving to next data
                End Try
            Else
                'full ellipse
                ellipse1Type = "ELLIPSE"
                Try
                    ' A full ellipse has no endpoints, so only the centre triple is filled.
                    ellipse1Xc = ConvertFeetToProjectUnits(geoEllipse.Center.X)
                    ellipse1Yc = ConvertFeetToProjectUnits(geoEllipse.Center.Y)
                    ellipse1Zc = ConvertFeetToProjectUnits(geoEllipse.Center.Z)
                Catch ex As Exception
                    'not required input so moving to next data
                End Try
            End If
            Try
                ' As in the arc branch, the length is converted to display units.
                ellipse1Length = ConvertFeetToProjectUnits(geoCurve.Length).ToString
            Catch ex As Exception
                'not required input so moving to next data
            End Try
            Try
                ' RadiusX and RadiusY are converted like the arc radius.
                ellipse1RadiusX = ConvertFeetToProjectUnits(geoEllipse.RadiusX).ToString
            Catch ex As Exception
                'not required input so moving to next data
            End Try
            Try
                ellipse1RadiusY = ConvertFeetToProjectUnits(geoEllipse.RadiusY).ToString
            Catch ex As Exception
                'not required input so moving to next data
            End Try
            Dim geoModelCurveValuesFromTypeArray(Yearnum + 18) As String

            geoModelCurveValuesFromTypeArray(0) = ElementIDString
            geoModelCurveValuesFromTypeArray(1) = vbTab
            geoModelCurveValuesFromTypeArray(2) = FamilyString
            geoModelCurveValuesFromTypeArray(3) = vbTab
            geoModelCurveValuesFromTypeArray(4) = TypeString
            geoModelCurveValuesFromTypeArray(5) = vbTab

            geoModelCurveValuesFromTypeArray(6) = ellipse1Type
            geoModelCurveValuesFromTypeArray(7) = vbTab
            geoModelCurveValuesFromTypeArray(8) = ellipse1X1
            geoModelCurveValuesFromTypeArray(9) = vbTab
            geoModelCurveValuesFromTypeArray(10) = ellipse1Y1
            geoModelCurveValuesFromTypeArray(11) = vbTab
            geoModelCurveValuesFromTypeArray(12) = ellipse1Z1
            geoModelCurveValuesFromTypeArray(13) = vbTab
            geoModelCurveValuesFromTypeArray(14) = ellipse1X2
            geoModelCurveValuesFromTypeArray(15) = vbTab
            geoModelCurveValuesFromTypeArray(16) = ellipse1Y2
            geoModelCurveValuesFromTypeArray(17) = vbTab
            geoModelCurveValuesFromTypeArray(18) = ellipse1Z2
            geoModelCurveValuesFromTypeArray(19) = vbTab
            geoModelCurveValuesFromTypeArray(20) = ellipse1Xc
            geoModelCurveValuesFromTypeArray(21) = vbTab
            geoModelCurveValuesFromTypeArray(22) = ellipse1Yc
            geoModelCurveValuesFromTypeArray(23) = vbTab
            geoModelCurveValuesFromTypeArray(24) = ellipse1Zc
            geoModelCurveValuesFromTypeArray(25) = vbTab

            ' There is no single radius for an ellipse, so this slot stays empty.
            geoModelCurveValuesFromTypeArray(26) = ellipse1Radius
            geoModelCurveValuesFromTypeArray(27) = vbTab
            geoModelCurveValuesFromTypeArray(28) = ellipse1Length
            geoModelCurveValuesFromTypeArray(29) = vbTab
            geoModelCurveValuesFromTypeArray(30) = ellipse1RadiusX
            geoModelCurveValuesFromTypeArray(31) = vbTab
            geoModelCurveValuesFromTypeArray(32) = ellipse1RadiusY

            EllipseString = String.Concat(geoModelCurveValuesFromTypeArray)
            Return EllipseString
        ElseIf TypeOf geoCurve Is NurbSpline Then
            ' Spline rows carry only the two endpoints. The centre, radius, length and axis-radius
            ' columns remain empty, and the label says so.
            Dim geoNurbSpline As NurbSpline = TryCast(geoCurve, NurbSpline)

            Dim NurbSplineString As String = ""

            Dim NurbSpline1Type As String = ""
            Dim NurbSpline1X1 As String = ""
            Dim NurbSpline1Y1 As String = ""
            Dim NurbSpline1Z1 As String = ""
            Dim NurbSpline1X2 As String = ""
            Dim NurbSpline1Y2 As String = ""
            Dim NurbSpline1Z2 As String = ""
            Dim NurbSpline1Xc As String = ""
            Dim NurbSpline1Yc As String = ""
            Dim NurbSpline1Zc As String = ""

            Dim NurbSpline1Radius As String = ""
            Dim NurbSpline1Length As String = ""
            Dim NurbSpline1RadiusX As String = ""
            Dim NurbSpline1RadiusY As String = ""

            NurbSpline1Type = "NURB SPLINE (endpoints)"
            Try
                ' A closed spline can return the same point for both ends, in which case the start
                ' and end triples hold identical values.
                NurbSpline1X1 = ConvertFeetToProjectUnits(geoCurve.GetEndPoint(0).X)
                NurbSpline1Y1 = ConvertFeetToProjectUnits(geoCurve.GetEndPoint(0).Y)
                NurbSpline1Z1 = ConvertFeetToProjectUnits(geoCurve.GetEndPoint(0).Z)
            Catch ex As Exception
                'not required input so moving to next data
            End Try
            Try
                NurbSpline1X2 = ConvertFeetToProjectUnits(geoCurve.GetEndPoint(1).X)
                NurbSpline1Y2 = ConvertFeetToProjectUnits(geoCurve.GetEndPoint(1).Y)
                NurbSpline1Z2 = ConvertFeetToProjectUnits(geoCurve.GetEndPoint(1).Z)
            Catch ex As Exception
                'not required input so moving to next data
            End Try
            'do not get non-defined data

            Dim geoModelCurveValuesFromTypeArray(Yearnum + 18) As String


            geoModelCurveValuesFromTypeArray(0) = ElementIDString
            geoModelCurveValuesFromTypeArray(1) = vbTab
            geoModelCurveValuesFromTypeArray(2) = FamilyString
            geoModelCurveValuesFromTypeArray(3) = vbTab
            geoModelCurveValuesFromTypeArray(4) = TypeString
            geoModelCurveValuesFromTypeArray(5) = vbTab

            geoModelCurveValuesFromTypeArray(6) = NurbSpline1Type
            geoModelCurveValuesFromTypeArray(7) = vbTab
            geoModelCurveValuesFromTypeArray(8) = NurbSpline1X1
            geoModelCurveValuesFromTypeArray(9) = vbTab
            geoModelCurveValuesFromTypeArray(10) = NurbSpline1Y1
            geoModelCurveValuesFromTypeArray(11) = vbTab
            geoModelCurveValuesFromTypeArray(12) = NurbSpline1Z1
            geoModelCurveValuesFromTypeArray(13) = vbTab
            geoModelCurveValuesFromTypeArray(14) = NurbSpline1X2
            geoModelCurveValuesFromTypeArray(15) = vbTab
            geoModelCurveValuesFromTypeArray(16) = NurbSpline1Y2
            geoModelCurveValuesFromTypeArray(17) = vbTab
            geoModelCurveValuesFromTypeArray(18) = NurbSpline1Z2
            geoModelCurveValuesFromTypeArray(19) = vbTab
            geoModelCurveValuesFromTypeArray(20) = NurbSpline1Xc
            geoModelCurveValuesFromTypeArray(21) = vbTab
            geoModelCurveValuesFromTypeArray(22) = NurbSpline1Yc
            geoModelCurveValuesFromTypeArray(23) = vbTab
            geoModelCurveValuesFromTypeArray(24) = NurbSpline1Zc
            geoModelCurveValuesFromTypeArray(25) = vbTab

            geoModelCurveValuesFromTypeArray(26) = NurbSpline1Radius
            geoModelCurveValuesFromTypeArray(27) = vbTab
            geoModelCurveValuesFromTypeArray(28) = NurbSpline1Length
            geoModelCurveValuesFromTypeArray(29) = vbTab
            geoModelCurveValuesFromTypeArray(30) = NurbSpline1RadiusX
            geoModelCurveValuesFromTypeArray(31) = vbTab
            geoModelCurveValuesFromTypeArray(32) = NurbSpline1RadiusY

            ' The column positions match the other branches, so spline rows line up under the same
            ' headers.
            NurbSplineString = String.Concat(geoModelCurveValuesFromTypeArray)
            Return NurbSplineString

        ElseIf TypeOf geoCurve Is HermiteSpline Then
            ' Hermite splines are handled exactly like NURBS splines: endpoints only, with their
            ' own label.
            Dim geoHermiteSpline As HermiteSpline = TryCast(geoCurve, HermiteSpline)

            Dim HermiteSplineString As String = ""
            Dim HermiteSpline1Type As String = ""
            Dim HermiteSpline1X1 As String = ""
            Dim HermiteSpline1Y1 As String = ""
            Dim HermiteSpline1Z1 As String = ""
            Dim HermiteSpline1X2 As String = ""
            Dim HermiteSpline1Y2 As String = ""
            Dim HermiteSpline1Z2 As String = ""
            Dim HermiteSpline1Xc As String = ""
            Dim HermiteSpline1Yc As String = ""
            Dim HermiteSpline1Zc As String = ""

            Dim HermiteSpline1Radius As String = ""
            Dim HermiteSpline1Length As String = ""
            Dim HermiteSpline1RadiusX As String = ""
            Dim HermiteSpline1RadiusY As String = ""

            HermiteSpline1Type = "HERMITE SPLINE (endpoints)"
            Try
                ' The conversion uses the MyDoc field, so spline coordinates share the display
                ' unit of every other row.
                HermiteSpline1X1 = ConvertFeetToProjectUnits(geoCurve.GetEndPoint(0).X)
                HermiteSpline1Y1 = ConvertFeetToProjectUnits(geoCurve.GetEndPoint(0).Y)
                HermiteSpline1Z1 = ConvertFeetToProjectUnits(geoCurve.GetEndPoint(0).Z)
            Catch ex As Exception
                'not required input so moving to next data
            End Try
            Try
                HermiteSpline1X2 = ConvertFeetToProjectUnits(geoCurve.GetEndPoint(1).X)
                HermiteSpline1Y2 = ConvertFeetToProjectUnits(geoCurve.GetEndPoint(1).Y)
                HermiteSpline1Z2 = ConvertFeetToProjectUnits(geoCurve.GetEndPoint(1).Z)
            Catch ex As Exception
                'not required input so moving to next data
            End Try
            'do not get non-defined data

            Dim geoModelCurveValuesFromTypeArray(Yearnum + 18) As String


            geoModelCurveValuesFromTypeArray(0) = ElementIDString
            geoModelCurveValuesFromTypeArray(1) = vbTab
            geoModelCurveValuesFromTypeArray(2) = FamilyString
            geoModelCurveValuesFromTypeArray(3) = vbTab
            geoModelCurveValuesFromTypeArray(4) = TypeString
            geoModelCurveValuesFromTypeArray(5) = vbTab

            geoModelCurveValuesFromTypeArray(6) = HermiteSpline1Type
            geoModelCurveValuesFromTypeArray(7) = vbTab
            geoModelCurveValuesFromTypeArray(8) = HermiteSpline1X1
            geoModelCurveValuesFromTypeArray(9) = vbTab
            geoModelCurveValuesFromTypeArray(10) = HermiteSpline1Y1
            geoModelCurveValuesFromTypeArray(11) = vbTab
            geoModelCurveValuesFromTypeArray(12) = HermiteSpline1Z1
            geoModelCurveValuesFromTypeArray(13) = vbTab
            geoModelCurveValuesFromTypeArray(14) = HermiteSpline1X2
            geoModelCurveValuesFromTypeArray(15) = vbTab
            geoModelCurveValuesFromTypeArray(16) = HermiteSpline1Y2
            geoModelCurveValuesFromTypeArray(17) = vbTab
            geoModelCurveValuesFromTypeArray(18) = HermiteSpline1Z2
            geoModelCurveValuesFromTypeArray(19) = vbTab
            geoModelCurveValuesFromTypeArray(20) = HermiteSpline1Xc
            geoModelCurveValuesFromTypeArray(21) = vbTab
            geoModelCurveValuesFromTypeArray(22) = HermiteSpline1Yc
            geoModelCurveValuesFromTypeArray(23) = vbTab
            geoModelCurveValuesFromTypeArray(24) = HermiteSpline1Zc
            geoModelCurveValuesFromTypeArray(25) = vbTab

            geoModelCurveValuesFromTypeArray(26) = HermiteSpline1Radius
            geoModelCurveValuesFromTypeArray(27) = vbTab
            geoModelCurveValuesFromTypeArray(28) = HermiteSpline1Length
            geoModelCurveValuesFromTypeArray(29) = vbTab
            geoModelCurveValuesFromTypeArray(30) = HermiteSpline1RadiusX
            geoModelCurveValuesFromTypeArray(31) = vbTab
            geoModelCurveValuesFromTypeArray(32) = HermiteSpline1RadiusY

            HermiteSplineString = String.Concat(geoModelCurveValuesFromTypeArray)
            ' Each branch returns its row directly, so the final Return below is reached only for
            ' unhandled curve types.
            Return HermiteSplineString
        Else
            'other geometry
        End If

        ' Any other curve type gives an empty string, and the caller adds it to the list as a row
        ' with no fields.
        Return ""
    End Function
#End Region

#End Region '''''''''''''''''End TOOLS SUBROUTINES'''''''''''''''''''''''

End Class
