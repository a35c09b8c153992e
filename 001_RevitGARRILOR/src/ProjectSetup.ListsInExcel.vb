Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    'current information read or to write

    ''' <summary>
    ''' Writes the sheet grid into columns K and L of the selected workbook, starting at row 5. It
    ''' first blanks the old list, then saves and shows Excel, and leaves the workbook open so the
    ''' user can edit it and later read it back with ReloadListsButton_Click.
    ''' </summary>
    Private Sub EditListsButton_Click(sender As Object, e As System.EventArgs) Handles EditListsButton.Click
        Try
            'open lists for editing in compatible version of Microsoft Excel.
            'reason: file lock in Autodesk Vault doesn't release for Sharepoint Server 2013.
            'Also, read only mode is a big pain.
            'Note that these files must be checked out to edit in Vault.

            'Check out and open file
            Dim strTemplateDisplayName As String = Me.SelectedTemplateTextBox.Text
            ' Each handler reads mExcelWorkbook right after this call, so InitializeExcel must
            ' leave it pointing at the opened workbook; the edit handlers ask for a maximized
            ' window, the reload handlers a minimized one.
            InitializeExcel(strTemplateDisplayName, True, Microsoft.Office.Interop.Excel.XlWindowState.xlMaximized)

            ' The loop does not exit on a match, so it walks every sheet and keeps the one named
            ' exactly "Sheet1".
            mExcelWorksheet = Nothing
            For Each w As Microsoft.Office.Interop.Excel.Worksheet In mExcelWorkbook.Worksheets
                'put name of worksheet to select below
                If (w.Name = "Sheet1") Then
                    mExcelWorksheet = w
                End If
            Next
            ' Used only when no worksheet is set yet: the first worksheet in the workbook is taken
            ' instead.
            If (mExcelWorksheet Is Nothing) Then
                For Each w As Microsoft.Office.Interop.Excel.Worksheet In mExcelWorkbook.Worksheets
                    'just grab first
                    mExcelWorksheet = w
                    Exit For
                Next
            End If

            Dim ViewCounterCount As Integer
            Dim ViewLineCount As Integer
            Dim ViewLineStart As Integer
            Dim SheetLineStart As Integer

            ' Next go to cell
            mExcelWorksheet.Activate()
            ' A failure to select or scroll to K5 is swallowed so that it cannot stop the clear
            ' and write below.
            Try
                mExcelWorksheet.Range("K5").Select()
                mExcelApplication.Goto(mExcelWorksheet.Range("K5"), True)
            Catch ex As Exception
                'ignore the cell select if this fails - prevent crash if sheet missing
            End Try

            'clear current sheet lists first
            'Clear all column information completely
            ViewCounterCount = 0
            ViewLineCount = 0
            ViewLineStart = 5
            SheetLineStart = 3
            Try
                ViewCounterCount = 0
                ' An empty cell's Value is Nothing, which Trim turns into "", so clearing stops at
                ' the first blank K cell. For example, with K5 to K7 filled, K8 empty and K9
                ' filled, only rows 5 to 7 of K and L are blanked and K9 stays.
                Do While Trim(mExcelWorksheet.Range("K" & ViewCounterCount + ViewLineStart).Value) <> ""
                    'write blank values
                    mExcelWorksheet.Range("K" & ViewCounterCount + ViewLineStart).Value = ""
                    mExcelWorksheet.Range("L" & ViewCounterCount + ViewLineStart).Value = ""
                    'increase counter
                    ViewCounterCount = ViewCounterCount + 1
                Loop

                'Start with clean data from the datagridviews
                'each line as add; make sure to increment line count
                ViewCounterCount = 0

                ' Grid row i goes to Excel row 5 + i, so a grid with three rows fills K5:L7.
                ' Because the old block was blanked first, a shorter new list leaves no stale rows
                ' in that block.
                For ViewLineCount = 0 To (SheetsToCreateDataGrid.Rows.Count - 1)
                    'set the sheet info
                    mExcelWorksheet.Range("K" & ViewCounterCount + ViewLineStart).Value = SheetsToCreateDataGrid.Rows(ViewLineCount).Cells(0).Value
                    mExcelWorksheet.Range("L" & ViewCounterCount + ViewLineStart).Value = SheetsToCreateDataGrid.Rows(ViewLineCount).Cells(1).Value

                    'increment line counter in Excel
                    ViewCounterCount = ViewCounterCount + 1
                Next

            Catch ex As Exception
                ' An error while clearing or writing is shown but does not end the handler, so the
                ' workbook is still saved with whatever was written up to that point.
                MsgBox(ex.Message)
            End Try

            'Save changes
            mExcelWorkbook.Save()

            'Make Excel visible and activate
            mExcelApplication.ScreenUpdating = True
            ' Screen updating is turned back on and every window of the workbook is made visible,
            ' so the user sees the freshly written list.
            For Each w As Microsoft.Office.Interop.Excel.Window In mExcelWorkbook.Windows
                w.Visible = True
            Next

            ' A modeless message is used so that the user can move on to Excel without closing a
            ' dialog first.
            Dim mmsg As New ModelessMessage("Finished Writing to Excel." & vbCrLf & vbCrLf & "Note: This message can be ignored and will automatically close.", "Finished Write to Excel", 0.75, 3)
            mmsg.Show()

            'Find the right excel
            Dim tmpFile As New System.IO.FileInfo(strTemplateDisplayName)
            ' FileInfo.Name keeps only the file name, so a path ending in "Lists.xlsx" becomes
            ' "Lists.xlsx", and that is the text searched for in window titles.
            Dim M_hwnd As IntPtr = FindWindowByTitle(tmpFile.Name)

            'set focus back to excel.
            If M_hwnd <> IntPtr.Zero Then SetForegroundWindow(M_hwnd)

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the main window handle of the first process whose main window title contains Title,
    ''' using a case-sensitive match. If nothing matches, the function value is never assigned and
    ''' IntPtr.Zero is returned. An empty Title matches the first process scanned, because every
    ''' string contains "".
    ''' </summary>
    Function FindWindowByTitle(Title As String) As IntPtr
        Dim p As Process
        ' Process.GetProcesses gives no fixed order, so when two windows contain the same title,
        ' which handle comes back is not fixed.
        For Each p In Process.GetProcesses
            If p.MainWindowTitle.Contains(Title) Then
                FindWindowByTitle = p.MainWindowHandle
                Exit Function
            End If
        Next
    End Function

    ''' <summary>
    ''' Rebuilds the sheet list and the sheet grid from columns K and L, starting at row 5 and
    ''' stopping at the first blank K. It then saves, closes the workbook and quits Excel if no
    ''' other workbooks are open.
    ''' </summary>
    Private Sub ReloadListsButton_Click(sender As Object, e As System.EventArgs) Handles ReloadListsButton.Click
        Try
            'reload lists from excel
            NewSheetsToCreate = New List(Of SheetInfoToCreate)
            ' The grid is emptied before Excel is opened, so if opening fails the grid stays
            ' empty.
            Me.DoneInitializing = False
            Me.SheetsToCreateDataGrid.Rows.Clear()
            Me.DoneInitializing = True

            Dim strTemplateDisplayName As String = Me.SelectedTemplateTextBox.Text
            InitializeExcel(strTemplateDisplayName, True, Microsoft.Office.Interop.Excel.XlWindowState.xlMinimized)

            'Get Sheet1 Excel information and load into list - Part 3
            Dim mExcelWorksheet1 As Microsoft.Office.Interop.Excel.Worksheet
            ' The Sheet1 match is stored in the local mExcelWorksheet1 and then copied to the
            ' mExcelWorksheet field that the read below uses; the fallback below covers a missing
            ' Sheet1.
            For Each w As Microsoft.Office.Interop.Excel.Worksheet In mExcelWorkbook.Worksheets
                'put name of worksheet to select below
                If (w.Name = "Sheet1") Then
                    mExcelWorksheet1 = w
                End If
            Next
            mExcelWorksheet = mExcelWorksheet1
            ' If no Sheet1 was found, the first worksheet of the workbook is read.
            If (mExcelWorksheet Is Nothing) Then
                For Each w As Microsoft.Office.Interop.Excel.Worksheet In mExcelWorkbook.Worksheets
                    'just grab first
                    mExcelWorksheet = w
                    Exit For
                Next
            End If

            Dim ViewCounterCount As Integer = 0
            Dim ViewLineCount As Integer
            Dim ViewLineStart As Integer = 5
            Dim SheetLineStart As Integer = 3

            Try
                ' Reading ends at the first blank K cell. For example, with K5 = "A101" and L5 =
                ' "Floor Plan", one sheet with Number "A101" and Name "Floor Plan" is added. A
                ' numeric cell such as 101 comes back as a Double, and CStr turns it into "101".
                While (Trim(mExcelWorksheet.Range("K" & ViewCounterCount + ViewLineStart).Value) <> "")
                    Dim CreateView1 As New ViewInfoToCreate
                    'create a sheet info to add
                    Dim CreateSheet1 As New SheetInfoToCreate
                    'assign the info from the row
                    CreateSheet1.Number = CStr(mExcelWorksheet.Range("K" & ViewCounterCount + ViewLineStart).Value)
                    CreateSheet1.Name = CStr(mExcelWorksheet.Range("L" & ViewCounterCount + ViewLineStart).Value)

                    'add to list
                    Me.NewSheetsToCreate.Add(CreateSheet1)
                    ' The grid row is added in the same loop pass as the list entry, which keeps
                    ' the two in step.
                    Me.SheetsToCreateDataGrid.Rows.Add(CreateSheet1.Number, CreateSheet1.Name)
                    'increment
                    ViewCounterCount = ViewCounterCount + 1
                End While
            Catch ex As Exception
                ' An error stops reading, but the rows read so far stay in the list and the grid,
                ' and the save and close below still run.
                MsgBox(ex.Message)
            End Try
            'Save changes
            mExcelWorkbook.Save()

            'Make Excel visible and activate
            mExcelApplication.ScreenUpdating = True
            For Each w As Microsoft.Office.Interop.Excel.Window In mExcelWorkbook.Windows
                w.Visible = True
            Next

            'Release mExcelApp object
            mExcelWorkbook.Close()
            mExcelWorkbook = Nothing

            ' Application may not quit completely until all workbooks are closed
            If mExcelApplication.Workbooks.Count = 0 Then
                mExcelApplication.Quit()
                mExcelApplication = Nothing
            End If

            ' Focus comes back to the form before the blocking message box is shown.
            Me.Activate()
            MsgBox("Finished reloading from Excel.", 0, "Finished Reload")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub EditViewsToCreateInExcelButton_Click(sender As System.Object, e As System.EventArgs) Handles EditViewsToCreateInExcelButton.Click
        Try
            'open lists for editing in compatible version of Microsoft Excel.
            'reason: file lock in Autodesk Vault doesn't release for Sharepoint Server 2013.
            'Also, read only mode is a big pain.
            'Note that these files must be checked out to edit in Vault.

            'Check out and open file
            Dim strTemplateDisplayName As String = Me.SelectedTemplateTextBox.Text
            InitializeExcel(strTemplateDisplayName, True, Microsoft.Office.Interop.Excel.XlWindowState.xlMaximized)

            For Each w As Microsoft.Office.Interop.Excel.Worksheet In mExcelWorkbook.Worksheets
                'put name of worksheet to select below
                If (w.Name = "Sheet1") Then
                    mExcelWorksheet = w
                End If
            Next
            If (mExcelWorksheet Is Nothing) Then
                For Each w As Microsoft.Office.Interop.Excel.Worksheet In mExcelWorkbook.Worksheets
                    'just grab first
                    mExcelWorksheet = w
                    Exit For
                Next
            End If

            Dim ViewCounterCount As Integer
            Dim ViewLineCount As Integer
            Dim ViewLineStart As Integer
            Dim SheetLineStart As Integer

            ' Next go to cell
            mExcelWorksheet.Activate()
            Try
                ' As in the sheet handler, a failed selection of A5 is ignored.
                mExcelWorksheet.Range("A5").Select()
                mExcelApplication.Goto(mExcelWorksheet.Range("A5"), True)
            Catch ex As Exception
                'ignore the cell select if this fails - prevent crash if sheet missing
            End Try

            'clear current sheet lists first
            'Clear all column information completely
            ViewCounterCount = 0
            ViewLineCount = 0
            ViewLineStart = 5
            SheetLineStart = 3
            Try
                ViewCounterCount = 0
                Do While Trim(mExcelWorksheet.Range("A" & ViewCounterCount + ViewLineStart).Value) <> ""
                    'write blank values
                    mExcelWorksheet.Range("A" & ViewCounterCount + ViewLineStart).Value = ""
                    mExcelWorksheet.Range("B" & ViewCounterCount + ViewLineStart).Value = ""
                    mExcelWorksheet.Range("C" & ViewCounterCount + ViewLineStart).Value = ""
                    mExcelWorksheet.Range("D" & ViewCounterCount + ViewLineStart).Value = ""
                    mExcelWorksheet.Range("E" & ViewCounterCount + ViewLineStart).Value = ""
                    mExcelWorksheet.Range("F" & ViewCounterCount + ViewLineStart).Value = ""
                    mExcelWorksheet.Range("G" & ViewCounterCount + ViewLineStart).Value = ""
                    mExcelWorksheet.Range("H" & ViewCounterCount + ViewLineStart).Value = ""
                    mExcelWorksheet.Range("I" & ViewCounterCount + ViewLineStart).Value = ""
                    'increase counter
                    ViewCounterCount = ViewCounterCount + 1
                Loop

                'Start with clean data from the datagridviews

                'each line as add; make sure to increment line count
                ViewCounterCount = 0

                ' Grid cell c of row i goes to column letter A + c in Excel row 5 + i, so cell 7
                ' of the first row lands in H5. As in the sheet writer, an exception here is
                ' shown, and the save still runs.
                For ViewLineCount = 0 To (Me.ViewsToCreateDataGrid.Rows.Count - 1)
                    'set the view info
                    mExcelWorksheet.Range("A" & ViewCounterCount + ViewLineStart).Value = Me.ViewsToCreateDataGrid.Rows(ViewLineCount).Cells(0).Value
                    mExcelWorksheet.Range("B" & ViewCounterCount + ViewLineStart).Value = Me.ViewsToCreateDataGrid.Rows(ViewLineCount).Cells(1).Value
                    mExcelWorksheet.Range("C" & ViewCounterCount + ViewLineStart).Value = Me.ViewsToCreateDataGrid.Rows(ViewLineCount).Cells(2).Value
                    mExcelWorksheet.Range("D" & ViewCounterCount + ViewLineStart).Value = Me.ViewsToCreateDataGrid.Rows(ViewLineCount).Cells(3).Value
                    mExcelWorksheet.Range("E" & ViewCounterCount + ViewLineStart).Value = Me.ViewsToCreateDataGrid.Rows(ViewLineCount).Cells(4).Value
                    mExcelWorksheet.Range("F" & ViewCounterCount + ViewLineStart).Value = Me.ViewsToCreateDataGrid.Rows(ViewLineCount).Cells(5).Value
                    mExcelWorksheet.Range("G" & ViewCounterCount + ViewLineStart).Value = Me.ViewsToCreateDataGrid.Rows(ViewLineCount).Cells(6).Value
                    mExcelWorksheet.Range("H" & ViewCounterCount + ViewLineStart).Value = Me.ViewsToCreateDataGrid.Rows(ViewLineCount).Cells(7).Value
                    mExcelWorksheet.Range("I" & ViewCounterCount + ViewLineStart).Value = Me.ViewsToCreateDataGrid.Rows(ViewLineCount).Cells(8).Value
                    'increment line counter in Excel
                    ViewCounterCount = ViewCounterCount + 1
                Next

            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

            'Save changes
            mExcelWorkbook.Save()

            'Make Excel visible and activate
            mExcelApplication.ScreenUpdating = True
            For Each w As Microsoft.Office.Interop.Excel.Window In mExcelWorkbook.Windows
                w.Visible = True
            Next

            ' As after the sheet write, a non-blocking message appears and Excel is then brought
            ' to the front by matching its window title.
            Dim mmsg As New ModelessMessage("Finished Writing to Excel." & vbCrLf & vbCrLf & "Note: This message can be ignored and will automatically close.", "Finished Write to Excel", 0.75, 3)
            mmsg.Show()

            'Find the right excel
            Dim tmpFile As New System.IO.FileInfo(strTemplateDisplayName)
            Dim M_hwnd As IntPtr = FindWindowByTitle(tmpFile.Name)

            'set focus back to excel again.
            If M_hwnd <> IntPtr.Zero Then SetForegroundWindow(M_hwnd)

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the view list and the view grid from columns A to I, starting at row 5 and stopping
    ''' at the first blank A. It fixes the capitalisation of known view types, then saves, closes
    ''' the workbook and quits Excel when no other workbooks are open.
    ''' </summary>
    Private Sub ReloadViewsToCreateFromExcelButton_Click(sender As System.Object, e As System.EventArgs) Handles ReloadViewsToCreateFromExcelButton.Click
        Try
            'reload lists from excel
            NewViewsToCreate = New List(Of ViewInfoToCreate)
            Me.DoneInitializing = False
            Me.ViewsToCreateDataGrid.Rows.Clear()
            Me.DoneInitializing = True

            Dim strTemplateDisplayName As String = Me.SelectedTemplateTextBox.Text
            InitializeExcel(strTemplateDisplayName, True, Microsoft.Office.Interop.Excel.XlWindowState.xlMinimized)
            Dim mExcelWorksheet1 As Microsoft.Office.Interop.Excel.Worksheet
            For Each w As Microsoft.Office.Interop.Excel.Worksheet In mExcelWorkbook.Worksheets
                'put name of worksheet to select below
                If (w.Name = "Sheet1") Then
                    mExcelWorksheet1 = w
                End If
            Next
            mExcelWorksheet = mExcelWorksheet1
            ' If the field is still Nothing, the first worksheet is read, as in the sheet reload.
            If (mExcelWorksheet Is Nothing) Then
                For Each w As Microsoft.Office.Interop.Excel.Worksheet In mExcelWorkbook.Worksheets
                    'just grab first
                    mExcelWorksheet = w
                    Exit For
                Next
            End If

            Dim ViewCounterCount As Integer = 0
            Dim ViewLineCount As Integer
            Dim ViewLineStart As Integer = 5
            Dim SheetLineStart As Integer = 3
            'Sheet1 in Excel = Views to Create

            Try
                ' Each row with a non-blank A becomes one ViewInfoToCreate. Its fields are read in
                ' column order A to I, the same order the edit handler writes them.
                While (Trim(mExcelWorksheet.Range("A" & ViewCounterCount + ViewLineStart).Value) <> "")
                    'create a view info to add
                    Dim CreateView1 As New ViewInfoToCreate
                    Dim CreateSheet1 As New SheetInfoToCreate
                    CreateView1.Name = CStr(mExcelWorksheet.Range("A" & ViewCounterCount + ViewLineStart).Value)
                    CreateView1.LevelName = CStr(mExcelWorksheet.Range("B" & ViewCounterCount + ViewLineStart).Value)
                    CreateView1.SubDisciplineOverride = CStr(mExcelWorksheet.Range("C" & ViewCounterCount + ViewLineStart).Value)
                    CreateView1.ViewTemplateName1 = CStr(mExcelWorksheet.Range("D" & ViewCounterCount + ViewLineStart).Value)
                    CreateView1.ViewTemplateName2 = CStr(mExcelWorksheet.Range("E" & ViewCounterCount + ViewLineStart).Value)
                    CreateView1.ViewTemplateName3 = CStr(mExcelWorksheet.Range("F" & ViewCounterCount + ViewLineStart).Value)
                    CreateView1.ViewTemplateName4 = CStr(mExcelWorksheet.Range("G" & ViewCounterCount + ViewLineStart).Value)
                    CreateView1.ViewType = CStr(mExcelWorksheet.Range("H" & ViewCounterCount + ViewLineStart).Value)
                    ' Only the exact all-lowercase spellings are changed, so "plan" becomes
                    ' "Plan". Under the default binary compare, "PLAN" or " plan" stay as typed
                    ' because the value is neither trimmed nor compared without case. Values
                    ' outside these five, such as "Section", pass through unchanged.
                    If (CreateView1.ViewType = "plan") Then
                        CreateView1.ViewType = "Plan"
                    ElseIf (CreateView1.ViewType = "ceiling") Then
                        CreateView1.ViewType = "Ceiling"
                    ElseIf (CreateView1.ViewType = "drafting") Then
                        CreateView1.ViewType = "Drafting"
                    ElseIf (CreateView1.ViewType = "area") Then
                        CreateView1.ViewType = "Area"
                    ElseIf (CreateView1.ViewType = "structural") Then
                        CreateView1.ViewType = "Structural"
                    End If
                    ' The sheet number is read as text, so a numeric cell such as 101 becomes
                    ' "101".
                    CreateView1.PlaceOnSheetNum = CStr(mExcelWorksheet.Range("I" & ViewCounterCount + ViewLineStart).Value)

                    'add to list
                    Me.NewViewsToCreate.Add(CreateView1)
                    'add to grid
                    Me.ViewsToCreateDataGrid.Rows.Add(CreateView1.Name, CreateView1.LevelName, CreateView1.SubDisciplineOverride, CreateView1.ViewTemplateName1, _
                                                      CreateView1.ViewTemplateName2, CreateView1.ViewTemplateName3, CreateView1.ViewTemplateName4, CreateView1.ViewType, CreateView1.PlaceOnSheetNum)

                    'increment
                    ViewCounterCount = ViewCounterCount + 1
                End While
            Catch ex As Exception
                ' A read error keeps the views already loaded, and the save, close and quit steps
                ' below still run.
                MsgBox(ex.Message)
            End Try

            'Save changes
            mExcelWorkbook.Save()

            'Make Excel visible and activate
            mExcelApplication.ScreenUpdating = True
            For Each w As Microsoft.Office.Interop.Excel.Window In mExcelWorkbook.Windows
                w.Visible = True
            Next
            'Release mExcelApp object
            mExcelWorkbook.Close()
            mExcelWorkbook = Nothing

            ' Application may not quit completely until all workbooks are closed
            If mExcelApplication.Workbooks.Count = 0 Then
                ' Quit runs only when no workbooks remain open, so a user's other open workbooks
                ' keep Excel running.
                mExcelApplication.Quit()
                mExcelApplication = Nothing
            End If

            Me.Activate()
            MsgBox("Finished reloading from Excel.", 0, "Finished Reload")

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Only the views grid is emptied. NewViewsToCreate keeps its entries, so the list and the grid
    ''' can differ until the next reload replaces the list.
    ''' </summary>
    Private Sub ClearViewsToBeCreatedButton_Click(sender As System.Object, e As System.EventArgs) Handles ClearViewsToBeCreatedButton.Click
        'clear the views to be created
        Me.DoneInitializing = False
        Me.ViewsToCreateDataGrid.Rows.Clear()
        Me.DoneInitializing = True
    End Sub

End Class
