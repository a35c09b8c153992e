Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection
Imports System.IO
Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Fills the linked-model checklist with the scope box names of the document named in
    ''' LinkedModelComboBox.
    ''' </summary>
    Private Sub RefreshLinkedScopeBoxesLists()
        Dim LinkedDocument As Document
        Dim MyScopeBoxes As ICollection(Of Element)
        ' An empty combo text means no linked model is chosen, so the existing list is kept
        ' unchanged.
        If LinkedModelComboBox.Text = "" Then
            Exit Sub
        End If

        ' When no open document's file name matches, the lookup falls back to the active
        ' model, and the list then shows the active model's own scope boxes.
        LinkedDocument = GetDocumentFromDocumentName(LinkedModelComboBox.Text)
        MyScopeBoxes = ReturnElementCollectionFromCategory(BuiltInCategory.OST_VolumeOfInterest, LinkedDocument)

        ScopeBoxesInLinkCheckedListBox.Items.Clear()

        ' An element whose Name cannot be read is skipped, and the remaining names are still
        ' added.
        For Each MyScopeBox As Element In MyScopeBoxes
            Try
                ScopeBoxesInLinkCheckedListBox.Items.Add(MyScopeBox.Name)
            Catch ex As Exception
                Dim DataNeeded As String = ""
            End Try
        Next

    End Sub
    ''' <summary>
    ''' Reloads the active model's scope box names into the name grid, the checklist, the cached
    ''' name list and the scope box combo column, in that order.
    ''' </summary>
    Private Sub RefreshCurrentScopeBoxesLists()
        Dim DocumentToUse As Document = Me.MyDoc
        Dim MyScopeBoxes As ICollection(Of Element)
        MyScopeBoxes = ReturnElementCollectionFromCategory(BuiltInCategory.OST_VolumeOfInterest, DocumentToUse)

        ' DoneInitializing is lowered only while the grid rows are cleared, so CellEnter
        ' cannot call BeginEdit on a row that is being removed.
        DoneInitializing = False
        ScopeBoxDataGrid.Rows.Clear()
        DoneInitializing = True
        ProjectScopeBoxesCheckedListBox.Items.Clear()
        ' The cached list is cleared together with the controls, so a deleted scope box does
        ' not stay offered in the combo column.
        Me.CurrentListOfScopeBoxes.Clear()

        For Each MyScopeBox As Element In MyScopeBoxes
            ' The second cell starts empty, so each grid row holds a name and an empty value.
            ScopeBoxDataGrid.Rows.Add(MyScopeBox.Name, "")
            ProjectScopeBoxesCheckedListBox.Items.Add(MyScopeBox.Name)
            Me.CurrentListOfScopeBoxes.Add(MyScopeBox.Name)

        Next

        ' Only the grid is sorted by name. The checklist and the cached list keep the
        ' collector's order.
        ScopeBoxDataGrid.Sort(ScopeBoxDataGrid.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
        ScopeBoxDataGrid.Refresh()
        ' The column is looked up by its name and cast with TryCast, so a missing column or a
        ' column of another type skips the refill rather than throwing.
        Dim ScopeBoxColumn = TryCast(ManageViewsDataGridView.Columns("ManageViewsGridScopeBox"), DataGridViewComboBoxColumn)
        If (ScopeBoxColumn IsNot Nothing) Then
            ScopeBoxColumn.Items.Clear()
            ' A blank first item lets a cell in this column hold no scope box at all.
            ScopeBoxColumn.Items.Add("")
            For Each sb As String In Me.CurrentListOfScopeBoxes
                ScopeBoxColumn.Items.Add(sb)
            Next
        End If

    End Sub
    ''' <summary>
    ''' Returns the elements of one category that are not element types. The second argument of
    ''' ElementClassFilter inverts the filter, so types are dropped and only instances, such as
    ''' placed scope boxes or actual views, come back.
    ''' </summary>
    Private Function ReturnElementCollectionFromCategory(ByVal CurrentCategory As BuiltInCategory, ByVal CurrentDocument As Document) As ICollection(Of Element)
        Dim fEC As FilteredElementCollector
        Dim MyViews As ICollection(Of Element)
        Dim MyfilterCategory As Autodesk.Revit.DB.ElementCategoryFilter
        Dim myClassFilter As Autodesk.Revit.DB.ElementClassFilter
        Dim MyAndFilter As Autodesk.Revit.DB.LogicalAndFilter

        fEC = New FilteredElementCollector(CurrentDocument)
        MyfilterCategory = New ElementCategoryFilter(CurrentCategory)
        myClassFilter = New ElementClassFilter(GetType(ElementType), True)
        MyAndFilter = New LogicalAndFilter(MyfilterCategory, myClassFilter)
        ' The category filter and the inverted type filter are combined with AND. An element
        ' must be in the category and also not be an ElementType.
        MyViews = fEC.WherePasses(MyAndFilter).ToElements()
        Return MyViews
    End Function

    ''' <summary>
    ''' Builds a set of the open documents whose Title equals the name of a Revit link type in
    ''' the given model.
    ''' </summary>
    Private Function GetLinkedDocuments(ByVal MyCurrentDocument As Document) As DocumentSet
        Dim ExternalFileReferences As DocumentSet
        Dim MyDocumentLinksCollector As FilteredElementCollector
        Dim AllRevitDocumentLinks As IList(Of Element)

        ExternalFileReferences = New DocumentSet

        MyDocumentLinksCollector = New FilteredElementCollector(MyCurrentDocument)

        'Find all the Revit link types
        AllRevitDocumentLinks = MyDocumentLinksCollector.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkType)).ToElements()

        ' Each link is handled inside its own Try, so an error on one link does not stop the
        ' others from being matched.
        For Each MyDocumentLink As Element In AllRevitDocumentLinks
            Try
                Dim MyLink As RevitLinkType = TryCast(MyDocumentLink, RevitLinkType)
                ' Only the first open document with a matching Title is added for each link
                ' type.
                For Each MyDocument As Document In MyApp.Application.Documents
                    If MyDocument.Title.Equals(MyLink.Name) Then
                        ExternalFileReferences.Insert(MyDocument)
                        Exit For
                    End If
                Next

            Catch ex As Exception

            End Try
        Next

        Return ExternalFileReferences
    End Function

    ''' <summary>
    ''' Returns just the file name of the document. For a workshared document the central model
    ''' path is used; otherwise the local PathName is used.
    ''' </summary>
    Private Function GetDocCentralName(ByVal CurrentDoc As Document) As String
        Dim DocName As String
        If CurrentDoc.GetWorksharingCentralModelPath() Is Nothing Then
        Else
            DocName = ModelPathUtils.ConvertModelPathToUserVisiblePath(CurrentDoc.GetWorksharingCentralModelPath())
        End If
        ' In Visual Basic, comparing a String to Nothing is also true for an empty string. A
        ' document with no central path therefore falls through to PathName.
        If DocName = Nothing Then
            DocName = CurrentDoc.PathName
        End If
        If DocName <> Nothing Then
            ' Only the file name part is kept. For example, a central path ending in Arch.rvt
            ' gives "Arch.rvt", which is the text the linked-model combo is compared against.
            DocName = Path.GetFileName(DocName)
        End If
        Return DocName
    End Function
    ''' <summary>
    ''' Finds an open document by file name, ignoring case, so that "Arch.rvt" matches
    ''' "ARCH.RVT".
    ''' </summary>
    Private Function GetDocumentFromDocumentName(ByVal DocName As String) As Document
        ' A Nothing name returns the active model rather than searching.
        If DocName Is Nothing Then Return Me.MyDoc
        Dim docSet = MyApp.Application.Documents
        For Each doc As Document In docSet
            Dim CurrentDocCentralName As String = GetDocCentralName(doc)
            If CurrentDocCentralName.ToLower = DocName.ToLower Then Return doc
        Next
        ' When no document matches, the active model is returned. Callers then work on the
        ' current model instead of a link.
        Return Me.MyDoc
    End Function

    ''' <summary>
    ''' Lets a single click start editing a cell. The edit starts only when exactly one cell is
    ''' selected and no whole row is selected.
    ''' </summary>
    Private Sub ScopeBoxDataGrid_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ScopeBoxDataGrid.CellEnter
        If DoneInitializing = False Then Exit Sub
        If ScopeBoxDataGrid.SelectedRows.Count = 0 And ScopeBoxDataGrid.SelectedCells.Count = 1 Then
            ScopeBoxDataGrid.BeginEdit(True)
        End If
    End Sub

    ''' <summary>
    ''' Clicking a row header commits any open cell edit, so selecting a whole row keeps the
    ''' typed value.
    ''' </summary>
    Private Sub ScopeBoxDataGrid_RowHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles ScopeBoxDataGrid.RowHeaderMouseClick
        ScopeBoxDataGrid.EndEdit()
    End Sub

    ''' <summary>
    ''' Uses the same single-click editing rule as the scope box grid, applied to the parent
    ''' views grid.
    ''' </summary>
    Private Sub SelectParentViewsDataGridView_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles SelectParentViewsDataGridView.CellEnter
        If DoneInitializing = False Then Exit Sub
        If SelectParentViewsDataGridView.SelectedRows.Count = 0 And SelectParentViewsDataGridView.SelectedCells.Count = 1 Then
            SelectParentViewsDataGridView.BeginEdit(True)
        End If
    End Sub

    Private Sub SelectParentViewsDataGridView_RowHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles SelectParentViewsDataGridView.RowHeaderMouseClick
        SelectParentViewsDataGridView.EndEdit()
    End Sub
    ''' <summary>
    ''' Uses the same single-click editing rule, applied to the dependent names grid.
    ''' </summary>
    Private Sub DependentNamesDataGridView_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DependentNamesDataGridView.CellEnter
        If DoneInitializing = False Then Exit Sub
        If DependentNamesDataGridView.SelectedRows.Count = 0 And DependentNamesDataGridView.SelectedCells.Count = 1 Then
            DependentNamesDataGridView.BeginEdit(True)
        End If
    End Sub

    Private Sub DependentNamesDataGridView_RowHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DependentNamesDataGridView.RowHeaderMouseClick
        DependentNamesDataGridView.EndEdit()
    End Sub

    ''' <summary>
    ''' The scope box radio button chooses one dependent per checked scope box. Otherwise one
    ''' dependent is made per named row of the dependent names grid.
    ''' </summary>
    Private Sub CreateDependentsFromScopeBoxButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateDependentsFromScopeBoxButton.Click
        If CreateDependentsFromScopeRadioButton.Checked = True Then
            CreateDependentsFromScopeBoxes()
        Else
            CreateDependentsFromLink()
        End If
    End Sub

    ''' <summary>
    ''' Makes one dependent view per non-empty named row for each selected parent view. Missing
    ''' scope boxes are copied first. Then each row's scope box or linked crop region is applied
    ''' to its new view, and everything is committed in a single transaction.
    ''' </summary>
    Private Sub CreateDependentsFromLink()
        'look through the views for all that have scope boxes listed
        'check to see if present in current model, and add to listing as need

        For Each mycell As DataGridViewCell In Me.SelectParentViewsDataGridView.SelectedCells
            ' Selecting a cell also selects its whole row, so the loops below, which read
            ' SelectedRows, include views that were picked by cell.
            Me.SelectParentViewsDataGridView.Rows(mycell.RowIndex).Selected = True
        Next

        If Me.SelectParentViewsDataGridView.SelectedRows.Count = 0 Then
            MsgBox("Select Parent Views", MsgBoxStyle.OkOnly, "Select Parent Views")
            Exit Sub
        End If

        ProgressBottomLabel.Text = "Creating views.."
        ' The bar advances once for each selected parent row, skipped rows included, so it
        ' ends at its Maximum.
        ProgressBarBottom.Maximum = SelectParentViewsDataGridView.SelectedRows.Count
        ProgressBarBottom.Value = 0
        ProgressBottomLabel.Visible = True
        ProgressBarBottom.Visible = True
        ProgressBottomLabel.Refresh()

        ' Collects the scope box names that rows refer to but that the active model lacks.
        ' They are copied before any view is duplicated, so the name lookup later can find
        ' them.
        Dim ListOfMissingScopeBoxesToCopy As List(Of String) = New List(Of String)
        For Each row As DataGridViewRow In DependentNamesDataGridView.Rows
            ' Rows with no value in the assignment column need no scope box and are skipped.
            If row.Cells(1).Value Is Nothing Then Continue For
            If row.Cells(1).Value.ToString.Contains("[Scope Box]") Then
                Dim CellToPutItIn As String = row.Cells(1).Value.ToString
                ' Takes the text after "] ". For "[Scope Box] A1" the length is 14 and the
                ' bracket sits at index 10, so the substring starts at 12 with length 2,
                ' giving "A1".
                Dim MyScopeBoxName As String = CellToPutItIn.Substring(CellToPutItIn.IndexOf("]") + 2, CellToPutItIn.Length - CellToPutItIn.IndexOf("]") - 2)
                Dim FoundScopeBoxName As Boolean = False
                ' Re-collected for each row. A name that appears in several rows is added to
                ' the missing list once per row.
                Dim MyScopeBoxes As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_VolumeOfInterest, Me.MyDoc)
                For Each scopebox As Element In MyScopeBoxes
                    If scopebox.Name = MyScopeBoxName Then
                        FoundScopeBoxName = True
                        Exit For

                    End If
                Next

                If FoundScopeBoxName = False Then ListOfMissingScopeBoxesToCopy.Add(MyScopeBoxName)
            End If
        Next
        ' CopyScopeBoxesFromListOfNames is called outside t1 and before it starts.
        If ListOfMissingScopeBoxesToCopy.Count > 0 Then
            Me.CopyScopeBoxesFromListOfNames(ListOfMissingScopeBoxesToCopy)
        End If

        'Ok, now copy the views.
        Dim ErrorMessage As String = ""


        ' All duplicates, renames and crop changes in this pass belong to this single
        ' transaction, which is committed after the progress bar is reset.
        Using t1 As Transaction = New Transaction(Me.MyDoc, "Create Dependent Views")
        t1.Start()
        For Each row As DataGridViewRow In Me.SelectParentViewsDataGridView.SelectedRows
            ProgressBarBottom.Value = ProgressBarBottom.Value + 1
            ProgressBarBottom.Refresh()
            If row.Cells(4).EditedFormattedValue = "" Then Continue For 'no public view
            ' Column 4 holds the parent view's element id as text, and it is parsed as an
            ' integer to rebuild the ElementId.
            Dim MyOldId As New ElementId(CInt(row.Cells(4).EditedFormattedValue))
            Dim MyOldView As View = Me.MyDoc.GetElement(MyOldId)
            ' The view is used only when the row's name still equals the element's ViewName,
            ' so a row that no longer matches its id is skipped.
            If row.Cells(0).Value.ToString = MyOldView.ViewName Then
                ' Every row with a non-empty name in column 0 yields one dependent of this
                ' parent. Blank or Nothing names fall through the empty branches.
                For Each secondrow As DataGridViewRow In Me.DependentNamesDataGridView.Rows
                    If secondrow.Cells(0).Value Is Nothing Then
                    ElseIf secondrow.Cells(0).Value.ToString = "" Then

                    Else

                        ' Each name row gets its own duplicate, so 2 parents and 3 named rows
                        ' give up to 6 new views.
                        Dim MyNewId As ElementId = MyOldView.Duplicate(ViewDuplicateOption.AsDependent)
                        Dim MyNewView As View = Me.MyDoc.GetElement(MyNewId)
                        Try
                            ' The new name joins the parent name and the row text. For
                            ' example, "Level 1" and "North" give "Level 1 - North".
                            MyNewView.Name = MyOldView.Name & " - " & secondrow.Cells(0).Value.ToString
                        Catch ex As Exception
                            'If we get here, then the view couldn't be renamed.  Remove it.
                            Me.MyDoc.Delete(MyNewView.Id)
                            ' ErrorMessage holds one fixed text no matter how many renames
                            ' fail. It is shown once at the end.
                            ErrorMessage = "Dependent view name already exists for some elements.  Duplicate views were not created."
                            Continue For
                        End Try
                        Try
                            ' An empty assignment cell leaves the new dependent with the
                            ' parent's crop settings.
                            If Not (secondrow.Cells(1).Value Is Nothing) Then

                                ' The "[Scope Box]" tag wins when a cell somehow contains both
                                ' tags, because it is tested first.
                                If secondrow.Cells(1).Value.ToString.Contains("[Scope Box]") Then
                                    Dim CellToPutItIn As String = secondrow.Cells(1).Value.ToString
                                    Dim MyScopeBoxName As String = CellToPutItIn.Substring(CellToPutItIn.IndexOf("]") + 2, CellToPutItIn.Length - CellToPutItIn.IndexOf("]") - 2)
                                    ' Setting this parameter to a scope box id ties the view's
                                    ' crop to that box. When no name matches, the parameter is
                                    ' left as it was.
                                    Dim MyBIP As Autodesk.Revit.DB.Parameter = MyNewView.Parameter(BuiltInParameter.VIEWER_VOLUME_OF_INTEREST_CROP)
                                    Dim MyScopeBoxes As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_VolumeOfInterest, Me.MyDoc)
                                    ' Names are compared exactly, and the first scope box with
                                    ' the name is used.
                                    For Each scopebox As Element In MyScopeBoxes
                                        If scopebox.Name = MyScopeBoxName Then
                                            MyBIP.Set(scopebox.Id)
                                            Exit For
                                        End If
                                    Next


                                ElseIf secondrow.Cells(1).Value.ToString.Contains("[CropRegionOfLink]") Then
                                    'Crop region of the linked file

                                    Dim CellToPutItIn As String = secondrow.Cells(1).Value.ToString
                                    ' The same substring rule gives the linked view name after
                                    ' "[CropRegionOfLink] ".
                                    Dim MyViewName As String = CellToPutItIn.Substring(CellToPutItIn.IndexOf("]") + 2, CellToPutItIn.Length - CellToPutItIn.IndexOf("]") - 2)
                                    ' The linked document is found again from the combo text.
                                    ' If no open document matches it, the active model's own
                                    ' views are searched instead.
                                    Dim LinkedFileDoc As Document = Me.GetDocumentFromDocumentName(LinkedModelComboBox.Text)
                                    ' This gathers view instances, since view types are
                                    ' removed by the inverted filter.
                                    Dim MyViews As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Views, LinkedFileDoc)
                                    For Each linkedelement As Element In MyViews
                                        Dim viewelement As Autodesk.Revit.DB.View = TryCast(linkedelement, Autodesk.Revit.DB.View)
                                        If Not viewelement Is Nothing Then
                                            ' Only floor, ceiling and area plans are matched.
                                            ' Views of any other type are passed over even when
                                            ' their names agree.
                                            If viewelement.ViewType = ViewType.FloorPlan Or viewelement.ViewType = ViewType.CeilingPlan Or viewelement.ViewType = ViewType.AreaPlan Then
                                            Else
                                                Continue For
                                            End If
                                            ' View templates are skipped, so a template and a
                                            ' plan with the same name cannot clash.
                                            If viewelement.IsTemplate = True Then
                                                Continue For
                                            End If
                                            Try
                                                ' Only the first plan with the given name is used.
                                                ' The Exit For below ends the search after it.
                                                If viewelement.Name = MyViewName Then
                                                    Try
                                                        ' The crop box is read from the linked view. It is
                                                        ' then shifted into the host model's coordinates
                                                        ' before it is assigned.
                                                        Dim MyNewCropBox As Autodesk.Revit.DB.BoundingBoxXYZ = viewelement.CropBox
                                                        Dim MyTransform As Autodesk.Revit.DB.Transform
                                                        Dim fEC As FilteredElementCollector
                                                        Dim MyRevitLinks As IList(Of Element)
                                                        fEC = New FilteredElementCollector(Me.MyDoc)
                                                        ' Searches the link instances placed in the active
                                                        ' model for the one that belongs to the linked
                                                        ' document.
                                                        MyRevitLinks = fEC.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkInstance)).ToElements()
                                                        For Each revitlink In MyRevitLinks
                                                            Try
                                                                Dim thelink As RevitLinkInstance = TryCast(revitlink, RevitLinkInstance)
                                                                If Not thelink Is Nothing Then
                                                                    ' Matching is by prefix of the instance name against
                                                                    ' the linked document's Title. The first instance
                                                                    ' that matches gives the transform.
                                                                    If thelink.Name.StartsWith(LinkedFileDoc.Title) Then
                                                                        MyTransform = thelink.GetTotalTransform()
                                                                        Exit For
                                                                    End If
                                                                End If
                                                            Catch ex As Exception

                                                            End Try
                                                        Next

                                                        Try

                                                            ' Only the transform's Origin is added, so Min and
                                                            ' Max move by the same offset. If no instance
                                                            ' matched, MyTransform is still Nothing, this
                                                            ' throws, and the unshifted box is used.
                                                            MyNewCropBox.Min = MyNewCropBox.Min + MyTransform.Origin
                                                            MyNewCropBox.Max = MyNewCropBox.Max + MyTransform.Origin
                                                        Catch exB As Exception
                                                            Dim MagicStringB As String = ""
                                                        End Try


                                                        ' Assigning CropBox sets the dependent's crop region
                                                        ' to the linked plan's box.
                                                        MyNewView.CropBox = MyNewCropBox

                                                        Exit For
                                                    Catch ex As Exception
                                                        Dim MagicString As String = ""
                                                        Exit For
                                                    End Try

                                                End If
                                            Catch ex As Exception
                                                Dim MagicString As String = ""
                                            End Try
                                        End If
                                    Next
                                End If
                            End If
                        Catch ex As Exception
                            Dim MagicString As String = ""
                        End Try

                    End If
                Next

            End If

        Next
        ' The progress display is reset before the commit.
        ProgressBottomLabel.Text = "Idle..."
        ProgressBarBottom.Value = 0
        ProgressBottomLabel.Visible = False
        ProgressBarBottom.Visible = False

        ' The commit ends the single transaction. Views deleted after a failed rename are not
        ' part of what it keeps.
        t1.Commit()
        End Using

        ' The view lists are reloaded only after the commit, so they include the new
        ' dependents.
        RefreshProjectViewsLists(ManageViewportLocationsCheckBox.Checked)
        ' A non-empty ErrorMessage means at least one rename clashed, and the finish message
        ' then includes that note.
        If ErrorMessage <> "" Then
            MsgBox("Finished creating dependent views." & vbCrLf & vbCrLf & ErrorMessage, MsgBoxStyle.OkOnly, "Create Dependent Views")
        Else
            MsgBox("Finished creating dependent views.", MsgBoxStyle.OkOnly, "Create Dependent Views")
        End If

    End Sub
    ''' <summary>
    ''' Makes one dependent view for each checked scope box under each selected parent view,
    ''' names it after the box and assigns that box to it. All of this happens in one
    ''' transaction.
    ''' </summary>
    Private Sub CreateDependentsFromScopeBoxes()
        ' As in the link mode, picking a cell counts as picking its row.
        For Each mycell As DataGridViewCell In Me.SelectParentViewsDataGridView.SelectedCells
            Me.SelectParentViewsDataGridView.Rows(mycell.RowIndex).Selected = True
        Next

        If Me.SelectParentViewsDataGridView.SelectedRows.Count = 0 Then
            MsgBox("Select Parent Views", MsgBoxStyle.OkOnly, "Select Parent Views")
            Exit Sub
        End If

        Dim ErrorMessage As String = ""


        ' Here the transaction starts before the progress bar is set up. The views are
        ' duplicated inside it in the same way.
        Using t1 As Transaction = New Transaction(Me.MyDoc, "Create Dependent Views")
        t1.Start()
        ProgressBottomLabel.Text = "Creating views.."
        ProgressBarBottom.Maximum = SelectParentViewsDataGridView.SelectedRows.Count
        ProgressBarBottom.Value = 0
        ProgressBottomLabel.Visible = True
        ProgressBarBottom.Visible = True
        ProgressBottomLabel.Refresh()
        For Each row As DataGridViewRow In Me.SelectParentViewsDataGridView.SelectedRows
            ProgressBarBottom.Value = ProgressBarBottom.Value + 1
            ProgressBarBottom.Refresh()
            ' Column 4 holds the parent's id text. An empty value skips the row but still
            ' advances the bar.
            If row.Cells(4).EditedFormattedValue = "" Then Continue For 'no public view
            Dim MyOldId As New ElementId(CInt(row.Cells(4).EditedFormattedValue))
            Dim MyOldView As View = Me.MyDoc.GetElement(MyOldId)
            ' A parent is used only when the row name equals the element's ViewName.
            If row.Cells(0).Value.ToString = MyOldView.ViewName Then
                ' With 3 selected parents and 2 checked boxes, up to 6 dependents are made.
                For Each myscopebox As String In Me.ProjectScopeBoxesCheckedListBox.CheckedItems
                    ' A duplicate is made before its name is known to be free. It is deleted
                    ' if the rename fails.
                    Dim MyNewId As ElementId = MyOldView.Duplicate(ViewDuplicateOption.AsDependent)
                    Dim MyNewView As View = Me.MyDoc.GetElement(MyNewId)
                    Try
                        ' The suffix is the scope box name, for example "Level 1 - Core".
                        MyNewView.Name = MyOldView.Name & " - " & myscopebox
                    Catch ex As Exception
                        'If we get here, then the view couldn't be renamed.  Remove it.
                        Me.MyDoc.Delete(MyNewView.Id)
                        ErrorMessage = "Dependent view name already exists for some elements.  Duplicate views were not created."
                        Continue For
                    End Try
                    Try
                        ' Assigning the scope box through this parameter sets the crop. An
                        ' error here is swallowed, and the view is kept without a scope box.
                        Dim MyBIP As Autodesk.Revit.DB.Parameter = MyNewView.Parameter(BuiltInParameter.VIEWER_VOLUME_OF_INTEREST_CROP)
                        Dim MyScopeBoxes As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_VolumeOfInterest, Me.MyDoc)
                        ' The checked item text is matched exactly against the model's scope
                        ' box names, and the first match is used.
                        For Each scopebox As Element In MyScopeBoxes
                            If scopebox.Name = myscopebox Then
                                MyBIP.Set(scopebox.Id)
                                Exit For
                            End If
                        Next
                    Catch ex As Exception

                    End Try
                Next

            End If

        Next
        ProgressBottomLabel.Text = "Idle..."
        ProgressBarBottom.Value = 0
        ProgressBottomLabel.Visible = False
        ProgressBarBottom.Visible = False

        ' The commit happens after the progress reset, as in the link mode. The lists and the
        ' message follow it.
        t1.Commit()
        End Using

        RefreshProjectViewsLists(ManageViewportLocationsCheckBox.Checked)
        If ErrorMessage <> "" Then
            MsgBox("Finished creating dependent views." & vbCrLf & vbCrLf & ErrorMessage, MsgBoxStyle.OkOnly, "Create Dependent Views")
        Else
            MsgBox("Finished creating dependent views.", MsgBoxStyle.OkOnly, "Create Dependent Views")
        End If
    End Sub
End Class
