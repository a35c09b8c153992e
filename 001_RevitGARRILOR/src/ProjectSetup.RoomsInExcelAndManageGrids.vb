Imports System.ComponentModel
Imports System.IO
Imports System.Text.RegularExpressions
Imports Microsoft.VisualBasic.FileIO
Imports System.Runtime.InteropServices
Imports XlWindowState = Microsoft.Office.Interop.Excel.XlWindowState
Imports ExcelApp = Microsoft.Office.Interop.Excel.Application
Imports ExcelWindow = Microsoft.Office.Interop.Excel.Window
Imports ExcelWorkbook = Microsoft.Office.Interop.Excel.Workbook
Imports ExcelWorksheet = Microsoft.Office.Interop.Excel.Worksheet


Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the unplaced rooms grid to the spreadsheet and leaves it open in Excel for editing.
    ''' Column A holds the number and column B the name, starting at row 2. Any rows left from an
    ''' earlier export are blanked first, then the grid rows are written from row 2 down, and the
    ''' workbook is saved.
    ''' </summary>
    Private Sub EditRoomsInExcelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditRoomsInExcelButton.Click
        Try
            Dim AppdataPath As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            ' Both Excel buttons use the same fixed file under the user's Documents folder, so a
            ' reload reads exactly what the last export wrote.
            Dim MySheetPath As String = AppdataPath & "\RFTools Files\"
            My.Computer.FileSystem.CreateDirectory(MySheetPath)

            Dim MyFileName As String = MySheetPath & "RoomsToCreate.xlsx"
            Dim openbytes = My.Resources.RoomsToCreate
            ' Rewrites the workbook from the embedded resource each time. If the write throws, for
            ' example because the file is still open in Excel, the error is ignored and the
            ' existing file on disk is used.
            Try
                System.IO.File.WriteAllBytes(MyFileName, openbytes)
            Catch ex As Exception

            End Try

            Dim ListCount As Integer
            Dim Count As Integer
            Dim Start As Integer

            'open
            InitializeExcel(MyFileName, True, XlWindowState.xlMaximized)

            ' Prefers the worksheet named Sheet1. If there is none and no worksheet is already
            ' held in mExcelWorksheet, the first worksheet is used. Both loops depend on the
            ' InitializeExcel call having set mExcelWorkbook.
            For Each MyWS As ExcelWorksheet In mExcelWorkbook.Worksheets
                If MyWS.Name = "Sheet1" Then
                    mExcelWorksheet = MyWS
                End If
            Next
            If mExcelWorksheet Is Nothing Then
                For Each MyWS As ExcelWorksheet In mExcelWorkbook.Worksheets
                    mExcelWorksheet = MyWS
                    Exit For
                Next
            End If

            mExcelWorksheet.Activate()
            Try
                mExcelWorksheet.Range("A2").Select()
                ' Passing True to Goto scrolls the window so A1 sits at the top left, which brings
                ' the header row into view.
                mExcelApplication.Goto(mExcelWorksheet.Range("A1"), True)
            Catch ex As Exception
            End Try
            ListCount = 0
            Count = 0
            ' Row 1 is never written by either button; data always begins at row 2.
            Start = 2

            Try
                Count = 0
                Try
                    ' Blanks the old contents row by row from row 2 until it reaches a row where A
                    ' and B are both empty. For example, if rows 2 to 4 were filled and row 5 is
                    ' empty, rows 2 to 4 are cleared. This stops a shorter new list from leaving
                    ' stale rooms below it.
                    Do While Not IsNothing(mExcelWorksheet.Range("A" & CStr(Count + Start)).Value) Or Not IsNothing(mExcelWorksheet.Range("B" & CStr(Count + Start)).Value)

                        Dim MyCombo As String = ""
                        If Not IsNothing(mExcelWorksheet.Range("A" & CStr(Count + Start)).Value) Then
                            MyCombo = mExcelWorksheet.Range("A" & CStr(Count + Start)).Value.ToString
                        End If
                        Dim MyTemplate As String = ""
                        If Not IsNothing(mExcelWorksheet.Range("B" & CStr(Count + Start)).Value) Then
                            MyTemplate = mExcelWorksheet.Range("B" & CStr(Count + Start)).Value.ToString
                        End If
                        If MyCombo = "" And MyTemplate = "" Then
                            Exit Do
                        Else
                            mExcelWorksheet.Range("A" & CStr(Count + Start)).Value = ""
                            mExcelWorksheet.Range("B" & CStr(Count + Start)).Value = ""
                        End If
                        Count = Count + 1
                    Loop
                Catch ex As Exception
                    ' Errors while clearing are ignored so that the new list is still written.
                    Dim dummy As String = ""
                End Try

                Count = 0
                Dim i As Integer = 0
                ' Stops one row short of the grid's row count, so the last grid row is never
                ' exported. In a DataGridView that allows adding rows, that last row is the empty
                ' new-row entry.
                Do While i < (UnplacedRoomsDataGrid.Rows.Count - 1)
                    Dim str As String
                    If UnplacedRoomsDataGrid.Rows(i).Cells(0).Value Is Nothing Then
                        str = ""
                    Else
                        str = UnplacedRoomsDataGrid.Rows(i).Cells(0).Value.ToString
                    End If
                    If str.Length > 0 Then
                        ' Dots and commas are stripped before testing, so only digits and spaces
                        ' may remain. Examples: "007" and "0.5" match and start with zero, so they
                        ' become "'007" and "'0.5". "105" is left as is, and so is "A01" because
                        ' it fails the pattern.
                        Dim digitsOnly = Regex.IsMatch(str.Replace(".", "").Replace(",", ""), "^[0-9 ]+$")
                        If digitsOnly And str.StartsWith("0") Then
                            ' A leading apostrophe makes Excel store the entry as text, so leading
                            ' zeros are not lost to numeric conversion.
                            str = "'" & str
                        End If
                    End If

                    mExcelWorksheet.Range("A" & CStr(Count + Start)).Value = str
                    ' The name is written as the raw cell value. Only the number column gets the
                    ' text treatment.
                    mExcelWorksheet.Range("B" & CStr(Count + Start)).Value = UnplacedRoomsDataGrid.Rows(i).Cells(1).Value
                    i = i + 1
                    Count = Count + 1
                Loop
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

            ' Saving before the windows are shown means the file on disk already matches the grid,
            ' even if the user closes Excel without saving.
            mExcelWorkbook.Save()

            mExcelApplication.ScreenUpdating = True

            For Each win As ExcelWindow In mExcelWorkbook.Windows
                win.Visible = True
            Next
            Dim message = New ModelessMessage("Finished Writing to Excel." & vbCrLf & vbCrLf & "Note: This message can be ignored and will automatically close.", "Finished Write to Excel", 0.75, 3)
            message.Show()
            Dim workbookInfo As FileInfo = New FileInfo(MyFileName)
            ' Looks up a window titled after the workbook file name, such as RoomsToCreate.xlsx,
            ' and hands its handle to SetForegroundWindow so that Excel is brought in front of the
            ' dialog.
            Dim hwnd As IntPtr = FindWindowByTitle(workbookInfo.Name)
            If hwnd <> IntPtr.Zero Then SetForegroundWindow(hwnd)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the unplaced rooms grid from the spreadsheet the export wrote. It reads columns A
    ''' and B from row 2 until a row where both are empty, adding one grid row per spreadsheet row.
    ''' It then saves and closes the workbook, and quits Excel only when no other workbooks remain
    ''' open in it.
    ''' </summary>
    Private Sub ReloadRoomsFromExcelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReloadRoomsFromExcelButton.Click
        Try
            Dim AppdataPath As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            Dim MySheetPath As String = AppdataPath & "\RFTools Files\"
            My.Computer.FileSystem.CreateDirectory(MySheetPath)

            Dim MyFileName As String = MySheetPath & "RoomsToCreate.xlsx"

            ' The flag is lowered only while the grid is cleared, so handlers that check it ignore
            ' the row removals.
            DoneInitializing = False
            UnplacedRoomsDataGrid.Rows.Clear()
            DoneInitializing = True

            Dim ListCount As Integer
            Dim Count As Integer
            Dim Start As Integer

            'open
            InitializeExcel(MyFileName, True, XlWindowState.xlMinimized)

            Dim Sheet1Worksheet As ExcelWorksheet
            For Each MyWS As ExcelWorksheet In mExcelWorkbook.Worksheets
                If MyWS.Name = "Sheet1" Then
                    Sheet1Worksheet = MyWS
                End If
            Next
            mExcelWorksheet = Sheet1Worksheet
            ' Reads from the worksheet named Sheet1 in this workbook. Only when there is none
            ' does it fall back to the workbook's first worksheet.
            If mExcelWorksheet Is Nothing Then
                For Each MyWS As ExcelWorksheet In mExcelWorkbook.Worksheets
                    mExcelWorksheet = MyWS
                    Exit For
                Next
            End If

            ListCount = 0
            Count = 0
            Start = 2

            Try
                ' Uses the same stopping rule as the export's clearing loop. Because the export
                ' blanks trailing rows with empty strings, the read ends at the first row whose A
                ' and B both convert to empty text.
                Do While Not IsNothing(mExcelWorksheet.Range("A" & CStr(Count + Start)).Value) _
                    Or Not IsNothing(mExcelWorksheet.Range("B" & CStr(Count + Start)).Value)

                    Dim MyCombo As String = ""
                    If Not IsNothing(mExcelWorksheet.Range("A" & CStr(Count + Start)).Value) Then
                        MyCombo = mExcelWorksheet.Range("A" & CStr(Count + Start)).Value.ToString
                    End If
                    Dim MyTemplate As String = ""
                    If Not IsNothing(mExcelWorksheet.Range("B" & CStr(Count + Start)).Value) Then
                        MyTemplate = mExcelWorksheet.Range("B" & CStr(Count + Start)).Value.ToString
                    End If
                    If MyCombo = "" And MyTemplate = "" Then
                        Exit Do
                    Else
                        Dim NewRoom As SheetInfoToCreate
                        ' The cell values go into the grid as Excel returns them, so a number that
                        ' was not stored as text comes back numeric, for example 7 rather than
                        ' "007".
                        NewRoom.Number = mExcelWorksheet.Range("A" & CStr(Count + Start)).Value
                        NewRoom.Name = mExcelWorksheet.Range("B" & CStr(Count + Start)).Value
                        UnplacedRoomsDataGrid.Rows.Add(NewRoom.Number, NewRoom.Name)
                    End If
                    Count = Count + 1
                Loop
            Catch ex As Exception
                ' A read error is reported, but the workbook is still saved and closed below, and
                ' the rows read so far stay in the grid.
                MsgBox(ex.Message)
            End Try

            mExcelWorkbook.Save()
            mExcelApplication.ScreenUpdating = True

            For Each win As ExcelWindow In mExcelWorkbook.Windows
                win.Visible = True
            Next

            mExcelWorkbook.Close()

            mExcelWorkbook = Nothing

            ' Quits Excel only when this was its last open workbook. An Excel session with other
            ' workbooks open keeps running.
            If mExcelApplication.Workbooks.Count = 0 Then
                mExcelApplication.Quit()
                mExcelApplication = Nothing
            End If

            ' Returns focus to this dialog, which sat behind Excel during the reload.
            Activate()

            MsgBox("Finished reloading from Excel.", MsgBoxStyle.OkOnly, "Finished Reload")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Switching template reloads the template data from the chosen file and refreshes both the
    ''' sheet and view lists from it. It then records the path as the latest one used.
    ''' </summary>
    Private Sub SelectedTemplateTextBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectedTemplateTextBox.SelectedIndexChanged
        If DoneInitializing Then
            MyFilePath = SelectedTemplateTextBox.Text
            SetTemplateArraysFromExcel(SelectedTemplateTextBox.Text)

            RefreshSheetListFromModifiedTemplate()
            RefreshViewListFromModifiedTemplate()

            ' The flag is lowered while the path is saved, so control changes made during
            ' UpdateIniWithLatestPath are not handled as a new template selection.
            DoneInitializing = False

            UpdateIniWithLatestPath(MyFilePath, True)
            DoneInitializing = True
        End If
    End Sub


    Private Sub ManageViewsDataGridView_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles ManageViewsDataGridView.CellContentClick

    End Sub

    ''' <summary>
    ''' When exactly one cell is selected and no whole row is, editing starts as soon as the cell is
    ''' entered, so typing goes straight into it. A multi-cell or row selection is left intact so it
    ''' can receive a fanned-out value.
    ''' </summary>
    Private Sub ManageViewsDataGridView_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles ManageViewsDataGridView.CellEnter
        If Not DoneInitializing Then Return

        If ManageViewsDataGridView.SelectedRows.Count = 0 And ManageViewsDataGridView.SelectedCells.Count = 1 Then
            ManageViewsDataGridView.BeginEdit(True)
        End If
    End Sub

    Private Sub ManageViewsDataGridView_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ManageViewsDataGridView.CellMouseDown
        selected = ManageViewsDataGridView.SelectedCells
    End Sub

    Private Sub ManageViewsDataGridView_CellMouseUp(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ManageViewsDataGridView.CellMouseUp
        selected = ManageViewsDataGridView.SelectedCells
    End Sub

    ''' <summary>
    ''' Any value change after initialisation turns the cell text red. It also tints the discard and
    ''' apply buttons to show there are pending changes, including changes written by the fan-out
    ''' and paste code.
    ''' </summary>
    Private Sub ManageViewsDataGridView_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles ManageViewsDataGridView.CellValueChanged
        If DoneInitializing Then
            Dim cell As DataGridViewCell = ManageViewsDataGridView.Rows(e.RowIndex).Cells(e.ColumnIndex)

            If cell IsNot Nothing Then
                cell.Style.ForeColor = Color.Red

                ManageViewsDiscardButton.BackColor = Color.LightPink
                ManageViewsApplyChangesButton.BackColor = Color.LightGreen

            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies one typed value to a multi-cell selection. When more than one cell was selected by
    ''' mouse, the text being edited in the current cell is copied into every selected cell that is
    ''' not read-only. For example, selecting three cells and typing "50" writes "50" into all
    ''' three. CommitEdit clears the dirty state, so each further keystroke raises this event again
    ''' and the selection follows the text.
    ''' </summary>
    Private Sub ManageViewsDataGridView_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles ManageViewsDataGridView.CurrentCellDirtyStateChanged
        Try
            selected = ManageViewsDataGridView.SelectedCells

            If selected.Count > 1 Then
                Dim dgv As DataGridView = DirectCast(sender, DataGridView)
                Dim cell As DataGridViewCell = dgv.CurrentCell
                Dim val As String
                If cell.RowIndex >= 0 Then
                    ' Fans out only when the edited text differs from the cell's stored value;
                    ' otherwise val stays Nothing and nothing is written.
                    If dgv.Rows(cell.RowIndex).Cells(cell.ColumnIndex).EditedFormattedValue IsNot Nothing _
      And dgv.Rows(cell.RowIndex).Cells(cell.ColumnIndex).EditedFormattedValue <> dgv.Rows(cell.RowIndex).Cells(cell.ColumnIndex).Value Then
                        val = CType(dgv.Rows(cell.RowIndex).Cells(cell.ColumnIndex).EditedFormattedValue, String)
                    End If
                    Dim SelectedCell As Integer
                    If val IsNot Nothing Then

                        For SelectedCell = 0 To selected.Count - 1
                            ' A cell that rejects the value is skipped without stopping the rest
                            ' of the selection.
                            Try
                                If dgv.Rows(selected(SelectedCell).RowIndex).Cells(selected(SelectedCell).ColumnIndex).ReadOnly Then
                                    'do nothing
                                Else
                                    dgv.Rows(selected(SelectedCell).RowIndex).Cells(selected(SelectedCell).ColumnIndex).Value = val
                                    dgv.Rows(selected(SelectedCell).RowIndex).Cells(selected(SelectedCell).ColumnIndex).Style.ForeColor = Color.Red

                                    ManageViewsDiscardButton.BackColor = Color.LightPink
                                    ManageViewsApplyChangesButton.BackColor = Color.LightGreen
                                End If
                            Catch ex As Exception
                                Dim dummy As String = ""
                            End Try
                        Next
                        ManageViewsDataGridView.CommitEdit(DataGridViewDataErrorContexts.Commit)
                    End If
                End If
            End If
        Catch ex As Exception
            Dim dummy As String = ""
        End Try
    End Sub

    ''' <summary>
    ''' Handling this event with ThrowException set to False keeps a value the column cannot accept
    ''' from raising an exception. The error is dropped silently.
    ''' </summary>
    Private Sub ManageViewsDataGridView_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles ManageViewsDataGridView.DataError
        e.ThrowException = False
    End Sub

    ''' <summary>
    ''' Ends any pending cell edit before the row becomes selected, so a half-typed value is
    ''' committed rather than left in the editor.
    ''' </summary>
    Private Sub ManageViewsDataGridView_RowHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ManageViewsDataGridView.RowHeaderMouseClick
        ManageViewsDataGridView.EndEdit()
        ManageViewsDataGridView.Focus()
    End Sub

    Private Sub ManageSheetsDataGridView_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles ManageSheetsDataGridView.CellContentClick

    End Sub

    ''' <summary>
    ''' Mirrors the views grid: edit on entry only for a single selected cell.
    ''' </summary>
    Private Sub ManageSheetsDataGridView_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles ManageSheetsDataGridView.CellEnter
        If Not DoneInitializing Then Return
        If ManageSheetsDataGridView.SelectedRows.Count = 0 And ManageSheetsDataGridView.SelectedCells.Count = 1 Then
            ManageSheetsDataGridView.BeginEdit(True)
        End If
    End Sub

    Private Sub ManageSheetsDataGridView_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ManageSheetsDataGridView.CellMouseDown
        selectedSheetcells = ManageSheetsDataGridView.SelectedCells
    End Sub

    Private Sub ManageSheetsDataGridView_CellMouseUp(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ManageSheetsDataGridView.CellMouseUp
        selectedSheetcells = ManageSheetsDataGridView.SelectedCells
    End Sub

    ''' <summary>
    ''' Same change marking as the views grid, but applied to the sheets grid's buttons.
    ''' </summary>
    Private Sub ManageSheetsDataGridView_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles ManageSheetsDataGridView.CellValueChanged
        If DoneInitializing Then
            Dim cell As DataGridViewCell = ManageSheetsDataGridView.Rows(e.RowIndex).Cells(e.ColumnIndex)

            If cell IsNot Nothing Then
                cell.Style.ForeColor = Color.Red

                ManageSheetsDiscardButton.BackColor = Color.LightPink
                ManageSheetsApplyChangesButton.BackColor = Color.LightGreen

            End If
        End If
    End Sub

    ''' <summary>
    ''' Same fan-out as the views grid, driven by selectedSheetcells. Read-only cells are skipped,
    ''' and each keystroke is committed so every selected cell follows the typed text.
    ''' </summary>
    Private Sub ManageSheetsDataGridView_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles ManageSheetsDataGridView.CurrentCellDirtyStateChanged
        Try
            selectedSheetcells = ManageSheetsDataGridView.SelectedCells

            If selectedSheetcells.Count > 1 Then
                Dim dgv As DataGridView = DirectCast(sender, DataGridView)
                Dim cell As DataGridViewCell = dgv.CurrentCell
                Dim val As String
                If cell.RowIndex >= 0 Then
                    If dgv.Rows(cell.RowIndex).Cells(cell.ColumnIndex).EditedFormattedValue IsNot Nothing _
      And dgv.Rows(cell.RowIndex).Cells(cell.ColumnIndex).EditedFormattedValue <> dgv.Rows(cell.RowIndex).Cells(cell.ColumnIndex).Value Then
                        val = CType(dgv.Rows(cell.RowIndex).Cells(cell.ColumnIndex).EditedFormattedValue, String)
                    End If
                    Dim SelectedCell As Integer
                    If val IsNot Nothing Then

                        For SelectedCell = 0 To selectedSheetcells.Count - 1
                            Try
                                If dgv.Rows(selectedSheetcells(SelectedCell).RowIndex).Cells(selectedSheetcells(SelectedCell).ColumnIndex).ReadOnly Then
                                    'do nothing
                                Else
                                    dgv.Rows(selectedSheetcells(SelectedCell).RowIndex).Cells(selectedSheetcells(SelectedCell).ColumnIndex).Value = val
                                    dgv.Rows(selectedSheetcells(SelectedCell).RowIndex).Cells(selectedSheetcells(SelectedCell).ColumnIndex).Style.ForeColor = Color.Red

                                    ManageSheetsDiscardButton.BackColor = Color.LightPink
                                    ManageSheetsApplyChangesButton.BackColor = Color.LightGreen

                                End If

                            Catch ex As Exception
                                Dim dummy As String = ""
                            End Try
                        Next
                        ManageSheetsDataGridView.CommitEdit(DataGridViewDataErrorContexts.Commit)
                    End If
                End If
            End If
        Catch ex As Exception
            Dim dummy As String = ""
        End Try
    End Sub

    Private Sub ManageSheetsDataGridView_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles ManageSheetsDataGridView.DataError
        e.ThrowException = False
    End Sub

    ''' <summary>
    ''' Commits a pending sheet cell edit before a row header click changes the selection.
    ''' </summary>
    Private Sub ManageSheetsDataGridView_RowHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ManageSheetsDataGridView.RowHeaderMouseClick
        ManageSheetsDataGridView.EndEdit()
        ManageSheetsDataGridView.Focus()
    End Sub

    ''' <summary>
    ''' Discards edits by rebuilding the views grid through RefreshProjectViewsLists, passing
    ''' whether viewport locations are currently shown.
    ''' </summary>
    Private Sub ManageViewsDiscardButton_Click(sender As Object, e As EventArgs) Handles ManageViewsDiscardButton.Click
        RefreshProjectViewsLists(ManageViewportLocationsCheckBox.Checked)
    End Sub

    ''' <summary>
    ''' Ignored until initialisation is done. Turning it on reloads both the project and linked view
    ''' lists with viewport data and shows the linked-viewport grid, its label and the paste
    ''' controls. Turning it off hides them and widens the views grid again. In both cases the width
    ''' is set relative to the form width.
    ''' </summary>
    Private Sub ManageViewportLocationsCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ManageViewportLocationsCheckBox.CheckedChanged
        If DoneInitializing Then
            If ManageViewportLocationsCheckBox.Checked Then
                ComputeSelectedButton.Visible = False 'they have to compute all views to include selected one
                RefreshProjectViewsLists(ManageViewportLocationsCheckBox.Checked)
                RefreshLinkedViewsLists(ManageViewportLocationsCheckBox.Checked)

                ManageViewsDataGridView.Width = Me.Width - 597
            Else
                ComputeSelectedButton.Visible = True
                ManageViewsDataGridView.Width = Me.Width - 307
            End If
            LinkedViewportsDataGridView.Visible = ManageViewportLocationsCheckBox.Checked
            LinkedViewportsLabel.Visible = ManageViewportLocationsCheckBox.Checked
            ManageViewsPasteXYButton.Visible = ManageViewportLocationsCheckBox.Checked
            ManageviewspasteLabel.Visible = ManageViewportLocationsCheckBox.Checked

        End If
    End Sub

    ''' <summary>
    ''' Copies one linked viewport's X and Y into every row that has a selected cell in the views
    ''' grid. Selecting cells in rows 2 and 5 writes the same X and Y into both rows; a row with
    ''' several selected cells is simply written again.
    ''' </summary>
    Private Sub ManageViewsPasteXYButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManageViewsPasteXYButton.Click
        ' Fallback columns are 9 and 10. When the named X column exists, its index is used instead
        ' and Y is taken as the next column.
        Dim ColumnIndex As Integer = 9
        Dim CellYColumn As Integer = 10
        Dim ViewportXColumn As DataGridViewColumn = ManageViewsDataGridView.Columns.Item("ManageViewsGridViewportX")
        If ViewportXColumn IsNot Nothing Then
            ColumnIndex = ViewportXColumn.Index
            CellYColumn = ColumnIndex + 1
        End If

        Dim SelectedX As Double = 0
        Dim SelectedY As Double = 0
        If LinkedViewportsDataGridView.SelectedRows.Count > 0 Then
            ' Cells 3 and 4 of the first selected linked-viewport row hold the X and Y values. A
            ' row must be selected, or the method stops with a prompt.
            SelectedX = CDbl(LinkedViewportsDataGridView.SelectedRows(0).Cells(3).Value)
            SelectedY = CDbl(LinkedViewportsDataGridView.SelectedRows(0).Cells(4).Value)

        Else
            MsgBox("Please select a linked viewport to copy values.", MsgBoxStyle.OkOnly, "No Linked Viewport Selected")
            Return
        End If


        For Each cell As DataGridViewCell In ManageViewsDataGridView.SelectedCells
            ManageViewsDataGridView.Rows(cell.RowIndex).Cells(ColumnIndex).Value = SelectedX
            ' Marking the cells red matches the manual edit highlighting. The writes also raise
            ' CellValueChanged, which tints the discard and apply buttons once initialisation is
            ' done.
            ManageViewsDataGridView.Rows(cell.RowIndex).Cells(ColumnIndex).Style.ForeColor = Color.Red
            ManageViewsDataGridView.Rows(cell.RowIndex).Cells(CellYColumn).Value = SelectedY
            ManageViewsDataGridView.Rows(cell.RowIndex).Cells(CellYColumn).Style.ForeColor = Color.Red

        Next
        MsgBox("Done copying values.", , "Copy Values")
    End Sub

End Class
