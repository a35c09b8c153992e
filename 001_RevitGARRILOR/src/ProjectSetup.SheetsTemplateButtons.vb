#Region "Setup"
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Analysis
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.DB.Architecture
Imports System.IO.File
Imports System.Reflection.Emit
Imports System.Xaml

#End Region

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Empties the sheets-to-create grid with DoneInitializing lowered, so any handler gated on the
    ''' flag skips the row removals.
    ''' </summary>
    Private Sub ClearButton_Click(sender As System.Object, e As System.EventArgs) Handles ClearButton.Click
        DoneInitializing = False
        SheetsToCreateDataGrid.Rows.Clear()
        DoneInitializing = True
    End Sub

    Private Sub ManualInputSheetsRadioButton_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles ManualInputSheetsRadioButton.CheckedChanged
        ' While the form is still initializing, the clear button keeps whatever visibility it
        ' already had. After that it is shown only while manual sheet input is selected.
        If DoneInitializing = True Then
            ClearButton.Visible = ManualInputSheetsRadioButton.Checked
        End If
    End Sub

    Private Sub ManualInputViewsRadioButton_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles ManualInputViewsRadioButton.CheckedChanged
        ' Unlike the sheets radio button, this one is not gated on DoneInitializing, so the views
        ' clear button follows the radio button even during setup.
        ClearViewsToBeCreatedButton.Visible = ManualInputViewsRadioButton.Checked
    End Sub

    Private Sub ReloadTemplateButton_Click(sender As System.Object, e As System.EventArgs) Handles ReloadTemplateButton.Click
        ' Reads from whatever path the combo box currently holds, so edits saved to that workbook
        ' in Excel are picked up. The arrays are loaded before both lists are refreshed.
        SetTemplateArraysFromExcel(SelectedTemplateTextBox.Text)
        RefreshSheetListFromModifiedTemplate()
        RefreshViewListFromModifiedTemplate()
        MsgBox("Finished reloading from Excel.", MsgBoxStyle.OkOnly, "Finished Reload")
    End Sub

    Private Sub ReloadViewsTemplateFromExcelButton_Click(sender As System.Object, e As System.EventArgs) Handles ReloadViewsTemplateFromExcelButton.Click
        ' Same steps as the sheets reload button, so reloading from either place refreshes both
        ' the sheet list and the view list.
        SetTemplateArraysFromExcel(SelectedTemplateTextBox.Text)
        RefreshSheetListFromModifiedTemplate()
        RefreshViewListFromModifiedTemplate()
        MsgBox("Finished reloading from Excel.", MsgBoxStyle.OkOnly, "Finished Reload")
    End Sub

    ''' <summary>
    ''' Lets the user choose where to save the template (defaulting to the current one), makes the
    ''' file from the embedded resource if it does not exist yet, then opens it in Excel. It
    ''' overwrites four column blocks on the worksheet with the contents of the four grids, saves
    ''' the workbook and shows a notice that closes itself.
    ''' </summary>
    Private Sub ModifySheetsExcelTemplateButton_Click(sender As System.Object, e As System.EventArgs) Handles ModifySheetsExcelTemplateButton.Click
        Dim wsSheet As Microsoft.Office.Interop.Excel.Worksheet

        Try
            ' FileInfo is built from the combo box text. An empty or malformed path throws here
            ' and is reported by the outer catch.
            Dim myFileInfo As System.IO.FileInfo = New System.IO.FileInfo(SelectedTemplateTextBox.Text)
            Dim myFileDirectory As String = myFileInfo.DirectoryName
            Dim myFilePathDialog As New SaveFileDialog
            myFilePathDialog.InitialDirectory = myFileDirectory
            myFilePathDialog.FileName = myFileInfo.Name
            myFilePathDialog.Filter = "Excel files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*"

            Dim MyDialogResult As System.Windows.Forms.DialogResult = myFilePathDialog.ShowDialog

            If MyDialogResult = Windows.Forms.DialogResult.OK Then
                Try
                    ' An existing file is kept as it is. Only the column blocks cleared further
                    ' down are changed, so the rest of its content survives.
                    If System.IO.File.Exists(myFilePathDialog.FileName) = True Then
                        'Do Nothing
                    Else
                        Try
                            ' Writes the embedded workbook bytes to the chosen path to create a
                            ' new template.
                            System.IO.File.WriteAllBytes(myFilePathDialog.FileName, My.Resources.Resources.View_And_Sheet_Creator_Data)
                        Catch ex As Exception
                            ' A locked file is recognised only by this text in the exception
                            ' message. Any other error shows the full exception.
                            If ex.Message.Contains("cannot access") Then
                                MsgBox("Excel File is in use: '" & myFilePathDialog.FileName & "'." & vbCrLf & vbCrLf & _
                                                      "Please close the current Excel file before overwriting it.", , "File In Use")
                            Else
                                MsgBox("Failed to create new Excel File: " & myFilePathDialog.FileName & " from template." & vbCrLf & "Error: " & ex.ToString)
                            End If
                            Exit Sub
                        End Try
                    End If

                    ' Lowered while the combo box text is replaced, so handlers gated on the flag
                    ' do not react to that change.
                    Me.DoneInitializing = False

                    UpdateIniWithLatestPath(myFilePathDialog.FileName, True)
                    Me.SelectedTemplateTextBox.Text = myFilePathDialog.FileName

                    Me.DoneInitializing = True

                    MyFilePath = Me.SelectedTemplateTextBox.Text

                Catch ex As Exception
                    MsgBox("Cannot load Excel File: " & MyFilePath & vbCrLf & "Error: " & ex.ToString)
                End Try
            Else
                ' Cancelling the dialog leaves Excel and the workbook untouched.
                Exit Sub
            End If

            ' The combo box now holds the file name from the dialog, so this is the file that gets
            ' opened and written.
            Dim strFilePath As String = Me.SelectedTemplateTextBox.Text

            Call InitializeExcel(strFilePath, True, Microsoft.Office.Interop.Excel.XlWindowState.xlMaximized)
            ' Excel worksheet names are unique, so at most one sheet can match.
            For Each wsCheckSheet As Microsoft.Office.Interop.Excel.Worksheet In mExcelWorkbook.Worksheets
                If wsCheckSheet.Name = "Sheet2" Then
                    wsSheet = wsCheckSheet
                End If
            Next wsCheckSheet
            ' Falls back to the first worksheet. If the workbook has no worksheets, wsSheet stays
            ' Nothing, Activate throws and the outer catch reports it.
            If wsSheet Is Nothing Then
                ' no worksheet named "Sheet2"
                ' so use first worksheet
                For Each wsFirstSheet As Microsoft.Office.Interop.Excel.Worksheet In mExcelWorkbook.Worksheets
                    wsSheet = wsFirstSheet
                    Exit For
                Next wsFirstSheet
            End If

            Dim intRowCount As Integer = 0
            Dim intFieldCounter As Integer = 0
            Dim intStartingRow As Integer = 5
            ' Data rows start at worksheet row 3, so grid row i is written to row i + 3. For
            ' example, grid row 0 goes to row 3 and grid row 2 goes to row 5.
            Dim intTrueStartingRow As Integer = 3

            wsSheet.Activate()
            ' Only moves the selection to S3 and scrolls to S1. A failure here does not affect the
            ' writes, so it is ignored.
            Try
                wsSheet.Range("S" & intTrueStartingRow).Select()
                mExcelApplication.GoTo(wsSheet.Range("S1"), True)
            Catch ex As Exception

            End Try

            ' Any exception while writing the view blocks is shown to the user, and the workbook
            ' is left unsaved.
            Try
                intRowCount = 0
                ' Clears rows until the first row whose column C is blank. Only C is tested, so a
                ' row with a blank C stops the clearing even if D to J still hold data. For
                ' example, if C3 to C7 are filled, rows 3 to 7 are cleared across C to J and the
                ' loop stops at C8.
                While CStr(wsSheet.Range("C" & CStr(intRowCount + intTrueStartingRow)).Value) <> ""
                    wsSheet.Range("C" & CStr(intRowCount + intTrueStartingRow)).Value = ""
                    wsSheet.Range("D" & CStr(intRowCount + intTrueStartingRow)).Value = ""
                    wsSheet.Range("E" & CStr(intRowCount + intTrueStartingRow)).Value = ""
                    wsSheet.Range("F" & CStr(intRowCount + intTrueStartingRow)).Value = ""
                    wsSheet.Range("G" & CStr(intRowCount + intTrueStartingRow)).Value = ""
                    wsSheet.Range("H" & CStr(intRowCount + intTrueStartingRow)).Value = ""
                    wsSheet.Range("I" & CStr(intRowCount + intTrueStartingRow)).Value = ""
                    wsSheet.Range("J" & CStr(intRowCount + intTrueStartingRow)).Value = ""
                    intRowCount = intRowCount + 1
                End While

                intRowCount = 0

                ' Rows.Count - 2 skips the last grid row, which is the new-row placeholder when
                ' the grid allows adding rows. For example, 4 rows including the placeholder gives
                ' i = 0 to 2, written to worksheet rows 3 to 5. Cells 0 to 7 map to columns C to
                ' J.
                For i = 0 To Me.ViewsPerProjectDataGrid.Rows.Count - 2
                    wsSheet.Range("C" & CStr(intRowCount + intTrueStartingRow)).Value = Me.ViewsPerProjectDataGrid.Rows(i).Cells(0).Value
                    wsSheet.Range("D" & CStr(intRowCount + intTrueStartingRow)).Value = Me.ViewsPerProjectDataGrid.Rows(i).Cells(1).Value
                    wsSheet.Range("E" & CStr(intRowCount + intTrueStartingRow)).Value = Me.ViewsPerProjectDataGrid.Rows(i).Cells(2).Value
                    wsSheet.Range("F" & CStr(intRowCount + intTrueStartingRow)).Value = Me.ViewsPerProjectDataGrid.Rows(i).Cells(3).Value
                    wsSheet.Range("G" & CStr(intRowCount + intTrueStartingRow)).Value = Me.ViewsPerProjectDataGrid.Rows(i).Cells(4).Value
                    wsSheet.Range("H" & CStr(intRowCount + intTrueStartingRow)).Value = Me.ViewsPerProjectDataGrid.Rows(i).Cells(5).Value
                    wsSheet.Range("I" & CStr(intRowCount + intTrueStartingRow)).Value = Me.ViewsPerProjectDataGrid.Rows(i).Cells(6).Value
                    wsSheet.Range("J" & CStr(intRowCount + intTrueStartingRow)).Value = Me.ViewsPerProjectDataGrid.Rows(i).Cells(7).Value
                    intRowCount = intRowCount + 1
                Next

                intRowCount = 0
                ' Same clear-then-write pattern for the per-level views in columns K to R, with
                ' the stop test on column K.
                While CStr(wsSheet.Range("K" & CStr(intRowCount + intTrueStartingRow)).Value) <> ""
                    wsSheet.Range("K" & CStr(intRowCount + intTrueStartingRow)).Value = ""
                    wsSheet.Range("L" & CStr(intRowCount + intTrueStartingRow)).Value = ""
                    wsSheet.Range("M" & CStr(intRowCount + intTrueStartingRow)).Value = ""
                    wsSheet.Range("N" & CStr(intRowCount + intTrueStartingRow)).Value = ""
                    wsSheet.Range("O" & CStr(intRowCount + intTrueStartingRow)).Value = ""
                    wsSheet.Range("P" & CStr(intRowCount + intTrueStartingRow)).Value = ""
                    wsSheet.Range("Q" & CStr(intRowCount + intTrueStartingRow)).Value = ""
                    wsSheet.Range("R" & CStr(intRowCount + intTrueStartingRow)).Value = ""

                    intRowCount = intRowCount + 1
                End While

                intRowCount = 0

                ' Cells 0 to 7 of each per-level view row map to columns K to R, starting at row
                ' 3.
                For i = 0 To Me.ViewsPerLevelDataGrid.Rows.Count - 2
                    wsSheet.Range("K" & CStr(intRowCount + intTrueStartingRow)).Value = Me.ViewsPerLevelDataGrid.Rows(i).Cells(0).Value
                    wsSheet.Range("L" & CStr(intRowCount + intTrueStartingRow)).Value = Me.ViewsPerLevelDataGrid.Rows(i).Cells(1).Value
                    wsSheet.Range("M" & CStr(intRowCount + intTrueStartingRow)).Value = Me.ViewsPerLevelDataGrid.Rows(i).Cells(2).Value
                    wsSheet.Range("N" & CStr(intRowCount + intTrueStartingRow)).Value = Me.ViewsPerLevelDataGrid.Rows(i).Cells(3).Value
                    wsSheet.Range("O" & CStr(intRowCount + intTrueStartingRow)).Value = Me.ViewsPerLevelDataGrid.Rows(i).Cells(4).Value
                    wsSheet.Range("P" & CStr(intRowCount + intTrueStartingRow)).Value = Me.ViewsPerLevelDataGrid.Rows(i).Cells(5).Value
                    wsSheet.Range("Q" & CStr(intRowCount + intTrueStartingRow)).Value = Me.ViewsPerLevelDataGrid.Rows(i).Cells(6).Value
                    wsSheet.Range("R" & CStr(intRowCount + intTrueStartingRow)).Value = Me.ViewsPerLevelDataGrid.Rows(i).Cells(7).Value
                    intRowCount = intRowCount + 1
                Next

            Catch ex As Exception
                MsgBox(ex.Message)
                mExcelApplication.ScreenUpdating = True
                Exit Sub
            End Try

            ' Errors in the sheet blocks are shown to the user, but the workbook is still saved
            ' afterwards with whatever was written up to that point.
            Try

                intRowCount = 0
                ' The per-project sheets block is two columns wide, S and T. The clear loop stops
                ' at the first blank cell in S.
                While CStr(wsSheet.Range("S" & CStr(intRowCount + intTrueStartingRow)).Value) <> ""
                    wsSheet.Range("S" & CStr(intRowCount + intTrueStartingRow)).Value = ""
                    wsSheet.Range("T" & CStr(intRowCount + intTrueStartingRow)).Value = ""
                    intRowCount = intRowCount + 1
                End While

                intRowCount = 0

                ' Cell 0 goes to S and cell 1 to T. The placeholder row is skipped, as in the view
                ' blocks.
                For i = 0 To Me.SheetsPerProjectDataGrid.Rows.Count - 2
                    wsSheet.Range("S" & CStr(intRowCount + intTrueStartingRow)).Value = Me.SheetsPerProjectDataGrid.Rows(i).Cells(0).Value
                    wsSheet.Range("T" & CStr(intRowCount + intTrueStartingRow)).Value = Me.SheetsPerProjectDataGrid.Rows(i).Cells(1).Value

                    intRowCount = intRowCount + 1
                Next

                intRowCount = 0
                ' The per-level sheets block uses V and W and stops at the first blank cell in V.
                ' Column U, between the two sheet blocks, is never touched.
                While CStr(wsSheet.Range("V" & CStr(intRowCount + intTrueStartingRow)).Value) <> ""
                    wsSheet.Range("V" & CStr(intRowCount + intTrueStartingRow)).Value = ""
                    wsSheet.Range("W" & CStr(intRowCount + intTrueStartingRow)).Value = ""
                    intRowCount = intRowCount + 1

                End While

                intRowCount = 0

                ' Cell 0 goes to V and cell 1 to W, from row 3 downward.
                For i = 0 To Me.SheetsPerLevelDataGrid.Rows.Count - 2
                    wsSheet.Range("V" & CStr(intRowCount + intTrueStartingRow)).Value = Me.SheetsPerLevelDataGrid.Rows(i).Cells(0).Value
                    wsSheet.Range("W" & CStr(intRowCount + intTrueStartingRow)).Value = Me.SheetsPerLevelDataGrid.Rows(i).Cells(1).Value

                    intRowCount = intRowCount + 1
                Next

            Catch ex As Exception
                MsgBox(ex.Message)

            End Try

            ' Saves to the file chosen in the dialog. Screen updating is then switched on so Excel
            ' redraws the rewritten cells.
            mExcelWorkbook.Save()
            mExcelApplication.ScreenUpdating = True
            ' Uses a modeless notice instead of MsgBox, so the user is not blocked while the
            ' workbook stays open in Excel.
            Dim DialogMessage As New ModelessMessage("Finished Writing to Excel." & vbCrLf & vbCrLf & _
                                                     "Note: This message can be ignored and will automatically close.", _
                                                      "Finished Write to Excel", 0.75, 3)
            DialogMessage.Show()
        Catch ex As Exception
            ' Reports any failure that escapes the inner handlers, such as a bad path or a missing
            ' worksheet. In those cases the workbook is not saved.
            MsgBox(ex.Message)
        End Try
    End Sub
End Class
