Imports Autodesk.Revit.DB
Imports Autodesk.Revit

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Creates one space in MyDoc for each room in the source document. For each room with a
    ''' location point, the routine shifts its point by the link translation and picks the nearest
    ''' active-model level. If the option is on, it skips rooms already covered by a space. It then
    ''' creates the space and copies the number, name, upper limit and offsets. It opens no
    ''' transaction of its own, so the caller must have one open on MyDoc.
    ''' </summary>
    Private Sub RunRoomCopy()
        ' Counts processed rooms and drives the progress bar and label. Despite its name, it has
        ' nothing to do with model phases.
        Dim PhaseNumber As Integer = 0
        Try

            Dim MyRoomCollection As ICollection(Of Element)
            Dim MyLinkedDoc As Document
            'Select Room or Rooms checkbox on first page of form
            If Me.CopyCurrentModelRoomsRadioButton.Checked Then
                ' The active model is its own source here. Its translation still comes from
                ' GetLinkTransformXYZ, which stays zero unless a link type name occurs in the
                ' active model's own path.
                MyLinkedDoc = MyDoc

            Else
                ' With no link chosen, the routine stops before anything is collected or created.
                If LinkedModelComboBox.Text = "" Then
                    MsgBox("Select a linked model.", , "No Linked Model Selected")
                    Exit Sub
                End If
                'Reference the Document chosen from the dropdown combobox
                MyLinkedDoc = GetDocumentFromDocumentName(LinkedModelComboBox.Text)

            End If

            Dim LinkScope As View3D = Nothing
            Dim LinkTranslation As XYZ
            ' This offset is added to every source coordinate to place it in active-model
            ' coordinates. Only the link origin is used, so a rotated link is not accounted for.
            ' Example: a room at (10, 5) with link origin (100, 0, 3) gives the point (110, 5),
            ' and the room's level elevation is raised by 3.
            LinkTranslation = GetLinkTransformXYZ(MyLinkedDoc)

            'Collect all the rooms in the source model
            Dim collector As FilteredElementCollector = New FilteredElementCollector(MyLinkedDoc)
            Dim filter As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_Rooms)

            ' Every element in the rooms category is collected, including unplaced rooms. Those
            ' have no location point and are skipped further down.
            MyRoomCollection = collector.WherePasses(filter).ToElements 'First collected as collection of rooms
            'Collect all Levels in the active model (source model should technically never have internal levels)
            Dim MyLevels As ICollection(Of Element)
            ' Levels come from the active model because the new spaces must be hosted on its own
            ' levels.
            MyLevels = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Levels, MyDoc)
            ' Maximum is set before the loop, so Value can count up to the collection size without
            ' going out of range.
            If Not MyRoomCollection Is Nothing Then
                SpaceProgressBar.Maximum = MyRoomCollection.Count
            End If
            For Each MyLRoom In MyRoomCollection
                PhaseNumber += 1
                SpaceProgressBar.Value = PhaseNumber
                ProgressLabel.Text = "Processing Room/Space " & CStr(PhaseNumber) & "/" & CStr(MyRoomCollection.Count)
                SpaceProgressBar.Refresh()
                ProgressLabel.Refresh()
                ' The loop runs on the form's thread. DoEvents lets the progress bar and label
                ' repaint between rooms during a long run.
                Application.DoEvents()
                Dim LroomOriginalUV As UV
                Dim RoomLevel As Level
                Dim UpperLevel As Level
                Dim LRoom As Autodesk.Revit.DB.Architecture.Room = TryCast(MyLRoom, Autodesk.Revit.DB.Architecture.Room)

                'Try to get the location point of the current room
                Dim LroomLocationPoint As LocationPoint = TryCast(LRoom.Location, LocationPoint)
                ' Rooms without a location point, such as unplaced or unenclosed rooms, are
                ' skipped silently.
                If Not LroomLocationPoint Is Nothing Then

                    LroomOriginalUV = New UV(LroomLocationPoint.Point.X + LinkTranslation.X, LroomLocationPoint.Point.Y + LinkTranslation.Y)


                    Try
                        ' The value -1 marks "no level seen yet", since real differences are
                        ' absolute and never negative. Example: with active levels at 0 and 12, a
                        ' source level at 10 and a zero offset, the differences are 10 and 2, so
                        ' the level at 12 is chosen.
                        Dim ClosestLevelDiff As Double = -1
                        For Each lev In MyLevels
                            Dim CurrentLevel As Autodesk.Revit.DB.Level = TryCast(lev, Autodesk.Revit.DB.Level)
                            Dim CurrentLevelDiff As Double
                            CurrentLevelDiff = Math.Abs(CDbl(CurrentLevel.ProjectElevation) - (LRoom.Level.ProjectElevation + LinkTranslation.Z))
                            If ClosestLevelDiff = -1 Or CurrentLevelDiff < ClosestLevelDiff Then
                                RoomLevel = CurrentLevel
                                ClosestLevelDiff = CurrentLevelDiff
                            End If
                        Next
                        Dim SpaceExists As Boolean = False
                        ' The active model's spaces are collected again for every room. A space
                        ' created earlier in this same run therefore counts as existing and blocks
                        ' a room at the same spot.
                        If CreateSpacesIfDontExistCheckBox.Checked Then

                            Dim collector2 As FilteredElementCollector = New FilteredElementCollector(MyDoc)
                            Dim filter2 As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_MEPSpaces)
                            Dim MySpaces As ICollection(Of Element) = collector2.WherePasses(filter2).ToElements

                            For Each MySpace In MySpaces
                                Dim SpaceA As Autodesk.Revit.DB.Mechanical.Space = TryCast(MySpace, Autodesk.Revit.DB.Mechanical.Space)
                                ' The test point is the room's shifted XY at the chosen level's
                                ' elevation, so the containment check is made at the floor of that
                                ' level.
                                If SpaceA.IsPointInSpace(New XYZ(LroomLocationPoint.Point.X + LinkTranslation.X, LroomLocationPoint.Point.Y + LinkTranslation.Y, RoomLevel.ProjectElevation)) Then
                                    SpaceExists = True
                                    Exit For
                                End If

                            Next
                            If SpaceExists Then
                                ' This sits after the inner loop's Next, so it skips to the next
                                ' room in the outer loop and no space is created.
                                Continue For
                            End If
                        End If

                        ' The space is placed at the shifted room point on the nearest active
                        ' level. Any failure from here down is reported by the message box below,
                        ' and the loop moves to the next room.
                        Dim aSpace As Autodesk.Revit.DB.Mechanical.Space = MyDoc.Create.NewSpace(RoomLevel, LroomOriginalUV)

                        aSpace.Number = LRoom.Number
                        aSpace.Name = LRoom.Name.ToString

                        ' Removes the number from the end of the name when the number appears in
                        ' it. Example: name "Office 101" with number "101" keeps the first 10 - 3
                        ' = 7 characters, "Office ", which trims to "Office". The cut is always
                        ' taken from the end, wherever the number was found.
                        If InStr(aSpace.Name, aSpace.Number.ToString) <> 0 Then
                            aSpace.Name = LRoom.Name.Substring(0, Len(LRoom.Name) - Len(LRoom.Number.ToString)).Trim
                        End If
                        ' Resets the marker so the upper-limit search starts fresh instead of
                        ' comparing against the base-level result.
                        ClosestLevelDiff = -1
                        For Each lev In MyLevels
                            Dim CurrentLevel As Autodesk.Revit.DB.Level = TryCast(lev, Autodesk.Revit.DB.Level)
                            Dim CurrentLevelDiff As Double

                            ' A room with no upper limit gets the new space's own level as its
                            ' upper limit, and the search stops at once.
                            If LRoom.UpperLimit Is Nothing Then
                                UpperLevel = aSpace.Level
                                Exit For
                            Else
                                ' Same nearest-elevation rule as for the base level, applied to
                                ' the room's upper-limit level shifted by the link's Z offset.
                                CurrentLevelDiff = Math.Abs(CDbl(CurrentLevel.ProjectElevation) - (LRoom.UpperLimit.ProjectElevation + LinkTranslation.Z))

                                If ClosestLevelDiff = -1 Or CurrentLevelDiff < ClosestLevelDiff Then
                                    UpperLevel = CurrentLevel
                                    ClosestLevelDiff = CurrentLevelDiff
                                End If
                            End If
                        Next

                        ' The upper limit is only set when a level was found.
                        If Not UpperLevel Is Nothing Then
                            aSpace.UpperLimit = UpperLevel
                        End If

                        ' The offsets are copied unchanged. They are relative to the chosen
                        ' levels, so they need no link translation.
                        aSpace.BaseOffset = LRoom.BaseOffset

                        aSpace.LimitOffset = LRoom.LimitOffset
                        Try
                            ' Sets the built-in parameter identified by this number to 1. Any
                            ' failure is ignored, so the new space is kept either way.
                            aSpace.Parameter(CType(-1114329, BuiltInParameter)).Set(1)

                        Catch ex As Exception

                        End Try
                    Catch ex As Exception
                        ' Errors for a single room are shown, and the loop continues with the next
                        ' room.
                        MsgBox(ex.Message)
                    End Try
                End If

            Next

        Catch ex As Exception
            ' Errors outside the per-room block, for example while collecting or resolving the
            ' link, end the whole run.
            MsgBox("Error: " & ex.Message)
        End Try
        ' Clears the progress display once all rooms are processed or the run has failed.
        SpaceProgressBar.Value = 0
        ProgressLabel.Text = ""
        Me.Refresh()



    End Sub
    ''' <summary>
    ''' Copies every space of the selected linked model into MyDoc. It uses the same link offset,
    ''' nearest-level choice and optional duplicate skip as RunRoomCopy, and also carries over
    ''' airflow, load, reflectance, occupancy and type settings. Like RunRoomCopy, it opens no
    ''' transaction, so the caller must have one open.
    ''' </summary>
    Private Sub RunSpaceCopy()
        Dim PhaseNumber As Integer = 0
        Try

            Dim MyLinkedDoc As Document
            ' Unlike RunRoomCopy, there is no current-model option here: a linked model must be
            ' chosen.
            If LinkedModelComboBox.Text = "" Then
                MsgBox("Select a linked model.", , "No Linked Model Selected")
                Exit Sub
            End If
            'Reference the Document chosen from the dropdown combobox
            MyLinkedDoc = GetDocumentFromDocumentName(LinkedModelComboBox.Text)

            Dim LinkScope As View3D = Nothing
            Dim LinkTranslation As XYZ
            ' The translation comes only from the link origin. See GetLinkTransformXYZ.
            LinkTranslation = GetLinkTransformXYZ(MyLinkedDoc)

            'Collect all the spaces in the linked model
            Dim collector As FilteredElementCollector = New FilteredElementCollector(MyLinkedDoc)
            Dim filter As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_MEPSpaces)

            Dim MySpaceCollection As ICollection(Of Element) = collector.WherePasses(filter).ToElements
            'Collect all Levels in the active model (source model should technically never have internal levels)
            Dim MyLevels As ICollection(Of Element)
            If Not MySpaceCollection Is Nothing Then
                SpaceProgressBar.Maximum = MySpaceCollection.Count
            End If

            For Each MySpace In MySpaceCollection
                PhaseNumber += 1
                SpaceProgressBar.Value = PhaseNumber
                ProgressLabel.Text = "Processing Space " & CStr(PhaseNumber) & "/" & CStr(MySpaceCollection.Count)
                SpaceProgressBar.Refresh()
                ProgressLabel.Refresh()
                Application.DoEvents()
                Dim LspaceOriginalUV As UV
                Dim LspaceOriginal As Autodesk.Revit.DB.Mechanical.Space = TryCast(MySpace, Autodesk.Revit.DB.Mechanical.Space)

                'Try to get the location point of the current room
                Dim LspaceLocationPoint As LocationPoint = TryCast(LspaceOriginal.Location, LocationPoint)
                Dim SpaceLevel As Level
                If Not LspaceLocationPoint Is Nothing Then

                    LspaceOriginalUV = New UV(LspaceLocationPoint.Point.X + LinkTranslation.X, LspaceLocationPoint.Point.Y + LinkTranslation.Y)


                    Try
                        ' Levels are collected inside the per-space block, so a failure here is
                        ' reported for this space only and the loop goes on.
                        MyLevels = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Levels, MyDoc)
                        Dim ClosestLevelDiff As Double = -1
                        For Each lev In MyLevels
                            Dim CurrentLevel As Autodesk.Revit.DB.Level = TryCast(lev, Autodesk.Revit.DB.Level)
                            Dim CurrentLevelDiff As Double
                            ' Picks the active level whose elevation is closest to the source
                            ' space's level plus the link's Z offset. The -1 marker works as in
                            ' RunRoomCopy.
                            CurrentLevelDiff = Math.Abs(CDbl(CurrentLevel.ProjectElevation) - (LspaceOriginal.Level.ProjectElevation + LinkTranslation.Z))
                            If ClosestLevelDiff = -1 Or CurrentLevelDiff < ClosestLevelDiff Then
                                SpaceLevel = CurrentLevel
                                ClosestLevelDiff = CurrentLevelDiff
                            End If
                        Next
                        Dim SpaceExists As Boolean = False
                        If CreateSpacesIfDontExistCheckBox.Checked Then

                            Dim collector2 As FilteredElementCollector = New FilteredElementCollector(MyDoc)
                            Dim filter2 As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_MEPSpaces)
                            Dim MySpaces As ICollection(Of Element) = collector2.WherePasses(filter2).ToElements

                            For Each SpaceLink In MySpaces

                                Dim SpaceA As Autodesk.Revit.DB.Mechanical.Space = TryCast(SpaceLink, Autodesk.Revit.DB.Mechanical.Space)
                                ' A source space whose shifted point already falls inside a space
                                ' of the active model is skipped. This includes spaces created
                                ' earlier in this run.
                                If SpaceA.IsPointInSpace(New XYZ(LspaceLocationPoint.Point.X + LinkTranslation.X, LspaceLocationPoint.Point.Y + LinkTranslation.Y, SpaceLevel.ProjectElevation)) Then
                                    SpaceExists = True
                                    Exit For
                                End If

                            Next
                            If SpaceExists Then
                                Continue For
                            End If
                        End If
                        Dim aSpace As Autodesk.Revit.DB.Mechanical.Space = MyDoc.Create.NewSpace(SpaceLevel, LspaceOriginalUV)

                        aSpace.Number = LspaceOriginal.Number
                        aSpace.Name = LspaceOriginal.Name.ToString
                        ' Strips a trailing number from the name, exactly as in RunRoomCopy.
                        If InStr(aSpace.Name, aSpace.Number.ToString) <> 0 Then
                            aSpace.Name = LspaceOriginal.Name.Substring(0, Len(LspaceOriginal.Name) - Len(LspaceOriginal.Number.ToString)).Trim
                        End If
                        aSpace.BaseOffset = LspaceOriginal.BaseOffset
                        aSpace.CeilingReflectance = LspaceOriginal.CeilingReflectance
                        aSpace.ConditionType = LspaceOriginal.ConditionType
                        aSpace.DesignCoolingLoad = LspaceOriginal.DesignCoolingLoad
                        aSpace.DesignExhaustAirflow = LspaceOriginal.DesignExhaustAirflow
                        aSpace.DesignHVACLoadperArea = LspaceOriginal.DesignHVACLoadperArea
                        aSpace.DesignOtherLoadperArea = LspaceOriginal.DesignOtherLoadperArea
                        aSpace.DesignReturnAirflow = LspaceOriginal.DesignReturnAirflow
                        aSpace.DesignSupplyAirflow = LspaceOriginal.DesignSupplyAirflow

                        aSpace.FloorReflectance = LspaceOriginal.FloorReflectance
                        aSpace.LightingCalculationWorkplane = LspaceOriginal.LightingCalculationWorkplane
                        aSpace.LimitOffset = LspaceOriginal.LimitOffset
                        aSpace.ReturnAirflow = LspaceOriginal.ReturnAirflow
                        aSpace.SpaceType = LspaceOriginal.SpaceType

                        ' The upper limit is matched to the nearest active level, as in
                        ' RunRoomCopy. If any other unguarded assignment
                        ' throws, the rest of the copy for this space is abandoned and reported.
                        ' The space is kept with the values set so far.
                        If Not LspaceOriginal.UpperLimit Is Nothing Then
                            Dim UpperLevel As Level = Nothing
                            ClosestLevelDiff = -1
                            For Each lev In MyLevels
                                Dim CurrentLevel As Autodesk.Revit.DB.Level = TryCast(lev, Autodesk.Revit.DB.Level)
                                Dim CurrentLevelDiff As Double = Math.Abs(CDbl(CurrentLevel.ProjectElevation) - (LspaceOriginal.UpperLimit.ProjectElevation + LinkTranslation.Z))
                                If ClosestLevelDiff = -1 Or CurrentLevelDiff < ClosestLevelDiff Then
                                    UpperLevel = CurrentLevel
                                    ClosestLevelDiff = CurrentLevelDiff
                                End If
                            Next
                            If Not UpperLevel Is Nothing Then
                                aSpace.UpperLimit = UpperLevel
                            End If
                        End If
                        aSpace.WallReflectance = LspaceOriginal.WallReflectance
                        aSpace.LightingLoadUnit = LspaceOriginal.LightingLoadUnit
                        aSpace.OccupancyUnit = LspaceOriginal.OccupancyUnit
                        ' Occupancy and load values are each guarded separately. A value the new
                        ' space rejects, for example because of its unit setting, then leaves only
                        ' that field unset.
                        Try
                            aSpace.AreaperPerson = LspaceOriginal.AreaperPerson
                        Catch ex2 As Exception
                        End Try
                        Try
                            aSpace.NumberofPeople = LspaceOriginal.NumberofPeople
                        Catch ex2 As Exception
                        End Try

                        aSpace.PowerLoadUnit = LspaceOriginal.PowerLoadUnit
                        Try
                            aSpace.DesignPowerLoad = LspaceOriginal.DesignPowerLoad
                        Catch ex2 As Exception

                        End Try
                        Try
                            aSpace.LatentHeatGainperPerson = LspaceOriginal.LatentHeatGainperPerson
                        Catch ex2 As Exception

                        End Try
                        Try
                            aSpace.SensibleHeatGainperPerson = LspaceOriginal.SensibleHeatGainperPerson
                        Catch ex2 As Exception

                        End Try
                        Try
                            ' Sets the built-in parameter identified by this number to 1, ignoring
                            ' failure, as in RunRoomCopy.
                            aSpace.Parameter(CType(-1114329, BuiltInParameter)).Set(1)

                        Catch ex As Exception

                        End Try
                    Catch ex As Exception
                        ' Per-space errors are shown, and the loop continues with the next space.
                        MsgBox(ex.Message)
                    End Try
                End If


            Next

        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the origin of the first link instance in MyDoc whose type name occurs within the
    ''' given document's path. The result is the offset that the copy routines add to source
    ''' coordinates. Rotation is ignored, and the result is (0, 0, 0) when no link matches.
    ''' </summary>
    Private Function GetLinkTransformXYZ(MyLink As Document) As XYZ

        Dim LinkTranslation As XYZ = New XYZ(0, 0, 0)
        Dim collector2 As FilteredElementCollector = New FilteredElementCollector(MyDoc)
        Dim filter2 As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_RvtLinks)
        Dim MyLinkInstances As ICollection(Of Element) = collector2.WherePasses(filter2).ToElements
        For Each RevitLinkInst In MyLinkInstances
            ' Elements in the links category that are not instances, such as the link types
            ' themselves, give Nothing and are passed over.
            Dim RevitLink As Instance = TryCast(RevitLinkInst, Instance)
            If Not RevitLink Is Nothing Then
                Dim LinkType As Element = MyDoc.GetElement(RevitLink.GetTypeId())
                Dim linkName As String = LinkType.Name
                ' The match is a plain substring test on the full path, so the first link whose
                ' type name appears anywhere in the path wins.
                If MyLink.PathName.Contains(linkName) Then
                    Dim LinkTransform As Transform = RevitLink.GetTransform()
                    LinkTranslation = New XYZ(LinkTransform.Origin.X, LinkTransform.Origin.Y, LinkTransform.Origin.Z)
                    Exit For
                End If
            End If
        Next
        Return LinkTranslation

    End Function

    ''' <summary>
    ''' For every space in MyDoc, finds the room of the chosen linked model at the space's location
    ''' and copies that room's name and number onto the space. All changes are made in one
    ''' transaction, committed at the end.
    ''' </summary>
    Private Sub UpdateSpaceNamesButton_Click(sender As System.Object, e As System.EventArgs) Handles UpdateSpaceNamesButton.Click
        Dim trans As Transform
        Dim room As Autodesk.Revit.DB.Architecture.Room
        Dim spaceOriginalUVZ As XYZ
        'Select Linked Model from combobox
        If LinkedModelComboBox.Text = "" Then
            MsgBox("Select a linked model.", , "No Linked Model Selected")
            Exit Sub
        End If
        Dim trn = New Transaction(MyDoc, "Refresh Space Names")
        ' The transaction is started before the link lookup, so every parameter change below
        ' happens inside it.
        trn.Start()

        'Reference the Document chosen from the dropdown combobox
        Dim SourceDoc As Document = GetDocumentFromDocumentName(LinkedModelComboBox.Text)

        'Collect all the room link instances in the active model 
        Dim allLinkedDocuments = GetLinkedDocuments(MyDoc)

        Dim collector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
        Dim filter As IList(Of Element) = collector.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkInstance)).ToElements

        For Each link As Element In filter
            Try
                Dim linkInstance = TryCast(link, RevitLinkInstance)
                If Not linkInstance Is Nothing Then
                    ' The link instance is found by its name starting with the source document's
                    ' title. If none matches, trans stays Nothing and space points are used
                    ' without a transform.
                    If linkInstance.Name.StartsWith(SourceDoc.Title) Then
                        ' The total transform includes rotation as well as translation, unlike the
                        ' origin-only offset used by the copy routines.
                        trans = linkInstance.GetTotalTransform
                        Exit For
                    End If
                End If
            Catch ex As Exception
            End Try
        Next

        Dim LinkedDoc As Document = SourceDoc
        Dim Tools As New GeneralTools

        Dim MySpaces As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_MEPSpaces, MyDoc)
        Dim FailedCount As Integer = 0

        For Each load As Element In MySpaces
            Dim SpaceElem As Autodesk.Revit.DB.Mechanical.Space = TryCast(load, Autodesk.Revit.DB.Mechanical.Space)

            Try

                Dim l As Element = load
                Dim spaname, spanumb As String
                Dim spaceLocationPoint As LocationPoint = TryCast(l.Location, LocationPoint)
                'If no location point attempt to get the location curve
                If spaceLocationPoint Is Nothing Then
                    Dim spaceLocationCurve As LocationCurve = TryCast(l.Location, LocationCurve)
                    If spaceLocationCurve Is Nothing Then
                        Continue For
                    Else
                        ' A space with a location curve instead of a point uses the curve's start
                        ' point. Spaces with neither are skipped.
                        spaceOriginalUVZ = New XYZ(spaceLocationCurve.Curve.GetEndPoint(0).X, spaceLocationCurve.Curve.GetEndPoint(0).Y, spaceLocationCurve.Curve.GetEndPoint(0).Z)
                    End If
                Else
                    spaceOriginalUVZ = New XYZ(spaceLocationPoint.Point.X, spaceLocationPoint.Point.Y, spaceLocationPoint.Point.Z)
                End If

                If Not trans Is Nothing And Not spaceOriginalUVZ Is Nothing Then
                    'Transform location point to account for link translation
                    spaceOriginalUVZ = trans.Inverse.OfPoint(spaceOriginalUVZ)
                End If

                If Not spaceOriginalUVZ Is Nothing Then
                    ' Asks the source document for the room containing the point.
                    room = SourceDoc.GetRoomAtPoint(spaceOriginalUVZ)
                End If


                ' Fallback when no room contains the point: a room is accepted if its location
                ' point matches the space point within the API's tolerance.
                If room Is Nothing Then

                    Dim MyRooms As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Rooms, SourceDoc)
                    For Each RoomA In MyRooms

                        Dim RoomB As Autodesk.Revit.DB.Architecture.Room = TryCast(RoomA, Autodesk.Revit.DB.Architecture.Room)

                        ' A room without a location point makes the next line throw. The catch
                        ' below then skips the current space.
                        Dim RoomLocation As LocationPoint = TryCast(RoomA.Location, LocationPoint)
                        Dim RoomAloc As XYZ = New XYZ(RoomLocation.Point.X, RoomLocation.Point.Y,
                                                               RoomLocation.Point.Z)
                        ' There is no Exit For, so if several rooms match, the last one in
                        ' collection order is used.
                        If spaceOriginalUVZ.IsAlmostEqualTo(RoomAloc) Then
                            room = RoomB
                        End If
                    Next
                End If


                If Not room Is Nothing Then
                    ' The room's name and number are read through GeneralTools and written to the
                    ' space's ROOM_NAME and ROOM_NUMBER parameters.
                    spaname = Tools.GetParameterOrPropertyValue(room, "Name", LinkedDoc, "Instance")
                    spanumb = Tools.GetParameterOrPropertyValue(room, "Number", LinkedDoc, "Instance")
                    Dim spaParameter As Parameter = SpaceElem.Parameter(BuiltInParameter.ROOM_NAME)
                    spaParameter.Set(spaname)
                    Dim spaParameter2 As Parameter = SpaceElem.Parameter(BuiltInParameter.ROOM_NUMBER)
                    spaParameter2.Set(spanumb)
                End If

            Catch ex As Exception

                ' Any failure for one space is counted and reported at the end, so that space keeps
                ' its old name and number and the loop continues.
                Dim spaname As String = ""
                FailedCount += 1
            End Try

        Next

        ' Commits all name and number changes together after every space has been visited.
        trn.Commit()

        If FailedCount > 0 Then
            MsgBox("Finished updating space names and numbers. " & CStr(FailedCount) & " space(s) could not be updated.", , "Refresh Space Names")
        Else
            MsgBox("Finished updating space names and numbers from linked room names and numbers.", , "Refresh Space Names")
        End If

    End Sub

    ''' <summary>
    ''' Creates one unplaced room per grid row, using column 0 as the number and column 1 as the
    ''' name. Rows with both cells empty are skipped, which includes the grid's blank new-entry row.
    ''' Everything runs in one transaction.
    ''' </summary>
    Private Sub CreateUnplacedRoomsButton_Click(sender As System.Object, e As System.EventArgs) Handles CreateUnplacedRoomsButton.Click
        Dim trn = New Transaction(MyDoc, "Create Unplaced Rooms")
        trn.Start()
        For Each row As DataGridViewRow In UnplacedRoomsDataGrid.Rows
            Dim roomname As String
            Dim roomnumber As String
            If Not row.Cells(1).Value Is Nothing Then
                roomname = row.Cells(1).Value.ToString
            Else
                roomname = ""
            End If

            If Not row.Cells(0).Value Is Nothing Then
                roomnumber = row.Cells(0).Value.ToString
            Else
                roomnumber = ""
            End If

            ' A row is used when at least one of name or number is non-empty. The other value may
            ' be an empty string.
            If roomnumber <> "" Or roomname <> "" Then

                Dim NewRoom As SpatialElement
                Try
                    Dim MyView As View = MyDoc.ActiveView
                    ' Reads an element id from the active view's built-in parameter identified by
                    ' this number. The room's phase is resolved from that id.
                    Dim InstancePercentageParam As Parameter = MyView.Parameter(CType(-1012102, BuiltInParameter))

                    ' If the id does not refer to a Phase, myphase is Nothing. Room creation then
                    ' fails and is reported by the message below.
                    Dim myphase As Phase = TryCast(MyDoc.GetElement(InstancePercentageParam.AsElementId()), Phase)

                    ' NewRoom with only a phase creates a room with no location, which is why
                    ' these rooms are unplaced.
                    NewRoom = MyDoc.Create.NewRoom(myphase)
                    NewRoom.Name = roomname
                    NewRoom.Number = roomnumber
                Catch ex As Exception

                    MsgBox("Unable to create rooms on phase of the current view.  Verify that you are in a view with a valid 'Phase' set", , "Unable to create rooms")
                    ' The first failure stops the remaining rows. Rooms already created in earlier
                    ' rows are still committed below.
                    Exit For

                End Try


            End If


        Next row
        ' Commits every room created before the loop finished or stopped.
        trn.Commit()


        MsgBox("Done Creating Unplaced Rooms." & vbCrLf & vbCrLf & "Use the Parameter Transformer or a Revit Schedule to modify any additional parameter data for your unplaced rooms.", , "Created Unplaced Rooms")

    End Sub


End Class
