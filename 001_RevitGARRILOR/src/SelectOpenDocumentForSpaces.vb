Imports System.IO
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB

''' <summary>
''' Dialog that lists the other open documents and, on OK, creates spaces in the active document
''' from the rooms or spaces of the chosen one. The radio buttons choose the source category, and
''' CheckBox1 turns on a test that skips any point already covered by an existing space.
''' </summary>
Public Class SelectOpenDocumentForSpaces

    ''' <summary>
    ''' Command data passed in by the caller. The application, active UI document and active
    ''' document fields below are all read from it once, in the constructor.
    ''' </summary>
    Private revit As ExternalCommandData
    Private MyApp As UIApplication
    Private MyUIDoc As UIDocument
    Private MyDoc As Document
    ''' <summary>
    ''' Every document the application has open. It is filled once in the constructor and searched
    ''' again by file name in both copy routines, so it reflects the state when the dialog was
    ''' created.
    ''' </summary>
    Private docs As DocumentSet
    Private SelectedElements As ElementSet
    Private CopyRunning As Boolean = False

    ''' <summary>
    ''' Fills the list with the file names of every open document except the active one. It
    ''' preselects the first entry, so OK works without a click whenever at least one other document
    ''' exists.
    ''' </summary>
    Public Sub New(ByVal RevitData As ExternalCommandData)
        revit = RevitData
        InitializeComponent()
        MyApp = revit.Application
        MyUIDoc = MyApp.ActiveUIDocument
        MyDoc = MyApp.ActiveUIDocument.Document

        Dim MyView As View = MyDoc.ActiveView

        docs = revit.Application.Application.Documents

        Me.DocumentListBox.Items.Clear()

        For Each MyDocument As Document In docs
            ' Only the full path is compared here. The list then shows just the file name, and
            ' that file name is what the copy routines match against later.
            If MyDocument.PathName = MyDoc.PathName Then
                '/ don't add same document to list
            Else
                DocumentListBox.Items.Add(Path.GetFileName(MyDocument.PathName))
            End If
        Next

        If DocumentListBox.Items.Count > 0 Then
            DocumentListBox.SelectedIndex = 0
        End If

        ' Clears the designer's placeholder "." so the label stays empty until a copy runs.
        ProgressLabel.Text = ""

    End Sub

    Private Sub SelectDocButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectDocButton.Click

        If CopyRunning Then Exit Sub
        CopyRunning = True
        Try
            ' Rooms is checked by default, so anything other than Spaces takes the room path.
            If SpaceRadioButton.Checked = True Then
                RunSpaceCopy()
            Else
                RunRoomCopy()
            End If
        Finally
            CopyRunning = False
        End Try

    End Sub

    ''' <summary>
    ''' Runs one transaction on the active document around the whole copy. For each room of the
    ''' chosen document it shifts the room's point by the link origin, picks the target level with
    ''' the nearest elevation, and optionally skips the room if an existing space holds that point.
    ''' It then creates a space and copies the number, name, upper limit and offsets.
    ''' </summary>
    Private Sub RunRoomCopy()

        Dim UpperLevel As Level
        Dim LowerLevel As Level

        ' The transaction starts before the selection check, which is why the early exit must roll
        ' it back.
        Dim CopyTrans As Transaction = New Transaction(MyDoc, "Copy Rooms")
        CopyTrans.Start()
        Dim CurrentRoom As Integer = 0
        Try
            If Me.DocumentListBox.SelectedItem Is Nothing Then
                MsgBox("Please select a document first.")
                CopyTrans.RollBack()
                Exit Sub
            End If
            Dim SelString As String = DocumentListBox.SelectedItem

            Dim MySelectedDocument As Document = Nothing
            Dim view3d As View3D = Nothing

            ' Documents are matched by file name only. If two open documents share a file name,
            ' the first one enumerated is used, and the Exit For at the end stops the search after
            ' it.
            For Each MyDocument As Document In docs
                If Path.GetFileName(MyDocument.PathName) = SelString Then
                    Dim BasePoint As XYZ
                    MySelectedDocument = MyDocument

                    ' This is a zero vector when no link instance matches, so the rooms then land
                    ' at their own coordinates.
                    BasePoint = GetLinkTransformXYZ(MySelectedDocument)

                    Dim spaceCollector = New FilteredElementCollector(MyDocument)
                    Dim spaceFilter = New ElementCategoryFilter(BuiltInCategory.OST_Rooms)
                    Dim spaces As ICollection(Of Element) = spaceCollector.WherePasses(spaceFilter).ToElements()
                    ' Levels come from the active document, because the new spaces must sit on
                    ' target levels.
                    Dim levs As ElementSet = GetElementSetFromCategory(BuiltInCategory.OST_Levels)

                    ' The bar counts every room, including those skipped for lacking a point
                    ' location or for an existing space.
                    Me.SpaceProgressBar.Maximum = spaces.Count
                    Dim CurrName As String
                    CurrName = ""

                    For Each sp As Autodesk.Revit.DB.Element In spaces
                        CurrentRoom = CurrentRoom + 1
                        Me.SpaceProgressBar.Value = CurrentRoom
                        ProgressLabel.Text = ("Processing Room/Space " & CStr(CurrentRoom) & "/" & CStr(spaces.Count))
                        ' Refresh and DoEvents repaint the label and bar inside this long loop.
                        ' Without them the dialog would not update until the loop ended.
                        Refresh()
                        System.Windows.Forms.Application.DoEvents()

                        Dim MyUV As UV

                        Dim room As Autodesk.Revit.DB.Architecture.Room = TryCast(sp, Autodesk.Revit.DB.Architecture.Room)
                        Dim loc As LocationPoint = TryCast(room.Location, LocationPoint)
                        ' Rooms whose Location is not a point are skipped without creating
                        ' anything.
                        If loc Is Nothing Then Continue For
                        ' Only X and Y are shifted, because height comes from the chosen level.
                        ' Example: room point (10, 5) with link origin (100, -20) gives UV (110,
                        ' -15).
                        MyUV = New UV(loc.Point.X + BasePoint.X, loc.Point.Y + BasePoint.Y)

                        Try
                            Dim elem As Autodesk.Revit.DB.Element
                            Dim diff As Double
                            Dim diffSmallest As Double = -1
                            Dim newSP As Autodesk.Revit.DB.Mechanical.Space
                            ' Nearest level by elevation. The value -1 means "none yet", so the
                            ' first level is always taken. Example: source level at 10.0 and
                            ' target levels at 0, 9.5 and 12 give diffs 10, 0.5 and 2, so 9.5 is
                            ' picked. Ties keep the earlier level because the test uses a strict
                            ' less-than.
                            For Each elem In levs
                                Dim lev As Autodesk.Revit.DB.Level = TryCast(elem, Autodesk.Revit.DB.Level)
                                diff = Math.Abs(lev.Elevation - room.Level.Elevation)
                                If diffSmallest = -1 Or diff < diffSmallest Then
                                    UpperLevel = lev
                                    diffSmallest = diff
                                End If
                            Next elem

                            Dim createNewRoom As Boolean = False
                            ' When checked, every existing space in the active document is tested
                            ' at the shifted point, at the chosen level's ProjectElevation. The
                            ' first hit sets the flag and the room is skipped. The spaces are
                            ' collected again for every room.
                            If CheckBox1.Checked Then
                                Dim collector2 = New FilteredElementCollector(MyDoc)
                                Dim Filter2 = New ElementCategoryFilter(BuiltInCategory.OST_MEPSpaces)
                                Dim OldSpaces As ICollection(Of Element) = collector2.WherePasses(Filter2).ToElements()

                                For Each probspace As Autodesk.Revit.DB.Element In OldSpaces
                                    Dim space1 As Autodesk.Revit.DB.Mechanical.Space = TryCast(probspace, Autodesk.Revit.DB.Mechanical.Space)
                                    If space1.IsPointInSpace(New XYZ(loc.Point.X + BasePoint.X, loc.Point.Y + BasePoint.Y, UpperLevel.ProjectElevation)) Then
                                        createNewRoom = True
                                        Exit For
                                    End If
                                Next
                            End If
                            If createNewRoom Then
                                Continue For
                            End If

                            newSP = MyDoc.Create.NewSpace(UpperLevel, MyUV)
                            newSP.Number = room.Number
                            newSP.Name = (room.Name).ToString

                            ' If the name contains the number, the last Len(number) characters are
                            ' cut off and the rest is trimmed, wherever the number was found.
                            ' Example: "Office 101" with number "101" gives 10-3=7 characters,
                            ' "Office ", then "Office".
                            If InStr(newSP.Name, newSP.Number.ToString) <> 0 Then
                                ' Just use old room name
                                newSP.Name = (room.Name.Substring(0, Len(room.Name) - Len(room.Number.ToString))).Trim
                            End If

                            ' A second nearest-level search, this time for the upper limit,
                            ' measured against the elevation of the source room's UpperLimit. If
                            ' the room has no UpperLimit, the loop stops at the first level and
                            ' uses the new space's own level.
                            diffSmallest = -1
                            For Each elem In levs
                                Dim lev As Autodesk.Revit.DB.Level = TryCast(elem, Autodesk.Revit.DB.Level)
                                If room.UpperLimit Is Nothing Then
                                    LowerLevel = newSP.Level
                                    Exit For
                                Else
                                    diff = Math.Abs(lev.Elevation - room.UpperLimit.Elevation)
                                End If
                                If diffSmallest = -1 Or diff < diffSmallest Then
                                    LowerLevel = lev
                                    diffSmallest = diff
                                End If
                            Next elem

                            ' LowerLevel stays Nothing only when levs is empty. In that case the
                            ' space keeps its default upper limit.
                            If Not LowerLevel Is Nothing Then
                                newSP.UpperLimit = LowerLevel
                            End If


                            ' The offsets are copied as raw values, relative to the levels chosen
                            ' above.
                            newSP.BaseOffset = room.BaseOffset
                            newSP.LimitOffset = room.LimitOffset

                            Try
                                ' This has its own Try, so a missing parameter or a failed set
                                ' does not abort the room.
                                newSP.Parameter("Occupiable").Set(1)
                            Catch ex As Exception
                            End Try
                        Catch ex As Exception
                            ' Any other failure is reported for this room alone and the loop moves
                            ' on. Spaces already created stay in the transaction.
                            MsgBox(ex.Message)
                        End Try

                    Next
                    Exit For  ' Found the correct document, no need to keep looking
                End If
            Next
        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        End Try

        Me.SpaceProgressBar.Value = 0
        ProgressLabel.Text = ""

        Refresh() ' Show ProgressLabel change

        ' Commit runs even after the outer Catch, so spaces created before an error are kept.
        CopyTrans.Commit()

        Me.Close()

        MsgBox("Done Copying elements.  Verify new spaces in a space schedule.", MsgBoxStyle.OkOnly, "Raytrace Move")

    End Sub

    ''' <summary>
    ''' Collects elements of the given category from the active document, excluding element types
    ''' through the inverted class filter. It then keeps only those whose category id equals the
    ''' enum's integer value. Here it is used only for levels.
    ''' </summary>
    Function GetElementSetFromCategory(ByVal CategoryToFilter As BuiltInCategory) As ElementSet

        Dim MyElementSet As ElementSet = New ElementSet

        MyElementSet.Clear()

        Dim collector = New FilteredElementCollector(MyDoc)
        Dim Filter = New ElementCategoryFilter(CategoryToFilter)

        Dim ElementTypeFilter = New ElementClassFilter(GetType(ElementType), True)
        Dim CombinedFilter As LogicalAndFilter = New LogicalAndFilter(Filter, ElementTypeFilter)
        Dim FilteredElements As ICollection(Of Element) = collector.WherePasses(CombinedFilter).ToElements()

        Dim myelement As Element

        For Each myelement In FilteredElements
            If myelement.Category.Id.IntegerValue = CategoryToFilter Then ' Must have because there was a bug that not all elements came back with the right category
                MyElementSet.Insert(myelement)
            End If
        Next

        Return MyElementSet

    End Function

    ''' <summary>
    ''' Same flow as RunRoomCopy, with these differences. The transaction opens only once the source
    ''' document is found, so the early exit needs no rollback. There are no progress updates. Many
    ''' more space properties are copied, and the upper limit is matched by elevation to a level of
    ''' the active document.
    ''' </summary>
    Private Sub RunSpaceCopy()

        Dim LowerLevel As Level

        Try
            If Me.DocumentListBox.SelectedItem Is Nothing Then
                MsgBox("Please select a document first.")
                Exit Sub
            End If
            Dim SelString As String = DocumentListBox.SelectedItem

            Dim MySelectedDocument As Document = Nothing
            Dim view3d As View3D = Nothing

            For Each MyDocument As Document In docs
                If Path.GetFileName(MyDocument.PathName) = SelString Then
                    Dim BasePoint As XYZ
                    MySelectedDocument = MyDocument

                    BasePoint = GetLinkTransformXYZ(MySelectedDocument)

                    Dim collector = New FilteredElementCollector(MyDocument)
                    Dim Filter = New ElementCategoryFilter(BuiltInCategory.OST_MEPSpaces)
                    Dim spaces As ICollection(Of Element) = collector.WherePasses(Filter).ToElements()

                    Dim CopyTrans As Transaction = New Transaction(MyDoc, "Copy Spaces")
                    ' If no document matches the file name, no transaction starts, and the dialog
                    ' still closes and shows the done message.
                    CopyTrans.Start()

                    For Each sp As Autodesk.Revit.DB.Element In spaces

                        Dim MyUV As UV

                        Dim space As Autodesk.Revit.DB.Mechanical.Space = TryCast(sp, Autodesk.Revit.DB.Mechanical.Space)
                        Dim loc As LocationPoint = TryCast(space.Location, LocationPoint)
                        If loc Is Nothing Then Continue For
                        MyUV = New UV(loc.Point.X + BasePoint.X, loc.Point.Y + BasePoint.Y)

                        Try
                            ' Levels are collected again for every space. The result is the same
                            ' each time, since nothing here adds levels.
                            Dim levs As ElementSet = GetElementSetFromCategory(BuiltInCategory.OST_Levels)

                            Dim elem As Autodesk.Revit.DB.Element
                            Dim diff As Double
                            Dim diffSmallest As Double = -1
                            Dim newSP As Autodesk.Revit.DB.Mechanical.Space
                            ' Same nearest-elevation rule as the room copy, matched against the
                            ' source space's level. The result becomes the new space's base level
                            ' and the Z for the containment test.
                            For Each elem In levs
                                Dim lev As Autodesk.Revit.DB.Level = TryCast(elem, Autodesk.Revit.DB.Level)
                                diff = Math.Abs(lev.Elevation - space.Level.Elevation)
                                If diffSmallest = -1 Or diff < diffSmallest Then
                                    LowerLevel = lev
                                    diffSmallest = diff
                                End If
                            Next elem

                            Dim createNewSpace As Boolean = False
                            If CheckBox1.Checked Then
                                Dim collector2 = New FilteredElementCollector(MyDoc)
                                Dim Filter2 = New ElementCategoryFilter(BuiltInCategory.OST_MEPSpaces)
                                Dim OldSpaces As ICollection(Of Element) = collector2.WherePasses(Filter2).ToElements()

                                For Each probspace As Autodesk.Revit.DB.Element In OldSpaces
                                    Dim space1 As Autodesk.Revit.DB.Mechanical.Space = TryCast(probspace, Autodesk.Revit.DB.Mechanical.Space)
                                    If space1.IsPointInSpace(New XYZ(loc.Point.X + BasePoint.X, loc.Point.Y + BasePoint.Y, LowerLevel.ProjectElevation)) Then
                                        createNewSpace = True
                                        Exit For
                                    End If
                                Next
                            End If
                            If createNewSpace Then
                                Continue For
                            End If
                            newSP = MyDoc.Create.NewSpace(LowerLevel, MyUV)
                            newSP.Number = space.Number
                            newSP.Name = (space.Name).ToString
                            If InStr(newSP.Name, newSP.Number.ToString) <> 0 Then
                                newSP.Name = (space.Name.Substring(0, Len(space.Name) - Len(space.Number.ToString))).Trim
                            End If

                            newSP.BaseOffset = space.BaseOffset

                            ' These are plain property copies. Any one that throws goes to the
                            ' Catch for this space, which reports the error and leaves the created
                            ' space in place with only some values copied.
                            newSP.CeilingReflectance = space.CeilingReflectance
                            newSP.ConditionType = space.ConditionType
                            newSP.DesignCoolingLoad = space.DesignCoolingLoad
                            newSP.DesignExhaustAirflow = space.DesignExhaustAirflow
                            newSP.DesignHVACLoadperArea = space.DesignHVACLoadperArea
                            newSP.DesignOtherLoadperArea = space.DesignOtherLoadperArea
                            newSP.DesignReturnAirflow = space.DesignReturnAirflow
                            newSP.DesignSupplyAirflow = space.DesignSupplyAirflow
                            newSP.FloorReflectance = space.FloorReflectance
                            newSP.LightingCalculationWorkplane = space.LightingCalculationWorkplane
                            newSP.LimitOffset = space.LimitOffset

                            newSP.ReturnAirflow = space.ReturnAirflow
                            newSP.SpaceType = space.SpaceType
                            If Not space.UpperLimit Is Nothing Then
                                Dim upperLev As Level = Nothing
                                diffSmallest = -1
                                For Each elem In levs
                                    Dim lev As Autodesk.Revit.DB.Level = TryCast(elem, Autodesk.Revit.DB.Level)
                                    diff = Math.Abs(lev.Elevation - space.UpperLimit.Elevation)
                                    If diffSmallest = -1 Or diff < diffSmallest Then
                                        upperLev = lev
                                        diffSmallest = diff
                                    End If
                                Next elem
                                If Not upperLev Is Nothing Then
                                    newSP.UpperLimit = upperLev
                                End If
                            End If

                            newSP.WallReflectance = space.WallReflectance

                            newSP.LightingLoadUnit = space.LightingLoadUnit
                            newSP.OccupancyUnit = space.OccupancyUnit

                            ' Each of these setters has its own Try, so a failure leaves that one
                            ' value at its default while the remaining properties are still
                            ' copied.
                            Try
                                newSP.AreaperPerson = space.AreaperPerson
                            Catch ex As Exception
                            End Try

                            Try
                                newSP.NumberofPeople = space.NumberofPeople
                            Catch ex As Exception
                            End Try

                            newSP.PowerLoadUnit = space.PowerLoadUnit

                            Try
                                newSP.DesignPowerLoad = space.DesignPowerLoad
                            Catch ex As Exception
                            End Try

                            Try
                                newSP.LatentHeatGainperPerson = space.LatentHeatGainperPerson
                            Catch ex As Exception
                            End Try

                            Try
                                newSP.SensibleHeatGainperPerson = space.SensibleHeatGainperPerson
                            Catch ex As Exception
                            End Try

                            Try
                                newSP.Parameter("Occupiable").Set(1)
                            Catch ex As Exception
                            End Try

                        Catch ex As Exception
                            MsgBox(ex.Message)
                        End Try

                    Next

                    ' Commits after the loop. Errors for single spaces do not prevent the commit.
                    CopyTrans.Commit()

                    Exit For  ' Found the correct document, no need to keep looking
                End If
            Next

            Me.Close()

            MsgBox("Done Copying elements.  Verify new spaces in a space schedule.", MsgBoxStyle.OkOnly, "Raytrace Move")
        Catch ex As Exception
            ' An error outside the per-space Try skips Close and the done message, so the dialog
            ' stays open.
            MsgBox("Error: " & ex.Message)
        End Try

    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click

        If CopyRunning Then Exit Sub
        ' Closes without starting a transaction, so the active document is not touched.
        Me.Close()

    End Sub


    ''' <summary>
    ''' Looks in the active document for a link instance whose type name appears in the given
    ''' document's path, and returns the origin of that instance's transform. Rotation in the
    ''' transform is not applied. If no link matches, it returns the zero vector.
    ''' </summary>
    Private Function GetLinkTransformXYZ(ByVal MyLink As Document) As XYZ

        Dim BasePoint As XYZ
        BasePoint = New XYZ(0, 0, 0)

        Dim collector = New FilteredElementCollector(MyDoc)
        Dim Filter = New ElementCategoryFilter(BuiltInCategory.OST_RvtLinks)
        Dim links As ICollection(Of Element) = collector.WherePasses(Filter).ToElements()

        For Each Link As Element In links
            Dim elementtypename As String
            Dim MyInstance As Instance = TryCast(Link, Instance)

            If Not MyInstance Is Nothing Then
                Dim MyElementType As Element = MyDoc.GetElement(MyInstance.GetTypeId)
                elementtypename = MyElementType.Name

                ' This is a substring test on the full path, and the first instance whose type
                ' name occurs anywhere in the path wins.
                If MyLink.PathName.Contains(elementtypename) Then
                    Dim basetransform As Transform = MyInstance.GetTransform

                    BasePoint = New XYZ(basetransform.Origin.X, basetransform.Origin.Y, basetransform.Origin.Z)

                    Exit For
                End If
            End If
        Next
        ' Callers use only X and Y of this point.
        Return BasePoint
    End Function


End Class
