Imports System.Reflection
Imports System.IO
Imports System.Windows
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds ViewsToCreateDataGrid. Each per-project template row appears once, tagged with a
    ''' single level. Each per-level template row is repeated for every level listed in
    ''' LevelDataGrid, with "#" in its sheet value replaced by that level's sheet code.
    ''' </summary>
    Private Sub RefreshViewListFromModifiedTemplate()

        ' Does nothing while the form is still initializing or while the user has chosen to type
        ' the view list by hand, so manual edits are not overwritten.
        If DoneInitializing = False Or ManualInputViewsRadioButton.Checked = True Then Exit Sub

        NeedsViewsRefreshed = False

        Dim oCat As New GeneralTools
        ' Every level-category element in the model, used both for the fallback level and for the
        ' per-level expansion below.
        Dim levels As Autodesk.Revit.DB.ElementSet = oCat.GetElementSetFromCategory(MyDoc, BuiltInCategory.OST_Levels)

        Try
            Dim CurrentDoc As Document = MyDoc
            Dim CurrentView As View = CurrentDoc.ActiveView

            ' Lower the flag around the clear so that handlers which test it ignore the events
            ' raised by removing rows.
            DoneInitializing = False
            Me.ViewsToCreateDataGrid.Rows.Clear()

            Dim FirstLevel As Autodesk.Revit.DB.Element
            Dim currentLevelName As String

            ' Per-project views take the level of the active view. A view with no level gives
            ' Nothing from GetElement, and the code then falls back to the first level in the set.
            ' If the set is empty, thisLevel stays Nothing, reading its Name throws, and the outer
            ' Catch leaves the list empty.
            Dim LevelID = CurrentView.LevelId
            Dim thisLevel As Level = MyDoc.GetElement(LevelID)
            If thisLevel Is Nothing Then
                For Each FirstLevel In levels
                    thisLevel = TryCast(FirstLevel, Level)
                    Exit For
                Next
            End If


            ' Stops one row short of the count so the grid's trailing uncommitted new row is not
            ' copied.
            For ViewRow = 0 To ViewsPerProjectDataGrid.Rows.Count - 2
                Dim TemplateName As String
                Dim CurrentLevel As String
                Dim CurView As String
                Dim CurDep As String
                Dim CurBrg As String
                Dim CurGrid As String
                Dim CurPageSize As String
                Dim CurPage As String
                Dim CurSheet As String
                ' Columns 0 to 7 of the template grid map one-to-one onto the nine output columns,
                ' with the level name inserted as the second output column.
                TemplateName = CStr(Me.ViewsPerProjectDataGrid.Rows(ViewRow).Cells(0).Value)
                CurrentLevel = CStr(thisLevel.Name)
                CurView = CStr(Me.ViewsPerProjectDataGrid.Rows(ViewRow).Cells(1).Value)
                CurDep = CStr(Me.ViewsPerProjectDataGrid.Rows(ViewRow).Cells(2).Value)
                CurBrg = CStr(Me.ViewsPerProjectDataGrid.Rows(ViewRow).Cells(3).Value)
                CurGrid = CStr(Me.ViewsPerProjectDataGrid.Rows(ViewRow).Cells(4).Value)
                CurPageSize = CStr(Me.ViewsPerProjectDataGrid.Rows(ViewRow).Cells(5).Value)
                CurPage = CStr(Me.ViewsPerProjectDataGrid.Rows(ViewRow).Cells(6).Value)
                CurSheet = CStr(Me.ViewsPerProjectDataGrid.Rows(ViewRow).Cells(7).Value)


                Me.ViewsToCreateDataGrid.Rows.Add(TemplateName, CurrentLevel, CurView, CurDep, CurBrg, CurGrid, CurPageSize, CurPage, CurSheet)
            Next

            'loop thru each level
            Try
                ' Inner Try: if anything fails while expanding levels, the per-project rows
                ' already added are kept and the list is still sorted below.
                For Each nextLevel As Autodesk.Revit.DB.Element In levels
                    thisLevel = TryCast(nextLevel, Level)
                    currentLevelName = thisLevel.Name
                    'find level in grid
                    Dim LevelInGrid As Boolean = False
                    Dim y As Integer
                    ' Only levels that still have a row in LevelDataGrid get per-level views, so
                    ' deleting a level's row there removes its views from the list.
                    For y = 0 To LevelDataGrid.Rows.Count - 1
                        If LevelDataGrid.Rows(y).Cells(0).Value = currentLevelName Then
                            LevelInGrid = True
                            Exit For
                        End If

                    Next

                    If LevelInGrid = True Then

                        For ViewRow = 0 To ViewsPerLevelDataGrid.Rows.Count - 2
                            Dim TemplateName As String
                            Dim CurrentLevel As String
                            Dim CurView As String
                            Dim CurDep As String
                            Dim CurBrg As String
                            Dim CurGrid As String
                            Dim CurPageSize As String
                            Dim CurPage As String
                            Dim CurSheet As String
                            Dim TempSheetName As String
                            ' The level name is prefixed to keep template names unique per level,
                            ' e.g. "Level 2" and "Floor Plan" give "Level 2 - Floor Plan".
                            TemplateName = CStr(thisLevel.Name & " - " & Me.ViewsPerLevelDataGrid.Rows(ViewRow).Cells(0).Value)
                            CurrentLevel = CStr(thisLevel.Name)
                            CurView = CStr(Me.ViewsPerLevelDataGrid.Rows(ViewRow).Cells(1).Value)
                            CurDep = CStr(Me.ViewsPerLevelDataGrid.Rows(ViewRow).Cells(2).Value)
                            CurBrg = CStr(Me.ViewsPerLevelDataGrid.Rows(ViewRow).Cells(3).Value)
                            CurGrid = CStr(Me.ViewsPerLevelDataGrid.Rows(ViewRow).Cells(4).Value)
                            CurPageSize = CStr(Me.ViewsPerLevelDataGrid.Rows(ViewRow).Cells(5).Value)
                            CurPage = CStr(Me.ViewsPerLevelDataGrid.Rows(ViewRow).Cells(6).Value)
                            CurSheet = CStr(Me.ViewsPerLevelDataGrid.Rows(ViewRow).Cells(7).Value)
                            TempSheetName = ""
                            ' CStr of an empty cell gives Nothing, which VB compares equal to "",
                            ' so an empty sheet value skips the lookup. If the level's code cell
                            ' is blank, "X" is used.
                            If CurSheet <> "" Then
                                Dim x As Integer
                                For x = 0 To LevelDataGrid.Rows.Count - 1
                                    If currentLevelName = LevelDataGrid.Rows(x).Cells(0).Value Then
                                        TempSheetName = LevelDataGrid.Rows(x).Cells(1).Value
                                        Exit For
                                    End If
                                Next
                                If TempSheetName = "" Then TempSheetName = "X"
                            End If

                            ' Guards the Replace call against a Nothing sheet value. For example,
                            ' a sheet value of "A1#0" for a level coded "2" becomes "A120".
                            If CurSheet Is Nothing Then
                            Else
                                CurSheet = CurSheet.Replace("#", TempSheetName)
                            End If

                            Me.ViewsToCreateDataGrid.Rows.Add(TemplateName, CurrentLevel, CurView, CurDep, CurBrg, CurGrid, CurPageSize, CurPage, CurSheet)
                        Next

                    End If
                Next

                'Catch any unexpected errors


            Catch ex As Exception

            End Try

            ' Sorting by template name interleaves the per-project and per-level rows
            ' alphabetically instead of leaving them in insertion order.
            Me.ViewsToCreateDataGrid.Sort(ViewsToCreateDataGrid.Columns(0), System.ComponentModel.ListSortDirection.Ascending)

            Me.ViewsToCreateDataGrid.Refresh()


        Catch ex As Exception
        End Try
        DoneInitializing = True

    End Sub
    
    ''' <summary>
    ''' Fills the title block combo with every loaded title block type. It then rebuilds
    ''' LevelDataGrid and LevelsInProject, giving each level a sheet code derived from its name.
    ''' </summary>
    Private Sub SetupLevelMapper()


        Dim TitleBlockTypeNames() As String

        Dim filteredElementCollector _
    As FilteredElementCollector = New FilteredElementCollector(MyDoc)
        Dim filter1 _
           As New ElementCategoryFilter(BuiltInCategory.OST_TitleBlocks)
        Dim filter2 _
            As New ElementClassFilter(GetType(FamilySymbol))
        ' The category filter alone would also match placed title block instances. Combining it
        ' with the FamilySymbol class filter keeps only the loadable types, each listed as
        ' "Family: Type".
        Dim filter As New LogicalAndFilter(filter1, filter2)
        Dim elems = filteredElementCollector.WherePasses(filter).ToElements()
        Dim count As Integer = 0
        For Each e As FamilySymbol In elems
            ' The array grows by one slot per type, so it stays Nothing when the model has no
            ' title block types. That case is checked just below.
            ReDim Preserve TitleBlockTypeNames(count)
            TitleBlockTypeNames(count) = e.Family.Name & ": " & e.Name
            count = count + 1
        Next


        Me.TitleBlockComboBox.Items.Clear()

        If (TitleBlockTypeNames Is Nothing) Then
            MsgBox("There are no Titleblocks loaded in the project.  Sheet creator tools will not function properly without a Titleblock.  Please load a Titleblock into the project before creating sheets.", , "Missing Titleblock")
        Else
            Me.TitleBlockComboBox.Items.AddRange(TitleBlockTypeNames)
            ' The first title block type is preselected so a value is always chosen when any
            ' exist.
            Me.TitleBlockComboBox.SelectedIndex = 0
        End If

        'Get List of Levels in the project
        Dim oCat As New GeneralTools
        Dim levels As Autodesk.Revit.DB.ElementSet = oCat.GetElementSetFromCategory(MyDoc, BuiltInCategory.OST_Levels)

        LevelsInProject = New List(Of LevelMap)

        ' Rows are cleared with the flag lowered so that RowsRemoved on LevelDataGrid does not
        ' rebuild the view list mid-reset.
        DoneInitializing = False
        Me.LevelDataGrid.Rows.Clear()
        DoneInitializing = True

        Dim LvlCount As Integer = 0
        For Each LvlElement In levels
            Dim oLvl As Autodesk.Revit.DB.Element = LvlElement
            Dim LevelNum As String

            Try
                'Get NumeriCal level number
                If InStr(oLvl.Name, "first") Then
                    LevelNum = "1"
                ElseIf InStr(oLvl.Name, "second") Then
                    LevelNum = "2"
                ElseIf InStr(oLvl.Name, "third") Then
                    LevelNum = "3"
                ElseIf InStr(oLvl.Name, "fourth") Then
                    LevelNum = "4"
                ElseIf InStr(oLvl.Name, "fifth") Then
                    LevelNum = "5"
                ElseIf InStr(oLvl.Name, "sixth") Then
                    LevelNum = "6"
                ElseIf InStr(oLvl.Name, "seventh") Then
                    LevelNum = "7"
                ElseIf InStr(oLvl.Name, "eighth") Then
                    LevelNum = "8"
                ElseIf InStr(oLvl.Name, "ninth") Then
                    LevelNum = "9"
                ElseIf InStr(oLvl.Name, "tenth") Then
                    LevelNum = "10"
                End If

                ' The sheet code is the upper-cased name with the text "LEVEL" removed and
                ' trimmed. For example, "Level 2a" gives "2A", "Roof" gives "ROOF", and a name of
                ' just "Level" gives "" and then "X".
                LevelNum = Trim(UCase(oLvl.Name).Replace("LEVEL", ""))
                If LevelNum = "" Then
                    LevelNum = "X"
                End If


            Catch ex As Exception
                ' Any failure while deriving the code falls back to "X", the same placeholder used
                ' for an empty result.
                LevelNum = "X"
            End Try

            Dim NewLevelMapClass As New LevelMap
            NewLevelMapClass.LevelName = oLvl.Name
            NewLevelMapClass.LevelID = LevelNum
            LevelsInProject.Add(NewLevelMapClass)

            ' Column 0 holds the level name and column 1 the editable code.
            ' RefreshViewListFromModifiedTemplate reads both columns from here.
            Me.LevelDataGrid.Rows.Add(oLvl.Name, LevelNum)

            LvlCount = LvlCount + 1
        Next

        Me.LevelDataGrid.Refresh()

    End Sub

    Private Sub SheetsPerLevelDataGrid_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles SheetsPerLevelDataGrid.CellContentClick

    End Sub

    Private Sub SheetsPerProjectDataGrid_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles SheetsPerProjectDataGrid.CellContentClick

    End Sub

    Private Sub LevelDataGrid_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles LevelDataGrid.CellContentClick
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        ' Only the tabs at index 1 and 2 call the template-grid initialisation. Other tab changes
        ' do nothing here.
        If TabControl1.SelectedIndex = 1 Or TabControl1.SelectedIndex = 2 Then
            InitializeSheetAndViewTemplateGridsIfNotSet()
        End If
    End Sub

    Private Sub SheetsPerLevelDataGrid_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles SheetsPerLevelDataGrid.RowsRemoved
        ' During a multi-row delete the rows still selected are counted, so the sheet list is
        ' rebuilt only once the last selected row is gone, or when only the new-row placeholder
        ' remains selected.
        If Me.SheetsPerLevelDataGrid.SelectedRows.Count = 0 OrElse (Me.SheetsPerLevelDataGrid.SelectedRows.Count = 1 AndAlso Me.SheetsPerLevelDataGrid.SelectedRows(0).IsNewRow = True) Then
            RefreshSheetListFromModifiedTemplate()
        End If
    End Sub

    Private Sub SheetsPerLevelDataGrid_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles SheetsPerLevelDataGrid.CellValueChanged
        RefreshSheetListFromModifiedTemplate()

    End Sub

    Private Sub SheetsPerProjectDataGrid_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles SheetsPerProjectDataGrid.RowsRemoved
        If Me.SheetsPerProjectDataGrid.SelectedRows.Count = 0 OrElse (Me.SheetsPerProjectDataGrid.SelectedRows.Count = 1 AndAlso Me.SheetsPerProjectDataGrid.SelectedRows(0).IsNewRow = True) Then
            RefreshSheetListFromModifiedTemplate()
        End If
    End Sub

    Private Sub SheetsPerProjectDataGrid_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles SheetsPerProjectDataGrid.CellValueChanged
        RefreshSheetListFromModifiedTemplate()
    End Sub

    ''' <summary>
    ''' Editing a level's code changes both the sheet and the view output, so both are rebuilt.
    ''' Focus is then returned to the level grid.
    ''' </summary>
    Private Sub LevelDataGrid_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles LevelDataGrid.CellValueChanged
        RefreshSheetListFromModifiedTemplate()
        RefreshViewListFromModifiedTemplate()
        Me.LevelDataGrid.Focus()
    End Sub

    Private Sub LevelDataGrid_RowsRemoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles LevelDataGrid.RowsRemoved
        If Me.LevelDataGrid.SelectedRows.Count = 0 OrElse (Me.LevelDataGrid.SelectedRows.Count = 1 AndAlso Me.LevelDataGrid.SelectedRows(0).IsNewRow = True) Then
            RefreshSheetListFromModifiedTemplate()
            RefreshViewListFromModifiedTemplate()
        End If
    End Sub

    ''' <summary>
    ''' Derives the level codes from the model again, discarding any edited codes, and rebuilds both
    ''' output lists from them.
    ''' </summary>
    Private Sub ResetLevelsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResetLevelsButton.Click
        SetupLevelMapper()
        RefreshViewListFromModifiedTemplate()
        RefreshSheetListFromModifiedTemplate()
    End Sub

    Private Sub ViewsPerLevelDataGrid_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ViewsPerLevelDataGrid.CellContentClick

    End Sub

    Private Sub ViewsPerLevelDataGrid_CellEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ViewsPerLevelDataGrid.CellEnter
        If DoneInitializing = False Then Exit Sub
        ' When no whole row is selected, entering a cell starts editing at once. BeginEdit(True)
        ' selects the cell's text, so typing replaces it.
        If e.ColumnIndex >= 0 Then
            If Me.ViewsPerLevelDataGrid.SelectedRows.Count = 0 Then
                ViewsPerLevelDataGrid.BeginEdit(True)
            End If
        End If
    End Sub

    Private Sub ViewsPerLevelDataGrid_CellLeave(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ViewsPerLevelDataGrid.CellLeave

        ' Runs the rebuild put off by a multi-cell edit once the user leaves the cell.
        If NeedsViewsRefreshed = True Then
            RefreshViewListFromModifiedTemplate()
            ViewsPerLevelDataGrid.Focus()
        End If
    End Sub

    Private Sub ViewsPerLevelDataGrid_CellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles ViewsPerLevelDataGrid.CellMouseDown
        ' A column index of -1 means the row header was pressed, so the whole row is selected.
        ' Otherwise the current cell selection is captured for multi-cell editing.
        If e.ColumnIndex >= 0 Then
            selected = ViewsPerLevelDataGrid.SelectedCells
        ElseIf e.RowIndex >= 0 Then
            ViewsPerLevelDataGrid.Rows(e.RowIndex).Selected = True
        End If
    End Sub

    Private Sub ViewsPerLevelDataGrid_CellMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles ViewsPerLevelDataGrid.CellMouseUp
        ' Captures the selection again on release, since a drag may have extended it after the
        ' press.
        If e.ColumnIndex >= 0 Then
            selected = ViewsPerLevelDataGrid.SelectedCells
        End If
    End Sub

    Private Sub ViewsPerLevelDataGrid_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ViewsPerLevelDataGrid.CellValueChanged
        ' A single-cell edit rebuilds the view list at once. During a multi-cell copy, each cell
        ' written raises this event, so only the flag is set and the rebuild waits for CellLeave.
        If DoneInitializing Then
            If selected Is Nothing Then
                RefreshViewListFromModifiedTemplate()
                ViewsPerLevelDataGrid.Focus()
            Else
                If selected.Count < 2 Then
                    RefreshViewListFromModifiedTemplate()
                    ViewsPerLevelDataGrid.Focus()
                Else
                    'selected.Count is >=2 so button clicked has already been handled in the DirtyStateChanged event
                    NeedsViewsRefreshed = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fires when the current cell first becomes dirty. With two or more cells captured, the value
    ''' being typed is written into every selected cell that is not read-only, and the edit is
    ''' committed. The selection is first read again from this grid, so cells captured earlier
    ''' are not reused.
    ''' </summary>
    Private Sub ViewsPerLevelDataGrid_CurrentCellDirtyStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewsPerLevelDataGrid.CurrentCellDirtyStateChanged
        Try
            selected = ViewsPerLevelDataGrid.SelectedCells
            If selected.Count > 1 Then 'have multiple selected cells
                Dim temp_value As String
                Dim dgv As Windows.Forms.DataGridView = DirectCast(sender, Windows.Forms.DataGridView)
                Dim currentCell As Windows.Forms.DataGridViewCell = dgv.CurrentCell

                If currentCell.RowIndex >= 0 Then
                    ' A value is taken only when the edited text differs from the stored value, so
                    ' re-entering the same text copies nothing.
                    If (Not (dgv.Rows(currentCell.RowIndex).Cells(currentCell.ColumnIndex).EditedFormattedValue Is Nothing)) And (dgv.Rows(currentCell.RowIndex).Cells(currentCell.ColumnIndex).EditedFormattedValue <> dgv.Rows(currentCell.RowIndex).Cells(currentCell.ColumnIndex).Value) Then
                        ' If notnull and if actually something changed
                        temp_value = dgv.Rows(currentCell.RowIndex).Cells(currentCell.ColumnIndex).EditedFormattedValue
                    End If

                    If temp_value Is Nothing Then
                        'something is null so do nothing
                    Else
                        'apply to all selected cells
                        Dim ii As Integer
                        For ii = 0 To selected.Count - 1
                            Try
                                ' Read-only cells in the selection are left unchanged. A failure
                                ' on one cell is ignored so the rest still get the value.
                                If dgv.Rows(selected.Item(ii).RowIndex).Cells(selected.Item(ii).ColumnIndex).ReadOnly = False Then
                                    dgv.Rows(selected.Item(ii).RowIndex).Cells(selected.Item(ii).ColumnIndex).Value = temp_value
                                End If
                            Catch ex As Exception
                                Dim temp_msg As String = ""
                            End Try
                        Next
                        ' Committing the edit raises CellValueChanged. Because two or more cells
                        ' are selected, that handler sets NeedsViewsRefreshed instead of
                        ' rebuilding.
                        ViewsPerLevelDataGrid.CommitEdit(DataGridViewDataErrorContexts.Commit)
                    End If
                End If
            End If
        Catch ex As Exception
            Dim temp_msg As String = ""
        End Try
    End Sub

    Private Sub ViewsPerLevelDataGrid_DataError(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles ViewsPerLevelDataGrid.DataError
        ' Setting ThrowException to False discards cell conversion errors instead of throwing
        ' them.
        e.ThrowException = False
    End Sub

    Private Sub ViewsPerLevelDataGrid_RowHeaderMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles ViewsPerLevelDataGrid.RowHeaderMouseClick
        ' Ends any open cell edit before the row header selects the row. This commits the value
        ' and raises the usual change handling.
        Me.ViewsPerLevelDataGrid.EndEdit()
        Me.ViewsPerLevelDataGrid.Focus()
    End Sub

    Private Sub ViewsPerLevelDataGrid_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles ViewsPerLevelDataGrid.RowsRemoved
        ' Same rule as the other RowsRemoved handlers: rebuild once, after the last selected row
        ' is removed.
        If Me.ViewsPerLevelDataGrid.SelectedRows.Count = 0 OrElse (Me.ViewsPerLevelDataGrid.SelectedRows.Count = 1 AndAlso Me.ViewsPerLevelDataGrid.SelectedRows(0).IsNewRow = True) Then
            RefreshViewListFromModifiedTemplate()
        End If
    End Sub

    Private Sub ViewsPerProjectDataGrid_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ViewsPerProjectDataGrid.CellContentClick

    End Sub

    ''' <summary>
    ''' Mirrors the per-level grid handler: enter edit mode immediately, with the text selected,
    ''' when no full row is selected.
    ''' </summary>
    Private Sub ViewsPerProjectDataGrid_CellEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ViewsPerProjectDataGrid.CellEnter
        If DoneInitializing = False Then Exit Sub
        If e.ColumnIndex >= 0 Then
            If Me.ViewsPerProjectDataGrid.SelectedRows.Count = 0 Then
                ViewsPerProjectDataGrid.BeginEdit(True)
            End If
        End If
    End Sub

    Private Sub ViewsPerProjectDataGrid_CellLeave(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ViewsPerProjectDataGrid.CellLeave

        ' Runs the view-list rebuild put off by a multi-cell edit in this grid.
        If NeedsViewsRefreshed = True Then
            RefreshViewListFromModifiedTemplate()
            ViewsPerProjectDataGrid.Focus()
        End If
    End Sub

    Private Sub ViewsPerProjectDataGrid_CellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles ViewsPerProjectDataGrid.CellMouseDown
        ' A row header press selects the whole row; a cell press captures the selection into the
        ' shared field.
        If e.ColumnIndex >= 0 Then
            selected = ViewsPerProjectDataGrid.SelectedCells
        ElseIf e.RowIndex >= 0 Then
            ViewsPerProjectDataGrid.Rows(e.RowIndex).Selected = True
        End If
    End Sub

    Private Sub ViewsPerProjectDataGrid_CellMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles ViewsPerProjectDataGrid.CellMouseUp
        If e.ColumnIndex >= 0 Then
            selected = ViewsPerProjectDataGrid.SelectedCells
        End If
    End Sub

    Private Sub ViewsPerProjectDataGrid_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ViewsPerProjectDataGrid.CellValueChanged
        ' Immediate rebuild for single-cell edits; deferred rebuild for multi-cell copies, as in
        ' the per-level grid.
        If DoneInitializing Then
            If selected Is Nothing Then
                RefreshViewListFromModifiedTemplate()
                ViewsPerProjectDataGrid.Focus()
            Else
                If selected.Count < 2 Then
                    RefreshViewListFromModifiedTemplate()
                    ViewsPerProjectDataGrid.Focus()
                Else
                    'selected.Count is >=2 so button clicked has already been handled in the DirtyStateChanged event
                    NeedsViewsRefreshed = True
                End If
            End If
        End If
    End Sub

    Private Sub ViewsPerProjectDataGrid_ColumnHeadersDefaultCellStyleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewsPerProjectDataGrid.ColumnHeadersDefaultCellStyleChanged

    End Sub

    ''' <summary>
    ''' Same multi-cell copy as the per-level grid: the first keystroke's value is written to every
    ''' editable selected cell, and the edit is then committed.
    ''' </summary>
    Private Sub ViewsPerProjectDataGrid_CurrentCellDirtyStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewsPerProjectDataGrid.CurrentCellDirtyStateChanged
        Try
            selected = ViewsPerProjectDataGrid.SelectedCells
            If selected.Count > 1 Then 'have multiple selected cells
                Dim temp_value As String
                Dim dgv As Windows.Forms.DataGridView = DirectCast(sender, Windows.Forms.DataGridView)
                Dim currentCell As Windows.Forms.DataGridViewCell = dgv.CurrentCell

                If currentCell.RowIndex >= 0 Then
                    If (Not (dgv.Rows(currentCell.RowIndex).Cells(currentCell.ColumnIndex).EditedFormattedValue Is Nothing)) And (dgv.Rows(currentCell.RowIndex).Cells(currentCell.ColumnIndex).EditedFormattedValue <> dgv.Rows(currentCell.RowIndex).Cells(currentCell.ColumnIndex).Value) Then
                        ' If notnull and if actually something changed
                        temp_value = dgv.Rows(currentCell.RowIndex).Cells(currentCell.ColumnIndex).EditedFormattedValue
                    End If

                    If temp_value Is Nothing Then
                        'something is null so do nothing
                    Else
                        'apply to all selected cells
                        Dim ii As Integer
                        For ii = 0 To selected.Count - 1
                            Try
                                If dgv.Rows(selected.Item(ii).RowIndex).Cells(selected.Item(ii).ColumnIndex).ReadOnly = False Then
                                    dgv.Rows(selected.Item(ii).RowIndex).Cells(selected.Item(ii).ColumnIndex).Value = temp_value
                                End If
                            Catch ex As Exception
                                Dim temp_msg As String = ""
                            End Try
                        Next
                        ViewsPerProjectDataGrid.CommitEdit(DataGridViewDataErrorContexts.Commit)
                    End If
                End If
            End If
        Catch ex As Exception
            Dim temp_msg As String = ""
        End Try
    End Sub

    Private Sub ViewsPerProjectDataGrid_DataError(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles ViewsPerProjectDataGrid.DataError
        ' Cell conversion errors in this grid are discarded instead of thrown.
        e.ThrowException = False
    End Sub

    Private Sub ViewsPerProjectDataGrid_RowHeaderMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles ViewsPerProjectDataGrid.RowHeaderMouseClick
        ' Commits the pending cell edit before the row is selected from its header.
        Me.ViewsPerProjectDataGrid.EndEdit()
        Me.ViewsPerProjectDataGrid.Focus()
    End Sub

    Private Sub ViewsPerProjectDataGrid_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles ViewsPerProjectDataGrid.RowsRemoved
        If Me.ViewsPerProjectDataGrid.SelectedRows.Count = 0 OrElse (Me.ViewsPerProjectDataGrid.SelectedRows.Count = 1 AndAlso Me.ViewsPerProjectDataGrid.SelectedRows(0).IsNewRow = True) Then
            RefreshViewListFromModifiedTemplate()
        End If
    End Sub

    ''' <summary>
    ''' Overwrites the template spreadsheet in a folder under the user's Documents with the copy
    ''' bundled in the add-in's resources. It then reloads the levels and both template grids from
    ''' that file and rebuilds both output lists.
    ''' </summary>
    Private Sub ResetButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResetButton.Click
        Dim folderPath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim ExcelFolder As String = folderPath & "\RFTools Files\"
        ' My.Computer.FileSystem.CreateDirectory does nothing if the folder already exists, so
        ' this is safe to repeat.
        My.Computer.FileSystem.CreateDirectory(ExcelFolder)

        ' Users on one particular Windows domain get a differently named spreadsheet. Everyone
        ' else uses the default file name.
        If Environment.UserDomainName.ToUpper().Contains("GARNETRA") = True Then
            MyFilePath = ExcelFolder & "View And Sheet Creator Data-GARNETRA.xlsx"
        Else
            MyFilePath = ExcelFolder & "View And Sheet Creator Data.xlsx"
        End If

        Try
            File.WriteAllBytes(MyFilePath, My.Resources.Resources.View_And_Sheet_Creator_Data)
        Catch ex As Exception
            ' A file held open elsewhere is recognised by the "cannot access" text in the
            ' exception message. Either way the method goes on and loads whatever file is at the
            ' path.
            If ex.Message.Contains("cannot access") Then
                MsgBox("Excel File is in use: '" & MyFilePath & "'." & vbCrLf & vbCrLf & "Please close the current Excel file before overwriting it.", , "File In Use")
            Else
                MsgBox("Failed to create new Excel File: " & MyFilePath & " from template." & vbCrLf & "Error: " & ex.ToString)
            End If
        End Try

        SetupLevelMapper()

        'Load data from Excel
        SetTemplateArraysFromExcel(MyFilePath)

        ' The flag is lowered while the path is recorded and shown, so refresh methods that test
        ' it stay idle until the explicit rebuilds below.
        DoneInitializing = False
        UpdateIniWithLatestPath(MyFilePath, True)
        SelectedTemplateTextBox.Text = MyFilePath
        DoneInitializing = True


        RefreshSheetListFromModifiedTemplate()
        RefreshViewListFromModifiedTemplate()
        MsgBox("Finished Reset.", , "Reset to Defaults")
    End Sub

    Private Sub LinkViewsListRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkViewsListRadioButton.CheckedChanged
        ' Rebuilds only when the linked mode is switched on. Switching to manual keeps the current
        ' rows, and the refresh method exits early while manual is checked.
        If Me.LinkViewsListRadioButton.Checked Then
            RefreshViewListFromModifiedTemplate()
        End If
    End Sub

    Private Sub LinkSheetListRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkSheetListRadioButton.CheckedChanged
        ' Ignored during initialisation. Otherwise it rebuilds the sheet list only when the linked
        ' option becomes checked.
        If DoneInitializing Then
            If Me.LinkSheetListRadioButton.Checked Then
                RefreshSheetListFromModifiedTemplate()
            End If
        End If
    End Sub
End Class
