Imports System.IO
Imports Microsoft.Office.Interop

Partial Public Class ViewAndSheetCreatorWEditor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Two user32 declarations share this name; the call in OpenExcelSheet2_Click passes an IntPtr,
    ''' so overload resolution picks the IntPtr form below.
    ''' </summary>
    ' (declared in ViewAndSheetCreatorWEditor.vb) Public Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long
    ' (declared in ViewAndSheetCreatorWEditor.vb) Public Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As Long

    Private Sub BrowseButton_Click(sender As Object, e As System.EventArgs) Handles BrowseButton.Click
        Dim MyDocumentsPath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim MyProgramDataPath As String = MyDocumentsPath & "\RFTools Files\"
        ' My.Computer.FileSystem.CreateDirectory does nothing when the folder already exists, so
        ' this is safe to repeat on every click.
        My.Computer.FileSystem.CreateDirectory(MyProgramDataPath)
        ' Dir returns an empty string when no file matches, so the embedded workbook is written
        ' only when nothing exists at MyFilePath.
        If Dir(MyFilePath) = "" Then
            Try
                ' Copy File to program data if it doesn't exist there
                File.WriteAllBytes(MyFilePath, My.Resources.View_And_Sheet_Creator_Data)
            Catch ex As Exception
                ' The file-in-use case is recognised only by matching this text in the exception
                ' message; any other failure falls through to the generic message.
                If ex.Message.Contains("cannot access") Then
                    MsgBox("Excel File is in use: '" & MyFilePath & "'." & vbNewLine & vbNewLine &
                           "Please close the current Excel file before overwriting it.", MsgBoxStyle.OkOnly, "File In Use")
                Else
                    MsgBox("Failed to create new Excel File: " & MyFilePath & " from template." & vbNewLine &
                           "Error: " & ex.ToString)
                End If
            End Try
        End If
        Dim InitDirectory As String = MyProgramDataPath
        Dim OpenFileDiag = New OpenFileDialog
        OpenFileDiag.InitialDirectory = InitDirectory
        OpenFileDiag.FileName = "View And Sheet Creator Data.xlsx"
        If System.Environment.UserDomainName.ToUpper().Contains("EXAMPLECORP") = True Then
            OpenFileDiag.FileName = "View And Sheet Creator Data-EXAMPLECORP.xlsx"
        Else
            OpenFileDiag.FileName = "View And Sheet Creator Data.xlsx"
        End If

        OpenFileDiag.Filter = "Excel files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*"
        Dim dialogResult As DialogResult = OpenFileDiag.ShowDialog
        ' Cancelling leaves both the text box and MyFilePath unchanged.
        If dialogResult = Windows.Forms.DialogResult.OK Then
            Try
                ' The path is stored before loading, so if SetTemplateArraysFromExcel throws, the
                ' text box and MyFilePath still point at the newly chosen file.
                SelectedTemplateTextBox.Text = OpenFileDiag.FileName
                MyFilePath = SelectedTemplateTextBox.Text
                SetTemplateArraysFromExcel(SelectedTemplateTextBox.Text)
            Catch ex As Exception
                MsgBox("Cannot load Excel File: " & MyFilePath & vbNewLine &
                       "Error: " & ex.ToString)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Opens MyFilePath through InitializeExcel and relies on it to set mExcelWorkbook. It then
    ''' prefers the worksheet named "Sheet2", which is also the sheet Save writes to, and finally
    ''' brings the Excel window to the front.
    ''' </summary>
    Private Sub OpenExcelSheet2_Click(sender As Object, e As EventArgs) Handles OpenExcelSheet2.Click
        Try
            Dim mCurrentFile As String = MyFilePath
            InitializeExcel(mCurrentFile, True)
            For Each ws As Excel.Worksheet In mExcelWorkbook.Worksheets
                If ws.Name = "Sheet2" Then
                    mExcelWorksheet = ws
                    mExcelWorksheet.Activate()
                End If
            Next
            ' mExcelWorksheet keeps its value between clicks, so this first-worksheet fallback
            ' runs only when no worksheet has been assigned yet.
            If mExcelWorksheet Is Nothing Then
                For Each ws As Excel.Worksheet In mExcelWorkbook.Worksheets
                    mExcelWorksheet = ws
                    Exit For
                Next
            End If
            ' Errors while making the workbook visible are ignored, so the window-raising steps
            ' below still run.
            Try
                mExcelApplication.ScreenUpdating = True
                mExcelWorkbook.Windows(1).Visible = True
            Catch ex As Exception

            End Try
            Dim InfoFile As New FileInfo(MyFilePath)
            ' The window is found by file name only. For example, "View And Sheet Creator
            ' Data.xlsx" matches any main window whose title contains that text, normally Excel's.
            Dim ActiveModelWindow As IntPtr = FindWindowByTitle(InfoFile.Name)
            SetForegroundWindow(ActiveModelWindow)
        Catch ex As Exception
            MsgBox("Cannot load Excel File: " & MyFilePath & vbNewLine &
                   "Error: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Walks every running process and returns the main window handle of the first one whose title
    ''' contains Title as a case-sensitive substring. Processes without a main window have an empty
    ''' title and never match. When nothing matches, Nothing converts to IntPtr.Zero.
    ''' </summary>
    Public Function FindWindowByTitle(ByVal Title As String) As IntPtr
        Dim ps() As Process = Process.GetProcesses()
        For Each p As Process In ps
            Dim title1 As String = p.MainWindowTitle
            If title1.Contains(Title) Then
                Dim hWnd As IntPtr = p.MainWindowHandle
                Return hWnd
            End If
        Next
        Return Nothing
    End Function

    Private Sub ReloadTemplateButton_Click(sender As Object, e As System.EventArgs) Handles ReloadTemplateButton.Click
        ' Reloads from the text box path, not MyFilePath. The confirmation appears only after the
        ' load call returns.
        SetTemplateArraysFromExcel(SelectedTemplateTextBox.Text)
        MsgBox("Finished reloading from Excel.", MsgBoxStyle.OkOnly, "Finished Reload")
    End Sub

    ''' <summary>
    ''' Lets the user pick a target workbook and creates it from the embedded resource if it is
    ''' missing. It then opens the workbook and, for each grid, clears that grid's column block and
    ''' rewrites it from the grid rows. Finally it saves, closes the workbook and quits Excel when
    ''' no workbooks remain.
    ''' </summary>
    Private Sub SaveToTemplateButton_Click(sender As Object, e As EventArgs) Handles SaveToTemplateButton.Click
        Dim ExcelWS As Microsoft.Office.Interop.Excel.Worksheet = Nothing
        Dim WorkbookOpened As Boolean = False
        Try
            Dim InfoFile As New FileInfo(SelectedTemplateTextBox.Text)
            Dim path As String = InfoFile.DirectoryName
            Dim openFileDiag = New SaveFileDialog
            openFileDiag.InitialDirectory = path
            openFileDiag.FileName = InfoFile.Name
            openFileDiag.Filter = "Excel files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*"
            Dim dialogResult As DialogResult = openFileDiag.ShowDialog
            If dialogResult = Windows.Forms.DialogResult.OK Then
                Try
                    ' An existing file is kept, so content outside the four column blocks
                    ' survives. Only a missing target is created from the embedded workbook.
                    If File.Exists(openFileDiag.FileName) Then
                    Else
                        Try
                            File.WriteAllBytes(openFileDiag.FileName, My.Resources.View_And_Sheet_Creator_Data)
                        Catch ex As Exception
                            If ex.Message.Contains("cannot access") Then
                                MsgBox("Excel File is in use: '" & openFileDiag.FileName & "'." & vbNewLine & vbNewLine &
                                       "Please close the current Excel file before overwriting it.", MsgBoxStyle.OkOnly, "File In Use")
                            Else
                                MsgBox("Failed to create new Excel File: " & openFileDiag.FileName & " from template." & vbNewLine &
                                       "Error: " & ex.ToString)
                            End If
                        End Try
                    End If
                    SelectedTemplateTextBox.Text = openFileDiag.FileName
                    MyFilePath = SelectedTemplateTextBox.Text
                Catch ex As Exception
                    MsgBox("Cannot load Excel File: " & MyFilePath & vbNewLine &
                           "Error: " & ex.ToString)
                End Try
            End If
            ' If the dialog was cancelled, the text box still holds the earlier path, and the
            ' grids are written to that file.
            Dim ExcelFilePath As String = SelectedTemplateTextBox.Text
            InitializeExcel(ExcelFilePath, True)
            WorkbookOpened = True
            For Each ws As Excel.Worksheet In mExcelWorkbook.Worksheets
                If ws.Name = "Sheet2" Then
                    ExcelWS = ws
                End If
            Next
            If ExcelWS Is Nothing Then
                ' Excel's Worksheets collection is 1-based, so index 1 is the first sheet.
                ExcelWS = mExcelWorkbook.Worksheets(1)
            End If
            ' cc indexes grid rows and i indexes worksheet rows offset by IncrementMin, so grid
            ' row 0 lands on row 3.
            Dim cc As Integer = 0
            Dim i As Integer = 0
            Dim iStart As Integer = 5
            Dim IncrementMin As Integer = 3
            Try
                i = 0
                ' Clearing stops at the first empty cell in column C, so rows below a gap are left
                ' untouched. An empty cell's value compares equal to "" in Visual Basic.
                Do Until ExcelWS.Range("C" & (i + IncrementMin)).Value() = ""
                    ExcelWS.Range("C" & (i + IncrementMin)).Value = ""
                    ExcelWS.Range("D" & (i + IncrementMin)).Value = ""
                    ExcelWS.Range("E" & (i + IncrementMin)).Value = ""
                    ExcelWS.Range("F" & (i + IncrementMin)).Value = ""
                    ExcelWS.Range("G" & (i + IncrementMin)).Value = ""
                    ExcelWS.Range("H" & (i + IncrementMin)).Value = ""
                    ExcelWS.Range("I" & (i + IncrementMin)).Value = ""
                    ExcelWS.Range("J" & (i + IncrementMin)).Value = ""
                    i = i + 1
                Loop
                ' Fill Excel File with Project Views
                i = 0
                cc = 0
                ' The last grid row is skipped; in a grid that allows adding rows this is the
                ' blank new-row entry. For example, a grid showing 4 rows writes 3 rows, to C3:J5.
                Do While cc < ViewsPerProjectDataGrid.Rows.Count - 1
                    ExcelWS.Range("C" & (i + IncrementMin)).Value = ViewsPerProjectDataGrid.Rows(cc).Cells(0).Value
                    ExcelWS.Range("D" & (i + IncrementMin)).Value = ViewsPerProjectDataGrid.Rows(cc).Cells(1).Value
                    ExcelWS.Range("E" & (i + IncrementMin)).Value = ViewsPerProjectDataGrid.Rows(cc).Cells(2).Value
                    ExcelWS.Range("F" & (i + IncrementMin)).Value = ViewsPerProjectDataGrid.Rows(cc).Cells(3).Value
                    ExcelWS.Range("G" & (i + IncrementMin)).Value = ViewsPerProjectDataGrid.Rows(cc).Cells(4).Value
                    ExcelWS.Range("H" & (i + IncrementMin)).Value = ViewsPerProjectDataGrid.Rows(cc).Cells(5).Value
                    ExcelWS.Range("I" & (i + IncrementMin)).Value = ViewsPerProjectDataGrid.Rows(cc).Cells(6).Value
                    ExcelWS.Range("J" & (i + IncrementMin)).Value = ViewsPerProjectDataGrid.Rows(cc).Cells(7).Value
                    cc = cc + 1
                    i = i + 1
                Loop
                i = 0
                ' Views per level use the same clear-then-fill scheme in columns K–R, independent
                ' of how many rows the project block used.
                Do Until ExcelWS.Range("K" & (i + IncrementMin)).Value() = ""
                    ExcelWS.Range("K" & (i + IncrementMin)).Value = ""
                    ExcelWS.Range("L" & (i + IncrementMin)).Value = ""
                    ExcelWS.Range("M" & (i + IncrementMin)).Value = ""
                    ExcelWS.Range("N" & (i + IncrementMin)).Value = ""
                    ExcelWS.Range("O" & (i + IncrementMin)).Value = ""
                    ExcelWS.Range("P" & (i + IncrementMin)).Value = ""
                    ExcelWS.Range("Q" & (i + IncrementMin)).Value = ""
                    ExcelWS.Range("R" & (i + IncrementMin)).Value = ""
                    i = i + 1
                Loop
                i = 0
                cc = 0
                Do While cc < ViewsPerLevelDataGrid.Rows.Count - 1
                    ExcelWS.Range("K" & (i + IncrementMin)).Value = ViewsPerLevelDataGrid.Rows(cc).Cells(0).Value
                    ExcelWS.Range("L" & (i + IncrementMin)).Value = ViewsPerLevelDataGrid.Rows(cc).Cells(1).Value
                    ExcelWS.Range("M" & (i + IncrementMin)).Value = ViewsPerLevelDataGrid.Rows(cc).Cells(2).Value
                    ExcelWS.Range("N" & (i + IncrementMin)).Value = ViewsPerLevelDataGrid.Rows(cc).Cells(3).Value
                    ExcelWS.Range("O" & (i + IncrementMin)).Value = ViewsPerLevelDataGrid.Rows(cc).Cells(4).Value
                    ExcelWS.Range("P" & (i + IncrementMin)).Value = ViewsPerLevelDataGrid.Rows(cc).Cells(5).Value
                    ExcelWS.Range("Q" & (i + IncrementMin)).Value = ViewsPerLevelDataGrid.Rows(cc).Cells(6).Value
                    ExcelWS.Range("R" & (i + IncrementMin)).Value = ViewsPerLevelDataGrid.Rows(cc).Cells(7).Value
                    cc = cc + 1
                    i = i + 1
                Loop
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            Try
                i = 0
                ' Sheet blocks are two columns wide, and column U between them is never written.
                Do Until ExcelWS.Range("S" & (i + IncrementMin)).Value() = ""
                    ExcelWS.Range("S" & (i + IncrementMin)).Value = ""
                    ExcelWS.Range("T" & (i + IncrementMin)).Value = ""
                    i = i + 1
                Loop
                i = 0
                cc = 0
                Do While cc < SheetsPerProjectDataGrid.Rows.Count - 1
                    ExcelWS.Range("S" & (i + IncrementMin)).Value = SheetsPerProjectDataGrid.Rows(cc).Cells(0).Value
                    ExcelWS.Range("T" & (i + IncrementMin)).Value = SheetsPerProjectDataGrid.Rows(cc).Cells(1).Value
                    cc = cc + 1
                    i = i + 1
                Loop
                i = 0
                Do Until ExcelWS.Range("V" & (i + IncrementMin)).Value() = ""
                    ExcelWS.Range("V" & (i + IncrementMin)).Value = ""
                    ExcelWS.Range("W" & (i + IncrementMin)).Value = ""
                    i = i + 1
                Loop
                i = 0
                cc = 0
                Do While cc < SheetsPerLevelDataGrid.Rows.Count - 1
                    ExcelWS.Range("V" & (i + IncrementMin)).Value = SheetsPerLevelDataGrid.Rows(cc).Cells(0).Value
                    ExcelWS.Range("W" & (i + IncrementMin)).Value = SheetsPerLevelDataGrid.Rows(cc).Cells(1).Value
                    cc = cc + 1
                    i = i + 1
                Loop
            Catch ex As Exception
                ' The error is only reported; the workbook is still saved below with whatever rows
                ' were written before it.
                MsgBox(ex.Message)
            End Try
            ' Save writes to the path the workbook was opened from, which is the text box path.
            mExcelWorkbook.Save()
            mExcelApplication.ScreenUpdating = True
            mExcelWorkbook.Windows(1).Visible = True
            mExcelWorkbook.Close()
            mExcelWorkbook = Nothing
            ' Excel is quit only when this was its last open workbook, so other workbooks the user
            ' has open keep it running.
            If mExcelApplication.Workbooks.Count = 0 Then
                mExcelApplication.Quit()
                mExcelApplication = Nothing
            End If
            ' Returns focus to this form before the completion message.
            Me.Activate()
            MsgBox("Finished Writing to Excel.", MsgBoxStyle.OkOnly, "Finished Write to Excel")
        Catch ex As Exception
            MsgBox(ex.Message)
            If WorkbookOpened AndAlso mExcelWorkbook IsNot Nothing Then
                Try
                    mExcelWorkbook.Close(False)
                    mExcelWorkbook = Nothing
                    If mExcelApplication IsNot Nothing AndAlso mExcelApplication.Workbooks.Count = 0 Then
                        mExcelApplication.Quit()
                        mExcelApplication = Nothing
                    End If
                Catch
                End Try
            End If
        End Try
    End Sub

End Class
