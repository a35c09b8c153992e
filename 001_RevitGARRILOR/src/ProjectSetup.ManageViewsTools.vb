Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB.Architecture

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form


#Region "Properties"

    'Variables

#End Region

#Region "Variables"
#End Region


#Region "Routines"

    ''' <summary>
    ''' Locks the view to the associated view template if the view template information is locked.
    ''' </summary>
    Private Sub ManageViewsLockTemplateButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManageViewsLockTemplateButton.Click
        ' The list is emptied and refilled on every click, so the names offered always match the
        ' templates in the document at that moment; it must already exist, because this handler
        ' only clears it and never creates it.
        CurrentListOfViewTemplates.Clear()

        'find all view templates
        Dim Collector1 As New FilteredElementCollector(MyDoc)
        ' The Views category returns both ordinary views and templates; the IsTemplate test below
        ' keeps only template names.
        Dim filter1 As New ElementCategoryFilter(BuiltInCategory.OST_Views) 'views

        For Each v As Element In Collector1.WherePasses(filter1).ToElements
            If TypeOf (v) Is View Then
                Dim vw As View = TryCast(v, View)
                If vw.IsTemplate Then
                    CurrentListOfViewTemplates.Add(vw.Name)
                End If
            End If
        Next

        'load form to get which view template to apply to highlighted views in data grid 
        Dim f As New ViewTemplateSelectorForm
        f.ViewTemplateListBox.Items.Clear()
        f.ViewTemplateListBox.Items.AddRange(CurrentListOfViewTemplates.ToArray)
        ' Single selection means the loop over SelectedItems further down applies at most one
        ' template to each view.
        f.ViewTemplateListBox.SelectionMode = SelectionMode.One
        f.ShowDialog()

        ' A cancel leaves the document untouched, because no transaction has been started yet.
        If f.StatusCancel Then
            Exit Sub
        End If

        'Figure out which elements are highlighted in the first column of the dataview grid
        Dim t As New Transaction(MyDoc, "Set View Template")
        ' All template changes go into one transaction, and the commit is reached even when the
        ' outer Catch runs, so views handled before an error keep their new template.
        t.Start()
        Dim failedViews As String = ""

        Dim Counter As Integer = 0

        Try

            Dim elemsToApplyTemplate As New List(Of ElementId) 'List of views to apply the view template to.

            ' Any selected cell counts, whatever its column, and is mapped to its row's id in
            ' column 0. Selecting three cells spread over two rows gives two ids, because Contains
            ' drops the repeats.
            For Each c As DataGridViewCell In ManageViewsDataGridView.SelectedCells
                Dim sID As String = ""
                sID = ManageViewsDataGridView.Rows(c.RowIndex).Cells(0).EditedFormattedValue

                ' Rows with an empty id cell, such as a blank new row, are skipped.
                If sID = "" Then
                    Continue For
                End If

                ' CInt throws on id text that is not numeric, which sends control to the outer
                ' Catch and ends the loop, though the transaction is still committed.
                Dim ElemID As New ElementId(CInt(sID))
                If Not elemsToApplyTemplate.Contains(ElemID) Then
                    elemsToApplyTemplate.Add(ElemID)
                End If
            Next

            Dim elementCount As Integer = elemsToApplyTemplate.Count

            'Now, loop through ids and assign view template
            ProgressBottomLabel.Text = "Applying changes.."
            ' The maximum equals the number of distinct views, so the bar fills exactly when the
            ' last id is handled.
            ProgressBarBottom.Maximum = elementCount
            ProgressBarBottom.Value = 0
            ProgressBottomLabel.Visible = True
            ProgressBarBottom.Visible = True
            ProgressBottomLabel.Refresh()

            For Each vID As ElementId In elemsToApplyTemplate

                ' The bar advances before the null check, so ids that no longer resolve to a view
                ' still move it forward.
                ProgressBarBottom.Value = ProgressBarBottom.Value + 1
                ProgressBarBottom.Refresh()

                ' An id whose element has been deleted since the grid was filled returns Nothing
                ' and is skipped.
                Dim v As View = CType(MyDoc.GetElement(vID), View)

                If v Is Nothing Then
                    Continue For
                End If

                ' The inner Try keeps a failure on one view from stopping the template from being
                ' applied to the remaining views.
                Try
                    'get the string of the selected view template
                    For Each vt As String In f.ViewTemplateListBox.SelectedItems
                        ApplyViewTemplateToView(v, vt, True)
                    Next
                Catch ex As Exception
                    failedViews = failedViews & v.Name & ": " & ex.Message & vbCrLf
                End Try
            Next


        Catch ex As Exception
            MsgBox("Unable to complete command: " & ex.Message)
        End Try

        'Reset the transaction state of probress bar and label
        ProgressBottomLabel.Text = "Idle..."
        ProgressBarBottom.Value = 0
        ProgressBottomLabel.Visible = False
        ProgressBarBottom.Visible = False

        ' The commit comes after the progress controls are hidden, and the grid is then rebuilt
        ' from the model so its columns show the new template assignments.
        t.Commit()
        RefreshProjectViewsLists(ManageViewportLocationsCheckBox.Checked)
        If failedViews <> "" Then
            MsgBox("The view template could not be applied to these views:" & vbCrLf & vbCrLf & failedViews, , "Set View Template")
        Else
            MsgBox("Completed setting view template.", , "Set View Template")
        End If

    End Sub

    ''' <summary>
    ''' Tags all the rooms for the selected views.
    ''' </summary>
    Private Sub ManageViewsTagRoomsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManageViewsTagRoomsButton.Click


        'Step 1:  Get room tag type.
        'Find all the room tags loaded in the doc
        Dim RoomTagList As New List(Of String)
        ' Each entry has the form "Family: Type", which is the format that the colon split further
        ' down relies on.
        RoomTagList = GetFamilyTypeListFromCategory(BuiltInCategory.OST_RoomTags, MyDoc)

        'Step 2:  Pop up dialog box - get data to use
        Dim f As New RoomTagOptions
        f.RoomTagTypeComboBox.Items.Clear()
        f.RoomTagTypeComboBox.Items.AddRange(RoomTagList.ToArray)
        If RoomTagList.Count > 0 Then f.RoomTagTypeComboBox.Text = RoomTagList(0)

        ' This check runs before the dialog is shown, so an empty project never displays the
        ' options form.
        If RoomTagList.Count = 0 Then
            MsgBox("There are no room tags loaded in this project.  Please load a room tag before continuing.", , "No Room Tags Loaded")
            Exit Sub
        End If

        f.ShowDialog()

        If f.StatusCancel Then
            Exit Sub
        End If

        ' The combo box text can be cleared or typed over in the dialog, so an empty value is
        ' caught here before the name is split.
        If f.RoomTagTypeComboBox.Text = "" Then
            MsgBox("Please select a tag type.", , "No Tag Type Selected")
            Exit Sub
        End If

        'Step 3: Set default tag type and perform basic error handling
        Dim RoomTagName As String = f.RoomTagTypeComboBox.Text
        ' "Room Tag: Name" splits into the family "Room Tag" and the type " Name", and Trim turns
        ' that into "Name"; only the type part is trimmed.
        Dim DefaultRoomTag As String() = RoomTagName.Split(CChar(":"))
        Dim DefaultRoomTagFamily As String = DefaultRoomTag(0)
        Dim DefaultRoomTagType As String = DefaultRoomTag(1).Trim

        ''''''''''''''''''''
        'Find existing default room tag in building
        Dim Collector2 As New FilteredElementCollector(MyDoc)
        ' OfCategory narrows the collector in place, and the class filter then limits it to
        ' FamilySymbol types of room tags.
        Collector2.OfCategory(BuiltInCategory.OST_RoomTags)
        Dim Filter2 As New ElementClassFilter(GetType(FamilySymbol))
        Dim RoomTagTypeList2 As ICollection(Of Element) = Collector2.WherePasses(Filter2).ToElements

        Dim MyDefaultEleTagType As Element = Nothing
        Dim eleTagType As Element
        Dim fs2 As FamilySymbol
        For Each eleTagType In RoomTagTypeList2
            Try
                fs2 = TryCast(eleTagType, FamilySymbol)
                Dim fsFamName2 As String = fs2.Family.Name
                ' The first symbol of the chosen family is kept as a fallback, and an exact type
                ' match replaces it and ends the search. For family A with types T1 and T2,
                ' choosing "A: T2" first holds T1 and then takes T2. If no family matches, the
                ' value stays Nothing and new tags keep the default type.
                If (fsFamName2 = DefaultRoomTagFamily) And (MyDefaultEleTagType Is Nothing) Then
                    MyDefaultEleTagType = eleTagType
                End If

                If (fsFamName2 = DefaultRoomTagFamily) And _
                   (eleTagType.Name = DefaultRoomTagType) Then
                    MyDefaultEleTagType = eleTagType
                    Exit For
                End If
            Catch ex As Exception
                MsgBox("Error 4:  " & ex.Message.ToString)
            End Try
        Next

        'Start transaction to manage views
        Dim t As New Transaction(MyDoc, "Room Tagger")
        t.Start()

        Dim Counter As Integer = 0

        Try

            ' This check runs after the transaction has started, so it rolls the transaction back
            ' before leaving.
            If LinkedModelComboBox.Text = "" And f.TagLinkedRoomsRadioButton.Checked Then
                MsgBox("Please select a link in the Project Setup tab first.", , "No Linked Document Selected")
                t.RollBack()
                Exit Sub
            End If

            'Step 4: Find link transform
            Dim MyOtherDoc As Document = (GetDocumentFromDocumentName(LinkedModelComboBox.Text))
            Dim MyOrigin As XYZ

            'Get the RevitLinkInstance of the doc
            Dim rli As RevitLinkInstance

            ' The first RevitLinkInstance whose name starts with the linked document's title is
            ' taken; rli is used only to build the LinkElementId for linked rooms.
            Dim Collector As New FilteredElementCollector(MyDoc)
            Dim RevitLinkList As IList(Of Element) = Collector.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkInstance)).ToElements

            For Each re As Element In RevitLinkList
                Try
                    Dim myRevitLink As RevitLinkInstance = TryCast(re, RevitLinkInstance)
                    If myRevitLink IsNot Nothing Then
                        If myRevitLink.Name.StartsWith(MyOtherDoc.Title) Then
                            rli = myRevitLink
                            Exit For
                        End If
                    End If
                Catch ex As Exception

                End Try
            Next

            ' This offset is added to every linked room location point to place the tags; host
            ' rooms use no offset.
            MyOrigin = GetLinkTransformXYZ(MyOtherDoc)
            If f.TagHostRoomsRadioButton.Checked = True Then MyOrigin = XYZ.Zero

            'Step 5:  Error checking
            'Done in dialog box...


            'Step 6:  Find elements to tag and tag them.
            Dim Collector3 As FilteredElementCollector
            ' The room source depends on the radio button: the host document or the linked one.
            ' The rooms are collected once and reused for every selected view.
            If f.TagHostRoomsRadioButton.Checked = True Then
                Collector3 = New FilteredElementCollector(MyDoc)
            Else
                Collector3 = New FilteredElementCollector(MyOtherDoc)
            End If

            ' The category filter returns every room, including unplaced ones; those without a
            ' LocationPoint are skipped when the tags are created.
            Dim Filter3 As New ElementCategoryFilter(BuiltInCategory.OST_Rooms)
            Dim ForTaggingList As ICollection(Of Element) = Collector3.WherePasses(Filter3).ToElements

            Dim elemsToTag As New List(Of ElementId) 'List of views to tag rooms in.

            For Each c As DataGridViewCell In ManageViewsDataGridView.SelectedCells
                Dim sID As String = ""
                sID = ManageViewsDataGridView.Rows(c.RowIndex).Cells(0).EditedFormattedValue

                If sID = "" Then
                    Continue For
                End If

                Dim ElemID As New ElementId(CInt(sID))
                If Not elemsToTag.Contains(ElemID) Then
                    elemsToTag.Add(ElemID)
                End If
            Next

            Dim elemCount As Integer = elemsToTag.Count

            'Now, loop through ids and assign tag type
            ProgressBottomLabel.Text = "Tagging Rooms.."
            ProgressBarBottom.Maximum = elemCount
            ProgressBarBottom.Value = 0
            ProgressBottomLabel.Visible = True
            ProgressBarBottom.Visible = True
            ProgressBottomLabel.Refresh()


            For Each viewID As ElementId In elemsToTag

                ProgressBarBottom.Value = ProgressBarBottom.Value + 1
                ProgressBarBottom.Refresh()

                Dim v As View = CType(MyDoc.GetElement(viewID), View)

                If v Is Nothing Then
                    Continue For
                End If

                'Remove all rooms tags if f.TagAllNotTaggedRadioButton.Checked = false
                If f.TagAllNotTaggedRadioButton.Checked = False Then
                    ' Unless only untagged rooms are wanted, every room tag in the view is deleted
                    ' first, so each room ends up with exactly one fresh tag.
                    Dim ViewCollector As New FilteredElementCollector(MyDoc, v.Id)
                    Dim ViewRoomTagList As IList(Of Element) = ViewCollector.OfCategory(BuiltInCategory.OST_RoomTags).ToElements
                    For Each rt As RoomTag In ViewRoomTagList
                        MyDoc.Delete(rt.Id)
                    Next
                End If

                'Tag only not tagged rooms if option is selected
                For Each currElem As Element In ForTaggingList

                    Dim IsTaggedAlready As Boolean = False

                    ' In untagged-only mode the view's tags are collected again for each room, so
                    ' tags created earlier in this loop also count; the cost grows with rooms
                    ' times tags.
                    If f.TagAllNotTaggedRadioButton.Checked = True Then
                        Dim ViewCollector As New FilteredElementCollector(MyDoc, v.Id)
                        Dim ViewRoomTagList As IList(Of Element) = ViewCollector.OfCategory(BuiltInCategory.OST_RoomTags).ToElements
                        For Each rt As RoomTag In ViewRoomTagList
                            If rt Is Nothing Then
                                Continue For
                            End If
                            If rt.Room Is Nothing Then
                                Continue For
                            End If
                            ' A room counts as tagged if any tag in this view points at its id.
                            If rt.Room.Id = currElem.Id Then
                                IsTaggedAlready = True
                                Exit For
                            End If
                        Next
                    End If

                    If IsTaggedAlready = True Then
                        Continue For
                    End If

                    Dim mySpatialElem As Architecture.Room = TryCast(currElem, Architecture.Room)
                    Dim myLocPt As LocationPoint = TryCast(mySpatialElem.Location, LocationPoint)
                    If myLocPt Is Nothing Then
                        Continue For
                    End If

                    ' Z is dropped because tags are placed by a 2D point. A room at (10, 5) with
                    ' an origin of (100, 0) gets its tag at (110, 5).
                    Dim tagPoint As New UV(myLocPt.Point.X + MyOrigin.X, _
                                           myLocPt.Point.Y + MyOrigin.Y)
                    Dim lei As LinkElementId
                    ' Host rooms use the single-id form; linked rooms pair the link instance id
                    ' with the room's id inside the linked document.
                    If f.TagHostRoomsRadioButton.Checked = True Then
                        lei = New LinkElementId(mySpatialElem.Id)
                    Else
                        lei = New LinkElementId(rli.Id, mySpatialElem.Id)
                    End If

                    Dim MyLINKID As ElementId = lei.LinkedElementId
                    Dim MyHOSTID As ElementId = lei.HostElementId


                    ' The tag is created in view v at the offset point and refers to the room
                    ' through the LinkElementId.
                    Dim myNewTag As RoomTag = MyDoc.Create.NewRoomTag( _
                         lei, tagPoint, v.Id)

                    ' When no matching tag type was found, the tag keeps the type that NewRoomTag
                    ' gives it.
                    If MyDefaultEleTagType IsNot Nothing Then
                        myNewTag.ChangeTypeId(MyDefaultEleTagType.Id)
                    End If
                Next

            Next

        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        End Try

        'Reset the transaction state of probress bar and label
        ProgressBottomLabel.Text = "Idle..."
        ProgressBarBottom.Value = 0
        ProgressBottomLabel.Visible = False
        ProgressBarBottom.Visible = False

        ' The commit is reached even after a caught error, so tags created before the failure
        ' remain; unlike the other handlers, this one does not refresh the grid afterwards.
        t.Commit()

        MsgBox("Done tagging elements.", , "Tag All Rooms")


    End Sub


    ''' <summary>
    ''' Combines a category filter with an ElementType class filter so that only types of that
    ''' category are returned, then builds one "Family: Type" string for each through GeneralTools,
    ''' in collector order.
    ''' </summary>
    Private Function GetFamilyTypeListFromCategory(ByVal MyBIC As Autodesk.Revit.DB.BuiltInCategory, _
                                              ByVal CurrentDocument As Document) As List(Of String)

        Dim collector As New FilteredElementCollector(CurrentDocument)
        Dim filter1 As New ElementCategoryFilter(MyBIC)
        Dim filter2 As New ElementClassFilter(GetType(ElementType))
        Dim LogicalFilterAnd As New LogicalAndFilter(filter1, filter2)
        Dim colFamibyCateg As ICollection(Of Element) = collector.WherePasses(LogicalFilterAnd).ToElements

        Dim FamSymbolList As New List(Of String)


        Dim GT As New GeneralTools

        For Each e As Element In colFamibyCateg
            Dim FamStr As String = GT.GetFamilyStringFromElement(e, CurrentDocument)
            Dim TypeStr As String = GT.GetTypeStringFromElement(e, CurrentDocument)

            FamSymbolList.Add(FamStr & ": " & TypeStr)
        Next

        Return FamSymbolList

    End Function


#End Region

    ''' <summary>
    ''' Duplicates every distinct view behind the selected cells with the mode chosen in the options
    ''' dialog, renames each copy by find/replace plus prefix and suffix, and then rebuilds the
    ''' grid.
    ''' </summary>
    Private Sub ManageViewsDuplicateButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManageViewsDuplicateButton.Click


        'Figure out which elements are highlighted in the first column of the dataview grid
        Dim ViewIDList As New List(Of ElementId) 'List of views to duplicate.

        For Each c As DataGridViewCell In ManageViewsDataGridView.SelectedCells
            Dim sID As String = ""
            sID = ManageViewsDataGridView.Rows(c.RowIndex).Cells(0).EditedFormattedValue

            If sID = "" Then
                Continue For
            End If

            Dim ElemID As New ElementId(CInt(sID))
            If Not ViewIDList.Contains(ElemID) Then
                ViewIDList.Add(ElemID)
            End If
        Next

        '2014: Added form to determine whether or not duplicate with detailing is used.
        Dim f As New DuplicateViewOptions
        ' The count in the title is the number of distinct view ids after duplicate rows have been
        ' removed.
        f.Text = "Duplicate " & ViewIDList.Count & " Selected Views"
        f.ShowDialog()

        ' A cancel returns before any transaction has started, so nothing is created.
        If f.StatusCancel Then
            Exit Sub
        End If

        'Start transaction to manage views
        Dim t As New Transaction(MyDoc, "Duplicate Multiple Views")
        t.Start()

        Dim s As String = ""
        Try

            'Now, loop through ids and duplicate all views
            ProgressBottomLabel.Text = "Duplicating Views.."
            ProgressBarBottom.Maximum = ViewIDList.Count
            ProgressBarBottom.Value = 0
            ProgressBottomLabel.Visible = True
            ProgressBarBottom.Visible = True
            ProgressBottomLabel.Refresh()

            For Each vID As ElementId In ViewIDList

                ProgressBarBottom.Value = ProgressBarBottom.Value + 1
                ProgressBarBottom.Refresh()

                Dim v As View = CType(MyDoc.GetElement(vID), View)

                If v Is Nothing Then
                    Continue For
                End If

                Dim NewViewID As ElementId

                '2014 Change:  Add form to find out whether we have dependent, detailed, etc.
                If f.AsDependent Then
                    NewViewID = v.Duplicate(ViewDuplicateOption.AsDependent)
                ElseIf f.WithDetailing Then
                    NewViewID = v.Duplicate(ViewDuplicateOption.WithDetailing)
                Else
                    NewViewID = v.Duplicate(ViewDuplicateOption.Duplicate)
                End If

                ' With source "Level 1", find "1", replace "2" and prefix "A-", the new name is
                ' "A-Level 2"; with every option empty the name would equal the source, so "_Copy"
                ' is appended to give "Level 1_Copy".
                Dim newViewName As String = v.Name
                If f.FindText <> "" Then
                    ' CompareMethod.Text makes the match case-insensitive, and every occurrence is
                    ' replaced.
                    newViewName = Replace(newViewName, f.FindText, f.ReplaceWithText, , , CompareMethod.Text)
                End If

                newViewName = f.PrefixText & newViewName & f.SuffixText

                If newViewName = v.Name Then
                    newViewName = newViewName & "_Copy"
                End If

                Dim MyView As View = CType(MyDoc.GetElement(NewViewID), View)
                ' If the rename throws, for example because the name is already used, the new view
                ' is deleted and a note is kept for the final message; the loop then goes on to
                ' the next view.
                Try
                    MyView.Name = newViewName
                Catch ex As Exception
                    MyDoc.Delete(MyView.Id)
                    s = "View name already exists for some elements.  Some duplicate views were not created."
                End Try
            Next

        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        End Try

        'Reset the transaction state of probress bar and label
        ProgressBottomLabel.Text = "Idle..."
        ProgressBarBottom.Value = 0
        ProgressBottomLabel.Visible = False
        ProgressBarBottom.Visible = False

        ' The copies are committed in one transaction, the grid is rebuilt so they appear, and the
        ' rename note, if any, is added to the closing message.
        t.Commit()
        RefreshProjectViewsLists(ManageViewportLocationsCheckBox.Checked)
        MsgBox("Done duplicating views." & vbCrLf & vbCrLf & s, , "Duplicate Selected Views")

    End Sub


    ''' <summary>
    ''' Either rebuilds the grid from the model or filters the cached view list by the search text,
    ''' then keeps the caret at the end of the box and highlights it while a filter is active.
    ''' </summary>
    Private Sub ManageViewsSearchTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManageViewsSearchTextBox.TextChanged
        'Refresh the list of viewports on the sheet
        If HaveAppliedChanges = True Then
            RefreshProjectViewsLists(ManageViewportLocationsCheckBox.Checked)
            ManageViewsSearchTextBox.Focus()
            Try
                ManageViewsSearchTextBox.Select(ManageViewsSearchTextBox.Text.Length, 0)
            Catch ex As Exception
                Dim s As String = ""
            End Try
        Else

            ' The flag is cleared only around Rows.Clear so that handlers which check it skip the
            ' events the clear fires.
            DoneInitializing = False
            ManageViewsDataGridView.Rows.Clear()

            For Each vItem As ViewInfoToManage In AllViewsToManage
                ' Matching is a case-insensitive substring test; empty text shows every cached
                ' view.
                If vItem.Name.ToLower.Contains(ManageViewsSearchTextBox.Text.ToLower) Or ManageViewsSearchTextBox.Text = "" Then
                    ' The argument order must match the grid's column order, since column 0 is
                    ' read back as the view id and column 1 is the name.
                    ManageViewsDataGridView.Rows.Add(vItem.ID, vItem.Name, vItem.SheetNum, vItem.ScopeBox, vItem.Scale, vItem.Level, vItem.ViewType, _
                                                     vItem.Phase, vItem.PhaseFilter, vItem.X, vItem.Y, vItem.Title)

                End If
            Next
            DoneInitializing = True

            ' Column 1 holds the view name, so the filtered rows are listed alphabetically by
            ' name.
            ManageViewsDataGridView.Sort(ManageViewsDataGridView.Columns(1), System.ComponentModel.ListSortDirection.Ascending)

            ManageViewsDataGridView.Refresh()

            ' Focus and the caret are moved back to the end of the text so that typing continues
            ' after the grid has been rebuilt.
            ManageViewsSearchTextBox.Focus()
            Try
                ManageViewsSearchTextBox.Select(ManageViewsSearchTextBox.Text.Length, 0)
            Catch ex As Exception
                Dim s As String = ""
            End Try
        End If

        ' The yellow background marks a filtered list; assigning Nothing clears the highlight once
        ' the box is empty.
        If ManageViewsSearchTextBox.Text <> "" Then
            ManageViewsSearchTextBox.BackColor = Drawing.Color.LightGoldenrodYellow
        Else
            ManageViewsSearchTextBox.BackColor = Nothing
        End If

    End Sub


    ''' <summary>
    ''' Events that arrive before initialization has finished, or while the grid is being cleared,
    ''' are ignored so the sheet lists are not refreshed too early.
    ''' </summary>
    Private Sub RevisionToManageComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If DoneInitializing = False Then Exit Sub

        RefreshCurrentSheetsLists()
    End Sub


End Class
