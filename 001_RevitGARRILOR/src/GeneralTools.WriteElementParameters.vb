Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.ApplicationServices
Imports System.IO
Imports System.Windows.Media.Imaging
Imports System.Windows
Imports Autodesk.Revit.DB.Architecture

Partial Public Class GeneralTools


#Region "Write Element Parameters"

	Function WriteElementParameters(ByVal currentElement As Element, ByVal TypeInstanceOrBoth As String, _
	  ByVal ExactNameMatch As Boolean, _
	  ByVal ParamNameToSet As String, ByVal ParamValueToSet As String, _
	  ByVal MyTransaction As Transaction, ByVal MyDoc As Document) As String
		Dim strError As String = ""
		Dim sFamOnly As String
		Dim sTypeNameOnly As String
		Dim blSetViewParameter As Boolean
		Dim blSetSheetParameter As Boolean


		If currentElement Is Nothing Then Return "Element does not exist and cannot be modified."
		Dim FamilyAndTypeNames As String
		FamilyAndTypeNames = ""

		sFamOnly = ""
		sTypeNameOnly = ""
		' LabelUtils returns each built-in parameter's display label in the application's current
		' language, so the name checks below accept those labels as well as the fixed English
		' keywords.
		Dim sFamOnlyKey As String = LabelUtils.GetLabelFor(CType(-1001336, BuiltInParameter))
		Dim sTypeNameOnlyKey As String = LabelUtils.GetLabelFor(BuiltInParameter.ELEM_TYPE_PARAM)
		Dim sFam_and_TypeKey As String = LabelUtils.GetLabelFor(BuiltInParameter.ELEM_FAMILY_AND_TYPE_PARAM)
		Dim sCategoryKey As String = LabelUtils.GetLabelFor(BuiltInParameter.ELEM_CATEGORY_PARAM)
		Dim sSheetNumberKey As String = LabelUtils.GetLabelFor(CType(-1006601, BuiltInParameter))

		' Changes the element's type, and is chosen when the name is "element.type", "type" or the
		' localized type label. The comparison ignores case, but the type names matched in this
		' branch must match the value exactly, case included.
		If ParamNameToSet.ToLower = "element.type" Or ParamNameToSet.ToLower = "type" Or ParamNameToSet.ToLower = sTypeNameOnlyKey.ToLower Then
			FamilyAndTypeNames = GetTypeStringFromElement(currentElement, MyDoc)
			' If the text from GetTypeStringFromElement already equals the requested value,
			' nothing is written and the call returns success straight away.
			If FamilyAndTypeNames = ParamValueToSet Then Return ("")
			' GetValidTypes gives the ids of the types this element may be switched to. All three
			' searches below choose only from this set.
			Dim typeIds As ICollection(Of ElementId) = currentElement.GetValidTypes()
			sFamOnly = GetFamilyStringFromElement(currentElement, MyDoc)
			Try
				' Walls and floors take their own path because their type is set through the
				' WallType and FloorType properties. Every other element goes through
				' ChangeTypeId.
				If sFamOnly.ToLower() = "wall" Then
					Dim wlCandidate As Wall = TryCast(currentElement, Wall)
					If wlCandidate Is Nothing Then Exit Try
					Dim wltMatch As WallType = Nothing
					For Each nextTypeId As ElementId In typeIds
						Dim nextWallType As WallType = TryCast(MyDoc.GetElement(nextTypeId), WallType)
						If nextWallType Is Nothing Then Continue For
						If nextWallType.Name = ParamValueToSet Then
							wltMatch = nextWallType
							Exit For
						End If
					Next

					' If no valid wall type has exactly the requested name, the wall's current
					' WallType is renamed instead. Renaming a type changes it for every wall that
					' uses that type, not only this one.
					If wltMatch IsNot Nothing Then
						wlCandidate.WallType = wltMatch
					Else
						wlCandidate.WallType.Name = ParamValueToSet
					End If
				ElseIf sFamOnly.ToLower() = "floor" Then
					Dim flCandidate As Floor = TryCast(currentElement, Floor)
					If flCandidate Is Nothing Then Exit Try
					Dim fltMatch As FloorType = Nothing
					For Each nextTypeId As ElementId In typeIds
						Dim nextFloorType As FloorType = TryCast(MyDoc.GetElement(nextTypeId), FloorType)
						If nextFloorType Is Nothing Then Continue For
						If nextFloorType.Name = ParamValueToSet Then
							fltMatch = nextFloorType
							Exit For
						End If
					Next

					' The floor path mirrors the wall path: it assigns a matching FloorType, and
					' if none matches it renames the current floor type.
					If fltMatch IsNot Nothing Then
						flCandidate.FloorType = fltMatch
					Else
						flCandidate.FloorType.Name = ParamValueToSet
					End If

				Else
					Dim fsMatch As ElementType = Nothing
					For Each nextTypeId As ElementId In typeIds
						Dim testFamOnly As String = GetFamilyStringFromElement(MyDoc.GetElement(nextTypeId), MyDoc)
						' The And joins the two negations, so a candidate is skipped only when its
						' family text differs from the element's and it is also not
						' "annotationsymboltype". Same-family types and annotation symbol types
						' stay eligible.
						If Not sFamOnly = testFamOnly And Not testFamOnly.ToLower() = "annotationsymboltype" Then Continue For
						If MyDoc.GetElement(nextTypeId).Name = ParamValueToSet Then
							fsMatch = MyDoc.GetElement(nextTypeId)
							Exit For
						End If
					Next

					' ChangeTypeId switches only this element to the matched type. The fallback
					' renames the element's current type, which every instance of that type
					' shares.
					If fsMatch IsNot Nothing Then
						currentElement.ChangeTypeId(fsMatch.Id)
					Else
						MyDoc.GetElement(currentElement.GetTypeId).Name = ParamValueToSet
					End If

				End If
			Catch ex As Exception
				Dim s As String = ""
				strError = "Type could not be changed or renamed to '" & ParamValueToSet & "': " & ex.Message
			End Try
			sTypeNameOnly = ""
		ElseIf ParamNameToSet.ToLower = "family" Or ParamNameToSet.ToLower = sFamOnlyKey.ToLower Then
			'no code here available to change the family
			FamilyAndTypeNames = ""
			sFamOnly = ""
			sTypeNameOnly = ""
		ElseIf ParamNameToSet.ToLower = "family and type" Or ParamNameToSet.ToLower = sFam_and_TypeKey.ToLower Then
			'no code here available to change the family and type
			FamilyAndTypeNames = ""
			sFamOnly = ""
			sTypeNameOnly = ""
		ElseIf ParamNameToSet.ToLower = "category" Or ParamNameToSet.ToLower = sCategoryKey.ToLower Then
			'no code here available to change the category
			sTypeNameOnly = ""

		ElseIf ParamNameToSet.ToLower = "space.boundary" Then
			Return ""
		ElseIf ParamNameToSet.ToLower = "worksharing.createdby" Then
			Return ""
		ElseIf ParamNameToSet.ToLower = "worksharing.currentowner" Then
			Return ""
		ElseIf ParamNameToSet.ToLower = "worksharing.lastupdateincentralby" Then
			Return ""
		ElseIf ParamNameToSet.ToLower = "guid" Then
			Return ""
		ElseIf ParamNameToSet.ToLower.StartsWith("space: ") Then
			Return ""
		ElseIf ParamNameToSet.ToLower.StartsWith("room: ") Then
			Return ""
		ElseIf ParamNameToSet.ToLower = "property.host" Then
			Return ""
		ElseIf ParamNameToSet.ToLower = "location.endpointx" Then
			Dim ptXYZ As XYZ
			Dim lcnCurve As LocationCurve
			lcnCurve = TryCast(currentElement.Location, LocationCurve)
			If lcnCurve Is Nothing Then
				ptXYZ = New XYZ(0, 0, 0)
			Else
				ptXYZ = New XYZ(lcnCurve.Curve.GetEndPoint(1).X, lcnCurve.Curve.GetEndPoint(1).Y, lcnCurve.Curve.GetEndPoint(1).Z)
			End If
			' ConvertProjectUnitsToFeet turns the input from project units into the internal foot
			' value, and the result then passes implicitly into CDbl and the XYZ constructor, so
			' it must be numeric text. For example, in a project shown in feet, "20" keeps the
			' start point and sets the end X to 20.
			ParamValueToSet = ConvertProjectUnitsToFeet(ParamValueToSet, MyDoc)
			' Both sides are rounded to 9 decimals so that tiny floating-point noise does not
			' rebuild the curve. An end X of 20.0000000001 against an input of 20 is treated as
			' unchanged.
			If Not Math.Round(ptXYZ.X, 9) = Math.Round(CDbl(ParamValueToSet), 9) Then
				If lcnCurve Is Nothing Then Return "Element has no location curve, so its end point cannot be set."
				Dim ptEnd As XYZ = New XYZ(ParamValueToSet, ptXYZ.Y, ptXYZ.Z)
				Dim lnLine As Line = Line.CreateBound(lcnCurve.Curve.GetEndPoint(0), ptEnd)
				lcnCurve.Curve = lnLine
			End If
		ElseIf ParamNameToSet.ToLower = "location.endpointy" Then
			Dim ptXYZ As XYZ
			Dim lcnCurve As LocationCurve
			lcnCurve = TryCast(currentElement.Location, LocationCurve)
			If lcnCurve Is Nothing Then
				ptXYZ = New XYZ(0, 0, 0)
			Else
				ptXYZ = New XYZ(lcnCurve.Curve.GetEndPoint(1).X, lcnCurve.Curve.GetEndPoint(1).Y, lcnCurve.Curve.GetEndPoint(1).Z)
			End If
			ParamValueToSet = ConvertProjectUnitsToFeet(ParamValueToSet, MyDoc)
			If Not Math.Round(ptXYZ.Y, 9) = Math.Round(CDbl(ParamValueToSet), 9) Then
				If lcnCurve Is Nothing Then Return "Element has no location curve, so its end point cannot be set."
				Dim ptEnd As XYZ = New XYZ(ptXYZ.X, ParamValueToSet, ptXYZ.Z)
				Dim lnLine As Line = Line.CreateBound(lcnCurve.Curve.GetEndPoint(0), ptEnd)
				lcnCurve.Curve = lnLine
			End If
		ElseIf ParamNameToSet.ToLower = "location.endpointz" Then
			Dim ptXYZ As XYZ
			Dim lcnCurve As LocationCurve
			lcnCurve = TryCast(currentElement.Location, LocationCurve)
			If lcnCurve Is Nothing Then
				ptXYZ = New XYZ(0, 0, 0)
			Else
				ptXYZ = New XYZ(lcnCurve.Curve.GetEndPoint(1).X, lcnCurve.Curve.GetEndPoint(1).Y, lcnCurve.Curve.GetEndPoint(1).Z)
			End If
			ParamValueToSet = ConvertProjectUnitsToFeet(ParamValueToSet, MyDoc)
			If Not Math.Round(ptXYZ.Z, 9) = Math.Round(CDbl(ParamValueToSet), 9) Then
				If lcnCurve Is Nothing Then Return "Element has no location curve, so its end point cannot be set."
				Dim ptEnd As XYZ = New XYZ(ptXYZ.X, ptXYZ.Y, ParamValueToSet)
				Dim lnLine As Line = Line.CreateBound(lcnCurve.Curve.GetEndPoint(0), ptEnd)
				lcnCurve.Curve = lnLine
			End If

		ElseIf ParamNameToSet.ToLower = "wall.width" Then
			Return ""
		ElseIf ParamNameToSet.ToLower = "element.pinned" Then
			Try
				currentElement.Pinned = CBool(ParamValueToSet)
			Catch ex As Exception

			End Try
		ElseIf ParamNameToSet.ToLower = "location.x" Or _
		  ParamNameToSet.ToLower = "location.x_vp" Then
			' The reference point is the element's location point, or failing that the start of
			' its location curve, or failing both the origin. A viewport or a tag then overrides
			' it below.
			Dim lcnPoint As LocationPoint = TryCast(currentElement.Location, LocationPoint)
			Dim ptXYZ As XYZ
			If lcnPoint Is Nothing Then
				Dim lcnCurve As LocationCurve
				lcnCurve = TryCast(currentElement.Location, LocationCurve)
				If lcnCurve Is Nothing Then
					ptXYZ = New XYZ(0, 0, 0)
				Else
					ptXYZ = New XYZ(lcnCurve.Curve.GetEndPoint(0).X, lcnCurve.Curve.GetEndPoint(0).Y, lcnCurve.Curve.GetEndPoint(0).Z)
				End If
			Else
				ptXYZ = New XYZ(lcnPoint.Point.X, lcnPoint.Point.Y, lcnPoint.Point.Z)
			End If
			' For a viewport that sits on a sheet, the point to move from is in sheet coordinates.
			' GetViewPositionOnSheet supplies it for "location.x", and the box outline minimum
			' supplies it for "location.x_vp". If no sheet is found, the point from above is kept.
			Dim viewPort As Viewport = TryCast(currentElement, Viewport)
			If viewPort Is Nothing Then
				'do nothing
			Else
				Dim vsContainer As ViewSheet = GetViewSheetFromViewport(viewPort, MyDoc)
				If vsContainer Is Nothing Then
					'do nothing
				ElseIf ParamNameToSet.ToLower = "location.x_vp" Then
					ptXYZ = viewPort.GetBoxOutline.MinimumPoint
				Else
					ptXYZ = GetViewPositionOnSheet(currentElement, vsContainer, True, MyDoc)
				End If
			End If
			' The head of a tag is set directly rather than moved. The tag's own location is not
			' used, and only the head point takes the new X.
			Dim tg As IndependentTag = TryCast(currentElement, IndependentTag)
			If tg IsNot Nothing Then
				ptXYZ = tg.TagHeadPosition
			End If

			ParamValueToSet = ConvertProjectUnitsToFeet(ParamValueToSet, MyDoc)
			' Only X changes. Y and Z come from the reference point, so MoveAtoB receives a purely
			' horizontal displacement. For example, a reference point of (10,5,0) with a value of
			' 12 feet moves the element by (2,0,0).
			Dim ptEnd As XYZ = New XYZ(ParamValueToSet, ptXYZ.Y, ptXYZ.Z)
			If tg IsNot Nothing Then
				tg.TagHeadPosition = ptEnd
			Else
				MoveAtoB(MyDoc, currentElement, ptXYZ, ptEnd)
			End If
			sTypeNameOnly = ""
		ElseIf ParamNameToSet.ToLower = "location.y" Or _
		  ParamNameToSet.ToLower = "location.y_vp" Then
			Dim lcnPoint As LocationPoint = TryCast(currentElement.Location, LocationPoint)
			Dim ptXYZ As XYZ
			If lcnPoint Is Nothing Then
				Dim lcnCurve As LocationCurve
				lcnCurve = TryCast(currentElement.Location, LocationCurve)
				If lcnCurve Is Nothing Then
					ptXYZ = New XYZ(0, 0, 0)
				Else
					ptXYZ = New XYZ(lcnCurve.Curve.GetEndPoint(0).X, lcnCurve.Curve.GetEndPoint(0).Y, lcnCurve.Curve.GetEndPoint(0).Z)
				End If
			Else
				ptXYZ = New XYZ(lcnPoint.Point.X, lcnPoint.Point.Y, lcnPoint.Point.Z)
			End If
			Dim viewPort As Viewport = TryCast(currentElement, Viewport)
			If viewPort Is Nothing Then
				'do nothing
			Else
				Dim vsContainer As ViewSheet = GetViewSheetFromViewport(viewPort, MyDoc)
				If vsContainer Is Nothing Then
					'do nothing
				ElseIf ParamNameToSet.ToLower = "location.y_vp" Then
					ptXYZ = viewPort.GetBoxOutline.MinimumPoint
				Else
					ptXYZ = GetViewPositionOnSheet(currentElement, vsContainer, True, MyDoc)
				End If
			End If
			Dim tg As IndependentTag = TryCast(currentElement, IndependentTag)
			If tg IsNot Nothing Then
				ptXYZ = tg.TagHeadPosition
			End If

			ParamValueToSet = ConvertProjectUnitsToFeet(ParamValueToSet, MyDoc)
			Dim ptEnd As XYZ = New XYZ(ptXYZ.X, ParamValueToSet, ptXYZ.Z)
			If tg IsNot Nothing Then
				tg.TagHeadPosition = ptEnd
			Else
				MoveAtoB(MyDoc, currentElement, ptXYZ, ptEnd)
			End If
			sTypeNameOnly = ""
		ElseIf ParamNameToSet.ToLower = "location.z" Then
			Dim lcnPoint As LocationPoint = TryCast(currentElement.Location, LocationPoint)
			Dim ptXYZ As XYZ
			If lcnPoint Is Nothing Then
				Dim lcnCurve As LocationCurve
				lcnCurve = TryCast(currentElement.Location, LocationCurve)
				If lcnCurve Is Nothing Then
					ptXYZ = New XYZ(0, 0, 0)
				Else
					ptXYZ = New XYZ(lcnCurve.Curve.GetEndPoint(0).X, lcnCurve.Curve.GetEndPoint(0).Y, lcnCurve.Curve.GetEndPoint(0).Z)
				End If
			Else
				ptXYZ = New XYZ(lcnPoint.Point.X, lcnPoint.Point.Y, lcnPoint.Point.Z)
			End If
			Dim viewPort As Viewport = TryCast(currentElement, Viewport)
			If viewPort Is Nothing Then
				'do nothing
			Else
				Dim vsContainer As ViewSheet = GetViewSheetFromViewport(viewPort, MyDoc)
				If vsContainer Is Nothing Then
					'do nothing
				Else
					ptXYZ = GetViewPositionOnSheet(currentElement, vsContainer, True, MyDoc)
				End If
			End If

			ParamValueToSet = ConvertProjectUnitsToFeet(ParamValueToSet, MyDoc)
			Dim ptEnd As XYZ = New XYZ(ptXYZ.X, ptXYZ.Y, ParamValueToSet)
			MoveAtoB(MyDoc, currentElement, ptXYZ, ptEnd)
			sTypeNameOnly = ""
		ElseIf ParamNameToSet.ToLower = "geometry.edges" Then
			'do not write this parameter
		ElseIf ParamNameToSet.ToLower = "geometry.center.x" Then
			'do not write this parameter, only calculate
		ElseIf ParamNameToSet.ToLower = "geometry.center.y" Then
			'do not write this parameter, only calculate
		ElseIf ParamNameToSet.ToLower = "geometry.center.z" Then
			'do not write this parameter, only calculate
		ElseIf ParamNameToSet.ToLower = "project.filepath" Then
			'do not write this parameter
		ElseIf ParamNameToSet.ToLower = "property.isworkplaneflipped" Then
			Dim famInst As FamilyInstance = TryCast(currentElement, FamilyInstance)
			Try
				If famInst IsNot Nothing Then
					famInst.IsWorkPlaneFlipped = CBool(ParamValueToSet)
				End If
			Catch ex As Exception

			End Try
		ElseIf ParamNameToSet.ToLower = "view.visualstyle" Then
			Try
				Dim DspStl As DisplayStyle = DisplayStyle.HLR
				If ParamValueToSet.ToLower = "hidden line" Then
					DspStl = DisplayStyle.HLR
				ElseIf ParamValueToSet.ToLower = "wireframe" Then
					DspStl = DisplayStyle.Wireframe
				ElseIf ParamValueToSet.ToLower = "shaded" Then
					DspStl = DisplayStyle.ShadingWithEdges
				ElseIf ParamValueToSet.ToLower = "consistent colors" Then
					DspStl = DisplayStyle.FlatColors
				ElseIf ParamValueToSet.ToLower = "realistic" Then
					DspStl = DisplayStyle.Realistic
				End If
				' The view types are tried from most to least specific, and each assigns the same
				' DisplayStyle property. The first match stops with Exit Try. Views that reject
				' the style, and elements that are not views, are skipped silently.
				Dim viewPlan As ViewPlan = TryCast(currentElement, ViewPlan)
				If viewPlan IsNot Nothing Then
					viewPlan.DisplayStyle = DspStl
					Exit Try
				End If
				Dim view3d As View3D = TryCast(currentElement, View3D)
				If view3d IsNot Nothing Then
					view3d.DisplayStyle = DspStl
					Exit Try
				End If
				Dim viewSection As ViewSection = TryCast(currentElement, ViewSection)
				If viewSection IsNot Nothing Then
					viewSection.DisplayStyle = DspStl
					Exit Try
				End If
				Dim vw As View = TryCast(currentElement, View)
				If vw IsNot Nothing Then
					vw.DisplayStyle = DspStl
				End If

			Catch ex As Exception

			End Try
		ElseIf ParamNameToSet.ToLower = "elementid" Then
			'do not write this parameter
		ElseIf ParamNameToSet.ToLower = "rotation.degrees" Then
			' An empty value means "leave unchanged". Returning here also keeps the implicit
			' numeric conversion below from failing on empty text.
			If ParamValueToSet = "" Then Return ""
			Dim famInst As FamilyInstance = TryCast(currentElement, FamilyInstance)
			Dim rwla As Double
			If Not famInst Is Nothing Then
				Dim vcaFacing As XYZ = New XYZ
				vcaFacing = famInst.FacingOrientation
				Dim vcaOrientation As XYZ = New XYZ
				vcaOrientation = famInst.HandOrientation
				' When the facing vector is almost vertical (its X and Y both below 0.0001), the
				' hand vector is turned 90 degrees clockwise in plan, (x,y) becomes (y,-x), before
				' the current angle is measured. vcaFacing is then derived from that updated
				' vector, and it is not read again.
				If Math.Abs(vcaFacing.X) < 0.0001 And Math.Abs(vcaFacing.Y) < 0.0001 Then
					vcaOrientation = New XYZ(vcaOrientation.Y, -vcaOrientation.X, vcaOrientation.Z)
					vcaFacing = New XYZ(vcaOrientation.Y, -vcaOrientation.X, vcaOrientation.Z)
				End If
				' Atan2 of the hand direction gives the current plan angle in radians. For
				' example, a hand direction of (1,0) is angle 0, so a value of "90" gives rwla =
				' 90·π/180 − 0 ≈ 1.5708 radians.
				Dim rwlCurrentRotation As Double = Math.Atan2(vcaOrientation.Y, vcaOrientation.X)
				rwla = (ParamValueToSet * Math.PI / 180) - rwlCurrentRotation
				' A difference below 0.0001 radians skips the rotation. The GoTo jumps to the
				' label, and the function returns without error.
				If rwla < 0.0001 And rwla > -0.0001 Then GoTo ExitThisSubImmediately
				Dim ptCfam As XYZ
				Dim lcnFamPoint As LocationPoint
				lcnFamPoint = TryCast(currentElement.Location, LocationPoint)
				If lcnFamPoint Is Nothing Then
					ptCfam = New XYZ(0, 0, 0)
				Else
					ptCfam = New XYZ(lcnFamPoint.Point.X, lcnFamPoint.Point.Y, lcnFamPoint.Point.Z)
				End If
				' The axis is vertical, through the element's location point in plan, so
				' RotateElement turns the element by rwla radians about its own insertion point.
				' If the element has no location point, the axis runs through the origin.
				Dim linAxis As Line = Line.CreateBound( _
				  New XYZ(ptCfam.X, ptCfam.Y, 0), _
				  New XYZ(ptCfam.X, ptCfam.Y, 1))
				ElementTransformUtils.RotateElement(MyDoc, currentElement.Id, linAxis, rwla)
			Else
				' Walls measure their angle from Orientation and rotate about a vertical axis
				' through the start of their location curve. Elements that are neither family
				' instances nor walls are left unchanged, with no message.
				Dim wl As Wall = TryCast(currentElement, Wall)
				If Not wl Is Nothing Then
					Dim vcaOrientation As XYZ = New XYZ
					vcaOrientation = wl.Orientation
					Dim rwlCurrentRotation As Double = Math.Atan2(vcaOrientation.Y, vcaOrientation.X)
					rwla = (ParamValueToSet * Math.PI / 180) - rwlCurrentRotation
					If rwla < 0.0001 And rwla > -0.0001 Then GoTo ExitThisSubImmediately
					Dim ptStart As XYZ
					Dim lcnCurve As LocationCurve
					lcnCurve = TryCast(currentElement.Location, LocationCurve)
					If lcnCurve Is Nothing Then
						ptStart = New XYZ(0, 0, 0)
					Else
						ptStart = New XYZ(lcnCurve.Curve.GetEndPoint(0).X, lcnCurve.Curve.GetEndPoint(0).Y, lcnCurve.Curve.GetEndPoint(0).Z)
					End If
					Dim linAxis As Line = Line.CreateBound( _
					  New XYZ(ptStart.X, ptStart.Y, 0), _
					  New XYZ(ptStart.X, ptStart.Y, 1))
					ElementTransformUtils.RotateElement(MyDoc, currentElement.Id, linAxis, rwla)
				End If
			End If
ExitThisSubImmediately:
			sTypeNameOnly = ""
		Else
			' Any name not reserved above is treated as a parameter name. This flag records
			' whether any type or instance parameter matched, and that drives the final "could not
			' be found" message and the sheet placement.
			Dim blParameterHasBeenUsed As Boolean = False
			If TypeInstanceOrBoth = "Type" Or TypeInstanceOrBoth = "Both" Then
				'loop through all type parameters and attach any that 
				'match the current parameter (ExactNameMatch determines level of precision)
				Dim itPar As ParameterSetIterator = GetTypeParameterSetIterator(currentElement, MyDoc)
				If Not itPar Is Nothing Then
					While itPar.MoveNext
						Dim nextPar As Parameter = CType(itPar.Current, Parameter)
						' In exact mode the names must match apart from case. Otherwise any
						' parameter whose name contains the requested text matches, because InStr
						' returns a non-zero position. In that case every matching parameter is
						' written, so "Height" also hits "Unconnected Height".
						If (ExactNameMatch And UCase(nextPar.Definition.Name) = UCase(ParamNameToSet)) _
						  Or (Not ExactNameMatch And InStr(UCase(nextPar.Definition.Name), UCase(ParamNameToSet))) Then
							blParameterHasBeenUsed = True

							If nextPar.Definition.Name.ToLower = "workset" Then
								'do nothing, cannot set a workset parameter for a type
							Else
								'Add a switch statement for each of the storage types.
								Select Case nextPar.StorageType
									Case StorageType.Double 'the parameter is a number, so only set it if it is numeric and valid
										' An empty value on a parameter that has never had a value
										' is left alone. Otherwise the text is parsed by
										' RegionalConvertToDBLFromText and converted from the
										' parameter's display unit into internal units. For
										' example, "300" on a parameter shown in millimetres
										' becomes 300/304.8 ≈ 0.984 ft.
										Try
											If ParamValueToSet = "" And Not nextPar.HasValue Then
												'do nothing to allow creation of new parameters
												Exit Try
											End If
											Dim varTargetValue As Double = RegionalConvertToDBLFromText(ParamValueToSet)
											Dim varTargetValueInFeet As Double = _
											  UnitUtils.ConvertToInternalUnits(varTargetValue, nextPar.DisplayUnitType)
											' The parameter is written only when the stored value
											' differs, which avoids needless changes to the
											' document.
											If nextPar.AsDouble <> varTargetValueInFeet Then nextPar.Set(varTargetValueInFeet)
										Catch ex As Exception
											' Type-parameter failures assign strError instead of
											' appending to it, so only the last type failure
											' message is kept.
											strError = "Type parameter '" & nextPar.Definition.Name & _
											  "' could not be modified for one or more elements.  It may be protected (grayed out) or of a different input type." & vbNewLine & _
											  "    Expected input type is Double."
										End Try
									Case StorageType.ElementId 'the parameter is to link an element ID
										' Element-id parameters accept "none" or "-1" for an empty
										' reference, a name for the listed level, phase, material,
										' scope box, view and system parameters, or otherwise an
										' id given as "ID:[n]" or as plain digits.
										Try
											Dim elid As ElementId
											Dim reference_level_built_in_par As String = LabelUtils.GetLabelFor(CType(-1001952, BuiltInParameter))
											Dim level_built_in_par As String = LabelUtils.GetLabelFor(CType(-1001383, BuiltInParameter))
											Dim upper_limit_built_in_par As String = LabelUtils.GetLabelFor(CType(-1006922, BuiltInParameter))
											Dim base_level_built_in_par As String = LabelUtils.GetLabelFor(CType(-1001350, BuiltInParameter))
											Dim base_constraint_built_in_par As String = LabelUtils.GetLabelFor(BuiltInParameter.WALL_BASE_CONSTRAINT)
											Dim top_constraint_built_in_par As String = LabelUtils.GetLabelFor(BuiltInParameter.WALL_HEIGHT_TYPE)
											Dim schedule_level_built_in_par As String = LabelUtils.GetLabelFor(CType(-1001365, BuiltInParameter))
											Dim phase_created_built_in_par As String = LabelUtils.GetLabelFor(CType(-1012101, BuiltInParameter))
											Dim scope_box_built_in_par As String = LabelUtils.GetLabelFor(CType(-1012202, BuiltInParameter))
											Dim target_view_built_in_par As String = LabelUtils.GetLabelFor(CType(-1140755, BuiltInParameter))
											Dim view_template_built_in_par As String = LabelUtils.GetLabelFor(CType(-1005176, BuiltInParameter))
											Dim underlay_built_in_par As String = LabelUtils.GetLabelFor(CType(-1005153, BuiltInParameter))
											Dim distribution_system_built_in_par As String = LabelUtils.GetLabelFor(CType(-1140064, BuiltInParameter))
											Dim secondary_distribution_system_built_in_par As String = LabelUtils.GetLabelFor(CType(-1140088, BuiltInParameter))
											Dim loadClassification_built_in_par As String = LabelUtils.GetLabelFor(CType(-1140120, BuiltInParameter))
											Dim phase_built_in_par As String = LabelUtils.GetLabelFor(CType(-1012113, BuiltInParameter))
											Dim material_built_in_par As String = LabelUtils.GetLabelFor(CType(-1002107, BuiltInParameter))
											' "none" in any letter case becomes "-1". That becomes
											' an ElementId of -1, which clears the reference.
											If ParamValueToSet.ToLower = "none" Then ParamValueToSet = "-1"
											If ParamValueToSet = "-1" Then
												elid = New ElementId(CInt(ParamValueToSet))
											Else
												If nextPar.Definition.Name.ToLower = "distribution system" _
												  Or nextPar.Definition.Name.ToLower = "secondary distribution system" _
												  Or nextPar.Definition.Name.ToLower = distribution_system_built_in_par.ToLower _
												  Or nextPar.Definition.Name.ToLower = secondary_distribution_system_built_in_par.ToLower _
												  Or nextPar.Definition.Name.ToLower = "level" _
												  Or nextPar.Definition.Name.ToLower = "reference level" _
												  Or nextPar.Definition.Name.ToLower = "upper limit" _
												  Or nextPar.Definition.Name.ToLower = "base level" _
												  Or nextPar.Definition.Name.ToLower = "base constraint" _
												  Or nextPar.Definition.Name.ToLower = "top constraint" _
												  Or nextPar.Definition.Name.ToLower = "schedule level" _
												  Or nextPar.Definition.Name.ToLower.Contains("load classification") _
												  Or nextPar.Definition.Name.ToLower.Contains("phase") _
												  Or nextPar.Definition.Name.ToLower = "phase demolished" _
												  Or nextPar.Definition.Name.ToLower = "scope box" _
												  Or nextPar.Definition.Name.ToLower = "target view" _
												  Or nextPar.Definition.Name.ToLower = "view template" _
												  Or nextPar.Definition.Name.ToLower = "underlay" _
												  Or nextPar.Definition.Name.ToLower.Contains("material") _
												  Or nextPar.Definition.Name.ToLower = distribution_system_built_in_par.ToLower _
												  Or nextPar.Definition.Name.ToLower = secondary_distribution_system_built_in_par.ToLower _
												  Or nextPar.Definition.Name.ToLower = reference_level_built_in_par.ToLower _
												  Or nextPar.Definition.Name.ToLower = level_built_in_par.ToLower _
												  Or nextPar.Definition.Name.ToLower = upper_limit_built_in_par.ToLower _
												  Or nextPar.Definition.Name.ToLower = base_level_built_in_par.ToLower _
												  Or nextPar.Definition.Name.ToLower = base_constraint_built_in_par.ToLower _
												  Or nextPar.Definition.Name.ToLower = top_constraint_built_in_par.ToLower _
												  Or nextPar.Definition.Name.ToLower = schedule_level_built_in_par.ToLower _
												  Or nextPar.Definition.Name.ToLower.Contains(loadClassification_built_in_par.ToLower) _
												  Or nextPar.Definition.Name.ToLower.Contains(phase_built_in_par.ToLower) _
												  Or nextPar.Definition.Name.ToLower = phase_created_built_in_par.ToLower _
												  Or nextPar.Definition.Name.ToLower = scope_box_built_in_par.ToLower _
												  Or nextPar.Definition.Name.ToLower = target_view_built_in_par.ToLower _
												  Or nextPar.Definition.Name.ToLower = view_template_built_in_par.ToLower _
												  Or nextPar.Definition.Name.ToLower = underlay_built_in_par.ToLower _
												  Or nextPar.Definition.Name.ToLower.Contains(material_built_in_par.ToLower) Then
													' The element to reference is found by its Name,
													' ignoring case, within one category that is chosen
													' from the parameter name. Level-like names, and any
													' name that falls through the else branch, search
													' levels.
													Dim fltr As New FilteredElementCollector(MyDoc)
													Dim fltr_sc As ElementCategoryFilter
													' The tests run in order, so the first rule that
													' matches wins. For example, a name containing both
													' "material" and "phase" searches materials, and
													' "phase demolished" searches the phase category
													' through its "phase" substring.
													If nextPar.Definition.Name.ToLower = "level" _
													  Or nextPar.Definition.Name.ToLower = "reference level" _
													  Or nextPar.Definition.Name.ToLower = "upper limit" _
													  Or nextPar.Definition.Name.ToLower = "base level" _
													  Or nextPar.Definition.Name.ToLower = "base constraint" _
													  Or nextPar.Definition.Name.ToLower = "top constraint" _
													  Or nextPar.Definition.Name.ToLower = "schedule level" _
													  Or nextPar.Definition.Name.ToLower = "underlay" _
													  Or nextPar.Definition.Name.ToLower = reference_level_built_in_par.ToLower _
													  Or nextPar.Definition.Name.ToLower = level_built_in_par.ToLower _
													  Or nextPar.Definition.Name.ToLower = upper_limit_built_in_par.ToLower _
													  Or nextPar.Definition.Name.ToLower = base_level_built_in_par.ToLower _
													  Or nextPar.Definition.Name.ToLower = base_constraint_built_in_par.ToLower _
													  Or nextPar.Definition.Name.ToLower = top_constraint_built_in_par.ToLower _
													  Or nextPar.Definition.Name.ToLower = schedule_level_built_in_par.ToLower _
													  Or nextPar.Definition.Name.ToLower = underlay_built_in_par.ToLower Then
														fltr_sc = New ElementCategoryFilter(BuiltInCategory.OST_Levels)
													ElseIf nextPar.Definition.Name.ToLower.Contains("material") _
													  Or nextPar.Definition.Name.ToLower.Contains(material_built_in_par.ToLower) Then
														fltr_sc = New ElementCategoryFilter(BuiltInCategory.OST_Materials)
													ElseIf nextPar.Definition.Name.ToLower.Contains("load classification") _
													   Or nextPar.Definition.Name.ToLower.Contains(loadClassification_built_in_par.ToLower) Then
														fltr_sc = New ElementCategoryFilter(CType(-2008143, BuiltInCategory))
													ElseIf nextPar.Definition.Name.ToLower.Contains("phase") _
													  Or nextPar.Definition.Name.ToLower.Contains(phase_built_in_par.ToLower) Then
														fltr_sc = New ElementCategoryFilter(CType(-2000112, BuiltInCategory))
													ElseIf nextPar.Definition.Name.ToLower = "scope box" _
													  Or nextPar.Definition.Name.ToLower = scope_box_built_in_par.ToLower Then
														fltr_sc = New ElementCategoryFilter(BuiltInCategory.OST_VolumeOfInterest)
													ElseIf nextPar.Definition.Name.ToLower = "view template" _
													  Or nextPar.Definition.Name.ToLower = "target view" _
													  Or nextPar.Definition.Name.ToLower = view_template_built_in_par.ToLower _
													  Or nextPar.Definition.Name.ToLower = target_view_built_in_par.ToLower Then
														fltr_sc = New ElementCategoryFilter(BuiltInCategory.OST_Views)
													ElseIf nextPar.Definition.Name.ToLower = "distribution system" _
													  Or nextPar.Definition.Name.ToLower = "secondary distribution system" _
													  Or nextPar.Definition.Name.ToLower = distribution_system_built_in_par.ToLower _
													  Or nextPar.Definition.Name.ToLower = secondary_distribution_system_built_in_par.ToLower Then
														fltr_sc = New ElementCategoryFilter(CType(-2008041, BuiltInCategory))
													Else
														fltr_sc = New ElementCategoryFilter(BuiltInCategory.OST_Levels)
													End If
													Dim elms As ICollection(Of Element) = fltr.WherePasses(fltr_sc).ToElements()
													' The first element whose name matches, ignoring
													' case, supplies the id. If none matches, elid is
													' never assigned before the Set call.
													For Each elm As Element In elms
														If elm.Name.ToLower = ParamValueToSet.ToLower Then
															elid = elm.Id
															Exit For
														End If
													Next
												Else
													' The "ID:[" prefix is expected at the start of the
													' text. For example, "ID:[4567]" gives IndexOf("]")
													' = 8 and Substring(4, 4) = "4567". Plain digits
													' skip this step and go straight to CInt.
													If ParamValueToSet.Contains("ID:[") Then
														Dim indexi As Integer
														Dim startId As Integer = 4
														indexi = ParamValueToSet.IndexOf("]")
														ParamValueToSet = ParamValueToSet.Substring(startId, indexi - startId)
													End If
													elid = New ElementId(CInt(ParamValueToSet))
												End If
											End If
											nextPar.Set(elid)
										Catch ex As Exception
											strError = "Type parameter '" & nextPar.Definition.Name & _
											  "' could not be modified for one or more elements.  It may be protected (grayed out) or of a different input type." & vbNewLine & _
											  "    Expected input type is ElementId."
										End Try
									' CInt rounds numeric text and throws on anything else. That
									' throw turns into the Integer message.
									Case StorageType.Integer 'the parameter is to link a number
										Try
											If nextPar.AsInteger <> CInt(ParamValueToSet) Then _
											  nextPar.Set(CInt(ParamValueToSet))
										Catch ex As Exception
											strError = "Type parameter '" & nextPar.Definition.Name & _
											  "' could not be modified for one or more elements.  It may be protected (grayed out) or of a different input type." & vbNewLine & _
											  "    Expected input type is Integer."
										End Try
									' A parameter whose storage type is None is compared and set
									' as text. Any exception from these calls becomes the None
									' message.
									Case StorageType.None 'the parameter is a nothing
										Try
											If nextPar.AsString <> ParamValueToSet Then _
											  nextPar.Set(ParamValueToSet)
										Catch ex As Exception
											strError = "Type parameter '" & nextPar.Definition.Name & _
											  "' could not be modified for one or more elements.  It may be protected (grayed out) or of a different input type." & vbNewLine & _
											  "    Expected input type is None."
										End Try
									Case StorageType.String 'the parameter is to link a string
										Try
											If Not nextPar.AsString = ParamValueToSet Then
												nextPar.Set(ParamValueToSet)
											End If
										Catch ex As Exception
											strError = "Type parameter '" & nextPar.Definition.Name & _
											  "' could not be modified for one or more elements.  It may be protected (grayed out) or of a different input type." & vbNewLine & _
											  "    Expected input type is String."
										End Try
								End Select
							End If
						End If
					End While
				End If
			End If

			' Instance parameters come from the element itself. The two flags record whether it is
			' a view and whether it is a sheet, because a Sheet Number write is treated
			' differently in each case.
			If TypeInstanceOrBoth = "Instance" Or TypeInstanceOrBoth = "Both" Then
				'loop through all instance parameters and attach any that 
				'match the current parameter (ExactNameMatch determines level of precision)
				Dim vw As View = TryCast(currentElement, View)
				If Not vw Is Nothing Then blSetViewParameter = True
				Dim vs As ViewSheet = TryCast(currentElement, ViewSheet)
				If Not vs Is Nothing Then blSetSheetParameter = True
				Dim itPar As ParameterSetIterator = CType(currentElement.Parameters.GetEnumerator, ParameterSetIterator)
				While itPar.MoveNext
					Dim nextPar As Parameter = CType(itPar.Current, Parameter)
					' And binds more tightly than Or, so the parameter whose id text is "-1006601"
					' is excluded only in exact mode. That is the same built-in id whose label is
					' sSheetNumberKey, and skipping it leaves the flag False, which the
					' sheet-placement block below relies on.
					If ((nextPar.Id.ToString <> "-1006601") And ExactNameMatch And UCase(nextPar.Definition.Name) = UCase(ParamNameToSet)) _
					  Or (Not ExactNameMatch And InStr(UCase(nextPar.Definition.Name), UCase(ParamNameToSet))) Then
						blParameterHasBeenUsed = True
						'Add a switch statement for each of the storage types.
						Select Case nextPar.StorageType
							Case StorageType.Double 'the parameter is a number, so only set it if it is numeric and valid
								Try
									' Same rules as the type-parameter Double case. Here, though,
									' a failure appends a new line to strError, so several failing
									' parameters are all reported.
									If ParamValueToSet = "" And Not nextPar.HasValue Then
										'do nothing to allow creation of new parameters
										Exit Try
									End If
									Dim varTargetValue As Double = RegionalConvertToDBLFromText(ParamValueToSet)
									Dim varTargetValueInFeet As Double = _
									  UnitUtils.ConvertToInternalUnits(Val(varTargetValue), nextPar.DisplayUnitType)
									If Not nextPar.AsDouble() = varTargetValueInFeet Then
										nextPar.Set(varTargetValueInFeet)
									End If
								Catch ex As Exception
									If Not strError = "" Then strError = strError & vbNewLine
									strError = strError & "'" & nextPar.Definition.Name & _
									  "' could not be modified for one or more elements.  It may be protected (grayed out) or of a different input type." & vbNewLine & _
									  "    Expected input type is Double."
								End Try

							Case StorageType.ElementId 'the parameter is to link an element ID
								Try
									Dim elid As ElementId
									Dim reference_level_built_in_par As String = LabelUtils.GetLabelFor(CType(-1001952, BuiltInParameter))
									Dim level_built_in_par As String = LabelUtils.GetLabelFor(CType(-1001383, BuiltInParameter))
									Dim upper_limit_built_in_par As String = LabelUtils.GetLabelFor(CType(-1006922, BuiltInParameter))
									Dim base_level_built_in_par As String = LabelUtils.GetLabelFor(CType(-1001350, BuiltInParameter))
									Dim base_constraint_built_in_par As String = LabelUtils.GetLabelFor(BuiltInParameter.WALL_BASE_CONSTRAINT)
									Dim top_constraint_built_in_par As String = LabelUtils.GetLabelFor(BuiltInParameter.WALL_HEIGHT_TYPE)
									Dim schedule_level_built_in_par As String = LabelUtils.GetLabelFor(CType(-1001365, BuiltInParameter))
									Dim phase_created_built_in_par As String = LabelUtils.GetLabelFor(CType(-1012101, BuiltInParameter))
									Dim scope_box_built_in_par As String = LabelUtils.GetLabelFor(CType(-1012202, BuiltInParameter))
									Dim target_view_built_in_par As String = LabelUtils.GetLabelFor(CType(-1140755, BuiltInParameter))
									Dim view_template_built_in_par As String = LabelUtils.GetLabelFor(CType(-1005176, BuiltInParameter))
									Dim underlay_built_in_par As String = LabelUtils.GetLabelFor(CType(-1005153, BuiltInParameter))
									Dim distribution_system_built_in_par As String = LabelUtils.GetLabelFor(CType(-1140064, BuiltInParameter))
									Dim secondary_distribution_system_built_in_par As String = LabelUtils.GetLabelFor(CType(-1140088, BuiltInParameter))
									Dim phase_filter_built_in_par As String = LabelUtils.GetLabelFor(CType(-1012103, BuiltInParameter))
									Dim loadClassification_built_in_par As String = LabelUtils.GetLabelFor(CType(-1140120, BuiltInParameter))
									Dim phase_built_in_par As String = LabelUtils.GetLabelFor(CType(-1012113, BuiltInParameter))
									Dim material_built_in_par As String = LabelUtils.GetLabelFor(CType(-1002107, BuiltInParameter))
									' Same lookup as the type branch, with one more case: the
									' instance-only phase filter label, which is searched by the
									' PhaseFilter class rather than by category.
									If ParamValueToSet.ToLower = "none" Then ParamValueToSet = "-1"
									If ParamValueToSet = "-1" Then
										elid = New ElementId(CInt(ParamValueToSet))
									Else
										If nextPar.Definition.Name.ToLower = "distribution system" _
										  Or nextPar.Definition.Name.ToLower = "secondary distribution system" _
										  Or nextPar.Definition.Name.ToLower = "level" _
										  Or nextPar.Definition.Name.ToLower = "reference level" _
										  Or nextPar.Definition.Name.ToLower = "upper limit" _
										  Or nextPar.Definition.Name.ToLower = "base level" _
										  Or nextPar.Definition.Name.ToLower = "base constraint" _
										  Or nextPar.Definition.Name.ToLower = "top constraint" _
										  Or nextPar.Definition.Name.ToLower = "schedule level" _
										  Or nextPar.Definition.Name.ToLower.Contains("load classification") _
										  Or nextPar.Definition.Name.ToLower.Contains("phase") _
										  Or nextPar.Definition.Name.ToLower = "phase demolished" _
										  Or nextPar.Definition.Name.ToLower = "scope box" _
										  Or nextPar.Definition.Name.ToLower = "target view" _
										  Or nextPar.Definition.Name.ToLower = "view template" _
										  Or nextPar.Definition.Name.ToLower = "underlay" _
										  Or nextPar.Definition.Name.ToLower.Contains("material") _
										  Or nextPar.Definition.Name.ToLower = phase_filter_built_in_par.ToLower _
										  Or nextPar.Definition.Name.ToLower = distribution_system_built_in_par.ToLower _
										  Or nextPar.Definition.Name.ToLower = secondary_distribution_system_built_in_par.ToLower _
										  Or nextPar.Definition.Name.ToLower = reference_level_built_in_par.ToLower _
										  Or nextPar.Definition.Name.ToLower = level_built_in_par.ToLower _
										  Or nextPar.Definition.Name.ToLower = upper_limit_built_in_par.ToLower _
										  Or nextPar.Definition.Name.ToLower = base_level_built_in_par.ToLower _
										  Or nextPar.Definition.Name.ToLower = base_constraint_built_in_par.ToLower _
										  Or nextPar.Definition.Name.ToLower = top_constraint_built_in_par.ToLower _
										  Or nextPar.Definition.Name.ToLower = schedule_level_built_in_par.ToLower _
										  Or nextPar.Definition.Name.ToLower.Contains(loadClassification_built_in_par.ToLower) _
										  Or nextPar.Definition.Name.ToLower.Contains(phase_built_in_par.ToLower) _
										  Or nextPar.Definition.Name.ToLower = phase_created_built_in_par.ToLower _
										  Or nextPar.Definition.Name.ToLower = scope_box_built_in_par.ToLower _
										  Or nextPar.Definition.Name.ToLower = target_view_built_in_par.ToLower _
										  Or nextPar.Definition.Name.ToLower = view_template_built_in_par.ToLower _
										  Or nextPar.Definition.Name.ToLower = underlay_built_in_par.ToLower _
										  Or nextPar.Definition.Name.ToLower.Contains(material_built_in_par.ToLower) Then
											Dim fltr As New FilteredElementCollector(MyDoc)
											Dim elms As ICollection(Of Element)
											' The phase filter test comes before the category
											' rules, so this parameter does not fall into the
											' "phase" substring rule that searches the phase
											' category.
											If nextPar.Definition.Name.ToLower = phase_filter_built_in_par.ToLower Then
												Dim fltr_cls As New ElementClassFilter(GetType(PhaseFilter), False)
												elms = fltr.WherePasses(fltr_cls).ToElements()
											Else
												Dim fltr_sc As ElementCategoryFilter
												If nextPar.Definition.Name.ToLower = "level" _
												  Or nextPar.Definition.Name.ToLower = "reference level" _
												  Or nextPar.Definition.Name.ToLower = "upper limit" _
												  Or nextPar.Definition.Name.ToLower = "base level" _
												  Or nextPar.Definition.Name.ToLower = "base constraint" _
												  Or nextPar.Definition.Name.ToLower = "top constraint" _
												  Or nextPar.Definition.Name.ToLower = "schedule level" _
												  Or nextPar.Definition.Name.ToLower = "underlay" _
												  Or nextPar.Definition.Name.ToLower = reference_level_built_in_par.ToLower _
												  Or nextPar.Definition.Name.ToLower = level_built_in_par.ToLower _
												  Or nextPar.Definition.Name.ToLower = upper_limit_built_in_par.ToLower _
												  Or nextPar.Definition.Name.ToLower = base_level_built_in_par.ToLower _
												  Or nextPar.Definition.Name.ToLower = base_constraint_built_in_par.ToLower _
												  Or nextPar.Definition.Name.ToLower = top_constraint_built_in_par.ToLower _
												  Or nextPar.Definition.Name.ToLower = schedule_level_built_in_par.ToLower _
												  Or nextPar.Definition.Name.ToLower = underlay_built_in_par.ToLower Then
													fltr_sc = New ElementCategoryFilter(BuiltInCategory.OST_Levels)
												ElseIf nextPar.Definition.Name.ToLower.Contains("material") _
												  Or nextPar.Definition.Name.ToLower.Contains(material_built_in_par.ToLower) Then
													fltr_sc = New ElementCategoryFilter(BuiltInCategory.OST_Materials)
												ElseIf nextPar.Definition.Name.ToLower.Contains("load classification") _
												  Or nextPar.Definition.Name.ToLower.Contains(loadClassification_built_in_par.ToLower) Then
													fltr_sc = New ElementCategoryFilter(CType(-2008143, BuiltInCategory))
												ElseIf nextPar.Definition.Name.ToLower.Contains("phase") _
												  Or nextPar.Definition.Name.ToLower.Contains(phase_built_in_par.ToLower) Then
													fltr_sc = New ElementCategoryFilter(CType(-2000112, BuiltInCategory))
												ElseIf nextPar.Definition.Name.ToLower = "scope box" _
												  Or nextPar.Definition.Name.ToLower = scope_box_built_in_par.ToLower Then
													fltr_sc = New ElementCategoryFilter(BuiltInCategory.OST_VolumeOfInterest)
												ElseIf nextPar.Definition.Name.ToLower = "view template" _
												  Or nextPar.Definition.Name.ToLower = "target view" _
												  Or nextPar.Definition.Name.ToLower = view_template_built_in_par.ToLower _
												  Or nextPar.Definition.Name.ToLower = target_view_built_in_par.ToLower Then
													fltr_sc = New ElementCategoryFilter(BuiltInCategory.OST_Views)
												ElseIf nextPar.Definition.Name.ToLower = "distribution system" _
												  Or nextPar.Definition.Name.ToLower = "secondary distribution system" _
												  Or nextPar.Definition.Name.ToLower = distribution_system_built_in_par.ToLower _
												  Or nextPar.Definition.Name.ToLower = secondary_distribution_system_built_in_par.ToLower Then
													fltr_sc = New ElementCategoryFilter(CType(-2008041, BuiltInCategory))
												Else
													fltr_sc = New ElementCategoryFilter(BuiltInCategory.OST_Levels)
												End If
												elms = fltr.WherePasses(fltr_sc).ToElements()
											End If
											For Each elm As Element In elms
												If elm.Name.ToLower = ParamValueToSet.ToLower Then
													elid = elm.Id
													Exit For
												End If
											Next
										Else
											If ParamValueToSet.Contains("ID:[") Then
												Dim indexi As Integer
												Dim startId As Integer = 4
												indexi = ParamValueToSet.IndexOf("]")
												ParamValueToSet = ParamValueToSet.Substring(startId, indexi - startId)
											End If
											elid = New ElementId(CInt(ParamValueToSet))
										End If
									End If
									nextPar.Set(elid)
								Catch ex As Exception
									If Not strError = "" Then strError = strError & vbNewLine
									strError = strError & "'" & nextPar.Definition.Name & _
									  "' could not be modified for one or more elements.  It may be protected (grayed out) or of a different input type." & vbNewLine & _
									  "    Expected input type is ElementId."
								End Try
							Case StorageType.Integer 'the parameter is to link a number
								Try
									' Readable names are turned into the integer codes that these
									' parameters store. For example, "Fine" detail level becomes
									' "3" and "Plumbing" discipline becomes "16". Values that are
									' not recognised pass through to CInt unchanged.
									If nextPar.Definition.Name.ToLower = "discipline" Then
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
									ElseIf nextPar.Definition.Name.ToLower = "detail level" Then
										If ParamValueToSet.ToLower = "coarse" Then
											ParamValueToSet = "1"
										ElseIf ParamValueToSet.ToLower = "medium" Then
											ParamValueToSet = "2"
										ElseIf ParamValueToSet.ToLower = "fine" Then
											ParamValueToSet = "3"
										End If
									ElseIf nextPar.Definition.Name.ToLower = "underlay orientation" Then
										If ParamValueToSet.ToLower = "plan" Then
											ParamValueToSet = "0"
										ElseIf ParamValueToSet.ToLower = "reflected ceiling plan" Then
											ParamValueToSet = "1"
										End If
									End If

									' A workset is given by name and stored as the workset's
									' integer id. The kinds are searched in a fixed order, 4, 2,
									' 3, 0 and then 1, and the first name match, ignoring case,
									' ends the search.
									If nextPar.Definition.Name.ToLower = "workset" Then
										Dim wksts As FilteredWorksetCollector
										Dim wkst_p As Workset
										Dim blWorksetFound As Boolean = False
										wksts = New FilteredWorksetCollector(MyDoc)
										wksts.OfKind(CType(4, WorksetKind))
										For Each wkst_p In wksts
											If wkst_p.Kind = CType(4, WorksetKind) _
											  AndAlso wkst_p.Name.ToLower = ParamValueToSet.ToLower Then
												If nextPar.AsInteger <> wkst_p.Id.IntegerValue Then
													nextPar.Set(wkst_p.Id.IntegerValue)
												End If
												blWorksetFound = True
												Exit For
											End If
										Next
										' A name match in kind 2 ends the search without writing
										' the parameter, so the later kinds are never tried for
										' that name.
										If Not blWorksetFound Then
											wksts = New FilteredWorksetCollector(MyDoc)
											wksts.OfKind(CType(2, WorksetKind))
											For Each wkst_p In wksts
												If wkst_p.Kind = CType(2, WorksetKind) _
												  AndAlso wkst_p.Name.ToLower = ParamValueToSet.ToLower Then
													blWorksetFound = True
													Exit For
												End If
											Next
										End If
										If Not blWorksetFound Then
											wksts = New FilteredWorksetCollector(MyDoc)
											wksts.OfKind(CType(3, WorksetKind))
											For Each wkst_p In wksts
												If wkst_p.Kind = CType(3, WorksetKind) _
												  AndAlso wkst_p.Name.ToLower = ParamValueToSet.ToLower Then
													If nextPar.AsInteger <> wkst_p.Id.IntegerValue Then
														nextPar.Set(wkst_p.Id.IntegerValue)
													End If
													blWorksetFound = True
													Exit For
												End If
											Next
										End If
										If Not blWorksetFound Then
											wksts = New FilteredWorksetCollector(MyDoc)
											wksts.OfKind(CType(0, WorksetKind))
											For Each wkst_p In wksts
												If wkst_p.Kind = CType(0, WorksetKind) _
												  AndAlso wkst_p.Name.ToLower = ParamValueToSet.ToLower Then
													If nextPar.AsInteger <> wkst_p.Id.IntegerValue Then
														nextPar.Set(wkst_p.Id.IntegerValue)
													End If
													blWorksetFound = True
													Exit For
												End If
											Next
										End If
										' If no kind matched, kind 1 is tried last. If that also
										' fails, the parameter stays unchanged and no message is
										' added.
										If blWorksetFound Then
											Exit Try
										End If
										wksts = New FilteredWorksetCollector(MyDoc)
										wksts.OfKind(CType(1, WorksetKind))
										For Each wkst_p In wksts
											If wkst_p.Kind = CType(1, WorksetKind) _
											  AndAlso wkst_p.Name.ToLower = ParamValueToSet.ToLower Then
												If nextPar.AsInteger <> wkst_p.Id.IntegerValue Then
													nextPar.Set(wkst_p.Id.IntegerValue)
												End If
												blWorksetFound = True
												Exit For
											End If
										Next
									Else
										' Any other integer parameter takes the value, after the
										' name mapping above, and it is written only when it
										' differs.
										If nextPar.AsInteger <> CInt(ParamValueToSet) Then _
										  nextPar.Set(CInt(ParamValueToSet))
									End If
								Catch ex As Exception
									If Not strError = "" Then strError = strError & vbNewLine
									strError = strError & "'" & nextPar.Definition.Name & _
									  "' could not be modified for one or more elements.  It may be protected (grayed out) or of a different input type." & vbNewLine & _
									  "    Expected input type is Integer."
								End Try
							Case StorageType.None 'the parameter is a nothing
								Try
									If Not nextPar.AsString = ParamValueToSet Then _
									  nextPar.Set(ParamValueToSet)
								Catch ex As Exception
									If Not strError = "" Then strError = strError & vbNewLine
									strError = strError & "'" & nextPar.Definition.Name & _
									  "' could not be modified for one or more elements.  It may be protected (grayed out) or of a different input type." & vbNewLine & _
									  "    Expected input type is None."
								End Try
							Case StorageType.String 'the parameter is to link a string
								Try
									' On a view that is not a sheet, a Sheet Number write is
									' skipped here. Such a view cannot take that value, and the
									' block after the loop handles it by placing the view on a
									' sheet.
									If UCase(ParamNameToSet) = "SHEET NUMBER" Or ParamNameToSet = sSheetNumberKey Then
										If blSetViewParameter Then
											If Not blSetSheetParameter Then
												Exit Try
											End If
										End If
									End If
									If Not nextPar.AsString = ParamValueToSet Then
										nextPar.Set(ParamValueToSet)
									End If
								Catch ex As Exception
									If Not strError = "" Then strError = strError & vbNewLine
									strError = strError & "'" & nextPar.Definition.Name & _
									  "' could not be modified for one or more elements.  It may be protected (grayed out) or of a different input type." & vbNewLine & _
									  "    Expected input type is String."
								End Try
						End Select
					End If
				End While
				' Places the view on the sheet whose number equals the value. This only happens
				' when the name asked for a sheet number, the element is a view but not a sheet,
				' no parameter matched, and the value is not empty.
				If (UCase(ParamNameToSet) = "SHEET NUMBER" Or ParamNameToSet = sSheetNumberKey) AndAlso _
				  blSetViewParameter AndAlso Not blSetSheetParameter AndAlso Not blParameterHasBeenUsed _
				   AndAlso Not ParamValueToSet = "" Then
					If TypeOf (currentElement) Is View Then
						'find if there is a matching viewsheet under currentElement.ID.IntegerValue
						If GlobalSheetElementResult Is Nothing Then
							Dim fltrCat As ElementCategoryFilter
							fltrCat = New ElementCategoryFilter(BuiltInCategory.OST_Sheets)
							Dim fltrClass1 As ElementClassFilter
							' The True argument inverts the class filter, so the combined filter
							' keeps elements in the sheet category that are not types, which are
							' the sheet views themselves.
							fltrClass1 = New ElementClassFilter(GetType(ElementType), True)
							Dim fltrCombo As LogicalAndFilter
							fltrCombo = New LogicalAndFilter(fltrCat, fltrClass1)
							Dim vwtCollection1 As FilteredElementCollector
							vwtCollection1 = New FilteredElementCollector(MyDoc)
							GlobalSheetElementResult = vwtCollection1.WherePasses(fltrCombo).ToElements()
						End If
						For Each el As Element In GlobalSheetElementResult
							Dim vsTarget As ViewSheet = TryCast(el, ViewSheet)
							If vsTarget Is Nothing Then Continue For
							' The sheet number is compared ignoring case. Only the first matching
							' sheet gets the viewport, because of the Exit For.
							If vsTarget.SheetNumber.ToLower = ParamValueToSet.ToLower Then
								Dim ptInView As XYZ = New XYZ(0, 0, 0)
								' The viewport is created at the sheet origin first, and its box
								' outline is then used to move it into the lower-right corner.
								Dim vpPort As Viewport = Viewport.Create(MyDoc, vsTarget.Id, TryCast(currentElement, View).Id, ptInView)
								Dim dbRightX As Double = vsTarget.Outline.Max.U
								Dim dbBottomY As Double = vsTarget.Outline.Min.V
								' The sub-transaction deletes every viewport on the sheet, reads
								' the sheet outline without them, and then rolls back. The
								' rollback restores all the viewports, the new one included, so
								' only the measured values survive.
								Dim sbT1 As SubTransaction = New SubTransaction(MyDoc)
								If sbT1.Start = TransactionStatus.Started Then
									For Each vp As ElementId In vsTarget.GetAllViewports()
										MyDoc.Delete(vp)
									Next
									Dim dbControlX As Double = vsTarget.Outline.Min.U
									Dim dbControlY As Double = vsTarget.Outline.Min.V
									dbRightX = vsTarget.Outline.Max.U
									dbBottomY = vsTarget.Outline.Min.V
									sbT1.RollBack()
								End If
								Dim ptCenter As XYZ = (vpPort.GetBoxOutline.MaximumPoint + vpPort.GetBoxOutline.MinimumPoint) / 2
								Dim dbVPWidth As Double = vpPort.GetBoxOutline.MaximumPoint.X - vpPort.GetBoxOutline.MinimumPoint.X
								Dim dbVPHeight As Double = vpPort.GetBoxOutline.MaximumPoint.Y - vpPort.GetBoxOutline.MinimumPoint.Y
								Dim dbBottomSpacing As Double = 0.2
								Dim dbRightSpacing As Double = 0.6
								' The offsets move the viewport's centre so that its right edge
								' sits 0.6 ft inside the outline's right edge and its bottom edge
								' sits 0.2 ft above the outline's bottom. For example, with Max.U
								' 3.5, Min.V 0 and a box 1 × 0.8 centred at (0,0), the move is
								' (2.4, 0.6).
								Dim dbNewX As Double = dbRightX - ptCenter.X - dbVPWidth / 2 - dbRightSpacing
								Dim dbDeltaY As Double = dbBottomY - ptCenter.Y + dbVPHeight / 2 + dbBottomSpacing
								ptInView = New XYZ(dbNewX, dbDeltaY, 0)
								ElementTransformUtils.MoveElement(MyDoc, vpPort.Id, ptInView)
								blParameterHasBeenUsed = True
								Exit For
							End If
						Next
					End If
				End If
			End If

			' When nothing matched in either pass, this message replaces strError. The
			' sheet-placement path above sets the flag once the view is placed on a sheet.
			If blParameterHasBeenUsed = False Then
				strError = "Parameter matching criteria could not be found on one or more elements."
			End If
		End If
		' An empty string means the value was applied, or the name was deliberately ignored.
		' Otherwise the text lists failures for the caller to show.
		Return strError
	End Function

#End Region


End Class
