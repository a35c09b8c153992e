Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection
Imports System.Text.RegularExpressions
Imports System.IO

Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form


#Region "Replace Parameter Validation"

    ''' <summary>
    ''' Writes one requested value into one element and returns a message describing what could not
    ''' be changed, or an empty string. The parameter name picks the path: recognized names such as
    ''' type, end point, location, pinning, visual style and rotation go to dedicated branches that
    ''' call Revit API members directly. Any other name is matched against the element's type
    ''' parameters, its instance parameters, or both, and is written according to the parameter's
    ''' storage type. Elements checked out by another user are refused before anything runs. All
    ''' changes assume the caller's transaction is open, and the function reads and writes the form
    ''' fields TypeName, FamilyName and CheckString, the find/replace controls and the shared sheet
    ''' list.
    ''' </summary>
    Function WriteElementParameters(ByVal currentElement As Element, _
                                    ByVal TypeInstanceOrBoth As String, _
                                    ByVal ExactNameMatch As Boolean, _
                                    ByVal ParamNameToSet As String, _
                                    ByVal ParamValueToSet As String, _
                                    ByVal MyTransaction As Transaction, _
                                    ByVal MyDoc As Document) As String

        'First check to see if element is workshared and owned

        Dim outputString As String = ""

        ' Ownership is only checked in workshared models; in a non-workshared document every
        ' element is treated as editable here. An element checked out by someone else is rejected
        ' at once with a message naming its current owner, so none of its parameters are touched.
        ' Elements owned by the current user, or by nobody, fall through to the normal paths.
        If MyDoc.IsWorkshared = True Then
            Dim checkOutStatus As CheckoutStatus = WorksharingUtils.GetCheckoutStatus(MyDoc, currentElement.Id)
            If checkOutStatus = CheckoutStatus.OwnedByOtherUser Then
                Dim tooltipInfo As WorksharingTooltipInfo = WorksharingUtils.GetWorksharingTooltipInfo(MyDoc, currentElement.Id)
                Return "Element " & currentElement.Id.ToString & " is owned by another user and cannot be updated. Current owner is " & tooltipInfo.Owner
            End If
        End If

        ' Localized display labels of built-in parameters, fetched through LabelUtils so that a
        ' name typed in the user's interface language selects the same branch as its English
        ' spelling. paramVGLabel1 is used much later for the sheet number rule; the other four are
        ' compared against ParamNameToSet in the branch tests that follow.
        Dim paramVGLabel1, paramVGLabel3, paramVGLabel4, paramVGLabel5, paramVGLabel2 As String

        ' Each label is read on every call, so the branch tests always follow the interface
        ' language of the running session rather than a fixed English list.
        paramVGLabel4 = Autodesk.Revit.DB.LabelUtils.GetLabelFor(CType(-1001336, BuiltInParameter))
        paramVGLabel3 = Autodesk.Revit.DB.LabelUtils.GetLabelFor(BuiltInParameter.ELEM_TYPE_PARAM)
        paramVGLabel5 = Autodesk.Revit.DB.LabelUtils.GetLabelFor(BuiltInParameter.ELEM_FAMILY_AND_TYPE_PARAM)
        paramVGLabel2 = Autodesk.Revit.DB.LabelUtils.GetLabelFor(BuiltInParameter.ELEM_CATEGORY_PARAM)
        paramVGLabel1 = Autodesk.Revit.DB.LabelUtils.GetLabelFor(CType(-1006601, BuiltInParameter))

        'need a couple of extra parameter translations for a few parameters that don't appear in the parameter list properly!

        If ParamNameToSet.ToLower = "element.type" Or ParamNameToSet.ToLower = "type" Or ParamNameToSet.ToLower = paramVGLabel3.ToLower Then
            'Type Name valid
            TypeName = GetTypeStringFromElement(currentElement, MyDoc)

            ' If the element already has a type with exactly this name, return with an empty
            ' message and change nothing, which also keeps the renaming fallbacks below from
            ' running. The comparison is case-sensitive, so 'Type A' and 'type a' count as
            ' different names.
            If TypeName = ParamValueToSet Then
                Return ""
            End If

            'new functionality for change type added for Walls, Floors, ViewPorts
            Dim typeList As ICollection(Of ElementId) = currentElement.GetValidTypes
            ' GetValidTypes, read just above, supplies the candidate types. The family string then
            ' picks the switch strategy: walls and floors are switched through their typed
            ' properties, everything else goes through ChangeTypeId.
            FamilyName = GetFamilyStringFromElement(currentElement, MyDoc)

            ' Every failure inside this Try is swallowed by the Catch below, so a type change the
            ' API rejects produces no message, and this branch still returns an empty string.
            Try

                ' The family string 'wall' is compared ignoring case. The TryCast guards against
                ' an element that reports that family string without being a Wall; Exit Try then
                ' leaves it unchanged.
                If FamilyName.ToLower = "wall" Then
                    'For walls, it's needed to specifically redefine the wall type
                    Dim WallToChange As Wall = TryCast(currentElement, Wall)
                    If WallToChange Is Nothing Then
                        Exit Try
                    End If

                    Dim typeForWall As WallType = Nothing

                    ' Candidates are scanned in the order GetValidTypes returns them and only
                    ' WallType entries are considered; the first whose Name equals the value
                    ' exactly, with case, is taken and the loop stops.
                    For Each tempId As ElementId In typeList
                        Dim tempType As WallType = TryCast(MyDoc.GetElement(tempId), WallType)
                        If tempType Is Nothing Then
                            Continue For
                        End If
                        If tempType.Name = ParamValueToSet Then
                            typeForWall = tempType
                            Exit For
                        End If
                    Next

                    ' When a matching type exists, the wall is switched to it. When none does, the
                    ' wall's current type is renamed to the value instead, and since a type is
                    ' shared, every wall of that type shows the new name, not just this one.
                    If typeForWall IsNot Nothing Then
                        WallToChange.WallType = typeForWall
                    Else
                        WallToChange.WallType.Name = ParamValueToSet
                    End If
                ElseIf FamilyName.ToLower = "floor" Then
                    'For floors, it's needed to specifically redefine the floor type
                    Dim FloorToChange As Floor = TryCast(currentElement, Floor)
                    If FloorToChange Is Nothing Then
                        Exit Try
                    End If

                    Dim typeForFloor As FloorType = Nothing

                    ' Same search as for walls, limited to FloorType candidates; the first exact,
                    ' case-sensitive name match wins.
                    For Each tempId As ElementId In typeList
                        Dim tempType As FloorType = TryCast(MyDoc.GetElement(tempId), FloorType)
                        If tempType Is Nothing Then
                            Continue For
                        End If

                        If tempType.Name = ParamValueToSet Then
                            typeForFloor = tempType
                            Exit For
                        End If
                    Next

                    ' As with walls: switch to the found floor type if there is one, otherwise
                    ' rename the floor's current type, which changes the name seen by every floor
                    ' using it.
                    If typeForFloor IsNot Nothing Then
                        FloorToChange.FloorType = typeForFloor
                    Else
                        FloorToChange.FloorType.Name = ParamValueToSet
                    End If

                Else
                    Dim famSymbolToChangeTo As FamilySymbol = Nothing
                    Dim elemTypeToChangeTo As ElementType = Nothing
                    ' Generic path for all other elements. A candidate is accepted when its family
                    ' string equals the element's own family string or is 'annotationsymboltype'
                    ' in any case; among those, the first with an exact name match is taken and
                    ' the loop ends.
                    For Each tempId As ElementId In typeList
                        Dim tempFamType As String = GetFamilyStringFromElement(MyDoc.GetElement(tempId), MyDoc)
                        If (FamilyName = tempFamType Or tempFamType.ToLower = "annotationsymboltype") Then
                            If MyDoc.GetElement(tempId).Name = ParamValueToSet Then
                                Dim typeElem As Element = MyDoc.GetElement(tempId)
                                ' A FamilySymbol cast is tried first and a plain ElementType cast
                                ' second; both end up passed to ChangeTypeId, so the distinction
                                ' only decides which variable records the target.
                                Dim tempCastFamType As FamilySymbol = TryCast(typeElem, FamilySymbol)
                                If tempCastFamType IsNot Nothing Then
                                    famSymbolToChangeTo = tempCastFamType
                                Else
                                    Dim tempCastElemType As ElementType = TryCast(typeElem, ElementType)
                                    If tempCastElemType IsNot Nothing Then
                                        elemTypeToChangeTo = tempCastElemType
                                    End If
                                End If
                                Exit For
                            End If
                        End If
                    Next
                    ' If no candidate matched by name, the element's current type, found through
                    ' GetTypeId, is renamed to the value, which affects every element of that
                    ' type.
                    If famSymbolToChangeTo IsNot Nothing Then
                        currentElement.ChangeTypeId(famSymbolToChangeTo.Id)
                    ElseIf elemTypeToChangeTo IsNot Nothing Then
                        currentElement.ChangeTypeId(elemTypeToChangeTo.Id)
                    Else
                        MyDoc.GetElement(currentElement.GetTypeId()).Name = ParamValueToSet
                    End If
                End If
            Catch ex As Exception
                Dim dummyStringException As String = ""
                'skip errors - this just means that a type is not OK because it is an in-place instance
            End Try

            ' CheckString, a form-level field, is cleared after a type change attempt whether the
            ' change succeeded, was skipped or failed.
            CheckString = ""


        ElseIf ParamNameToSet.ToLower = "family" Or ParamNameToSet.ToLower = paramVGLabel4.ToLower Then
            'Family Name valid

            TypeName = ""
            ' Family, 'family and type' and category names are recognized but nothing is written
            ' to the element: these branches only clear the shared fields and the function returns
            ' an empty message.
            FamilyName = ""
            CheckString = ""

        ElseIf ParamNameToSet.ToLower = "family and type" Or ParamNameToSet.ToLower = paramVGLabel5.ToLower Then

            TypeName = ""
            FamilyName = ""
            CheckString = ""

        ElseIf ParamNameToSet.ToLower = "category" Or ParamNameToSet.ToLower = paramVGLabel2.ToLower Then
            'Category Name valid

            CheckString = ""

        ElseIf ParamNameToSet.ToLower = "space.boundary" Then

        ElseIf ParamNameToSet.ToLower = "worksharing.createdby" Then

        ElseIf ParamNameToSet.ToLower = "worksharing.currentowner" Then

        ElseIf ParamNameToSet.ToLower = "worksharing.lastupdateincentralby" Then

        ElseIf ParamNameToSet.ToLower = "guid" Then

        ElseIf ParamNameToSet.ToLower.StartsWith("space: ") Then

        ElseIf ParamNameToSet.ToLower.StartsWith("room: ") Then

        ElseIf ParamNameToSet.ToLower = "property.host" Then

        ElseIf ParamNameToSet.ToLower = "location.endpointx" Then
            ' The names tested just above (space boundary, worksharing fields, guid, space and
            ' room prefixes, host) have empty branches; recognizing them keeps the generic
            ' parameter search at the bottom from trying to write them, and they return an empty
            ' message. The end point branches that start here move the second end of a location
            ' curve.
            Dim originLC As XYZ

            ' Only elements whose Location is a LocationCurve have end points. End point 1 is the
            ' curve's second end; the start, end point 0, is kept exactly where it is.
            Dim lc1 As LocationCurve = TryCast(currentElement.Location, LocationCurve)

            If lc1 Is Nothing Then
                originLC = New XYZ(0.0, 0.0, 0.0)
            Else
                originLC = New XYZ(lc1.Curve.GetEndPoint(1).X, lc1.Curve.GetEndPoint(1).Y, lc1.Curve.GetEndPoint(1).Z)
            End If
            'set parameter setting to decimal feet
            ParamValueToSet = ConvertProjectUnitsToFeet(CType(ParamValueToSet, Double))

            ' The value is converted from project units to feet by ConvertProjectUnitsToFeet and
            ' stored back into ParamValueToSet as text, then converted to Double again here. Both
            ' sides are rounded to 9 decimals so a value equal to the current coordinate leaves
            ' the curve untouched. Example: end point (10, 5, 0) and a value converting to 12 feet
            ' gives a new end at (12, 5, 0).
            If lc1 IsNot Nothing AndAlso Not Math.Round(originLC.X, 9) = Math.Round(CType(ParamValueToSet, Double), 9) Then
                'need set end point x

                Dim NewEndPoint As New XYZ(CType(ParamValueToSet, Double), originLC.Y, originLC.Z)

                ' Line.CreateBound always builds a straight segment from the unchanged start to
                ' the new end, so a curved location becomes a straight line once its end point is
                ' edited. CreateBound also throws when the two points coincide within Revit's
                ' tolerance, and this branch has no Try around it.
                Dim newLine As Line = Line.CreateBound(lc1.Curve.GetEndPoint(0), NewEndPoint)
                lc1.Curve = newLine
            End If

        ElseIf ParamNameToSet.ToLower = "location.endpointy" Then
            Dim originLC As XYZ

            Dim lc1 As LocationCurve = TryCast(currentElement.Location, LocationCurve)

            If lc1 Is Nothing Then
                originLC = New XYZ(0.0, 0.0, 0.0)
            Else
                originLC = New XYZ(lc1.Curve.GetEndPoint(1).X, lc1.Curve.GetEndPoint(1).Y, lc1.Curve.GetEndPoint(1).Z)
            End If
            'set parameter setting to decimal feet
            ParamValueToSet = ConvertProjectUnitsToFeet(CType(ParamValueToSet, Double))

            ' Same rules as the X case, applied to the Y coordinate; X and Z of end point 1 keep
            ' their current values.
            If lc1 IsNot Nothing AndAlso Not Math.Round(originLC.Y, 9) = Math.Round(CType(ParamValueToSet, Double), 9) Then
                'need set end point y

                Dim NewEndPoint As New XYZ(originLC.X, CType(ParamValueToSet, Double), originLC.Z)

                ' The new curve again runs from the untouched start point to the edited end,
                ' replacing whatever curve shape the element had.
                Dim newLine As Line = Line.CreateBound(lc1.Curve.GetEndPoint(0), NewEndPoint)
                lc1.Curve = newLine
            End If

        ElseIf ParamNameToSet.ToLower = "location.endpointz" Then

            Dim originLC As XYZ

            Dim lc1 As LocationCurve = TryCast(currentElement.Location, LocationCurve)

            If lc1 Is Nothing Then
                originLC = New XYZ(0.0, 0.0, 0.0)
            Else
                originLC = New XYZ(lc1.Curve.GetEndPoint(1).X, lc1.Curve.GetEndPoint(1).Y, lc1.Curve.GetEndPoint(1).Z)
            End If
            'set parameter setting to decimal feet
            ParamValueToSet = ConvertProjectUnitsToFeet(CType(ParamValueToSet, Double))

            ' Same rules as the X case, applied to the Z coordinate; X and Y of end point 1 keep
            ' their current values.
            If lc1 IsNot Nothing AndAlso Not Math.Round(originLC.Z, 9) = Math.Round(CType(ParamValueToSet, Double), 9) Then
                'need set end point z

                Dim NewEndPoint As New XYZ(originLC.X, originLC.Y, CType(ParamValueToSet, Double))

                Dim newLine As Line = Line.CreateBound(lc1.Curve.GetEndPoint(0), NewEndPoint)
                lc1.Curve = newLine
            End If

        ElseIf ParamNameToSet.ToLower = "wall.width" Then

        ElseIf ParamNameToSet.ToLower = "element.pinned" Then

            Try
                ' CType accepts 'True' or 'False' in any case; text that cannot be turned into a
                ' Boolean, or an element that refuses pinning, is ignored silently and no message
                ' is returned.
                currentElement.Pinned = CType(ParamValueToSet, Boolean)
            Catch ex As Exception

            End Try

        ElseIf ParamNameToSet.ToLower = "location.x" Then

            Dim originLC As XYZ

            ' Reference point for the move: the LocationPoint for point-based elements, otherwise
            ' the start of the LocationCurve, otherwise the origin. originLC is passed to MoveAtoB
            ' as the starting point of the move, with only the X coordinate replaced in the
            ' destination.
            Dim lc As LocationPoint = TryCast(currentElement.Location, LocationPoint)
            If lc Is Nothing Then
                Dim lc1 As LocationCurve = TryCast(currentElement.Location, LocationCurve)
                'For Creating groups only
                ' Unfortunately can't seem to change group's location or move it using a transform
                If lc1 Is Nothing Then
                    originLC = New XYZ(0.0, 0.0, 0.0)
                Else
                    originLC = New XYZ(lc1.Curve.GetEndPoint(0).X, lc1.Curve.GetEndPoint(0).Y, lc1.Curve.GetEndPoint(0).Z)
                End If
            Else
                originLC = New XYZ(lc.Point.X, lc.Point.Y, lc.Point.Z)
            End If

            'new stuff for moving viewports on a sheet
            Dim myViewport As Viewport = TryCast(currentElement, Viewport)

            ' For a viewport, the sheet-space position returned by GetViewPositionOnSheet replaces
            ' the point found above; if the viewport's sheet cannot be found, the earlier point is
            ' kept.
            If myViewport Is Nothing Then
            Else
                Dim currentSheet As ViewSheet = GetViewSheetFromViewport(myViewport)
                If currentSheet Is Nothing Then
                Else
                    originLC = GetViewPositionOnSheet(currentElement, currentSheet, True)
                End If
            End If

            'new functionality for Independent Tags

            Dim thisTag As IndependentTag = TryCast(currentElement, IndependentTag)

            ' For an IndependentTag the tag head position is both the reference and the value
            ' written, and it overrides the viewport and location points above.
            If Not thisTag Is Nothing Then
                originLC = thisTag.TagHeadPosition
            End If


            'set parameter setting to decimal feet
            ParamValueToSet = ConvertProjectUnitsToFeet(CType(ParamValueToSet, Double))

            'need set location.x
            Dim NewLocPoint As New XYZ(CType(ParamValueToSet, Double), originLC.Y, originLC.Z)

            ' Only X is replaced; Y and Z keep their current values. Example: a tag head at (3, 4,
            ' 0) with a value converting to 7 feet ends at (7, 4, 0). Tags are written directly
            ' instead of going through MoveAtoB.
            If Not thisTag Is Nothing Then
                thisTag.TagHeadPosition = NewLocPoint
            Else
                ' Every other element, viewports included, is moved from originLC to the new point
                ' by MoveAtoB.
                MoveAtoB(MyDoc, currentElement, originLC, NewLocPoint)
            End If

            ' CheckString is cleared after the move, as in the other location branches.
            CheckString = ""

        ElseIf ParamNameToSet.ToLower = "location.y" Then

            Dim originLC As XYZ

            ' Same reference-point rules as location.x: point location, curve start, or origin,
            ' followed by the viewport and tag overrides.
            Dim lc As LocationPoint = TryCast(currentElement.Location, LocationPoint)
            If lc Is Nothing Then
                Dim lc1 As LocationCurve = TryCast(currentElement.Location, LocationCurve)
                'For Creating groups only
                ' Unfortunately can't seem to change group's location or move it using a transform
                If lc1 Is Nothing Then
                    originLC = New XYZ(0.0, 0.0, 0.0)
                Else
                    originLC = New XYZ(lc1.Curve.GetEndPoint(0).X, lc1.Curve.GetEndPoint(0).Y, lc1.Curve.GetEndPoint(0).Z)
                End If
            Else
                originLC = New XYZ(lc.Point.X, lc.Point.Y, lc.Point.Z)
            End If

            'new stuff for moving viewports on a sheet
            Dim myViewport As Viewport = TryCast(currentElement, Viewport)

            If myViewport Is Nothing Then
            Else
                Dim currentSheet As ViewSheet = GetViewSheetFromViewport(myViewport)
                If currentSheet Is Nothing Then
                Else
                    originLC = GetViewPositionOnSheet(currentElement, currentSheet, True)
                End If
            End If

            'new functionality for Independent Tags

            Dim thisTag As IndependentTag = TryCast(currentElement, IndependentTag)

            If Not thisTag Is Nothing Then
                originLC = thisTag.TagHeadPosition
            End If

            'set parameter setting to decimal feet
            ParamValueToSet = ConvertProjectUnitsToFeet(CType(ParamValueToSet, Double))

            'need set location.y
            Dim NewLocPoint As New XYZ(originLC.X, CType(ParamValueToSet, Double), originLC.Z)

            ' Only Y is replaced. Tags get their head position set directly; everything else goes
            ' through MoveAtoB from originLC.
            If Not thisTag Is Nothing Then
                thisTag.TagHeadPosition = NewLocPoint
            Else
                MoveAtoB(MyDoc, currentElement, originLC, NewLocPoint)
            End If

            CheckString = ""

        ElseIf ParamNameToSet.ToLower = "location.z" Then

            Dim originLC As XYZ

            ' location.z uses the same reference point and viewport override but has no tag
            ' handling, so tags are moved through MoveAtoB like any other element.
            Dim lc As LocationPoint = TryCast(currentElement.Location, LocationPoint)
            If lc Is Nothing Then
                Dim lc1 As LocationCurve = TryCast(currentElement.Location, LocationCurve)
                'For Creating groups only
                ' Unfortunately can't seem to change group's location or move it using a transform
                If lc1 Is Nothing Then
                    originLC = New XYZ(0.0, 0.0, 0.0)
                Else
                    originLC = New XYZ(lc1.Curve.GetEndPoint(0).X, lc1.Curve.GetEndPoint(0).Y, lc1.Curve.GetEndPoint(0).Z)
                End If
            Else
                originLC = New XYZ(lc.Point.X, lc.Point.Y, lc.Point.Z)
            End If

            'new stuff for moving viewports on a sheet
            Dim myViewport As Viewport = TryCast(currentElement, Viewport)

            If myViewport Is Nothing Then
            Else
                Dim currentSheet As ViewSheet = GetViewSheetFromViewport(myViewport)
                If currentSheet Is Nothing Then
                Else
                    originLC = GetViewPositionOnSheet(currentElement, currentSheet, True)
                End If
            End If

            'set parameter setting to decimal feet
            ParamValueToSet = ConvertProjectUnitsToFeet(CType(ParamValueToSet, Double))

            'need set location.z
            Dim NewLocPoint As New XYZ(originLC.X, originLC.Y, CType(ParamValueToSet, Double))

            ' Only Z is replaced; X and Y of the reference point carry over into the destination.
            MoveAtoB(MyDoc, currentElement, originLC, NewLocPoint)
            CheckString = ""

        ElseIf ParamNameToSet.ToLower = "geometry.edges" Then

        ElseIf ParamNameToSet.ToLower = "geometry.center.x" Then

        ElseIf ParamNameToSet.ToLower = "geometry.center.y" Then

        ElseIf ParamNameToSet.ToLower = "geometry.center.z" Then

        ElseIf ParamNameToSet.ToLower = "project.filepath" Then

        ElseIf ParamNameToSet.ToLower = "property.isworkplaneflipped" Then

            'check type of element
            Dim famInstElement As FamilyInstance = TryCast(currentElement, FamilyInstance)
            ' Only FamilyInstance elements are affected; any other element is left as it is with
            ' no message, and conversion or API errors inside the Try are swallowed.
            Try
                If famInstElement IsNot Nothing Then
                    famInstElement.IsWorkPlaneFlipped = CType(ParamValueToSet, Boolean)
                End If
            Catch ex As Exception
                'currently only two instances cause program to crash
                '1.instances where Ceilings are state as Face based even though they aren't
                '2.instances which have the Shared attribute set to True i.e the family is used in one or more other families

            End Try
        ElseIf ParamNameToSet.ToLower = "view.visualstyle" Then
            Try
                ' Hidden line (HLR) is the fallback: any text not in the list below, including an
                ' empty value, sets hidden line. The comparisons ignore case.
                Dim displayStyle As DisplayStyle = DisplayStyle.HLR

                If ParamValueToSet.ToLower = "hidden line" Then
                    displayStyle = DisplayStyle.HLR
                ElseIf ParamValueToSet.ToLower = "wireframe" Then
                    displayStyle = DisplayStyle.Wireframe
                ElseIf ParamValueToSet.ToLower = "shaded" Then
                    displayStyle = DisplayStyle.ShadingWithEdges
                ElseIf ParamValueToSet.ToLower = "consistent colors" Then
                    displayStyle = DisplayStyle.FlatColors
                ElseIf ParamValueToSet.ToLower = "realistic" Then
                    displayStyle = DisplayStyle.Realistic
                End If
                ' The casts run from the most specific view classes down to View; every branch
                ' sets the same property, and Exit Try stops after the first cast that succeeds.
                ' Non-view elements reach the end without change, and any error is ignored.
                Dim myCurrView As ViewPlan = TryCast(currentElement, ViewPlan)
                If Not myCurrView Is Nothing Then
                    myCurrView.DisplayStyle = displayStyle
                    Exit Try
                End If

                Dim myCurrView3D As View3D = TryCast(currentElement, View3D)
                If Not myCurrView3D Is Nothing Then
                    myCurrView3D.DisplayStyle = displayStyle
                    Exit Try
                End If

                Dim myCurrView4 As ViewSection = TryCast(currentElement, ViewSection)
                If Not myCurrView4 Is Nothing Then
                    myCurrView4.DisplayStyle = displayStyle
                    Exit Try
                End If

                Dim myCurrView5 As View = TryCast(currentElement, View)
                If Not myCurrView5 Is Nothing Then
                    myCurrView5.DisplayStyle = displayStyle
                    Exit Try
                End If

            Catch ex As Exception

            End Try

        ElseIf ParamNameToSet.ToLower = "elementid" Then
            'not a valid parameter to try to set.  

        ElseIf ParamNameToSet.ToLower = "rotation.degrees" Then

            ' An empty value means no rotation request; returning here keeps the empty text from
            ' being multiplied as a number below.
            If ParamValueToSet = "" Then
                Return ""
            End If

            'check type of element
            Dim famInstElement As FamilyInstance = TryCast(currentElement, FamilyInstance)

            If Not famInstElement Is Nothing Then
                'the code driving this property should be very similar to the code that drives the component rotation tool.  
                'The main difference is that all operations in the component rotation tool work from the current angle setting, 
                'while in the param xfrmr the user specifies an angle.  So all component rotations will be taken from a 0 degree angle.

                'First need to calculate current Rotation angle of element

                Dim facingOrientationR As New XYZ
                ' The current angle is measured from the hand orientation, so the requested value
                ' is an absolute angle: the target in radians minus the current angle gives the
                ' amount to turn.
                facingOrientationR = famInstElement.FacingOrientation
                Dim handOrientationR As New XYZ
                handOrientationR = famInstElement.HandOrientation

                ' When the facing vector has no horizontal component, the hand vector is remapped
                ' (x, y, z) to (y, -x, z), a quarter turn in plan, before its angle is read. Only
                ' handOrientationR feeds the angle calculation below.
                If Math.Abs(facingOrientationR.X) < 0.0001 And Math.Abs(facingOrientationR.Y) < 0.0001 Then 'this status is true when family orientation is along either the Y or the X axes
                    'rotate hand and face orientations by 90 degrees clockwise
                    handOrientationR = New XYZ(handOrientationR.Y, -handOrientationR.X, handOrientationR.Z)
                    facingOrientationR = New XYZ(handOrientationR.Y, -handOrientationR.X, handOrientationR.Z)
                End If

                ' Atan2 returns radians between -π and π. Example: hand orientation (0, 1, 0)
                ' gives π/2; a value of 180 degrees gives π, so fAngleDiff is π/2 and the instance
                ' turns a quarter turn counterclockwise seen from above.
                Dim fOrientationRAngle As Double = Math.Atan2(handOrientationR.Y, handOrientationR.X) 'returns rad
                ' ParamValueToSet is text; the multiplication relies on Visual Basic's implicit
                ' conversion to Double, and non-numeric text throws here, with no Try in this
                ' branch to catch it.
                Dim fAngleDiff As Double = ParamValueToSet * Math.PI / 180 - fOrientationRAngle

                ' A difference under 0.0001 radians skips the rotation, so applying the same angle
                ' again does not turn the element a second time.
                If fAngleDiff < 0.0001 And fAngleDiff > -0.0001 Then
                    GoTo SkipRotation
                End If

                Dim originLC As XYZ
                ' The rotation pivot is the element's location point; an element without a
                ' LocationPoint rotates about a vertical line through the project origin.
                Dim lc As LocationPoint = TryCast(currentElement.Location, LocationPoint)

                If lc Is Nothing Then
                    originLC = New XYZ(0.0, 0.0, 0.0)
                Else
                    originLC = New XYZ(lc.Point.X, lc.Point.Y, lc.Point.Z)
                End If

                ' The axis runs from z = 0 to z = 1 at the pivot's X and Y. Only its position in
                ' plan and its upward direction matter, and that direction makes positive angles
                ' turn counterclockwise seen from above.
                Dim rotAxis As Line = Line.CreateBound(New XYZ(originLC.X, originLC.Y, 0.0), New XYZ(originLC.X, originLC.Y, 1.0))

                ' RotateElement turns the element by the computed difference, not by the entered
                ' value, which is what makes the result land on the requested absolute angle.
                ElementTransformUtils.RotateElement(MyDoc, currentElement.Id, rotAxis, fAngleDiff)

            Else
                ' Walls use their Orientation vector for the current angle and the start of their
                ' location curve as the pivot. Elements that are neither family instances nor
                ' walls are not rotated at all.
                Dim CurrentWall As Wall = TryCast(currentElement, Wall)

                If Not CurrentWall Is Nothing Then


                    Dim orientationR As New XYZ
                    orientationR = CurrentWall.Orientation
                    Dim orientationRAngle As Double = Math.Atan2(orientationR.Y, orientationR.X) 'returns rad
                    ' Example: a wall whose Orientation is (1, 0, 0) has angle 0; a value of 90
                    ' gives angleDiff π/2, and a value of 0 gives 0, which the check below turns
                    ' into a skip.
                    Dim angleDiff As Double = ParamValueToSet * Math.PI / 180 - orientationRAngle

                    If angleDiff < 0.0001 And angleDiff > -0.0001 Then
                        GoTo SkipRotation
                    End If

                    Dim originLC As XYZ
                    Dim lc As LocationCurve = TryCast(currentElement.Location, LocationCurve)

                    If lc Is Nothing Then
                        originLC = New XYZ(0.0, 0.0, 0.0)
                    Else
                        ' The pivot is the wall's start point, end point 0, so the wall swings
                        ' about that end rather than about its middle.
                        originLC = New XYZ(lc.Curve.GetEndPoint(0).X, lc.Curve.GetEndPoint(0).Y, lc.Curve.GetEndPoint(0).Z)
                    End If

                    Dim rotAxis As Line = Line.CreateBound(New XYZ(originLC.X, originLC.Y, 0.0), New XYZ(originLC.X, originLC.Y, 1.0))

                    ElementTransformUtils.RotateElement(MyDoc, currentElement.Id, rotAxis, angleDiff)

                End If

            End If

' Target of both skip jumps; CheckString is cleared whether or not a rotation happened.
SkipRotation:
            CheckString = ""

        Else

            'This is the generic parameter setting code root

            Dim matchingParamFound As Boolean = False
            Dim enteredParamValue As String = ParamValueToSet

            'set type parameters first
            If TypeInstanceOrBoth = "Type" Or TypeInstanceOrBoth = "Both" Then
                ' Type parameters are written first when TypeInstanceOrBoth is 'Type' or 'Both';
                ' these strings are compared with case. GetTypeParameterSetIterator returning
                ' Nothing means there is no type to edit, and the type pass is skipped.
                Dim typeParamSetIter As ParameterSetIterator = GetTypeParameterSetIterator(currentElement, MyDoc)

                If Not typeParamSetIter Is Nothing Then

                    ' findText keeps the originally entered value because ParamValueToSet is
                    ' overwritten with the replaced text of each matching parameter inside the
                    ' loop.
                    Dim findText As String = ParamValueToSet

                    While typeParamSetIter.MoveNext

                        Dim CurrentParam As Parameter = CType(typeParamSetIter.Current, Parameter)

                        ' With ExactNameMatch the whole name must match ignoring case. Without it,
                        ' InStr's 1-based position counts as True when nonzero, so any parameter
                        ' whose name contains the search text matches: 'Width' would also hit
                        ' 'Rough Width', and each match is written in turn.
                        If ((ExactNameMatch = True And UCase(CurrentParam.Definition.Name) = UCase(ParamNameToSet)) Or _
                             (ExactNameMatch = False And InStr(UCase(CurrentParam.Definition.Name), UCase(ParamNameToSet)))) Then

                            ' matchingParamFound tells the end of the function whether to report
                            ' that no parameter matched. It is set before the find/replace filter,
                            ' so a matched name counts even when its value is then skipped.
                            matchingParamFound = True
                            Dim stringToFindValue As String = Nothing

                            'BEGINNING OF FIND AND REPLACE SECTION
                            'Handle case "Find and Replace Values" checkbox is checked for Revit Data entry.  
                            'This change supports "inline editing of data, where the goal is to change only the relevant section of the data
                            If CheckBox_FindReplace.Checked = True And RadioButton_value.Checked = True Then

                                ' With find/replace on, the entered value is the text to find. An
                                ' empty find text ends the whole type pass immediately, leaving
                                ' every remaining parameter unchanged.
                                If findText = "" Then
                                    Exit While  'Nothing to replace
                                Else
                                    ' The current value is read as display text by
                                    ' ReturnParameterValue and searched ignoring case with InStr,
                                    ' which returns 0 when the text is absent; such parameters are
                                    ' skipped with Continue While and keep their value.
                                    stringToFindValue = ReturnParameterValue(CurrentParam, MyDoc, False)

                                    Dim FindLocation As Integer = InStr(UCase(stringToFindValue), UCase(findText))
                                    'Need to go to the next parameter if no find/replace match found

                                    If FindLocation = 0 Then
                                        Continue While
                                    End If

                                    ' Example: current text 'Level 1 North', find 'North',
                                    ' replacement 'South' yields 'Level 1 South', which then flows
                                    ' into the storage-type write below as if it had been typed.
                                    ParamValueToSet = Microsoft.VisualBasic.Strings.Replace(stringToFindValue, findText, TextBox_replace.Text, 1, -1, CompareMethod.Text)

                                End If
                            End If

                            'Continuing on...
                            If CurrentParam.Definition.Name.ToLower = "workset" Then
                                'do nothing since a type cannot have a change in workset

                            Else

                                ' The write is chosen by how Revit stores the parameter, not by
                                ' its name. Each case catches its own failures and records a
                                ' message naming the parameter and the expected input type; in the
                                ' type pass a later failure replaces an earlier message rather
                                ' than adding to it.
                                Select Case CurrentParam.StorageType
                                    Case StorageType.Double
                                        Try
                                            ' An empty value on a parameter that has no value is
                                            ' left alone; an empty value on a parameter that does
                                            ' have one goes on to conversion and may fail there.
                                            If ParamValueToSet = "" And CurrentParam.HasValue = False Then
                                                'Because measured distance values with no value show as ""
                                                Exit Try
                                            End If
                                            'first set display unit value to param setting
                                            Dim tempDblToSet As Double = RegionalConvertToDBLFromText(ParamValueToSet)

                                            ' The entered number is in the parameter's display
                                            ' unit; ConvertToInternalUnits turns it into Revit's
                                            ' internal units. Example: a length shown in
                                            ' millimetres with value 300 becomes 300 / 304.8 ≈
                                            ' 0.98425 feet.
                                            Dim tempFeetDblToSet As Double = UnitUtils.ConvertToInternalUnits(tempDblToSet, CurrentParam.DisplayUnitType)


                                            ' Writing only when the stored value differs leaves
                                            ' unchanged parameters untouched; the comparison is
                                            ' exact, so even a tiny floating difference causes a
                                            ' write.
                                            If Not CurrentParam.AsDouble = tempFeetDblToSet Then
                                                CurrentParam.Set(tempFeetDblToSet)
                                            End If
                                        Catch ex As Exception
                                            outputString = "Type parameter '" & CurrentParam.Definition.Name & "' could not be modified for one or more elements.  It may be protected (grayed out) or of a different input type." & vbNewLine & "    Expected input type is Double."
                                        End Try

                                    Case StorageType.ElementId
                                        Try
                                            ' Localized labels of built-in parameters that hold
                                            ' references to named elements; they let the name
                                            ' tests below recognize those parameters in any
                                            ' interface language, alongside the English names
                                            ' spelled out in the tests.
                                            Dim paramVGLabel16 As String = LabelUtils.GetLabelFor(CType(-1001952, BuiltInParameter))
                                            Dim paramVGLabel11 As String = LabelUtils.GetLabelFor(CType(-1001383, BuiltInParameter))
                                            Dim paramVGLabel12 As String = LabelUtils.GetLabelFor(CType(-1006922, BuiltInParameter))
                                            Dim paramVGLabel10 As String = LabelUtils.GetLabelFor(CType(-1001350, BuiltInParameter))
                                            Dim paramVGLabel14 As String = LabelUtils.GetLabelFor(BuiltInParameter.WALL_BASE_CONSTRAINT)
                                            Dim paramVGLabel15 As String = LabelUtils.GetLabelFor(BuiltInParameter.WALL_HEIGHT_TYPE)
                                            Dim paramVGLabel13 As String = LabelUtils.GetLabelFor(CType(-1001365, BuiltInParameter))
                                            Dim paramVGLabel8 As String = LabelUtils.GetLabelFor(BuiltInParameter.PHASE_CREATED)
                                            Dim paramVGLabel6 As String = LabelUtils.GetLabelFor(CType(-1012202, BuiltInParameter))
                                            Dim paramVGLabel9 As String = LabelUtils.GetLabelFor(CType(-1140755, BuiltInParameter))
                                            Dim paramVGLabel7 As String = LabelUtils.GetLabelFor(CType(-1005176, BuiltInParameter))
                                            Dim paramVGLabel18 As String = LabelUtils.GetLabelFor(CType(-1005153, BuiltInParameter))
                                            Dim dummyDistributionSystem As String = LabelUtils.GetLabelFor(CType(-1140064, BuiltInParameter))
                                            Dim dummyDistributionSystem2ND As String = LabelUtils.GetLabelFor(CType(-1140088, BuiltInParameter))
                                            Dim paramVGLabel19 As String = LabelUtils.GetLabelFor(CType(-1140120, BuiltInParameter))
                                            Dim paramVGLabel17 As String = LabelUtils.GetLabelFor(CType(-1012113, BuiltInParameter))
                                            Dim paramVGLabel20 As String = LabelUtils.GetLabelFor(CType(-1002107, BuiltInParameter))

                                            ' 'none' in any case and '-1' both clear the reference
                                            ' by writing ElementId -1, the invalid id, without any
                                            ' name lookup.
                                            If ParamValueToSet.ToLower = "none" Then
                                                ParamValueToSet = "-1"
                                            End If

                                            Dim tempElementId As ElementId

                                            If ParamValueToSet = "-1" Then
                                                ' The -1 case is tested before any name lookup, so
                                                ' even a reference parameter recognized by name is
                                                ' cleared rather than searched.
                                                tempElementId = New ElementId(CType(ParamValueToSet, Integer))
                                                'new code for default names

                                            ElseIf (CurrentParam.Definition.Name.ToLower = "distribution system") Or _
                                               (CurrentParam.Definition.Name.ToLower = "secondary distribution system") Or _
                                               (CurrentParam.Definition.Name.ToLower = dummyDistributionSystem.ToLower) Or _
                                               (CurrentParam.Definition.Name.ToLower = dummyDistributionSystem2ND.ToLower) Or _
                                                   (CurrentParam.Definition.Name.ToLower = "level") Or _
                                                    (CurrentParam.Definition.Name.ToLower = "reference level") Or _
                                                    (CurrentParam.Definition.Name.ToLower = "upper limit") Or _
                                                    (CurrentParam.Definition.Name.ToLower = "base level") Or _
                                                    (CurrentParam.Definition.Name.ToLower = "base constraint") Or _
                                                    (CurrentParam.Definition.Name.ToLower = "top constraint") Or _
                                                   (CurrentParam.Definition.Name.ToLower = "schedule level") Or _
                                                   (CurrentParam.Definition.Name.ToLower.Contains("load classification")) Or _
                                                   ((CurrentParam.Definition.Name.ToLower.Contains("phase")) Or _
                                                      (CurrentParam.Definition.Name.ToLower = "phase demolished")) Or _
                                                      (CurrentParam.Definition.Name.ToLower = "scope box") Or _
                                                      (CurrentParam.Definition.Name.ToLower = "target view") Or _
                                                      (CurrentParam.Definition.Name.ToLower = "view template") Or _
                                                      (CurrentParam.Definition.Name.ToLower = "underlay") Or _
                                                      (CurrentParam.Definition.Name.ToLower.Contains("material")) Or _
                                                      (CurrentParam.Definition.Name.ToLower = dummyDistributionSystem.ToLower) Or _
                                                      (CurrentParam.Definition.Name.ToLower = dummyDistributionSystem2ND.ToLower) Or _
                                                      (CurrentParam.Definition.Name.ToLower = paramVGLabel16.ToLower) Or _
                                                      (CurrentParam.Definition.Name.ToLower = paramVGLabel11.ToLower) Or _
                                                    (CurrentParam.Definition.Name.ToLower = paramVGLabel12.ToLower) Or _
                                                    (CurrentParam.Definition.Name.ToLower = paramVGLabel10.ToLower) Or _
                                                    (CurrentParam.Definition.Name.ToLower = paramVGLabel14.ToLower) Or _
                                                    (CurrentParam.Definition.Name.ToLower = paramVGLabel15.ToLower) Or _
                                                    (CurrentParam.Definition.Name.ToLower = paramVGLabel13.ToLower) Or _
                                                    (CurrentParam.Definition.Name.ToLower.Contains(paramVGLabel19.ToLower)) Or _
                                                      (CurrentParam.Definition.Name.ToLower.Contains(paramVGLabel17.ToLower)) Or _
                                                   (CurrentParam.Definition.Name.ToLower = paramVGLabel8.ToLower) Or _
                                                   (CurrentParam.Definition.Name.ToLower = paramVGLabel6.ToLower) Or _
                                                       (CurrentParam.Definition.Name.ToLower = paramVGLabel9.ToLower) Or _
                                                       (CurrentParam.Definition.Name.ToLower = paramVGLabel7.ToLower) Or _
                                                       (CurrentParam.Definition.Name.ToLower = paramVGLabel18.ToLower) Or _
                                                    (CurrentParam.Definition.Name.ToLower.Contains(paramVGLabel20.ToLower)) Then

                                                'First make unfiltered collector
                                                Dim collector1 As New FilteredElementCollector(MyDoc)

                                                ' Parameters in the list above hold references that
                                                ' users type by name. The tests below choose which
                                                ' collection to search; they run in order, so a name
                                                ' satisfying more than one test uses the first: a
                                                ' name containing both 'phase' and 'material' is
                                                ' resolved as a material.
                                                Dim tempFilter4 As ElementFilter

                                                If (CurrentParam.Definition.Name.ToLower = "level") Or _
                                                (CurrentParam.Definition.Name.ToLower = "reference level") Or _
                                                (CurrentParam.Definition.Name.ToLower = "upper limit") Or _
                                                (CurrentParam.Definition.Name.ToLower = "base level") Or _
                                                (CurrentParam.Definition.Name.ToLower = "base constraint") Or _
                                                (CurrentParam.Definition.Name.ToLower = "top constraint") Or _
                                                (CurrentParam.Definition.Name.ToLower = "schedule level") Or _
                                                (CurrentParam.Definition.Name.ToLower = "underlay") Or _
                                                   (CurrentParam.Definition.Name.ToLower = paramVGLabel16.ToLower) Or _
                                                   (CurrentParam.Definition.Name.ToLower = paramVGLabel11.ToLower) Or _
                                                    (CurrentParam.Definition.Name.ToLower = paramVGLabel12.ToLower) Or _
                                                    (CurrentParam.Definition.Name.ToLower = paramVGLabel10.ToLower) Or _
                                                    (CurrentParam.Definition.Name.ToLower = paramVGLabel14.ToLower) Or _
                                                    (CurrentParam.Definition.Name.ToLower = paramVGLabel15.ToLower) Or _
                                                    (CurrentParam.Definition.Name.ToLower = paramVGLabel13.ToLower) Or _
                                                    (CurrentParam.Definition.Name.ToLower = paramVGLabel18.ToLower) Then

                                                    'category filter (build-it-in-category) =  -2000240 (LEVELS)
                                                    'Make filter of built-in category
                                                    tempFilter4 = New ElementCategoryFilter(-2000240)

                                                ElseIf CurrentParam.Definition.Name.ToLower.Contains("material") Or _
                                                      (CurrentParam.Definition.Name.ToLower.Contains(paramVGLabel20.ToLower)) Then

                                                    'category filter (build-it-in-category) = -2000700 (MATERIAL)
                                                    'Make filter of built-in category
                                                    tempFilter4 = New ElementCategoryFilter(-2000700)

                                                ElseIf (CurrentParam.Definition.Name.ToLower.Contains("load classification")) Or _
                                                (CurrentParam.Definition.Name.ToLower.Contains(paramVGLabel19.ToLower)) Then
                                                    'category filter (build-it-in-category) = -2008143 (Load Classification)
                                                    'Make filter of built-in category
                                                    tempFilter4 = New ElementCategoryFilter(-2008143)
                                                ElseIf ((CurrentParam.Definition.Name.ToLower.Contains("phase") Or _
                                            (CurrentParam.Definition.Name.ToLower = "phase demolished")) Or _
                                                (CurrentParam.Definition.Name.ToLower.Contains(paramVGLabel17.ToLower))) Then
                                                    'category filter (build-it-in-category) = -2000112 (PHASES)
                                                    'Make filter of built-in category
                                                    tempFilter4 = New ElementCategoryFilter(-2000112)

                                                ElseIf (CurrentParam.Definition.Name.ToLower = "scope box") Or _
                                                   (CurrentParam.Definition.Name.ToLower = paramVGLabel6.ToLower) Then
                                                    'category filter (build-it-in-category) = -2006000 (Scope Box)
                                                    'Make filter of built-in category
                                                    tempFilter4 = New ElementCategoryFilter(-2006000)
                                                ElseIf (CurrentParam.Definition.Name.ToLower = "view template") Or _
                                                       (CurrentParam.Definition.Name.ToLower = "target view") Or _
                                                       (CurrentParam.Definition.Name.ToLower = paramVGLabel7.ToLower) Or _
                                                       (CurrentParam.Definition.Name.ToLower = paramVGLabel9.ToLower) Then
                                                    'category filter (build-it-in-category) = -2000279 (VIEWS)
                                                    'Make filter of built-in category
                                                    tempFilter4 = New ElementCategoryFilter(-2000279)
                                                ElseIf (CurrentParam.Definition.Name.ToLower = "distribution system") Or _
                                                    (CurrentParam.Definition.Name.ToLower = "secondary distribution system") Or _
                                                    (CurrentParam.Definition.Name.ToLower = dummyDistributionSystem.ToLower) Or _
                                                    (CurrentParam.Definition.Name.ToLower = dummyDistributionSystem2ND.ToLower) Then

                                                    'category filter (build-it-in-category) = -2008041 (Distribution Systems)
                                                    'Make filter of built-in category
                                                    tempFilter4 = New ElementCategoryFilter(-2008041)
                                                Else

                                                    'all instances of Views, Open sheets are lumped under Sheets for now.
                                                    'category filter (build-it-in-category) = -2000240
                                                    'Make filter of built-in category
                                                    'this filter may need to be adjusted later if adding capability of (for example) modifying a view param by renaming a type
                                                    tempFilter4 = New ElementCategoryFilter(-2000240)
                                                End If

                                                'Apply filter to collector
                                                Dim preResults4 As ICollection(Of Element) = collector1.WherePasses(tempFilter4).ToElements
                                                ' The first element in the chosen category whose
                                                ' name matches the value ignoring case supplies the
                                                ' id, and the jump to LevelReassign performs the
                                                ' write.
                                                For Each element2 As Element In preResults4
                                                    If element2.Name.ToLower = ParamValueToSet.ToLower Then
                                                        tempElementId = element2.Id
                                                        GoTo LevelReassign
                                                    End If
                                                Next

                                            Else
                                                ' Any other ElementId parameter takes a numeric id.
                                                ' Text shaped 'ID:[12345]' is unwrapped:
                                                ' IndexOf(']') is 9, so Substring(4, 5) yields
                                                ' '12345'. The cut uses fixed position 4, so the
                                                ' 'ID:[' prefix is expected at the very start.
                                                If ParamValueToSet.Contains("ID:[") Then
                                                    'strip ID:[#] value in parameters
                                                    Dim CharOneLoc As Integer = 4
                                                    Dim CharLenLoc As Integer = ParamValueToSet.IndexOf("]")

                                                    ParamValueToSet = ParamValueToSet.Substring(CharOneLoc, CharLenLoc - 4)

                                                End If
                                                ' CType throws for text that is not a whole number;
                                                ' the Catch turns that into the ElementId message.
                                                tempElementId = New ElementId(CType(ParamValueToSet, Integer))
                                            End If
LevelReassign:
                                            ' Set fails for a read-only parameter or an id the
                                            ' parameter does not accept; the Catch reports either
                                            ' as the ElementId message.
                                            CurrentParam.Set(tempElementId)
                                        Catch ex As Exception
                                            outputString = "Type parameter '" & CurrentParam.Definition.Name & "' could not be modified for one or more elements.  It may be protected (grayed out) or of a different input type." & vbNewLine & "    Expected input type is ElementId."
                                        End Try

                                    Case StorageType.Integer
                                        Try
                                            ' Integer type parameters take the value as a plain
                                            ' number with no word translation, unlike the instance
                                            ' pass below; non-numeric text throws and is reported.
                                            If Not CurrentParam.AsInteger = CType(ParamValueToSet, Integer) Then
                                                CurrentParam.Set(CType(ParamValueToSet, Integer))
                                            End If
                                        Catch ex As Exception
                                            outputString = "Type parameter '" & CurrentParam.Definition.Name & "' could not be modified for one or more elements.  It may be protected (grayed out) or of a different input type." & vbNewLine & "    Expected input type is Integer."
                                        End Try

                                    Case StorageType.None
                                        Try
                                            ' StorageType.None and String both compare and write
                                            ' text; Set is called only when the current text
                                            ' differs from the value.
                                            If Not CurrentParam.AsString = ParamValueToSet Then
                                                CurrentParam.Set(ParamValueToSet)
                                            End If
                                        Catch ex As Exception
                                            outputString = "Type parameter '" & CurrentParam.Definition.Name & "' could not be modified for one or more elements.  It may be protected (grayed out) or of a different input type." & vbNewLine & "    Expected input type is None."
                                        End Try
                                    Case StorageType.String
                                        Try
                                            If Not CurrentParam.AsString = ParamValueToSet Then
                                                CurrentParam.Set(ParamValueToSet)
                                            End If
                                        Catch ex As Exception
                                            outputString = "Type parameter '" & CurrentParam.Definition.Name & "' could not be modified for one or more elements.  It may be protected (grayed out) or of a different input type." & vbNewLine & "    Expected input type is String."
                                        End Try
                                End Select
                            End If
                        End If
                    End While
                End If
            End If

            ' Instance pass, run for 'Instance' or 'Both'. With 'Both' it runs after the type
            ' pass, so matchingParamFound and outputString may already hold results from that
            ' pass, and ParamValueToSet may already hold replaced text.
            If TypeInstanceOrBoth = "Instance" Or TypeInstanceOrBoth = "Both" Then

                ' isView and isViewSheet drive the sheet number rules below: a view that is not a
                ' sheet never has its sheet number written directly but can be placed on a sheet
                ' instead.
                Dim isView, isViewSheet As Boolean

                If Not TryCast(currentElement, View) Is Nothing Then
                    isView = True
                End If

                If Not TryCast(currentElement, ViewSheet) Is Nothing Then
                    isViewSheet = True
                End If

                Dim findText As String = enteredParamValue

                ' Iterates the element's own parameters from currentElement.Parameters, separate
                ' from the type parameters handled above.
                Dim myParamSetIter As ParameterSetIterator = currentElement.Parameters.GetEnumerator
                While myParamSetIter.MoveNext
                    Dim CurrentParam As Parameter = CType(myParamSetIter.Current, Parameter)
                    ' In exact mode, parameters whose Id text is '-1006601' or '-1007101' are
                    ' excluded even when the name matches. And binds tighter than Or, so this
                    ' exclusion applies only to exact-name matching; the contains half of the test
                    ' accepts them.
                    If ((CurrentParam.Id.ToString <> "-1006601") And _
                       (CurrentParam.Id.ToString <> "-1007101") And _
                        ExactNameMatch = True And UCase(CurrentParam.Definition.Name) = UCase(ParamNameToSet)) Or _
                         ((ExactNameMatch = False) And InStr(UCase(CurrentParam.Definition.Name), UCase(ParamNameToSet))) Then
                        matchingParamFound = True
                        Dim stringToFindValue As String = Nothing

                        'BEGINNING OF FIND AND REPLACE SECTION
                        'Handle case "Find and Replace Values" checkbox is checked for Revit Data entry.  
                        'This change supports "inline editing of data, where the goal is to change only the relevant section of the data
                        If CheckBox_FindReplace.Checked = True And RadioButton_value.Checked = True Then

                            ' As in the type pass, an empty find text ends the instance pass at
                            ' once with nothing written.
                            If findText = "" Then
                                Exit While  'Nothing to replace
                            Else
                                stringToFindValue = ReturnParameterValue(CurrentParam, MyDoc, False)

                                Dim FindLocation As Integer = InStr(UCase(stringToFindValue), UCase(findText))
                                'Need to go to the next parameter if no find/replace match found

                                If FindLocation = 0 Then
                                    Continue While
                                    'Go to next parameter since current one cannot be changed.
                                End If

                                ' The replaced text becomes the value for this parameter and for
                                ' every later step that reads ParamValueToSet.
                                ParamValueToSet = Microsoft.VisualBasic.Strings.Replace(stringToFindValue, findText, TextBox_replace.Text, 1, -1, CompareMethod.Text)

                            End If

                        End If

                        Select Case CurrentParam.StorageType
                            Case StorageType.Double
                                'need double handler
                                Try
                                    If ParamValueToSet = "" And CurrentParam.HasValue = False Then
                                        'Because measured distance values with no value show as ""
                                        Exit Try
                                    End If

                                    'first set display unit value to param setting
                                    Dim tempDblToSet As Double = RegionalConvertToDBLFromText(ParamValueToSet)

                                    ' Same unit conversion as in the type pass: the number is
                                    ' taken in the parameter's display unit and converted to
                                    ' internal units before comparing and writing.
                                    Dim tempFeetDblToSet As Double = UnitUtils.ConvertToInternalUnits(Val(tempDblToSet), CurrentParam.DisplayUnitType)


                                    If Not CurrentParam.AsDouble = tempFeetDblToSet Then
                                        CurrentParam.Set(tempFeetDblToSet)
                                    End If

                                Catch ex As Exception
                                    ' Instance failures are appended to outputString, one message
                                    ' per line, so several failing parameters are all reported
                                    ' together.
                                    If outputString <> "" Then
                                        outputString = outputString & vbNewLine
                                    End If
                                    outputString = outputString & "'" & CurrentParam.Definition.Name & "' could not be modified for one or more elements.  It may be protected (grayed out) or of a different input type." & vbNewLine & "    Expected input type is Double."
                                End Try


                            Case StorageType.ElementId

                                'need elementid handler
                                Try
                                    Dim paramVGLabel16 As String = LabelUtils.GetLabelFor(CType(-1001952, BuiltInParameter))
                                    Dim paramVGLabel11 As String = LabelUtils.GetLabelFor(CType(-1001383, BuiltInParameter))
                                    Dim paramVGLabel12 As String = LabelUtils.GetLabelFor(CType(-1006922, BuiltInParameter))
                                    Dim paramVGLabel10 As String = LabelUtils.GetLabelFor(CType(-1001350, BuiltInParameter))
                                    Dim paramVGLabel14 As String = LabelUtils.GetLabelFor(BuiltInParameter.WALL_BASE_CONSTRAINT)
                                    Dim paramVGLabel15 As String = LabelUtils.GetLabelFor(BuiltInParameter.WALL_HEIGHT_TYPE)
                                    Dim paramVGLabel13 As String = LabelUtils.GetLabelFor(CType(-1001365, BuiltInParameter))
                                    Dim paramVGLabel8 As String = LabelUtils.GetLabelFor(BuiltInParameter.PHASE_CREATED)
                                    Dim paramVGLabel6 As String = LabelUtils.GetLabelFor(CType(-1012202, BuiltInParameter))
                                    Dim paramVGLabel9 As String = LabelUtils.GetLabelFor(CType(-1140755, BuiltInParameter))
                                    Dim paramVGLabel7 As String = LabelUtils.GetLabelFor(CType(-1005176, BuiltInParameter))
                                    Dim paramVGLabel18 As String = LabelUtils.GetLabelFor(CType(-1005153, BuiltInParameter))
                                    Dim dummyDistributionSystem As String = LabelUtils.GetLabelFor(CType(-1140064, BuiltInParameter))
                                    Dim dummyDistributionSystem2ND As String = LabelUtils.GetLabelFor(CType(-1140088, BuiltInParameter))
                                    ' paramVGLabel21 appears only in the instance pass; a
                                    ' parameter with this label is resolved against PhaseFilter
                                    ' elements rather than a category.
                                    Dim paramVGLabel21 As String = LabelUtils.GetLabelFor(CType(-1012103, BuiltInParameter))
                                    Dim paramVGLabel19 As String = LabelUtils.GetLabelFor(CType(-1140120, BuiltInParameter))
                                    Dim paramVGLabel17 As String = LabelUtils.GetLabelFor(CType(-1012113, BuiltInParameter))
                                    Dim paramVGLabel20 As String = LabelUtils.GetLabelFor(CType(-1002107, BuiltInParameter))

                                    If ParamValueToSet.ToLower = "none" Then
                                        ParamValueToSet = "-1"
                                    End If

                                    Dim tempElementId As ElementId

                                    ' As in the type pass, '-1' (or 'none') writes the invalid id
                                    ' without a name lookup.
                                    If ParamValueToSet = "-1" Then
                                        tempElementId = New ElementId(CType(ParamValueToSet, Integer))
                                    ElseIf (CurrentParam.Definition.Name.ToLower = "distribution system") Or _
                                    (CurrentParam.Definition.Name.ToLower = "secondary distribution system") Or _
                                    (CurrentParam.Definition.Name.ToLower = "level") Or _
                                    (CurrentParam.Definition.Name.ToLower = "reference level") Or _
                                    (CurrentParam.Definition.Name.ToLower = "upper limit") Or _
                                    (CurrentParam.Definition.Name.ToLower = "base level") Or _
                                    (CurrentParam.Definition.Name.ToLower = "base constraint") Or _
                                    (CurrentParam.Definition.Name.ToLower = "top constraint") Or _
                                    (CurrentParam.Definition.Name.ToLower = "schedule level") Or _
                                    (CurrentParam.Definition.Name.ToLower.Contains("load classification")) Or _
                                    ((CurrentParam.Definition.Name.ToLower.Contains("phase")) Or _
                                    (CurrentParam.Definition.Name.ToLower = "phase demolished")) Or _
                                    (CurrentParam.Definition.Name.ToLower = "scope box") Or _
                                    (CurrentParam.Definition.Name.ToLower = "target view") Or _
                                    (CurrentParam.Definition.Name.ToLower = "view template") Or _
                                    (CurrentParam.Definition.Name.ToLower = "underlay") Or _
                                    (CurrentParam.Definition.Name.ToLower.Contains("material")) Or _
                                    (CurrentParam.Definition.Name.ToLower = paramVGLabel21.ToLower) Or _
                                    (CurrentParam.Definition.Name.ToLower = dummyDistributionSystem.ToLower) Or _
                                    (CurrentParam.Definition.Name.ToLower = dummyDistributionSystem2ND.ToLower) Or _
                                       (CurrentParam.Definition.Name.ToLower = paramVGLabel16.ToLower) Or _
                                               (CurrentParam.Definition.Name.ToLower = paramVGLabel11.ToLower) Or _
                                               (CurrentParam.Definition.Name.ToLower = paramVGLabel12.ToLower) Or _
                                               (CurrentParam.Definition.Name.ToLower = paramVGLabel10.ToLower) Or _
                                    (CurrentParam.Definition.Name.ToLower = paramVGLabel14.ToLower) Or _
                                    (CurrentParam.Definition.Name.ToLower = paramVGLabel15.ToLower) Or _
                                    (CurrentParam.Definition.Name.ToLower = paramVGLabel13.ToLower) Or _
                                        (CurrentParam.Definition.Name.ToLower.Contains(paramVGLabel19.ToLower)) Or _
                                       (CurrentParam.Definition.Name.ToLower.Contains(paramVGLabel17.ToLower)) Or _
                                       (CurrentParam.Definition.Name.ToLower = paramVGLabel8.ToLower) Or _
                                    (CurrentParam.Definition.Name.ToLower = paramVGLabel6.ToLower) Or _
                                    (CurrentParam.Definition.Name.ToLower = paramVGLabel9.ToLower) Or _
                                           (CurrentParam.Definition.Name.ToLower = paramVGLabel7.ToLower) Or _
                                           (CurrentParam.Definition.Name.ToLower = paramVGLabel18.ToLower) Or _
                                    (CurrentParam.Definition.Name.ToLower.Contains(paramVGLabel20.ToLower)) Then

                                        'First make unfiltered collector
                                        Dim collector1 As New FilteredElementCollector(MyDoc)

                                        Dim preResults4 As ICollection(Of Element)

                                        ' Checked before the category chain so this parameter
                                        ' always searches PhaseFilter elements, even if its name
                                        ' would also satisfy one of the category tests below.
                                        If CurrentParam.Definition.Name.ToLower = paramVGLabel21.ToLower Then
                                            'phase filters are found by class
                                            Dim tempFilter5 As New ElementClassFilter(GetType(PhaseFilter), False)
                                            preResults4 = collector1.WherePasses(tempFilter5).ToElements
                                        Else
                                            Dim tempFilter4 As ElementFilter

                                            If (CurrentParam.Definition.Name.ToLower = "level") Or _
                                                 (CurrentParam.Definition.Name.ToLower = "reference level") Or _
                                                 (CurrentParam.Definition.Name.ToLower = "upper limit") Or _
                                                 (CurrentParam.Definition.Name.ToLower = "base level") Or _
                                                 (CurrentParam.Definition.Name.ToLower = "base constraint") Or _
                                                 (CurrentParam.Definition.Name.ToLower = "top constraint") Or _
                                                 (CurrentParam.Definition.Name.ToLower = "schedule level") Or _
                                                (CurrentParam.Definition.Name.ToLower = "underlay") Or _
                                                   (CurrentParam.Definition.Name.ToLower = paramVGLabel16.ToLower) Or _
                                                   (CurrentParam.Definition.Name.ToLower = paramVGLabel11.ToLower) Or _
                                                   (CurrentParam.Definition.Name.ToLower = paramVGLabel12.ToLower) Or _
                                                   (CurrentParam.Definition.Name.ToLower = paramVGLabel10.ToLower) Or _
                                                   (CurrentParam.Definition.Name.ToLower = paramVGLabel14.ToLower) Or _
                                                   (CurrentParam.Definition.Name.ToLower = paramVGLabel15.ToLower) Or _
                                                   (CurrentParam.Definition.Name.ToLower = paramVGLabel13.ToLower) Or _
                                                   (CurrentParam.Definition.Name.ToLower = paramVGLabel18.ToLower) Then

                                                'category filter (build-it-in-category) =  -2000240 (LEVELS)
                                                'Make filter of built-in category
                                                tempFilter4 = New ElementCategoryFilter(-2000240)

                                            ElseIf CurrentParam.Definition.Name.ToLower.Contains("material") Or _
                                                    (CurrentParam.Definition.Name.ToLower.Contains(paramVGLabel20.ToLower)) Then

                                                'category filter (build-it-in-category) = -2000700 (MATERIAL)
                                                'Make filter of built-in category
                                                tempFilter4 = New ElementCategoryFilter(-2000700)

                                            ElseIf (CurrentParam.Definition.Name.ToLower.Contains("load classification")) Or _
                                                (CurrentParam.Definition.Name.ToLower.Contains(paramVGLabel19.ToLower)) Then
                                                'category filter (build-it-in-category) = -2008143 (Load Classification)
                                                'Make filter of built-in category
                                                tempFilter4 = New ElementCategoryFilter(-2008143)

                                            ElseIf ((CurrentParam.Definition.Name.ToLower.Contains("phase") Or _
                                            (CurrentParam.Definition.Name.ToLower = "phase demolished")) Or _
                                            (CurrentParam.Definition.Name.ToLower.Contains(paramVGLabel17.ToLower))) Then
                                                'category filter (build-it-in-category) =  -2000112 (Phases)
                                                'Make filter of built-in category
                                                tempFilter4 = New ElementCategoryFilter(-2000112)
                                            ElseIf (CurrentParam.Definition.Name.ToLower = "scope box") Or _
                                                   (CurrentParam.Definition.Name.ToLower = paramVGLabel6.ToLower) Then
                                                'category filter (build-it-in-category) = -2006000 (Scope Box)
                                                'Make filter of built-in category
                                                tempFilter4 = New ElementCategoryFilter(-2006000)
                                            ElseIf (CurrentParam.Definition.Name.ToLower = "view template") Or _
                                                   (CurrentParam.Definition.Name.ToLower = "target view") Or _
                                                   (CurrentParam.Definition.Name.ToLower = paramVGLabel7.ToLower) Or _
                                                   (CurrentParam.Definition.Name.ToLower = paramVGLabel9.ToLower) Then
                                                'category filter (build-it-in-category) = -2000279 (VIEWS)
                                                'Make filter of built-in category
                                                tempFilter4 = New ElementCategoryFilter(-2000279)
                                            ElseIf (CurrentParam.Definition.Name.ToLower = "distribution system") Or _
                                                (CurrentParam.Definition.Name.ToLower = "secondary distribution system") Or _
                                                (CurrentParam.Definition.Name.ToLower = dummyDistributionSystem.ToLower) Or _
                                                (CurrentParam.Definition.Name.ToLower = dummyDistributionSystem2ND.ToLower) Then

                                                'category filter (build-it-in-category) = -2008041 (Distribution Systems)
                                                tempFilter4 = New ElementCategoryFilter(-2008041)
                                            Else
                                                'all instances of Views, Open sheets are lumped under Sheets for now.
                                                'category filter (build-it-in-category) = -2000240
                                                'Make filter of built-in category
                                                'this filter may need to be adjusted later if adding capability of (for example) modifying a view param by renaming a type
                                                tempFilter4 = New ElementCategoryFilter(-2000240)
                                            End If

                                            'Apply filter to collector
                                            preResults4 = collector1.WherePasses(tempFilter4).ToElements
                                        End If

                                        ' The first element whose name matches the value ignoring
                                        ' case supplies the id; the jump to LevelReassign2
                                        ' performs the write.
                                        For Each element2 As Element In preResults4
                                            If element2.Name.ToLower = ParamValueToSet.ToLower Then
                                                tempElementId = element2.Id
                                                GoTo LevelReassign2
                                            End If
                                        Next

                                    Else
                                        ' Same 'ID:[n]' unwrapping as in the type pass:
                                        ' 'ID:[12345]' becomes '12345' before conversion.
                                        If ParamValueToSet.Contains("ID:[") Then
                                            'strip ID:[#] value in parameters
                                            Dim CharOneLoc As Integer = 4
                                            Dim CharLenLoc As Integer = ParamValueToSet.IndexOf("]")

                                            ParamValueToSet = ParamValueToSet.Substring(CharOneLoc, CharLenLoc - 4)

                                        End If
                                        tempElementId = New ElementId(CType(ParamValueToSet, Integer))
                                    End If

LevelReassign2:
                                    ' Set fails for a read-only parameter or an id of the wrong
                                    ' kind, and the Catch appends the ElementId message.
                                    CurrentParam.Set(tempElementId)
                                Catch ex As Exception
                                    If outputString <> "" Then
                                        outputString = outputString & vbNewLine
                                    End If
                                    outputString = outputString & "'" & CurrentParam.Definition.Name & "' could not be modified for one or more elements.  It may be protected (grayed out) or of a different input type." & vbNewLine & "    Expected input type is ElementId."
                                End Try


                            Case StorageType.Integer

                                Try
                                    ' Words typed in place of numeric codes are turned into those
                                    ' codes before the integer write, matching ignoring case. Text
                                    ' that matches none of the listed words is passed on unchanged
                                    ' and must already be a number.
                                    If CurrentParam.Definition.Name.ToLower = "discipline" Then
                                        'need to translate discipline options because they should be populated with numbers
                                        'if the user selects options from the dropdown list but text if they enter the text manually in the cell
                                        If ParamValueToSet.ToLower = "architectural" Then
                                            ParamValueToSet = "1"
                                        ElseIf ParamValueToSet.ToLower = "structural" Then
                                            ParamValueToSet = "2"
                                        ElseIf ParamValueToSet.ToLower = "mechanical" Then
                                            ParamValueToSet = "4"
                                        ElseIf ParamValueToSet.ToLower = "electrical" Then
                                            ParamValueToSet = "8"
                                        ElseIf ParamValueToSet.ToLower = "plumbing" Then
                                            ParamValueToSet = "16"
                                        ElseIf ParamValueToSet.ToLower = "coordination" Then
                                            ParamValueToSet = "4095"
                                        End If
                                    ElseIf CurrentParam.Definition.Name.ToLower = "detail level" Then
                                        ' 'coarse', 'medium' and 'fine' map to 1, 2 and 3;
                                        ' anything else is left for the integer conversion below.
                                        If ParamValueToSet.ToLower = "coarse" Then
                                            ParamValueToSet = "1"
                                        ElseIf ParamValueToSet.ToLower = "medium" Then
                                            ParamValueToSet = "2"
                                        ElseIf ParamValueToSet.ToLower = "fine" Then
                                            ParamValueToSet = "3"
                                        End If
                                    ElseIf CurrentParam.Definition.Name.ToLower = "underlay orientation" Then
                                        ' 'plan' maps to 0 and 'reflected ceiling plan' to 1.
                                        If ParamValueToSet.ToLower = "plan" Then
                                            ParamValueToSet = "0"
                                        ElseIf ParamValueToSet.ToLower = "reflected ceiling plan" Then
                                            ParamValueToSet = "1"
                                        End If
                                    End If

                                    ' Workset is stored as an integer workset id but entered by
                                    ' name. Kinds are searched in a fixed order, Other, Standard,
                                    ' View, User, and Family only when none of the earlier kinds
                                    ' had the name; the first match ignoring case stops the
                                    ' search.
                                    If CurrentParam.Definition.Name.ToLower = "workset" Then

                                        Dim tempWorkSet1, tempWorkset2, tempWorkset3, tempWorkset4 As FilteredWorksetCollector
                                        Dim CheckBoolean As Boolean = False
                                        ' OfKind narrows each collector to one kind, and each loop
                                        ' also re-checks Kind. Set is called only when the found
                                        ' id differs from the current one.
                                        tempWorkSet1 = New FilteredWorksetCollector(MyDoc)
                                        tempWorkSet1.OfKind(WorksetKind.OtherWorkset)
                                        For Each WorksheK As Workset In tempWorkSet1
                                            If WorksheK.Kind = WorksetKind.OtherWorkset Then
                                                If CType(WorksheK, WorksetPreview).Name.ToLower = ParamValueToSet.ToLower Then
                                                    If CurrentParam.AsInteger <> CType(WorksheK, WorksetPreview).Id.IntegerValue Then
                                                        CurrentParam.Set(CType(WorksheK, WorksetPreview).Id.IntegerValue)
                                                    End If
                                                    CheckBoolean = True
                                                    Exit For
                                                End If
                                            End If
                                        Next

                                        If CheckBoolean = False Then
                                            tempWorkset2 = New FilteredWorksetCollector(MyDoc)
                                            tempWorkset2.OfKind(WorksetKind.StandardWorkset)
                                            For Each WorksheK As Workset In tempWorkset2
                                                If WorksheK.Kind = WorksetKind.StandardWorkset Then
                                                    If CType(WorksheK, WorksetPreview).Name.ToLower = ParamValueToSet.ToLower Then
                                                        CheckBoolean = True
                                                        Exit For
                                                    End If
                                                End If
                                            Next
                                        End If

                                        If CheckBoolean = False Then
                                            tempWorkset3 = New FilteredWorksetCollector(MyDoc)
                                            tempWorkset3.OfKind(WorksetKind.ViewWorkset)
                                            For Each WorksheK As Workset In tempWorkset3
                                                If WorksheK.Kind = WorksetKind.ViewWorkset Then
                                                    If CType(WorksheK, WorksetPreview).Name.ToLower = ParamValueToSet.ToLower Then
                                                        If CurrentParam.AsInteger <> CType(WorksheK, WorksetPreview).Id.IntegerValue Then
                                                            CurrentParam.Set(CType(WorksheK, WorksetPreview).Id.IntegerValue)
                                                        End If
                                                        CheckBoolean = True
                                                        Exit For
                                                    End If
                                                End If
                                            Next
                                        End If

                                        If CheckBoolean = False Then
                                            tempWorkset4 = New FilteredWorksetCollector(MyDoc)
                                            tempWorkset4.OfKind(WorksetKind.UserWorkset)
                                            For Each WorksheK As Workset In tempWorkset4
                                                If WorksheK.Kind = WorksetKind.UserWorkset Then
                                                    If CType(WorksheK, WorksetPreview).Name.ToLower = ParamValueToSet.ToLower Then
                                                        If CurrentParam.AsInteger <> CType(WorksheK, WorksetPreview).Id.IntegerValue Then
                                                            CurrentParam.Set(CType(WorksheK, WorksetPreview).Id.IntegerValue)
                                                        End If
                                                        CheckBoolean = True
                                                        Exit For
                                                    End If
                                                End If
                                            Next
                                        End If

                                        ' Once a name has matched in any of the first four kinds,
                                        ' the Try is left, so the Family workset search below runs
                                        ' only for names not found there.
                                        If CheckBoolean = True Then
                                            Exit Try
                                        End If


                                        ' Family worksets are the last kind searched; a match here
                                        ' sets the parameter in the same way as above.
                                        Dim tempWorkset5 As New FilteredWorksetCollector(MyDoc)
                                        tempWorkset5.OfKind(WorksetKind.FamilyWorkset)
                                        For Each WorksheK As Workset In tempWorkset5
                                            If WorksheK.Kind = WorksetKind.FamilyWorkset Then
                                                If CType(WorksheK, WorksetPreview).Name.ToLower = ParamValueToSet.ToLower Then
                                                    If CurrentParam.AsInteger <> CType(WorksheK, WorksetPreview).Id.IntegerValue Then
                                                        CurrentParam.Set(CType(WorksheK, WorksetPreview).Id.IntegerValue)
                                                    End If
                                                    CheckBoolean = True
                                                    Exit For
                                                End If
                                            End If
                                        Next

                                        ' Exit Try skips the plain integer write below: a workset
                                        ' name that matches nothing leaves the parameter unchanged
                                        ' and adds no message.
                                        Exit Try

                                    Else
                                        ' Any other integer parameter, after the word translations
                                        ' above, must parse as Integer; text that does not parse
                                        ' throws and is reported as an Integer failure.
                                        If Not CurrentParam.AsInteger = CType(ParamValueToSet, Integer) Then
                                            CurrentParam.Set(CType(ParamValueToSet, Integer))
                                        End If
                                    End If

                                Catch ex As Exception
                                    If outputString <> "" Then
                                        outputString = outputString & vbNewLine
                                    End If
                                    outputString = outputString & "'" & CurrentParam.Definition.Name & "' could not be modified for one or more elements.  It may be protected (grayed out) or of a different input type." & vbNewLine & "    Expected input type is Integer."
                                End Try
                            Case StorageType.None

                                Try
                                    ' Text is written only when it differs from the current value.
                                    If Not CurrentParam.AsString = ParamValueToSet Then
                                        CurrentParam.Set(ParamValueToSet)
                                    End If
                                Catch ex As Exception
                                    If outputString <> "" Then
                                        outputString = outputString & vbNewLine
                                    End If
                                    outputString = outputString & "'" & CurrentParam.Definition.Name & "' could not be modified for one or more elements.  It may be protected (grayed out) or of a different input type." & vbNewLine & "    Expected input type is None."
                                End Try

                            Case StorageType.String

                                Try
                                    'special case - sheets will return a duplication fault error if sheet numbers are not different
                                    '               this risk is greater if automated sheet numbering is not turned on
                                    If (UCase(ParamNameToSet) = "SHEET NUMBER" Or ParamNameToSet = paramVGLabel1) And isView And Not isViewSheet Then
                                        Exit Try
                                    End If

                                    ' Writing only changed text avoids a needless Set on
                                    ' parameters that already hold the value.
                                    If Not CurrentParam.AsString = ParamValueToSet Then
                                        CurrentParam.Set(ParamValueToSet)
                                    End If
                                Catch ex As Exception
                                    If outputString <> "" Then
                                        outputString = outputString & vbNewLine
                                    End If
                                    outputString = outputString & "'" & CurrentParam.Definition.Name & "' could not be modified for one or more elements.  It may be protected (grayed out) or of a different input type." & vbNewLine & "    Expected input type is String."
                                End Try
                        End Select
                    End If
                End While

                'add code to support views
                If (UCase(ParamNameToSet) = "SHEET NUMBER" Or ParamNameToSet = paramVGLabel1) And isView And Not isViewSheet And matchingParamFound = False And ParamValueToSet <> "" Then
                    'new bit of code for creating view on sheet using supplied sheet number value
                    Dim thisVew As View = TryCast(currentElement, View)
                    ' Placement runs only for a non-sheet view when no parameter on it matched the
                    ' name and a value was given. GlobalSheetElementResult, a shared list filled
                    ' elsewhere, is scanned; entries that are not sheets are skipped and the first
                    ' sheet whose number matches ignoring case receives the view.
                    If Not thisVew Is Nothing Then
                        For Each thisElem As Element In GlobalSheetElementResult
                            Dim thisViewSh As ViewSheet = TryCast(thisElem, ViewSheet)
                            If thisViewSh Is Nothing Then
                                Continue For
                            ElseIf thisViewSh.SheetNumber.ToLower = ParamValueToSet.ToLower Then

                                'ensure view will fit in sheet View Window
                                Dim blPt As New XYZ(0, 0, 0)
                                ' The viewport is created at the sheet origin first and moved into
                                ' place below. This call is outside any Try, so a view Revit
                                ' cannot place raises an exception out of this function.
                                Dim newVport As Viewport = Viewport.Create(MyDoc, thisViewSh.Id, thisVew.Id, blPt)

                                Dim SheetUpperRightPointx As Double = thisViewSh.Outline.Max.U
                                Dim SheetLowerLeftPointy As Double = thisViewSh.Outline.Min.V
                                'convert to sheet coordinates and make sure no views already exist on sheet


                                Dim t As SubTransaction = New SubTransaction(MyDoc)
                                ' A sub-transaction, which requires the caller's open transaction,
                                ' deletes every viewport on the sheet, including the one just
                                ' created, and reads the sheet outline. The rollback restores the
                                ' sheet and the new viewport, and the outline values read inside
                                ' replace those read before.
                                If t.Start = TransactionStatus.Started Then
                                    For Each ViewPort2 As ElementId In thisViewSh.GetAllViewports
                                        MyDoc.Delete(ViewPort2)
                                    Next

                                    Dim tempim As Double = thisViewSh.Outline.Min.U
                                    Dim tempjm As Double = thisViewSh.Outline.Min.V

                                    SheetUpperRightPointx = thisViewSh.Outline.Max.U
                                    SheetLowerLeftPointy = thisViewSh.Outline.Min.V
                                    t.RollBack()
                                End If

                                'Determine center point on sheet

                                'to change location of center of sheet, simply move the resulting element using the original start point

                                Dim vpCenterPoint As XYZ = (newVport.GetBoxOutline.MaximumPoint + newVport.GetBoxOutline.MinimumPoint) / 2

                                Dim viewportWidth As Double
                                Dim viewportHeight As Double

                                ' Width and height come from the new viewport's box outline in
                                ' sheet coordinates; the center used above is the midpoint of that
                                ' same box.
                                viewportWidth = newVport.GetBoxOutline.MaximumPoint.X - newVport.GetBoxOutline.MinimumPoint.X
                                viewportHeight = newVport.GetBoxOutline.MaximumPoint.Y - newVport.GetBoxOutline.MinimumPoint.Y

                                ' Padding in sheet units: 0.6 is subtracted on the right and 0.2
                                ' added at the bottom, whatever the variable names suggest.
                                Dim ysheetpaddingdbl As Double = 0.6
                                Dim xsheetpaddingdbl As Double = 0.2

                                'now calculate new x and y values so view will fit within sheet viewport view window
                                Dim ixvalue As Double = SheetUpperRightPointx - vpCenterPoint.X - viewportWidth / 2 - ysheetpaddingdbl
                                ' MoveElement moves by this vector. Example: sheet outline max U
                                ' 2.75, min V 0; viewport center (0, 0), width 1, height 0.5 gives
                                ' ixvalue = 2.75 − 0 − 0.5 − 0.6 = 1.65 and jyvalue = 0 − 0 + 0.25
                                ' + 0.2 = 0.45. The moved box spans X 1.15 to 2.15 and Y 0.2 to
                                ' 0.7: right edge 0.6 inside the sheet, bottom 0.2 above it.
                                Dim jyvalue As Double = SheetLowerLeftPointy - vpCenterPoint.Y + viewportHeight / 2 + xsheetpaddingdbl

                                blPt = New XYZ(ixvalue, jyvalue, 0)

                                ' The vector is applied to the viewport just created, carrying its
                                ' box to the lower right of the sheet outline.
                                ElementTransformUtils.MoveElement(MyDoc, newVport.Id, blPt)

                                ' Only the first matching sheet receives the view; later sheets
                                ' with the same number are ignored.
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If

            'new output message added for unchanged parameters
            If matchingParamFound = False Then
                ' A name that matched no parameter overwrites any earlier message with this one.
                ' The named branches above never reach this line and return an empty string unless
                ' they returned earlier.
                outputString = "Parameter matching criteria could not be found on one or more elements."
            End If
        End If

        ' An empty string means nothing needed reporting; otherwise the text lists the parameters
        ' that could not be written, or the no-match message.
        Return outputString

    End Function

#End Region


End Class
