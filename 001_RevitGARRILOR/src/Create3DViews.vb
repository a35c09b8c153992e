Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.Attributes
Imports System.Windows.Forms
''' <summary>
''' Builds a named 3D isometric view with a section box and makes it the active view. It does this
''' for the active plan's level, or for every level when no mode is given or the plan has no level.
''' Execute reads its mode from the incoming message text. It takes the box's X and Y extents from a
''' drawn region, the selection, the first element of a fixed category, or the active view's
''' contents, then takes Z from the level and the nearest level above. Each view is made in its own
''' transaction and replaces any view of the same name. RotatePointAroundAnother serves the
''' drawn-region mode by turning the dragged corner into the plan's own axes.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual), _
 Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual), _
 Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
Public Class Create3DViews
    Implements Autodesk.Revit.UI.IExternalCommand
    ''' <summary>
    ''' Returns Succeeded whenever it reaches the end, even after an error message has been shown.
    ''' The early exits for a wrong view, an empty selection or a cancelled pick end the command
    ''' before any view is created.
    ''' </summary>
    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim uiapp As UIApplication = revit.Application
        Dim doc As Document = uiapp.ActiveUIDocument.Document
        Dim uidoc As UIDocument = uiapp.ActiveUIDocument
        Dim activeView3dlevel As View3D
        Dim minX, maxX, minY, maxY, minZ, maxZ As Double
        Try
            ' Only the view types listed here are rejected, among them the value cast from 214.
            ' Plan views are absent from the list and pass, which matters because the level name
            ' and the fallback extents below come from the active view.
            If doc.ActiveView.ViewType = ViewType.ColumnSchedule _
                Or doc.ActiveView.ViewType = ViewType.CostReport _
                Or doc.ActiveView.ViewType = ViewType.Detail _
                Or doc.ActiveView.ViewType = ViewType.DraftingView _
                Or doc.ActiveView.ViewType = ViewType.DrawingSheet _
                Or doc.ActiveView.ViewType = ViewType.Elevation _
                Or doc.ActiveView.ViewType = 214 _
                Or doc.ActiveView.ViewType = ViewType.Legend _
                Or doc.ActiveView.ViewType = ViewType.LoadsReport _
                Or doc.ActiveView.ViewType = ViewType.PanelSchedule _
                Or doc.ActiveView.ViewType = ViewType.PresureLossReport _
                Or doc.ActiveView.ViewType = ViewType.ProjectBrowser _
                Or doc.ActiveView.ViewType = ViewType.Rendering _
                Or doc.ActiveView.ViewType = ViewType.Report _
                Or doc.ActiveView.ViewType = ViewType.Schedule _
                Or doc.ActiveView.ViewType = ViewType.Section _
                Or doc.ActiveView.ViewType = ViewType.SystemBrowser _
                Or doc.ActiveView.ViewType = ViewType.ThreeD _
                Or doc.ActiveView.ViewType = ViewType.Undefined _
                Or doc.ActiveView.ViewType = ViewType.Walkthrough Then
                MsgBox("Please activate a floor plan view to use this tool.", vbOKOnly, "Activate Compatible View")
                Exit Function
            End If


            Dim ViewType3d As Integer = 4 ' ThreeD View

            Dim viewFamilyTypeId As ElementId
            Dim viewFamilyTypeRaw As ViewFamilyType

            Dim collector As FilteredElementCollector
            collector = New FilteredElementCollector(doc)

            Dim elementTypes As ICollection(Of Element) = collector.OfClass(GetType(ViewFamilyType)).ToElements

            ' Takes the first view family type of the three-dimensional family. Its id is what
            ' CreateIsometric needs for every view made below.
            For Each elem As Element In elementTypes
                Dim viewFamilyType As ViewFamilyType = TryCast(elem, ViewFamilyType)

                If viewFamilyType.ViewFamily = ViewFamily.ThreeDimensional Then
                    viewFamilyTypeId = viewFamilyType.Id
                    viewFamilyTypeRaw = viewFamilyType
                    Exit For
                End If
            Next
            Dim Util As New GARRILOR.GeneralTools
            ' TempBound becomes the bounding box, in the active view, of the first element in this
            ' category. BoundingBox can return Nothing there, which leaves TempBound empty so the
            ' later extent branches are used instead.
            Dim BoundingElemSet As ElementSet = Util.GetElementSetFromCategory(doc, CType(-2001352, BuiltInCategory))
            Dim SampleLevel As Element
            Dim TempBound As BoundingBoxXYZ = Nothing
            ' Only the first element is looked at, because both branches leave the loop. An
            ' exception is shown but not rethrown, so the command goes on without TempBound.
            For Each SampleLevel In BoundingElemSet
                Try
                    TempBound = SampleLevel.BoundingBox(doc.ActiveView)
                    Exit For
                Catch ex As Exception
                    MsgBox(ex.Message)
                    Exit For
                End Try
            Next


            ' Every level in the document. The view loop iterates over these and also searches
            ' them for the next level up.
            Dim BuildingsFloorsElemSet As ElementSet = Util.GetElementSetFromCategory(doc, BuiltInCategory.OST_Levels)
            Dim CreateViewForFloors As Boolean = False
            Dim CreateViewForCeilings As Boolean = False
            Dim DrawViewManually As Boolean = False
            Dim SelectedItemsOption As Boolean = False
            ' The mode arrives in the message argument. Any other text leaves every flag False;
            ' the name filter below is then skipped, so one view with the plain section box name
            ' is made for every level.
            If message = "LevelOnly" Then
                CreateViewForFloors = True
            ElseIf message = "Ceiling" Then
                CreateViewForCeilings = True
            ElseIf message = "DrawBox" Then
                DrawViewManually = True
            ElseIf message = "SelectedItems" Then
                SelectedItemsOption = True
            End If
            ' DrawnBoxSelection stays Nothing unless a region is drawn, and later branches test it
            ' rather than DrawViewManually. basepoint stays at the origin in the other modes.
            Dim DrawnBoxSelection As PickedBox = Nothing
            Dim basepoint As XYZ = XYZ.Zero

            If DrawViewManually = True Then
                Dim Promptm As New ModelessMessage("Click and drag to select a region" & vbNewLine & vbNewLine & "Note: This message can be ignored and will automatically close.", "Select Region for 3D Section", 0.75, 3)
                Promptm.StartPosition = FormStartPosition.Manual
                Try
                    ' Puts the prompt in the bottom-right corner of the working area of the screen
                    ' that holds it. A failure here only leaves the form at its default position.
                    Dim sa As Drawing.Rectangle = Screen.GetWorkingArea(Promptm)
                    Promptm.Location = New Drawing.Point(sa.Right - Promptm.Size.Width, sa.Bottom - Promptm.Size.Height)
                Catch ex As Exception
                    Dim msg = ex.Message

                End Try
                Promptm.Show()

                Try
                    ' Cancelling or failing the pick throws, and the command then ends with no
                    ' transaction started and no view made.
                    DrawnBoxSelection = uiapp.ActiveUIDocument.Selection.PickBox(PickBoxStyle.Directional)
                Catch ex As Exception
                    Dim msg = ex.Message
                    Exit Function
                End Try
                Dim TransRotateAngle As Double
                Dim vrPlan As XYZ = uidoc.ActiveView.RightDirection
                ' This is the angle that turns the plan's right direction onto the model X axis.
                ' For a right direction of (0, 1, 0) it is -Atan2(1, 0) = -90 degrees, and
                ' rotating (0, 1) by that gives (1, 0).
                TransRotateAngle = -Math.Atan2(vrPlan.Y, vrPlan.X)
                basepoint = DrawnBoxSelection.Min

                ' Only the far corner is turned about the drag's start corner, so the two corners
                ' now lie in the plan's own axes. The section box transform further down turns the
                ' box back by the opposite angle about the same point.
                Dim PointRotated As XYZ = RotatePointAroundAnother(basepoint, DrawnBoxSelection.Max, TransRotateAngle)
                DrawnBoxSelection.Max = PointRotated
                ' Sorts each axis so min is below max whichever way the user dragged. Z is not
                ' taken from the picked box, because the level elevations supply it.
                If DrawnBoxSelection.Min.X < DrawnBoxSelection.Max.X Then
                    minX = DrawnBoxSelection.Min.X
                    maxX = DrawnBoxSelection.Max.X
                Else
                    maxX = DrawnBoxSelection.Min.X
                    minX = DrawnBoxSelection.Max.X
                End If
                If DrawnBoxSelection.Min.Y < DrawnBoxSelection.Max.Y Then
                    minY = DrawnBoxSelection.Min.Y
                    maxY = DrawnBoxSelection.Max.Y
                Else
                    maxY = DrawnBoxSelection.Min.Y
                    minY = DrawnBoxSelection.Max.Y
                End If
            ElseIf SelectedItemsOption = True Then
                ' Selection mode takes all three axes from the union of the selected elements'
                ' boxes in the active view, so levels play no part in its extents.
                Dim SelectedContainer As ElementSet = uidoc.Selection.Elements
                If SelectedContainer.IsEmpty Then
                    MsgBox("Select elements first.", vbOKOnly, "3D View Creator")
                    Exit Function
                End If
                ' The first usable box seeds all six extents and later boxes only widen them. For
                ' example, X spans of 0..5 and 3..8 give minX 0 and maxX 8. Elements with no
                ' category or no box in this view are skipped.
                Dim IsFirstRun As Boolean = True


                For Each elem As Element In SelectedContainer
                    If elem.Category Is Nothing Then
                        Continue For
                    End If
                    Dim bbox As BoundingBoxXYZ = elem.BoundingBox(doc.ActiveView)

                    If bbox Is Nothing Then
                        Continue For
                    End If
                    If IsFirstRun = True Then
                        minX = bbox.Min.X
                        maxX = bbox.Max.X
                        minY = bbox.Min.Y
                        maxY = bbox.Max.Y

                        minZ = bbox.Min.Z
                        maxZ = bbox.Max.Z


                        IsFirstRun = False
                    Else
                        If bbox.Max.X > maxX Then
                            maxX = bbox.Max.X
                        End If
                        If bbox.Min.X < minX Then
                            minX = bbox.Min.X
                        End If

                        If bbox.Max.Y > maxY Then
                            maxY = bbox.Max.Y
                        End If
                        If bbox.Min.Y < minY Then
                            minY = bbox.Min.Y
                        End If

                        If bbox.Max.Z > maxZ Then
                            maxZ = bbox.Max.Z
                        End If
                        If bbox.Min.Z < minZ Then
                            minZ = bbox.Min.Z
                        End If
                    End If
                Next
            End If
            ' These are the fallback XY extents, used when there is no drawn box, no selection and
            ' no TempBound. Once the view's elements are scanned, the Floors pair holds X bounds
            ' and the Ceilings pair holds Y bounds.
            Dim ElevationBelowOffsetFloors As Double = -100
            Dim ElevationAboveOffsetFloors As Double = 300

            Dim ElevationBelowOffsetCeilings As Double = -100
            Dim ElevationAboveOffsetCeilings As Double = 300
            Dim UseCustomName As String = ""
            ' Only a view tied to a level sets the name filter and rescans the extents. Otherwise
            ' the -100 and 300 defaults above stay as they are, with no padding.
            If Not doc.ActiveView.GenLevel Is Nothing Then
                UseCustomName = doc.ActiveView.GenLevel.Name
                Dim IsFirstRun As Boolean = True
                Try
                    ' Collects the elements in the active view and takes the union of their boxes.
                    ' An exception stops the scan and keeps whatever extents were reached by then.
                    Dim collector2 = New FilteredElementCollector(doc, doc.ActiveView.Id)
                    Dim ViewElements As IList = collector2.ToElements

                    For Each elem As Element In ViewElements
                        If elem.Category Is Nothing Then
                            Continue For
                        End If
                        Dim bbox As BoundingBoxXYZ = elem.BoundingBox(doc.ActiveView)

                        If bbox Is Nothing Then
                            Continue For
                        End If
                        If IsFirstRun = True Then
                            ElevationBelowOffsetFloors = bbox.Min.X
                            ElevationAboveOffsetFloors = bbox.Max.X
                            ElevationBelowOffsetCeilings = bbox.Min.Y
                            ElevationAboveOffsetCeilings = bbox.Max.Y
                            IsFirstRun = False
                        Else
                            If bbox.Max.X > ElevationAboveOffsetFloors Then
                                ElevationAboveOffsetFloors = bbox.Max.X
                            End If
                            If bbox.Min.X < ElevationBelowOffsetFloors Then
                                ElevationBelowOffsetFloors = bbox.Min.X
                            End If

                            If bbox.Max.Y > ElevationAboveOffsetCeilings Then
                                ElevationAboveOffsetCeilings = bbox.Max.Y
                            End If
                            If bbox.Min.Y < ElevationBelowOffsetCeilings Then
                                ElevationBelowOffsetCeilings = bbox.Min.Y
                            End If

                        End If
                    Next
                Catch ex As Exception
                    Dim msg = ""

                End Try
                ' Pads each extent by 10 on both sides, so elements spanning X 0 to 50 give X
                ' bounds of -10 to 60.
                ElevationBelowOffsetFloors = ElevationBelowOffsetFloors - 10
                ElevationAboveOffsetFloors = ElevationAboveOffsetFloors + 10
                ElevationBelowOffsetCeilings = ElevationBelowOffsetCeilings - 10
                ElevationAboveOffsetCeilings = ElevationAboveOffsetCeilings + 10

            End If
            ' One Transaction object is reused, started and committed once per level, so each view
            ' is its own undo step. A failure leaves only the current level's uncommitted changes,
            ' which the Using block discards.
            Using t As New Transaction(doc, "Create view")
                For Each LevelElem As Element In BuildingsFloorsElemSet
                    Dim singleLevel As Level = TryCast(LevelElem, Level)
                    ' When a mode is set and a level name is known, every level except the active
                    ' view's is skipped. TryCast assumes each element here is a Level.
                    If (CreateViewForFloors Or CreateViewForCeilings Or DrawViewManually Or SelectedItemsOption) And Not UseCustomName = "" Then
                        If (singleLevel.Name) <> UseCustomName Then
                            Continue For
                        End If
                    End If

                    t.Start()
                    activeView3dlevel = View3D.CreateIsometric(doc, viewFamilyTypeId)

                    Dim DependentIsTrue As Boolean = False
                    ' The new view's type is the element that holds the dependency parameter, so
                    ' that element is the one checked out and edited.
                    Dim ArbitraryElem As Element = doc.GetElement(activeView3dlevel.GetTypeId)


                    Dim EId As New List(Of ElementId)
                    EId.Add(ArbitraryElem.Id)


                    Dim CheckOutSuccess As Boolean = False


                    ' In a workshared file the type is checked out before its parameter is
                    ' changed. A failed or empty checkout leaves the parameter alone and keeps the
                    ' view as first created.
                    If doc.IsWorkshared Then

                        Try
                            ' take ownership of the view type
                            Dim checkoutIds As ICollection(Of ElementId) = WorksharingUtils.CheckoutElements(doc, EId)

                            ' Check that the checkout was successful
                            If checkoutIds.Count > 0 Then
                                CheckOutSuccess = True
                            End If
                        Catch ex As Exception

                        End Try
                    Else
                        CheckOutSuccess = True
                    End If

                    Dim paramDependent As Parameter
                    If CheckOutSuccess = True Then
                        paramDependent = ArbitraryElem.Parameter("New views are dependent on template")

                        If Not paramDependent Is Nothing Then

                            ' If new views of this type are set to be dependent on the template,
                            ' the setting is switched off and the view is re-created, so the copy
                            ' used below is made without that dependency. The setting is restored
                            ' to 1 just before commit.
                            If (paramDependent.AsInteger = 1) Then
                                If Not paramDependent.IsReadOnly Then
                                    DependentIsTrue = True
                                    paramDependent.Set(0)
                                    doc.Delete(activeView3dlevel.Id)
                                    activeView3dlevel = View3D.CreateIsometric(doc, viewFamilyTypeId)
                                End If
                            End If

                        End If
                    End If

                    activeView3dlevel.DetailLevel = ViewDetailLevel.Fine

                    Dim GenericElementsElemSet As ElementSet = Util.GetElementSetFromCategory(doc, BuiltInCategory.OST_Views)
                    Dim CustomNameIs As String
                    If DrawViewManually = True Or SelectedItemsOption = True Then
                        CustomNameIs = "Custom_Section Box_" + uiapp.Application.Username.ToString
                    ElseIf CreateViewForCeilings = True Then
                        CustomNameIs = singleLevel.Name + "_RCP Section Box_" + uiapp.Application.Username.ToString
                    Else
                        CustomNameIs = singleLevel.Name + "_Section Box_" + uiapp.Application.Username.ToString
                    End If
                    ' Deletes the first existing 3D view with the same name so the rename below
                    ' does not clash. The user name suffix keeps each user's views apart, and
                    ' drawn and selected boxes share one name per user, so each new one replaces
                    ' the last.
                    For Each ViewElem As Element In GenericElementsElemSet
                        Dim ThreeDView As View3D = TryCast(ViewElem, View3D)
                        If Not ThreeDView Is Nothing Then
                            If ThreeDView.Name = CustomNameIs Then
                                doc.Delete(ViewElem)
                                Exit For
                            End If
                        End If
                    Next
                    activeView3dlevel.Name = CustomNameIs
                    t.SetName("Create view " + activeView3dlevel.Name)

                    Dim SectionViewBounds As New BoundingBoxXYZ
                    ' The bottom of the box is the level's elevation, or 7.5 above it for ceiling
                    ' views. The drawn-box, TempBound and fallback cases use it, while selection
                    ' mode uses its own Z.
                    Dim MinElevation As Double = singleLevel.ProjectElevation
                    If CreateViewForCeilings = True Then
                        MinElevation = singleLevel.ProjectElevation + 7.5
                    End If
                    If Not DrawnBoxSelection Is Nothing Then
                        SectionViewBounds.Min = New XYZ(minX, minY, MinElevation)
                    ElseIf SelectedItemsOption = True Then
                        SectionViewBounds.Min = New XYZ(minX, minY, minZ)
                    ElseIf Not TempBound Is Nothing Then
                        SectionViewBounds.Min = New XYZ(TempBound.Min.X, TempBound.Min.Y, MinElevation)
                    Else
                        SectionViewBounds.Min = New XYZ(ElevationBelowOffsetFloors, ElevationBelowOffsetCeilings, MinElevation)
                    End If

                    ' Finds the nearest level strictly above this one, with -1 as the not-found
                    ' marker. Levels at the same elevation are ignored.
                    Dim UpElevation As Double = 0
                    Dim MaxLevel As Level = Nothing
                    Dim MaxLevelVariance As Double = -1
                    For Each elem As Element In BuildingsFloorsElemSet
                        Dim OtherSingleLevel As Level = TryCast(elem, Level)
                        If OtherSingleLevel.ProjectElevation > singleLevel.ProjectElevation Then
                            If MaxLevelVariance = -1 Then
                                MaxLevel = OtherSingleLevel
                                MaxLevelVariance = OtherSingleLevel.ProjectElevation - singleLevel.ProjectElevation
                            Else
                                If OtherSingleLevel.ProjectElevation - singleLevel.ProjectElevation < MaxLevelVariance Then
                                    MaxLevel = OtherSingleLevel
                                    MaxLevelVariance = OtherSingleLevel.ProjectElevation - singleLevel.ProjectElevation
                                End If
                            End If
                        End If
                    Next
                    ' With no level above, the box is given 12 of height. Floor and ceiling modes
                    ' then stop 0.5 below the top: with levels at 0 and 10, a floor box spans Z 0
                    ' to 9.5 and a ceiling box Z 7.5 to 9.5.
                    If Not MaxLevel Is Nothing Then
                        UpElevation = MaxLevel.ProjectElevation
                    Else

                        UpElevation = singleLevel.ProjectElevation + 12
                    End If
                    If CreateViewForCeilings = True Or CreateViewForFloors = True Then
                        UpElevation = UpElevation - 0.5
                    End If
                    ' If the next level is so close that the top falls below the ceiling bottom,
                    ' the top is set 3 above that bottom. For example, a next level at 6 gives a
                    ' top of 5.5, which becomes 10.5.
                    If CreateViewForCeilings = True AndAlso UpElevation < MinElevation Then
                        UpElevation = MinElevation + 3
                    End If
                    If Not DrawnBoxSelection Is Nothing Then
                        SectionViewBounds.Max = New XYZ(maxX, maxY, UpElevation)

                        Dim vRotateAngle As Double
                        Dim vRotate As Transform


                        Dim vrElev As XYZ = uidoc.ActiveView.RightDirection

                        vRotateAngle = Math.Atan2(vrElev.Y, vrElev.X)

                        ' Rotates the box by the plan's angle about the drag's start corner, which
                        ' undoes the earlier rotation so the box lines up with the plan as drawn.
                        ' Multiply composes this with whatever the box's transform already holds.
                        vRotate = Transform.CreateRotationAtPoint(XYZ.BasisZ, vRotateAngle, basepoint)

                        SectionViewBounds.Transform = SectionViewBounds.Transform.Multiply(vRotate)

                    ElseIf SelectedItemsOption = True Then
                        SectionViewBounds.Max = New XYZ(maxX, maxY, maxZ)
                    ElseIf Not TempBound Is Nothing Then
                        SectionViewBounds.Max = New XYZ(TempBound.Max.X, TempBound.Max.Y, UpElevation)
                    Else
                        SectionViewBounds.Max = New XYZ(ElevationAboveOffsetFloors, ElevationAboveOffsetCeilings, UpElevation)
                    End If

                    activeView3dlevel.SectionBox = SectionViewBounds

                    ' Makes every workset visible in the new view, so no workset setting hides
                    ' anything inside the box.
                    Dim FilteredWorksets As New FilteredWorksetCollector(doc)
                    Dim workset As Workset
                    For Each workset In FilteredWorksets
                        activeView3dlevel.SetWorksetVisibility(workset.Id, WorksetVisibility.Visible)
                    Next
                    activeView3dlevel.Discipline = ViewDiscipline.Coordination
                    activeView3dlevel.DisplayStyle = DisplayStyle.ShadingWithEdges
                    ' Hides the category of the first element found in the scope box category. The
                    ' call goes by name through reflection, and any failure, including a missing
                    ' method, is silently ignored.
                    Try
                        Dim mcollector = New FilteredElementCollector(doc)

                        Dim autoElements As Element = mcollector.OfCategory(BuiltInCategory.OST_VolumeOfInterest).FirstElement()
                        If Not autoElements Is Nothing Then

                            Dim args(1) As Object
                            args(0) = autoElements.Category
                            args(1) = False
                            activeView3dlevel.GetType().InvokeMember("SetVisibility", Reflection.BindingFlags.InvokeMethod, Nothing, activeView3dlevel, args)

                        End If
                    Catch ex As Exception

                    End Try

                    ' Restores the type's dependency setting inside the same transaction, so later
                    ' views of this type behave as before.
                    If DependentIsTrue = True Then
                        paramDependent.Set(1)
                    End If
                    t.Commit()
                    ' The view is activated after each commit, so when several levels are
                    ' processed the last view created is left active.
                    uidoc.ActiveView = activeView3dlevel
                Next
            End Using
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        Return Result.Succeeded
    End Function


    ''' <summary>
    ''' Rotates a point about another in the XY plane by Angle radians, counter-clockwise for
    ''' positive angles, and keeps Z. It moves the point to the base, applies the 2D rotation and
    ''' moves it back. For example, base (1, 1), point (2, 1) and 90 degrees give (1, 2).
    ''' </summary>
    Private Function RotatePointAroundAnother(ByVal BasePoint As XYZ, ByVal PointToRotate As XYZ, ByVal Angle As Double) As XYZ
        Dim SinTheta As Double = Math.Sin(Angle)
        Dim CosTheta As Double = Math.Cos(Angle)

        PointToRotate = New XYZ(PointToRotate.X - BasePoint.X, PointToRotate.Y - BasePoint.Y, PointToRotate.Z)

        PointToRotate = New XYZ(PointToRotate.X * CosTheta - PointToRotate.Y * SinTheta, _
                                PointToRotate.X * SinTheta + PointToRotate.Y * CosTheta, _
                                PointToRotate.Z)

        PointToRotate = New XYZ(PointToRotate.X + BasePoint.X, PointToRotate.Y + BasePoint.Y, PointToRotate.Z)

        Return PointToRotate
    End Function
End Class
