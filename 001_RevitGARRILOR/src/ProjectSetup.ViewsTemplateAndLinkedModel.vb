Imports Excel = Microsoft.Office.Interop.Excel
Imports Autodesk.Revit.DB.Architecture
Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Asks where the template should live, creates it from the embedded resource if it does not
    ''' exist, and records that path. It then opens the workbook and finds the "Sheet2" worksheet,
    ''' or the first worksheet. Four column blocks starting at row 3 are cleared and rewritten: C–J
    ''' from views per project, K–R from views per level, S–T from sheets per project and V–W from
    ''' sheets per level. Finally the workbook is saved.
    ''' </summary>
    Private Sub ModifyViewsExcelTemplateButton_Click(sender As Object, e As EventArgs) Handles ModifyViewsExcelTemplateButton.Click
        Try
            ' An empty or invalid path in the template box makes FileInfo throw here, and the
            ' outer Catch only shows the message.
            Dim ConfigFileInfo As New FileInfo(SelectedTemplateTextBox.Text)
            Dim ConfigFileDirPath As String = ConfigFileInfo.DirectoryName
            Dim FD As New SaveFileDialog
            FD.InitialDirectory = ConfigFileDirPath
            FD.FileName = ConfigFileInfo.Name
            FD.Filter = "Excel files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*"
            Dim result As DialogResult = FD.ShowDialog()
            If result = System.Windows.Forms.DialogResult.OK Then
                Try
                    ' An existing file is kept as it is, so whatever else it holds survives; only
                    ' a missing file is written from the embedded template bytes.
                    If File.Exists(FD.FileName) Then
                    Else
                        Try
                            File.WriteAllBytes(FD.FileName, My.Resources.View_And_Sheet_Creator_Data)
                        Catch ex As Exception
                            ' The in-use case is recognised only by the exception text containing
                            ' "cannot access"; either way the method stops without recording the
                            ' path or opening it.
                            If ex.Message.Contains("cannot access") Then
                                MsgBox("Excel File is in use: '" & FD.FileName & "'." & vbCrLf & vbCrLf & "Please close the current Excel file before overwriting it.", , "File In Use")
                            Else
                                MsgBox("Failed to create new Excel File: " & FD.FileName & " from template." & vbCrLf & "Error: " & ex.ToString)
                            End If
                            Exit Sub
                        End Try
                    End If
                    ' DoneInitializing is dropped while the path box is changed, so no handler
                    ' reacts to the new text, then restored.
                    DoneInitializing = False
                    UpdateIniWithLatestPath(FD.FileName, True)
                    SelectedTemplateTextBox.Text = FD.FileName
                    DoneInitializing = True
                    MyFilePath = SelectedTemplateTextBox.Text
                Catch ex As Exception
                    MsgBox("Cannot load Excel File: " & MyFilePath & vbCrLf & "Error: " & ex.ToString)
                End Try
            Else
                ' Cancelling the dialog leaves Excel unopened and the workbook untouched.
                Exit Sub
            End If
            Dim FileName As String = SelectedTemplateTextBox.Text
            Dim ActivateWorkbook As Boolean = True
            Dim InitialWindowState As Excel.XlWindowState = Excel.XlWindowState.xlMaximized ' xlMaximized (-4137) or xlMinimized (-4140)
            InitializeExcel(FileName, ActivateWorkbook, InitialWindowState)
            Dim WSForSheets As Excel.Worksheet
            ' Every worksheet is checked, so a match on "Sheet2" anywhere in the workbook is
            ' found; when none is named that, the first worksheet is used instead.
            For Each aWS As Excel.Worksheet In mExcelWorkbook.Worksheets
                If aWS.Name = "Sheet2" Then
                    WSForSheets = aWS
                End If
            Next
            If WSForSheets Is Nothing Then
                For Each WS As Excel.Worksheet In mExcelWorkbook.Worksheets
                    WSForSheets = WS
                    Exit For
                Next
            End If
            Dim i As Integer = 0
            Dim k As Integer = 5
            ' Grid row j is written to sheet row j + RowOffset, so the first grid row lands on row
            ' 3 and grid row 2 lands on row 5.
            Dim RowOffset As Integer = 3
            WSForSheets.Activate()
            Try
                WSForSheets.Range("C3").Select()
                mExcelApplication.Goto(WSForSheets.Range("C1"), True)
            Catch ex As Exception

            End Try
            Try
                i = 0
                ' Clearing stops at the first blank cell in column C, so rows below a gap keep old
                ' data, and columns D–J are cleared only on rows where C had a value.
                Do While CStr(WSForSheets.Range("C" & i + RowOffset).Value) <> "" 'ensure the datarow is clear of previous data
                    WSForSheets.Range("C" & i + RowOffset).Value = ""
                    WSForSheets.Range("D" & i + RowOffset).Value = ""
                    WSForSheets.Range("E" & i + RowOffset).Value = ""
                    WSForSheets.Range("F" & i + RowOffset).Value = ""
                    WSForSheets.Range("G" & i + RowOffset).Value = ""
                    WSForSheets.Range("H" & i + RowOffset).Value = ""
                    WSForSheets.Range("I" & i + RowOffset).Value = ""
                    WSForSheets.Range("J" & i + RowOffset).Value = ""
                    i += 1
                Loop
                i = 0
                Dim j As Integer = 0
                ' Stops one short of Rows.Count, so the grid's last row is never written (for a
                ' grid that allows adding rows, that is the empty new-row entry); with 4 rows,
                ' rows 0 to 2 go to sheet rows 3 to 5.
                Do While j < ViewsPerProjectDataGrid.Rows.Count - 1

                    WSForSheets.Range("C" & i + RowOffset).Value = ViewsPerProjectDataGrid.Rows(j).Cells(0).Value
                    WSForSheets.Range("D" & i + RowOffset).Value = ViewsPerProjectDataGrid.Rows(j).Cells(1).Value
                    WSForSheets.Range("E" & i + RowOffset).Value = ViewsPerProjectDataGrid.Rows(j).Cells(2).Value
                    WSForSheets.Range("F" & i + RowOffset).Value = ViewsPerProjectDataGrid.Rows(j).Cells(3).Value
                    WSForSheets.Range("G" & i + RowOffset).Value = ViewsPerProjectDataGrid.Rows(j).Cells(4).Value
                    WSForSheets.Range("H" & i + RowOffset).Value = ViewsPerProjectDataGrid.Rows(j).Cells(5).Value
                    WSForSheets.Range("I" & i + RowOffset).Value = ViewsPerProjectDataGrid.Rows(j).Cells(6).Value
                    WSForSheets.Range("J" & i + RowOffset).Value = ViewsPerProjectDataGrid.Rows(j).Cells(7).Value
                    j += 1
                    i += 1
                Loop
                i = 0
                ' Same clearing rule as column C, but keyed on column K for the per-level view
                ' columns K–R.
                Do While CStr(WSForSheets.Range("K" & i + RowOffset).Value) <> "" 'ensure the datarow is clear of previous data
                    WSForSheets.Range("K" & i + RowOffset).Value = ""
                    WSForSheets.Range("L" & i + RowOffset).Value = ""
                    WSForSheets.Range("M" & i + RowOffset).Value = ""
                    WSForSheets.Range("N" & i + RowOffset).Value = ""
                    WSForSheets.Range("O" & i + RowOffset).Value = ""
                    WSForSheets.Range("P" & i + RowOffset).Value = ""
                    WSForSheets.Range("Q" & i + RowOffset).Value = ""
                    WSForSheets.Range("R" & i + RowOffset).Value = ""
                    i += 1
                Loop
                i = 0
                Dim h As Integer = 0
                ' Per-level views use their own counter h but the same row mapping, so both view
                ' blocks start at sheet row 3 side by side.
                Do While h < ViewsPerLevelDataGrid.Rows.Count - 1

                    WSForSheets.Range("K" & i + RowOffset).Value = ViewsPerLevelDataGrid.Rows(h).Cells(0).Value
                    WSForSheets.Range("L" & i + RowOffset).Value = ViewsPerLevelDataGrid.Rows(h).Cells(1).Value
                    WSForSheets.Range("M" & i + RowOffset).Value = ViewsPerLevelDataGrid.Rows(h).Cells(2).Value
                    WSForSheets.Range("N" & i + RowOffset).Value = ViewsPerLevelDataGrid.Rows(h).Cells(3).Value
                    WSForSheets.Range("O" & i + RowOffset).Value = ViewsPerLevelDataGrid.Rows(h).Cells(4).Value
                    WSForSheets.Range("P" & i + RowOffset).Value = ViewsPerLevelDataGrid.Rows(h).Cells(5).Value
                    WSForSheets.Range("Q" & i + RowOffset).Value = ViewsPerLevelDataGrid.Rows(h).Cells(6).Value
                    WSForSheets.Range("R" & i + RowOffset).Value = ViewsPerLevelDataGrid.Rows(h).Cells(7).Value
                    h += 1
                    i += 1
                Loop

            Catch ex As Exception
                MsgBox(ex.Message)
                mExcelApplication.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                i = 0
                ' Sheets per project occupy only two columns (S and T), cleared up to the first
                ' blank in S.
                Do While CStr(WSForSheets.Range("S" & i + RowOffset).Value) <> "" 'ensure the datarow is clear of previous data
                    WSForSheets.Range("S" & i + RowOffset).Value = ""
                    WSForSheets.Range("T" & i + RowOffset).Value = ""
                    i += 1
                Loop
                i = 0
                Dim j As Integer = 0
                Do While j < SheetsPerProjectDataGrid.Rows.Count - 1
                    WSForSheets.Range("S" & i + RowOffset).Value = SheetsPerProjectDataGrid.Rows(j).Cells(0).Value
                    WSForSheets.Range("T" & i + RowOffset).Value = SheetsPerProjectDataGrid.Rows(j).Cells(1).Value
                    j += 1
                    i += 1
                Loop
                i = 0
                ' Column U is never touched; the per-level sheet block starts at V.
                Do While CStr(WSForSheets.Range("V" & i + RowOffset).Value) <> "" 'ensure the datarow is clear of previous data
                    WSForSheets.Range("V" & i + RowOffset).Value = ""
                    WSForSheets.Range("W" & i + RowOffset).Value = ""
                    i += 1
                Loop
                i = 0
                j = 0
                Do While j < SheetsPerLevelDataGrid.Rows.Count - 1
                    WSForSheets.Range("V" & i + RowOffset).Value = SheetsPerLevelDataGrid.Rows(j).Cells(0).Value
                    WSForSheets.Range("W" & i + RowOffset).Value = SheetsPerLevelDataGrid.Rows(j).Cells(1).Value
                    j += 1
                    i += 1
                Loop

            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            ' Saving writes to the workbook's own path, so the chosen file is overwritten with the
            ' new lists.
            mExcelWorkbook.Save()
            mExcelApplication.ScreenUpdating = True
            ' The finishing notice is modeless, so the form stays usable while it is shown.
            Dim MyMessage As New ModelessMessage("Finished Writing to Excel." & vbCrLf & vbCrLf & "Note: This message can be ignored and will automatically close.", "Finished Write to Excel", 0.75, 3)
            MyMessage.Show()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the other view and sheet creator modally with the same command data, and nothing here
    ''' runs until it closes.
    ''' </summary>
    Private Sub OpenOrigCreatorButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenOrigCreatorButton.Click
        Dim frmViewAndSheetCreatorForm As New Revit.GARRILOR.ViewAndSheetCreatorWEditor(RevitCommandData)
        frmViewAndSheetCreatorForm.ShowDialog()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Writes the chosen True/False to the room-bounding parameter of the link type whose loaded
    ''' document has the selected file name. A link type is matched to an open document by Title
    ''' equal to the type Name, and then the file name taken from PathName is compared to the combo
    ''' text, ignoring case. Each match commits its own "Set Room Bounding" transaction.
    ''' </summary>
    Private Sub IsRoomBoundingComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsRoomBoundingComboBox.SelectedIndexChanged
        If Not DoneInitializing Then
            Exit Sub
        End If
        Dim FoundLink As Element = Nothing
        Dim perDoc As DocumentSet = New DocumentSet()
        Dim collector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
        Dim results As IList(Of Element) = collector.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkType)).ToElements()
        For Each ThisItem As Element In results
            Try
                Dim MyRevitLinkType As RevitLinkType = TryCast(ThisItem, RevitLinkType)
                For Each RevitLinkedFile As Document In MyApp.Application.Documents
                    If RevitLinkedFile.Title.Equals(MyRevitLinkType.Name) Then
                        If Path.GetFileName(RevitLinkedFile.PathName).ToLower = LinkedModelComboBox.Text.ToLower Then
                            Dim YN_Param As Parameter = MyRevitLinkType.Parameter(BuiltInParameter.WALL_ATTR_ROOM_BOUNDING)
                            Dim tTransaction As New Transaction(MyDoc, "Set Room Bounding")
                            tTransaction.[Start]()
                            ' Any text other than exactly "True" stores 0.
                            If IsRoomBoundingComboBox.Text = "True" Then
                                YN_Param.[Set](1)
                            Else
                                YN_Param.[Set](0)
                            End If
                            tTransaction.Commit()
                            ' Exit For leaves only the document loop; the outer loop still checks
                            ' the remaining link types.
                            Exit For
                        End If
                    End If
                Next
            Catch ex As Exception
                Dim MyStrn As String = ""
            End Try
        Next

    End Sub

    ''' <summary>
    ''' Uses the same link-type-to-document matching as the room-bounding handler to show the
    ''' selected link's current room-bounding value. It then rebuilds the scope box, view and sheet
    ''' lists for that link.
    ''' </summary>
    Private Sub LinkedModelComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkedModelComboBox.SelectedIndexChanged
        If Not DoneInitializing Then
            Exit Sub
        End If
        Dim FoundLink As Element = Nothing
        Dim perDoc As DocumentSet = New DocumentSet()
        Dim collector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
        Dim results As IList(Of Element) = collector.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkType)).ToElements()
        For Each ThisItem As Element In results
            Try
                Dim MyRevitLinkType As RevitLinkType = TryCast(ThisItem, RevitLinkType)
                For Each RevitLinkedFile As Document In MyApp.Application.Documents
                    If RevitLinkedFile.Title.Equals(MyRevitLinkType.Name) Then
                        If Path.GetFileName(RevitLinkedFile.PathName).ToLower = LinkedModelComboBox.Text.ToLower Then
                            Dim YN_Param As Parameter = MyRevitLinkType.Parameter(BuiltInParameter.WALL_ATTR_ROOM_BOUNDING)
                            ' Only the value 1 shows as "True"; every other value shows "False".
                            ' Because DoneInitializing is already True, setting this text can
                            ' raise the room-bounding handler, which writes the same value back in
                            ' a transaction.
                            If YN_Param.AsInteger = 1 Then
                                IsRoomBoundingComboBox.Text = "True"
                            Else
                                IsRoomBoundingComboBox.Text = "False"
                            End If
                            Exit For
                        End If
                    End If
                Next
            Catch ex As Exception
            End Try
        Next
        RefreshLinkedScopeBoxesLists()
        ' Every scope box of the new link starts checked before the view and sheet lists are
        ' refreshed.
        For i As Integer = 0 To ScopeBoxesInLinkCheckedListBox.Items.Count - 1
            ScopeBoxesInLinkCheckedListBox.SetItemCheckState(i, CheckState.Checked)
        Next
        RefreshLinkedViewsLists(ManageViewportLocationsCheckBox.Checked)
        RefreshLinkedSheetsLists()
    End Sub

    ''' <summary>
    ''' Copies the number and name of every selected linked sheet into the list of sheets to create.
    ''' No check is made for duplicates, so pressing twice adds the same sheet twice.
    ''' </summary>
    Private Sub AppendLinkedSheetsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AppendLinkedSheetsButton.Click
        ' Any selected cell promotes its whole row to selected, so picking a single cell is enough
        ' to take that row.
        For Each cell As DataGridViewCell In LinkedModelSheetsDataGridView.SelectedCells
            LinkedModelSheetsDataGridView.Rows(cell.RowIndex).Selected = True
        Next
        'optional, or else, different color for selected rows if cells in them are also selected
        Dim SheetNumber As String
        Dim SheetName As String
        For Each row As DataGridViewRow In LinkedModelSheetsDataGridView.SelectedRows
            ' A row with no sheet number, such as the empty new-row entry, is skipped.
            If row.Cells(0).Value Is Nothing Then

            Else
                SheetNumber = row.Cells(0).Value.ToString
                SheetName = row.Cells(1).Value.ToString
                SheetsToCreateDataGrid.Rows.Add(SheetNumber, SheetName)
            End If
        Next
    End Sub

    Private Sub ViewsToCreateDataGrid_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ViewsToCreateDataGrid.CellContentClick

    End Sub

    Private Sub SheetsToCreateDataGrid_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles SheetsToCreateDataGrid.CellContentClick

    End Sub

    ''' <summary>
    ''' When a data cell is entered and no whole row is selected, editing starts at once, and
    ''' BeginEdit(True) selects the cell's contents so typing replaces them.
    ''' </summary>
    Private Sub ViewsToCreateDataGrid_CellEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ViewsToCreateDataGrid.CellEnter
        If Not DoneInitializing Then
            Exit Sub
        End If
        If e.ColumnIndex >= 0 Then
            If ViewsToCreateDataGrid.SelectedRows.Count = 0 Then 'only edit on entry when a row is not selected
                ViewsToCreateDataGrid.BeginEdit(True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A row-header press (ColumnIndex -1) selects the whole row, and the RowIndex check ignores
    ''' the top-left corner header; presses on data cells record the current cell selection in
    ''' selected.
    ''' </summary>
    Private Sub ViewsToCreateDataGrid_CellMouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles ViewsToCreateDataGrid.CellMouseDown
        If e.ColumnIndex >= 0 Then
            selected = ViewsToCreateDataGrid.SelectedCells
        Else 'this is row header so just select the whole row
            If e.RowIndex >= 0 Then
                ViewsToCreateDataGrid.Rows(e.RowIndex).Selected = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Also recorded on mouse up, so selected holds the selection as it stands once the click has
    ''' finished.
    ''' </summary>
    Private Sub ViewsToCreateDataGrid_CellMouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles ViewsToCreateDataGrid.CellMouseUp
        If e.ColumnIndex >= 0 Then
            selected = ViewsToCreateDataGrid.SelectedCells
        End If
    End Sub


End Class
