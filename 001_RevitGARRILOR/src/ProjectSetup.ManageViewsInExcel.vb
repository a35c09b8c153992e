#Region "Import Statements"
Option Explicit On

Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System
Imports System.Collections.Generic
Imports System.IO
Imports System.Windows.Forms
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices
#End Region

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

#Region "Excel Initialization"
#End Region

#Region "Manage Views"

    ''' <summary>
    ''' Two overloads of the same Win32 call. The call after the export passes an IntPtr from
    ''' FindWindowByTitle, so it binds to the IntPtr overload.
    ''' </summary>
    ' (declared in ProjectSetup.vb) Public Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long

    ' (declared in ProjectSetup.vb) Public Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As Long

    Private Sub ManageViewsEditInExcelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManageViewsEditInExcelButton.Click

        Try

            ' The working file sits in a fixed folder under the user's Documents folder, so that
            ' reload finds the same workbook that export wrote. CreateDirectory does nothing if
            ' the folder already exists.
            Dim LocalAppData As String = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            Dim LocalAppDataPath As String = LocalAppData & "\RFTools Files\"
            My.Computer.FileSystem.CreateDirectory(LocalAppDataPath)

            Dim Filename As String = LocalAppDataPath & "ManageViews.xlsx"

            Try
                ' The embedded template overwrites the previous export each time. If the write
                ' fails, the exception is swallowed and whatever file is already at that path is
                ' opened instead.
                File.WriteAllBytes(Filename, My.Resources.ManageViews)
            Catch ex As Exception

            End Try

            InitializeExcel(Filename, True, Microsoft.Office.Interop.Excel.XlWindowState.xlMinimized)


            ' Only one worksheet can carry a given name, so this finds the sheet named Sheet1 if
            ' there is one. Otherwise the next block falls back to the first worksheet in the
            ' workbook.
            For Each ws As Microsoft.Office.Interop.Excel.Worksheet In mExcelWorkbook.Worksheets
                If ws.Name = "Sheet1" Then
                    mExcelWorksheet = ws
                End If
            Next

            If mExcelWorksheet Is Nothing Then
                For Each ws As Microsoft.Office.Interop.Excel.Worksheet In mExcelWorkbook.Worksheets
                    mExcelWorksheet = ws
                    Exit For
                Next
            End If

            mExcelWorksheet.Activate()
            Try
                ' Selecting A2 and then calling Goto on A1 with scroll True leaves the view at the
                ' top of the sheet. Any failure here is cosmetic and is ignored.
                mExcelWorksheet.Range("A2").Select()
                mExcelApplication.Goto(mExcelWorksheet.Range("A1"), True)
            Catch ex As Exception

            End Try

            ' In both loops below, Col counts data rows rather than columns. The sheet row is Col
            ' + RowOffset, so grid row 0 lands on sheet row 2, below the header row.
            Dim Row As Integer = 0
            Dim Col As Integer = 0

            Dim RowOffset As Integer = 2

            Try
                ''Clear out existing data from worksheet
                Col = 0

                Try

                    ' Clears columns A to L row by row from row 2 down. It stops at the first row
                    ' whose column A is empty, so a gap in column A leaves any rows below it
                    ' uncleared.
                    While mExcelWorksheet.Range("A" & CStr(Col + RowOffset)).Value IsNot Nothing
                        Dim tempstring As String = ""
                        If mExcelWorksheet.Range("A" & CStr(Col + RowOffset)).Value IsNot Nothing Then
                            tempstring = mExcelWorksheet.Range("A" & CStr(Col + RowOffset)).Value.ToString
                        End If

                        If tempstring = "" Then
                            Exit While
                        End If

                        mExcelWorksheet.Range("A" & CStr(Col + RowOffset) & ":" & "L" & CStr(Col + RowOffset)).Clear()
                        Col = Col + 1
                    End While

                Catch ex As Exception
                    Dim temp As String = ""
                End Try

                ''Export data to spreadsheet for editing
                ProgressBottomLabel.Text = "Exporting Data.."
                ' The maximum equals the row count and the loop sets Value to the 0-based row
                ' index. With 40 rows the bar therefore reaches 39, never 40.
                ProgressBarBottom.Maximum = ManageViewsDataGridView.Rows.Count
                ProgressBottomLabel.Visible = True
                ProgressBarBottom.Visible = True
                ProgressBottomLabel.Refresh()
                ProgressBarBottom.Value = 0

                Col = 0
                For Row = 0 To ManageViewsDataGridView.Rows.Count - 1
                    ProgressBarBottom.Value = Row
                    ProgressBarBottom.Refresh()

                    Dim ViewNumberString As String
                    If ManageViewsDataGridView.Rows.Item(Row).Cells(2).Value Is Nothing Then
                        ViewNumberString = ""
                    Else
                        ViewNumberString = ManageViewsDataGridView.Rows.Item(Row).Cells(2).Value.ToString
                    End If


                    If ViewNumberString.Length > 0 Then
                        Dim NormalizedString As String = ViewNumberString.Replace(".", "").Replace(",", "")

                        ' A view number that is all digits and spaces once dots and commas are
                        ' removed, and that starts with 0, gets a leading apostrophe so Excel
                        ' stores it as text and keeps the zero. "0101" becomes "'0101" and "01.2"
                        ' becomes "'01.2". "A01" is written unchanged.
                        If Regex.IsMatch(NormalizedString, "^[0-9 ]+$") And ViewNumberString.StartsWith("0") Then
                            ViewNumberString = "'" + ViewNumberString
                        End If
                    End If

                    ' Grid cells 0 to 11 go to columns A to L of the same sheet row. Column C
                    ' takes the adjusted view number instead of the raw cell value.
                    mExcelWorksheet.Range("A" & CStr(Col + RowOffset)).Value = ManageViewsDataGridView.Rows.Item(Row).Cells(0).Value
                    mExcelWorksheet.Range("B" & CStr(Col + RowOffset)).Value = ManageViewsDataGridView.Rows.Item(Row).Cells(1).Value
                    mExcelWorksheet.Range("C" & CStr(Col + RowOffset)).Value = ViewNumberString
                    mExcelWorksheet.Range("D" & CStr(Col + RowOffset)).Value = ManageViewsDataGridView.Rows.Item(Row).Cells(3).Value
                    mExcelWorksheet.Range("E" & CStr(Col + RowOffset)).Value = ManageViewsDataGridView.Rows.Item(Row).Cells(4).Value
                    mExcelWorksheet.Range("F" & CStr(Col + RowOffset)).Value = ManageViewsDataGridView.Rows.Item(Row).Cells(5).Value
                    mExcelWorksheet.Range("G" & CStr(Col + RowOffset)).Value = ManageViewsDataGridView.Rows.Item(Row).Cells(6).Value
                    mExcelWorksheet.Range("H" & CStr(Col + RowOffset)).Value = ManageViewsDataGridView.Rows.Item(Row).Cells(7).Value
                    mExcelWorksheet.Range("I" & CStr(Col + RowOffset)).Value = ManageViewsDataGridView.Rows.Item(Row).Cells(8).Value
                    mExcelWorksheet.Range("J" & CStr(Col + RowOffset)).Value = ManageViewsDataGridView.Rows.Item(Row).Cells(9).Value
                    mExcelWorksheet.Range("K" & CStr(Col + RowOffset)).Value = ManageViewsDataGridView.Rows.Item(Row).Cells(10).Value
                    mExcelWorksheet.Range("L" & CStr(Col + RowOffset)).Value = ManageViewsDataGridView.Rows.Item(Row).Cells(11).Value

                    Col = Col + 1
                Next
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

            ProgressBottomLabel.Text = "Idle..."
            ProgressBarBottom.Value = 0
            ProgressBottomLabel.Visible = False
            ProgressBarBottom.Visible = False

            Try
                mExcelApplication.WindowState = Microsoft.Office.Interop.Excel.XlWindowState.xlMaximized
            Catch ex As Exception

            End Try


            ' Saving is required because reload reads this same file from disk. Edits the user
            ' makes in Excel must also be saved there before reload sees them.
            mExcelWorkbook.Save()
            mExcelApplication.ScreenUpdating = True

            For Each window As Microsoft.Office.Interop.Excel.Window In mExcelWorkbook.Windows
                window.Visible = True
            Next

            Dim MessageWindow As ModelessMessage = New ModelessMessage("Finished Writing to Excel." & vbNewLine & vbNewLine & "Note: This message can be ignored and will automatically close.", "Finished Write to Excel", 0.75, 3)
            MessageWindow.Show()

            Dim TheFileInfo As FileInfo = New FileInfo(Filename)
            ' The Excel window is found by its title, using the workbook's file name, and brought
            ' in front of the add-in form.
            Dim wHandle As IntPtr = FindWindowByTitle(TheFileInfo.Name)
            If wHandle <> IntPtr.Zero Then SetForegroundWindow(wHandle)

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try


    End Sub

    Private Sub ManageViewsReloadExcelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManageViewsReloadExcelButton.Click

        Try


            Dim LocalAppData As String = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            Dim LocalAppDataPath As String = LocalAppData & "\RFTools Files\"

            My.Computer.FileSystem.CreateDirectory(LocalAppDataPath)

            Dim Filename As String = LocalAppDataPath & "ManageViews.xlsx"
            ' Opens the same path that export wrote. Any unsaved edits in an open Excel window are
            ' not part of the file on disk.
            InitializeExcel(Filename, True, Microsoft.Office.Interop.Excel.XlWindowState.xlMinimized)

            Dim FoundWorksheet As Microsoft.Office.Interop.Excel.Worksheet = Nothing
            For Each ws As Microsoft.Office.Interop.Excel.Worksheet In mExcelWorkbook.Worksheets
                If ws.Name = "Sheet1" Then
                    FoundWorksheet = ws
                End If
            Next

            ' mExcelWorksheet is set to the Sheet1 found in the newly opened workbook. Only when
            ' there is none does reload fall back to the first worksheet of the newly
            ' opened workbook.
            mExcelWorksheet = FoundWorksheet
            If mExcelWorksheet Is Nothing Then
                For Each ws As Microsoft.Office.Interop.Excel.Worksheet In mExcelWorkbook.Worksheets
                    mExcelWorksheet = ws
                    Exit For
                Next
            End If

            Dim Row As Integer = 0
            Dim Col As Integer = 0

            Dim RowOffset As Integer = 2

            Try

                ProgressBottomLabel.Text = "Importing Data.."
                ProgressBarBottom.Maximum = ManageViewsDataGridView.Rows.Count
                ProgressBarBottom.Value = 0
                ProgressBottomLabel.Visible = True
                ProgressBarBottom.Visible = True
                ProgressBottomLabel.Refresh()

                Col = 0
                ' Walks sheet rows from row 2 until column A is empty or blank. For each sheet row
                ' it searches the grid for the row whose cell 0 (the element id) has the same
                ' text. Sheet rows with no matching id are skipped.
                While mExcelWorksheet.Range("A" & CStr(Col + RowOffset)).Value IsNot Nothing
                    If mExcelWorksheet.Range("A" & CStr(Col + RowOffset)).Value Is Nothing Then
                        Exit While
                    End If
                    If mExcelWorksheet.Range("A" & CStr(Col + RowOffset)).Value.ToString = "" Then
                        Exit While
                    End If

                    For Each CurrentRow As DataGridViewRow In ManageViewsDataGridView.Rows
                        ' Text comparison: an id of 12345 in the grid matches a sheet cell whose
                        ' value converts to "12345". The progress bar advances once per matched
                        ' row.
                        If CurrentRow.Cells(0).Value.ToString = mExcelWorksheet.Range("A" & CStr(Col + RowOffset)).Value.ToString Then
                            ProgressBarBottom.Value = Math.Min(ProgressBarBottom.Value + 1, ProgressBarBottom.Maximum)
                            ProgressBarBottom.Refresh()
                            ' Grid cells 1 to 11 are compared with sheet columns B to L. Cells 5
                            ' and 6 (columns F and G) are always skipped, so edits made in those
                            ' sheet columns are never read back.
                            For i = 1 To 11

                                Dim ExcelColumn As String

                                Select Case i
                                    Case 1
                                        ExcelColumn = "B"
                                    Case 2
                                        ExcelColumn = "C"
                                    Case 3
                                        ExcelColumn = "D"
                                    Case 4
                                        ExcelColumn = "E"
                                    Case 5
                                        Continue For ''Force Skip
                                    Case 6
                                        Continue For ''Force Skip
                                    Case 7
                                        ExcelColumn = "H"

                                    Case 8
                                        ExcelColumn = "I"
                                    Case 9
                                        ExcelColumn = "J"
                                    Case 10
                                        ExcelColumn = "K"
                                    Case 11
                                        ExcelColumn = "L"
                                End Select

                                Dim CurrentCell As DataGridViewCell = CurrentRow.Cells(i)
                                ' EditedFormattedValue includes any edit still pending in the grid
                                ' cell. A change typed but not yet committed is therefore what
                                ' gets compared.
                                Dim CurrentValue As String = CurrentCell.EditedFormattedValue
                                Dim ExcelValue As String

                                ' An empty sheet cell reads as Nothing and is treated as "". A
                                ' grid value of "Plan" against an emptied sheet cell counts as a
                                ' change and clears the grid cell.
                                If mExcelWorksheet.Range(ExcelColumn & CStr(Col + RowOffset)).Value Is Nothing = False Then
                                    ExcelValue = mExcelWorksheet.Range(ExcelColumn & CStr(Col + RowOffset)).Value.ToString
                                Else
                                    ExcelValue = ""
                                End If


                                If CurrentValue <> ExcelValue Then
                                    CurrentCell.Value = ExcelValue

                                    ' The double negation reduces to "the cell now shows the sheet
                                    ' value". In that case the cell turns red and the discard and
                                    ' apply buttons are highlighted to show pending edits.
                                    ' Otherwise the red marking is removed.
                                    If Not ((CurrentCell.EditedFormattedValue = ExcelValue) = False) Then
                                        CurrentCell.Style.ForeColor = Color.Red
                                        ManageViewsDiscardButton.BackColor = Color.LightPink
                                        ManageViewsApplyChangesButton.BackColor = Color.LightGreen

                                    Else
                                        CurrentCell.Style.ForeColor = Color.Empty
                                    End If
                                End If
                            Next
                            Exit For
                        End If
                    Next
                    Col = Col + 1
                End While
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

            ProgressBottomLabel.Text = "Idle..."
            ProgressBarBottom.Value = 0
            ProgressBottomLabel.Visible = False
            ProgressBarBottom.Visible = False

            mExcelWorkbook.Save()
            mExcelApplication.ScreenUpdating = True

            For Each window As Microsoft.Office.Interop.Excel.Window In mExcelWorkbook.Windows
                window.Visible = True
            Next

            ' The workbook is closed after the import, so the next export opens it again. Excel is
            ' quit only when no other workbooks are open in that instance.
            mExcelWorkbook.Close()
            mExcelWorkbook = Nothing

            If mExcelApplication.Workbooks.Count = 0 Then
                mExcelApplication.Quit()
                mExcelApplication = Nothing
            End If

            Me.Activate()

            ' Reload changes only the grid. Nothing reaches the model until the separate apply
            ' step runs.
            MsgBox("Finished reloading from Excel." & vbNewLine & vbNewLine & "You must click 'Apply Changes' to affect the Revit model.", 0, "Finished Reload")

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub ManageViewsReplaceButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManageViewsReplaceButton.Click
        Dim CurrentCell As DataGridViewCell
        Dim ReplaceText As String
        Dim DoneRows As New List(Of Integer)
        If ManageViewsDataGridView.SelectedCells.Count > 0 Then
            For Each CurrentCell In ManageViewsDataGridView.SelectedCells
                If DoneRows.Contains(CurrentCell.RowIndex) Then Continue For
                DoneRows.Add(CurrentCell.RowIndex)
                ReplaceText = ""
                ' Reads the name from cell 1 of each selected cell's row, whichever column was
                ' clicked. A selection in any column therefore renames that row's view.
                ReplaceText = ManageViewsDataGridView.Rows(CurrentCell.RowIndex).Cells(1).EditedFormattedValue

                If ManageViewsFindTextBox.Text = "" Then
                    REM No replace required
                Else
                    ' Replace starts at character 1, replaces every occurrence (count -1) and
                    ' ignores case (CompareMethod.Text). For example, "Level 1 Plan" with find
                    ' "level" and replace "L" becomes "L 1 Plan". An empty find box leaves every
                    ' name unchanged.
                    ManageViewsDataGridView.Rows(CurrentCell.RowIndex).Cells(1).Value = Replace(ReplaceText, ManageViewsFindTextBox.Text, ManageViewsReplaceTextBox.Text, 1, -1, CompareMethod.Text)

                End If
            Next
        Else
            MsgBox("Select multiple views above first by click-and-drag, CTRL key, or SHIFT key.", , "No Views Selected")
            Exit Sub
        End If

        ' This counts selected cells, not rows. Two cells in one row get the plural message, and a
        ' single selected cell gets the warning asking for more rows.
        If ManageViewsDataGridView.SelectedCells.Count < 2 Then
            MsgBox("Select additional rows above to include them in Find/Replace." & vbNewLine & vbNewLine & "Done replacing values on SELECTED rows.  Review changes above and click 'Apply Changes' to apply them to the model.", , "Done Replacing Values - VERIFY VIEW SELECTION")
        Else
            MsgBox("Done replacing values on selected rows.  Review changes above and click 'Apply Changes' to apply them to the model.", , "Done Replacing Values")
        End If

    End Sub

    Private Sub ManageViewsDeleteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManageViewsDeleteButton.Click
        Dim result As DialogResult = MessageBox.Show("Are you sure you want to delete all selected views?  This will also reset any changes not yet applied.", "Confirm Delete", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

        If result = Windows.Forms.DialogResult.Yes Then

            ' All deletions run inside one transaction that is always committed, even after an
            ' error, so any views already deleted stay deleted.
            Dim t As Transaction = New Transaction(MyDoc, "Delete Elements")
            t.Start()
            Dim count As Integer = 0

            Try
                Dim CurrentCell As DataGridViewCell
                Dim ElementIDString As String
                Dim ElementIDs As New List(Of Autodesk.Revit.DB.ElementId)

                For Each CurrentCell In ManageViewsDataGridView.SelectedCells
                    ElementIDString = ""
                    ' Each selected cell contributes its row's id from cell 0. Several selected
                    ' cells in one row produce the same id, which is why ids are deduplicated
                    ' before deletion.
                    ElementIDString = ManageViewsDataGridView.Rows(CurrentCell.RowIndex).Cells(0).EditedFormattedValue
                    If ElementIDString = "" Then
                        REM No Element ID!
                    Else
                        ' CInt throws on text that is not numeric. The outer handler catches it
                        ' before any deletion has run, and the empty transaction is then
                        ' committed.
                        Dim ElementID As New ElementId(CInt(ElementIDString))

                        If ElementIDs.Contains(ElementID) = False Then
                            ElementIDs.Add(ElementID)
                        End If

                    End If

                Next


                For Each ElementID In ElementIDs
                    Try
                        ' A view that fails to delete is counted and skipped, so the remaining ids
                        ' are still attempted.
                        MyDoc.Delete(ElementID)
                    Catch ex As Exception
                        count += 1
                    End Try


                Next

            Catch ex As Exception
                MsgBox("Unable to complete delete command: " & ex.Message)
            End Try

            t.Commit()
            ' Rebuilding the list drops deleted views and discards any grid edits not yet applied,
            ' as the confirmation prompt warns.
            RefreshProjectViewsLists(ManageViewportLocationsCheckBox.Checked)
            If count > 0 Then
                MsgBox("Completed delete. " & CStr(count) & " view(s) could not be deleted.", , "Delete Elements")
            Else
                MsgBox("Completed delete.", , "Delete Elements")
            End If
        End If
    End Sub
#End Region

#Region "Manage Sheets"
    Private Sub ManageSheetsDiscardButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManageSheetsDiscardButton.Click
        ' Discarding sheet edits means reloading the sheet lists from the model, which overwrites
        ' any pending changes in the grid.
        RefreshCurrentSheetsLists()
    End Sub

#End Region

End Class
