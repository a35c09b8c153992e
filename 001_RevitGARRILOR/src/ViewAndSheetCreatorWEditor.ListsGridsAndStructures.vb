#Region " Imports "
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.IO

#End Region ' Imports

Partial Public Class ViewAndSheetCreatorWEditor
    Inherits System.Windows.Forms.Form

#Region "Members"

    ''' <summary>
    ''' Two overloads of the same Win32 import. The write handler passes an IntPtr window handle, so
    ''' overload resolution picks the IntPtr declaration.
    ''' </summary>
    ' (declared in ViewAndSheetCreatorWEditor.vb) Public Declare Ansi Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long
    ' (declared in ViewAndSheetCreatorWEditor.vb) Public Declare Ansi Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As Long

#End Region

    ''' <summary>
    ''' Replaces both "to create" lists and grids with rows read from the template workbook, then
    ''' saves and closes it. The sheet read and the view read sit in separate Try blocks, so a
    ''' failure while reading sheets shows a message and the view list is still read.
    ''' </summary>
    Private Sub ReloadListsButton_Click(sender As System.Object, e As System.EventArgs) Handles ReloadListsButton.Click
        Try
            'Clear project database
            NewViewsToCreate = New List(Of ViewInfoToCreate)
            NewSheetsToCreate = New List(Of SheetInfoToCreate)
            ' Clearing the grids and lists first makes a reload replace the previous contents
            ' rather than append to them.
            ViewsToCreateDataGrid.Rows.Clear()
            SheetsToCreateDataGrid.Rows.Clear()

            'open Excel workbook - if it is already open, than use that reference
            Dim filePath As String = SelectedTemplateTextBox.Text
            ' The steps below use mExcelWorkbook, mExcelWorksheet and mExcelApplication after this
            ' call, so it must leave them set for the path in the text box.
            InitializeExcel(filePath, True)

            'Get worksheet
            Dim worksheet As Excel.Worksheet
            Dim mainworksheet As Excel.Worksheet = Nothing
            ' Picks the worksheet named "Sheet1". When no worksheet has that name, it falls back
            ' to the first one, since Excel collections count from 1.
            For Each worksheet In mExcelWorkbook.Worksheets
                If worksheet.Name = "Sheet1" Then
                    mainworksheet = worksheet
                End If
            Next worksheet
            If mainworksheet Is Nothing Then
                mainworksheet = mExcelWorkbook.Worksheets(1)
            End If

            'Read Excel and populate project Data grid for views
            Dim i As Integer = 0
            Dim k As Integer = 0
            ' Data starts on row 5 (j), and k is the offset from that row, so row k + j is read on
            ' each pass.
            Dim j As Integer = 5
            Dim DefaultNumOfCols As Integer = 3
            Try
                'Gather Sheets to Create List
                Dim NewSheet As SheetInfoToCreate
                ' Reads the sheet number and name from columns K and L until the first K cell that
                ' compares equal to an empty string. For example, values in K5 to K7 give k = 0, 1
                ' and 2, and the loop stops at K8. Each Add stores a copy of the structure, so
                ' reusing NewSheet leaves earlier entries unchanged.
                Do While CStr(mExcelWorksheet.Range("K" & CStr(k + j)).Value) <> ""
                    NewSheet.Number = mExcelWorksheet.Range("K" & CStr(k + j)).Value
                    NewSheet.Name = mExcelWorksheet.Range("L" & CStr(k + j)).Value

                    NewSheetsToCreate.Add(NewSheet)
                    SheetsToCreateDataGrid.Rows.Add(NewSheet.Number, NewSheet.Name)
                    k = k + 1
                Loop
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

            'Gather Views to Create list
            Try
                k = 0
                Dim NewView As ViewInfoToCreate
                Do While mExcelWorksheet.Range("A" & CStr(k + j)).Value <> ""
                    NewView.Name = mExcelWorksheet.Range("A" & CStr(k + j)).Value
                    NewView.LevelName = mExcelWorksheet.Range("B" & CStr(k + j)).Value
                    NewView.SubDisciplineOverride = mExcelWorksheet.Range("C" & CStr(k + j)).Value
                    NewView.ViewTemplateName1 = mExcelWorksheet.Range("D" & CStr(k + j)).Value
                    NewView.ViewTemplateName2 = mExcelWorksheet.Range("E" & CStr(k + j)).Value
                    NewView.ViewTemplateName3 = mExcelWorksheet.Range("F" & CStr(k + j)).Value
                    NewView.ViewTemplateName4 = mExcelWorksheet.Range("G" & CStr(k + j)).Value
                    NewView.ViewType = mExcelWorksheet.Range("H" & CStr(k + j)).Value
                    ' Only these exact lowercase words are capitalised; any other text, such as
                    ' "PLAN" or "Section", is kept as read.
                    If NewView.ViewType = "plan" Then
                        NewView.ViewType = "Plan"
                    ElseIf NewView.ViewType = "ceiling" Then
                        NewView.ViewType = "Ceiling"
                    ElseIf NewView.ViewType = "drafting" Then
                        NewView.ViewType = "Drafting"
                    End If
                    NewView.PlaceOnSheetNum = mExcelWorksheet.Range("I" & CStr(k + j)).Value

                    NewViewsToCreate.Add(NewView)
                    ViewsToCreateDataGrid.Rows.Add(NewView.Name,
                                                    NewView.LevelName,
                                                    NewView.SubDisciplineOverride,
                                                    NewView.ViewTemplateName1,
                                                    NewView.ViewTemplateName2,
                                                    NewView.ViewTemplateName3,
                                                    NewView.ViewTemplateName4,
                                                    NewView.ViewType,
                                                    NewView.PlaceOnSheetNum)
                    k = k + 1
                Loop
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

            ' After saving, the workbook is shown and closed. Excel itself is quit only when no
            ' other workbook is still open in it, so other open workbooks keep running.
            mExcelWorkbook.Save()
            mExcelApplication.ScreenUpdating = True
            mExcelWorkbook.Windows(1).Visible = True
            mExcelWorkbook.Close()
            mExcelWorkbook = Nothing
            If mExcelApplication.Workbooks.Count() = 0 Then
                mExcelApplication.Quit()
                mExcelApplication = Nothing
            End If

            ' Brings the form back to the front after the workbook closes.
            Me.Activate()

            MsgBox("Finished reloading from Excel.", MsgBoxStyle.OkOnly, "Finished Reload")
        Catch ex As Exception

            MsgBox(ex.Message)

        End Try
    End Sub

    Private Sub EditListsButton_Click(sender As System.Object, e As System.EventArgs) Handles EditListsButton.Click

        Try
            'open Excel workbook - if it is already open, than use that reference
            Dim filePath As String = SelectedTemplateTextBox.Text
            InitializeExcel(filePath, True)

            'Get worksheet
            Dim worksheet As Excel.Worksheet
            Dim mainworksheet As Excel.Worksheet = Nothing
            For Each worksheet In mExcelWorkbook.Worksheets
                If worksheet.Name = "Sheet1" Then
                    mainworksheet = worksheet
                End If
            Next worksheet
            If mainworksheet Is Nothing Then
                mainworksheet = mExcelWorkbook.Worksheets(1)
            End If

            'Read Excel and populate project Data grid for views
            Dim i As Integer = 0
            Dim k As Integer = 0
            Dim j As Integer = 5
            Dim DefaultNumOfCols As Integer = 3
            Try
                k = 0
                ' Clearing runs until the first blank A cell, so old rows past the end of a
                ' shorter new list do not stay behind. For example, ten old rows (5 to 14)
                ' followed by six new ones leaves rows 11 to 14 empty.
                Do While mExcelWorksheet.Range("A" & CStr(k + j)).Value <> ""
                    mExcelWorksheet.Range("A" & CStr(k + j)).Value = ""
                    mExcelWorksheet.Range("B" & CStr(k + j)).Value = ""
                    mExcelWorksheet.Range("C" & CStr(k + j)).Value = ""
                    mExcelWorksheet.Range("D" & CStr(k + j)).Value = ""
                    mExcelWorksheet.Range("E" & CStr(k + j)).Value = ""
                    mExcelWorksheet.Range("F" & CStr(k + j)).Value = ""
                    mExcelWorksheet.Range("G" & CStr(k + j)).Value = ""
                    mExcelWorksheet.Range("H" & CStr(k + j)).Value = ""
                    mExcelWorksheet.Range("I" & CStr(k + j)).Value = ""
                    k = k + 1
                Loop

                'Write Views to Create List
                k = 0
                ' The upper bound Rows.Count() - 2 leaves out the grid's last row. With four rows,
                ' i runs from 0 to 2 and worksheet rows 5 to 7 are written.
                For i = 0 To ViewsToCreateDataGrid.Rows.Count() - 2
                    mExcelWorksheet.Range("A" & CStr(k + j)).Value = ViewsToCreateDataGrid.Rows(i).Cells(0).Value
                    mExcelWorksheet.Range("B" & CStr(k + j)).Value = ViewsToCreateDataGrid.Rows(i).Cells(1).Value
                    mExcelWorksheet.Range("C" & CStr(k + j)).Value = ViewsToCreateDataGrid.Rows(i).Cells(2).Value
                    mExcelWorksheet.Range("D" & CStr(k + j)).Value = ViewsToCreateDataGrid.Rows(i).Cells(3).Value
                    mExcelWorksheet.Range("E" & CStr(k + j)).Value = ViewsToCreateDataGrid.Rows(i).Cells(4).Value
                    mExcelWorksheet.Range("F" & CStr(k + j)).Value = ViewsToCreateDataGrid.Rows(i).Cells(5).Value
                    mExcelWorksheet.Range("G" & CStr(k + j)).Value = ViewsToCreateDataGrid.Rows(i).Cells(6).Value
                    mExcelWorksheet.Range("H" & CStr(k + j)).Value = ViewsToCreateDataGrid.Rows(i).Cells(7).Value
                    mExcelWorksheet.Range("I" & CStr(k + j)).Value = ViewsToCreateDataGrid.Rows(i).Cells(8).Value
                    k = k + 1
                Next

            Catch ex As Exception
                Throw
            End Try


            'Clear IDs!
            Try
                k = 0
                ' The sheet list in columns K and L follows the same clear-then-write order, with
                ' the same exclusion of the grid's last row.
                Do While CStr(mExcelWorksheet.Range("K" & CStr(k + j)).Value) <> ""
                    mExcelWorksheet.Range("K" & CStr(k + j)).Value = ""
                    mExcelWorksheet.Range("L" & CStr(k + j)).Value = ""
                    k = k + 1
                Loop

                k = 0
                For k = 0 To SheetsToCreateDataGrid.Rows.Count() - 2
                    mExcelWorksheet.Range("K" & CStr(k + j)).Value = SheetsToCreateDataGrid.Rows(k).Cells(0).Value
                    mExcelWorksheet.Range("L" & CStr(k + j)).Value = SheetsToCreateDataGrid.Rows(k).Cells(1).Value
                Next
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

            ' Unlike the reload handler, this handler does not close the workbook, so it stays
            ' open and visible in Excel.
            mExcelWorkbook.Save()
            mExcelApplication.ScreenUpdating = True
            mExcelWorkbook.Windows(1).Visible = True

            MsgBox("Finished Writing to Excel.", MsgBoxStyle.OkOnly, "Finished Write to Excel")

            Dim wbfile As New IO.FileInfo(filePath)
            ' The Excel window is looked up by the workbook's file name, for example "Views.xlsx"
            ' for a path ending in that name, and the handle is then passed to
            ' SetForegroundWindow.
            Dim hwnd As IntPtr = FindWindowByTitle(wbfile.Name)
            SetForegroundWindow(hwnd)


        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Starts editing as soon as a cell is entered, unless a whole row is selected. BeginEdit(True)
    ''' selects the cell's existing text. The same pattern repeats for each grid below.
    ''' </summary>
    Private Sub ViewsToCreateDataGrid_CellEnter(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) _
    Handles ViewsToCreateDataGrid.CellEnter
        If ViewsToCreateDataGrid.SelectedRows.Count = 0 Then
            ViewsToCreateDataGrid.BeginEdit(True)
        End If

    End Sub

    ''' <summary>
    ''' Ends any open edit when a row header is clicked, so the typed value is committed before the
    ''' row is selected.
    ''' </summary>
    Private Sub ViewsToCreateDataGrid_RowHeaderMouseClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) _
        Handles ViewsToCreateDataGrid.RowHeaderMouseClick

        ViewsToCreateDataGrid.EndEdit()

    End Sub

    Private Sub SheetsToCreateDataGrid_CellEnter(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) _
        Handles SheetsToCreateDataGrid.CellEnter
        If SheetsToCreateDataGrid.SelectedRows.Count = 0 Then
            SheetsToCreateDataGrid.BeginEdit(True)
        End If

    End Sub

    Private Sub SheetsToCreateDataGrid_RowHeaderMouseClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) _
        Handles SheetsToCreateDataGrid.RowHeaderMouseClick
        SheetsToCreateDataGrid.EndEdit()

    End Sub

    Private Sub LevelDataGrid_CellEnter(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) _
        Handles LevelDataGrid.CellEnter

        If LevelDataGrid.SelectedRows.Count = 0 Then
            LevelDataGrid.BeginEdit(True)
        End If

    End Sub

    Private Sub LevelDataGrid_RowHeaderMouseClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) _
    Handles LevelDataGrid.RowHeaderMouseClick

        LevelDataGrid.EndEdit()

    End Sub


    ''' <summary>
    ''' This grid reacts to content clicks rather than to entering a cell, so only a click on a
    ''' cell's content starts an edit.
    ''' </summary>
    Private Sub ViewsPerLevelDataGrid_CellContentClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) _
        Handles ViewsPerLevelDataGrid.CellContentClick

        If ViewsPerLevelDataGrid.SelectedRows.Count = 0 Then
            ViewsPerLevelDataGrid.BeginEdit(True)
        End If

    End Sub

    Private Sub ViewsPerLevelDataGrid_RowHeaderMouseClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) _
        Handles ViewsPerLevelDataGrid.RowHeaderMouseClick

        ViewsPerLevelDataGrid.EndEdit()

    End Sub

    Private Sub ViewsPerProjectDataGrid_CellEnter(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) _
        Handles ViewsPerProjectDataGrid.CellEnter

        If ViewsPerProjectDataGrid.SelectedRows.Count = 0 Then
            ViewsPerProjectDataGrid.BeginEdit(True)
        End If

    End Sub

    Private Sub ViewsPerProjectDataGrid_RowHeaderMouseClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) _
        Handles ViewsPerProjectDataGrid.RowHeaderMouseClick

        ViewsPerProjectDataGrid.EndEdit()

    End Sub

    Private Sub SheetsPerLevelDataGrid_CellEnter(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) _
            Handles SheetsPerLevelDataGrid.CellEnter

        If SheetsPerLevelDataGrid.SelectedRows.Count = 0 Then
            SheetsPerLevelDataGrid.BeginEdit(True)
        End If

    End Sub

    Private Sub SheetsPerLevelDataGrid_RowHeaderMouseClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) _
        Handles SheetsPerLevelDataGrid.RowHeaderMouseClick

        SheetsPerLevelDataGrid.EndEdit()

    End Sub

    Private Sub SheetsPerProjectDataGrid_CellEnter(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) _
        Handles SheetsPerProjectDataGrid.CellEnter

        If SheetsPerProjectDataGrid.SelectedRows.Count = 0 Then
            SheetsPerProjectDataGrid.BeginEdit(True)
        End If

    End Sub

    Private Sub SheetsPerProjectDataGrid_RowHeaderMouseClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) _
        Handles SheetsPerProjectDataGrid.RowHeaderMouseClick

        SheetsPerProjectDataGrid.EndEdit()
    End Sub

    ''' <summary>
    ''' Converts both offsets when the unit changes. Choosing "mm" multiplies by 25.4, so 7 inches
    ''' becomes 177.8. Any other choice multiplies by 0.0393701, but is skipped while X reads
    ''' exactly "7"; 177.8 mm converts back to 7.00000378, not "7". A parse failure stops the
    ''' conversion at that box, and the empty catch hides it.
    ''' </summary>
    Private Sub UnitsComboBox_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) _
        Handles UnitsComboBox.SelectedIndexChanged

        If UnitsComboBox.Text = "mm" Then
            Try
                YOffsetTextBox.Text = CDbl(YOffsetTextBox.Text) * 25.4
                XOffsetTextBox.Text = CDbl(XOffsetTextBox.Text) * 25.4
            Catch ex As Exception

            End Try
        ElseIf Not XOffsetTextBox.Text = "7" Then
            Try
                YOffsetTextBox.Text = CDbl(YOffsetTextBox.Text) * 0.0393701
                XOffsetTextBox.Text = CDbl(XOffsetTextBox.Text) * 0.0393701
            Catch ex As Exception

            End Try
        End If

    End Sub

    Private Sub PlaceViewOnSheetCheckBox_CheckedChanged(sender As System.Object, e As System.EventArgs) _
        Handles PlaceViewOnSheetCheckBox.CheckedChanged
        ' The title option can be changed only while views are set to be placed on sheets.
        UseTitleOnSheetCheckBox.Enabled = PlaceViewOnSheetCheckBox.Checked

    End Sub

    Private Sub GoToListsTabButton_Click(sender As System.Object, e As System.EventArgs) _
            Handles GoToListsTabButton.Click

        ' Index 1 selects the second tab page.
        TabControl1.SelectedIndex = 1

    End Sub

    Private Sub ResetLevelsButton_Click(sender As System.Object, e As System.EventArgs) _
        Handles ResetLevelsButton.Click

        ' Delegates the whole reset to SetupLevelMapper.
        SetupLevelMapper()

    End Sub

#Region "New Structures"
    ''' <summary>
    ''' Pairs a level name with its ID, both held as text.
    ''' </summary>
    Public Structure LevelMap
        Public Property LevelName As String
        Public Property LevelID As String
    End Structure

    ''' <summary>
    ''' One sheet row: the number comes from column K and the name from column L.
    ''' </summary>
    Public Structure SheetInfoToCreate
        Public Number As String
        Public Name As String
    End Structure

    ''' <summary>
    ''' One view row, with fields in the order of columns A to I; every field holds the cell value
    ''' as read, converted to String.
    ''' </summary>
    Public Structure ViewInfoToCreate
        Public Name As String
        Public LevelName As String
        Public SubDisciplineOverride As String
        Public ViewTemplateName1 As String
        Public ViewTemplateName2 As String
        Public ViewTemplateName3 As String
        Public ViewTemplateName4 As String
        Public ViewType As String
        Public PlaceOnSheetNum As String
    End Structure
#End Region ' New Structures

End Class
