Imports System.IO
Imports System.Runtime.InteropServices

Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class DraftXL
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Records the IDs of every Excel process running right now, then opens strXlsFile. If the file
  ''' appears locked it attaches to the already-open workbook; otherwise it starts a new Excel
  ''' instance. On success it leaves mExcelApplication, mExcelWorkbook and mExcelWorksheet set for
  ''' the caller. If the file is missing or Excel cannot start, it shows a message and returns
  ''' early.
  ''' </summary>
  Private Sub InitializeExcel(ByVal strXlsFile As String, ByVal VisibleMode As Boolean)

    Dim myWorksheet As Excel.Worksheet
    Dim myWindow As Excel.Window
    Dim mastWorksheet As Excel.Worksheet

    Try
      ' The list is rebuilt on every call, so it holds only the processes that existed just before
      ' this call. Errors while enumerating are swallowed, which can leave the list partial.
      ExcelProcessIDsOnStartup = New System.Collections.Generic.List(Of Integer)

      Dim Processes() As Process = Process.GetProcessesByName("Excel")
      For Each myProcess As Process In Processes
        ExcelProcessIDsOnStartup.Add(myProcess.Id)
      Next
    Catch ex As Exception
      Dim Msg As String = ex.Message
      Msg = Msg
    End Try


    If IO.File.Exists(strXlsFile) Then

      Dim strAttachTest As Boolean
      Dim avdA As FileInfo
      Dim returnFileInfo1 As FileInfo

      avdA = New FileInfo(strXlsFile)
      returnFileInfo1 = avdA

      ' IsFileLocked decides the path. When it returns True, BindToMoniker attaches to the running
      ' workbook and the application is taken from that workbook's Parent.
      strAttachTest = IsFileLocked(returnFileInfo1)

      Try

        If strAttachTest = True Then
          mExcelWorkbook = Marshal.BindToMoniker(strXlsFile)
          mExcelApplication = mExcelWorkbook.Parent
        Else


          mExcelApplication = New Excel.Application
          mExcelWorkbooks = mExcelApplication.Workbooks
          mExcelWorkbook = mExcelWorkbooks.Open(strXlsFile)
        End If

      Catch ex2 As Exception

        ' If attaching or opening throws, a second attempt always starts a fresh Excel instance.
        ' The user is told and the method exits only when that attempt also fails.
        Try
          mExcelApplication = New Excel.Application
          mExcelWorkbooks = mExcelApplication.Workbooks
          mExcelWorkbook = mExcelWorkbooks.Open(strXlsFile)
        Catch ex3 As Exception
          MsgBox("Unable to initialize Microsoft Excel on this computer.  Verify that Microsoft Excel is installed or contact support if you continue to receive this error." & vbCrLf & vbCrLf & "Error: " & ex3.Message, MsgBoxStyle.OkOnly, "Microsoft Excel Missing")

          Exit Sub
        End Try
      End Try
    Else
      MsgBox("Could not locate file: " & strXlsFile, MsgBoxStyle.OkOnly, "Missing File")
      Exit Sub
    End If


    ' ExcelReady marks that the one automatic retry has been used. The first failure waits 2.5
    ' seconds and jumps back to StartProcess. Later failures ask the user: OK retries again, and
    ' Cancel clears mExcelWorksheet and returns.
    Dim ExcelReady As Boolean = False

StartProcess:

    Try
      mExcelWorkbook.Activate()
      ' The application is made visible while each workbook window takes VisibleMode.
      ' ScreenUpdating is switched off last, so callers are left to turn it back on.
      mExcelApplication.Visible = True
      For Each myWindow In mExcelWorkbook.Windows
        myWindow.Visible = VisibleMode
      Next

      Try
        ' Only the window held from the last loop pass is released. If the workbook had no
        ' windows, myWindow is Nothing, ReleaseComObject throws, and the empty Catch absorbs it.
        Marshal.ReleaseComObject(myWindow)
      Catch
      End Try

      mExcelApplication.ScreenUpdating = False

    Catch ex2 As Exception

      If ExcelReady = False Then
        ExcelReady = True
        Threading.Thread.Sleep(2500)
        GoTo StartProcess
      Else

        Dim result As DialogResult = MessageBox.Show("Unable to communicate with Excel worksheet.  Verify that any Excel dialog boxes are closed or manually open the excel file then click OK to continue." & vbCrLf & vbCrLf & "Error result: " & ex2.Message, "Excel Not Ready", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

        If result = System.Windows.Forms.DialogResult.OK Then
          GoTo StartProcess
        End If


      End If

      mExcelWorksheet = Nothing

      Exit Sub
    End Try

    ' Prefers the worksheet named exactly "Sheet1". Otherwise it takes the first worksheet in the
    ' collection, and a workbook with no worksheets leaves this Nothing.
    mExcelWorksheet = Nothing
    For Each myWorksheet In mExcelWorkbook.Worksheets
      If myWorksheet.Name = "Sheet1" Then
        mExcelWorksheet = myWorksheet
      End If
    Next

    Try
      If myWorksheet IsNot mExcelWorksheet Then Marshal.ReleaseComObject(myWorksheet)
    Catch
    End Try

    If mExcelWorksheet Is Nothing Then
      For Each mastWorksheet In mExcelWorkbook.Worksheets
        mExcelWorksheet = mastWorksheet
        Exit For
      Next
      Try
        If mastWorksheet IsNot mExcelWorksheet Then Marshal.ReleaseComObject(mastWorksheet)
      Catch
      End Try
    End If

  End Sub

#Region "Private Events - Start"

  Private Sub SpecifyRangeRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

  End Sub

  ''' <summary>
  ''' Reloads only when a path has been entered and this button has just become checked. The
  ''' unchecked event fired by the other radio button is ignored, so a switch triggers a single
  ''' refresh.
  ''' </summary>
  Private Sub SpecifyRangeRadioButton_CheckedChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpecifyRangeRadioButton.CheckedChanged
    If ExcelFileNameTextBox.Text <> "" Then
      If SpecifyRangeRadioButton.Checked = True Then
        RefreshRadioVisibilityOptions()
      End If
    End If

  End Sub

  Private Sub NamedRangeRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NamedRangeRadioButton.CheckedChanged

    If ExcelFileNameTextBox.Text <> "" Then
      If NamedRangeRadioButton.Checked = True Then
        RefreshRadioVisibilityOptions()
      End If
    End If
  End Sub

  ''' <summary>
  ''' Switches the form between named-range mode and sheet mode. It opens the workbook through
  ''' InitializeExcel, fills ListBox1, selects the first entry, undoes the screen-updating and
  ''' window changes, and then calls CloseExcelWithoutSave. It does nothing until DoneInitializing
  ''' is True.
  ''' </summary>
  Private Sub RefreshRadioVisibilityOptions()

    If DoneInitializing = False Then
      Exit Sub
    End If
    ' WhereLoc is a progress marker updated before each stage, so the error box shows the last
    ' stage reached. For example, "Error Code: 5" means the failure happened while reading the
    ' workbook's names.
    Dim WhereLoc As String = "1"

    Try

      Dim excelColName As Excel.Name
      Dim myWorksheet As Excel.Worksheet
      Dim myWindow As Excel.Window

      If NamedRangeRadioButton.Checked = True Then
        ' Named-range mode widens the list to 250 and hides the top-left and bottom-right cell
        ' inputs, which are shown only in sheet mode.
        ListBox1.SetBounds(ListBox1.Location.X, ListBox1.Location.Y, 250, ListBox1.Height)
        TopLeftCellTextBox.Visible = False
        TopLeftLabel.Visible = False
        BottomRightCellTextbox.Visible = False
        BottomRightLabel.Visible = False
        Listbox1Label.Text = "Named Ranges:"

        WhereLoc = "2"

        If IO.File.Exists(ExcelFileNameTextBox.Text) Then

          Dim strXlsFile As String = ExcelFileNameTextBox.Text

          ListBox1.Items.Clear()

          WhereLoc = "3"
          'Initialize Excel
          InitializeExcel(strXlsFile, True)

          WhereLoc = "4"
          Try
            ' Minimizing is best effort, and a failure here does not stop the listing.
            mExcelApplication.WindowState = Excel.XlWindowState.xlMinimized
          Catch
          End Try

          WhereLoc = "5"
          For Each excelColName In mExcelWorkbook.Names
            ' List the named ranges.
            ListBox1.Items.Add(Chr(149) & excelColName.Name)
          Next

          Try
            Marshal.ReleaseComObject(excelColName)
          Catch
          End Try

          WhereLoc = "6"
          If ListBox1.Items.Count > 0 Then
            ListBox1.SetSelected(0, True)
          End If

          WhereLoc = "7"
          ' Reverses what InitializeExcel set up: screen updating goes back on and every workbook
          ' window is shown again before the workbook is closed.
          mExcelApplication.ScreenUpdating = True


          WhereLoc = "8"
          For Each myWindow In mExcelWorkbook.Windows
            myWindow.Visible = True
          Next

          Try
            Marshal.ReleaseComObject(myWindow)
          Catch
          End Try

          WhereLoc = "9"
          ' Only the list contents are kept. The workbook is closed without saving.
          CloseExcelWithoutSave()

          Exit Sub
        Else
          ' A path that does not exist simply empties the list, with no message.
          ListBox1.Items.Clear()
        End If

      Else

        WhereLoc = "13"
        TopLeftCellTextBox.Visible = True
        TopLeftLabel.Visible = True
        BottomRightCellTextbox.Visible = True
        BottomRightLabel.Visible = True
        Listbox1Label.Text = "Sheets:"

        ' Sheet mode narrows the list to 120 and shows the cell-corner inputs again.
        ListBox1.SetBounds(ListBox1.Location.X, ListBox1.Location.Y, 120, ListBox1.Height)


        If IO.File.Exists(ExcelFileNameTextBox.Text) Then

          Dim strXlsFile As String = ExcelFileNameTextBox.Text

          ListBox1.Items.Clear()

          WhereLoc = "14"
          'Initialize Excel
          InitializeExcel(strXlsFile, True)

          WhereLoc = "15"
          Try
            mExcelApplication.WindowState = Excel.XlWindowState.xlMinimized
          Catch
          End Try

          WhereLoc = "16"
          For Each myWorksheet In mExcelWorkbook.Worksheets
            ' List the worksheets.
            ListBox1.Items.Add(Chr(149) & myWorksheet.Name)
          Next

          Try
            Marshal.ReleaseComObject(myWorksheet)
          Catch
          End Try

          WhereLoc = "17"
          If ListBox1.Items.Count > 0 Then
            ListBox1.SetSelected(0, True)
          End If

          WhereLoc = "18"
          mExcelApplication.ScreenUpdating = True

          WhereLoc = "19"
          For Each myWindow In mExcelWorkbook.Windows
            myWindow.Visible = True
          Next

          Try
            Marshal.ReleaseComObject(myWindow)
          Catch
          End Try

          CloseExcelWithoutSave()
        Else
          ListBox1.Items.Clear()
        End If

      End If

    Catch ex As Exception
      ' Any error is reported together with the WhereLoc stage reached, which tells which step of
      ' the listing failed.
      MsgBox("Error Code: " & WhereLoc & vbCrLf & ex.Message, MsgBoxStyle.OkOnly, "Error")
      Try
        CloseExcelWithoutSave()
      Catch
      End Try
    End Try

  End Sub
 
  ''' <summary>
  ''' Builds the whole DXF as a list of text lines: the header from StartDXF2KFile, one block per
  ''' drawing command, then the footer. It writes the result over fName in the system's
  ''' default (ANSI) encoding, which DXF readers open.
  ''' </summary>
  Private Sub WriteDXFFromDrawingCommands(ByVal ExcelDrawingCommands As List(Of DrawingCommand), ByVal fName As String)

    Dim DX2K As New System.Collections.Generic.List(Of String)

    DX2K.AddRange(DXF2KFunctions.StartDXF2KFile())
    ' tnum is a running number passed to each entity writer. A Rectangle uses the current value
    ' and then adds 4; a Line or MText adds 1 first. For example, a rectangle followed by a line
    ' gets 1, then 6.
    Dim tnum As Long = 1

    Dim temp1 As Double
    Dim temp2 As Double
    Dim temp3 As Double
    Dim temp4 As Double
    Dim temp9 As Integer
    Dim temp10 As Integer
    Dim temp5 As String
    Dim temp6 As String
    Dim temp7 As Integer
    Dim temp8 As Integer

    ' Commands with any other TypeName, and Lines whose style is neither 1 nor 2, add nothing to
    ' the file.
    For Each DF In ExcelDrawingCommands

      If DF.TypeName = "Rectangle" Then
        temp1 = DF.Input1  'startingPointX 
        temp2 = DF.Input2 'startingPointY
        temp3 = DF.Input3 'width
        temp4 = DF.Input4 'Height
        temp5 = DF.Input5 'fill color
        temp6 = DF.Input6 'line color
        temp9 = DF.Input7 'line style
        temp7 = DF.Input8 'font
        temp8 = DF.Input9 'transparency
        temp10 = DF.Input10 'rotation

        ' The Y passed is Input2 minus Input3, the height (Input3 holds the cell's height, Input4 its
        ' width). For example, Y 10 with Input3 3 gives 7.
        DX2K.AddRange(DXF2KFunctions.DxfCell2K(temp1, temp2 - temp3, temp3, temp4, temp5, temp6, temp9, temp7, temp8, temp10, tnum))
        tnum += 4

      ElseIf DF.TypeName = "Line" Then

        Dim startX As Double = DF.Input1
        Dim StartY As Double = DF.Input2
        Dim EndX As Double = DF.Input3
        Dim EndY As Double = DF.Input4
        Dim LineColor As String = DF.Input5
        Dim layername As String = DF.Input6
        Dim LineTpe As Integer = DF.Input7

        ' Both accepted styles overwrite the colour read from Input5 with the medium or thick CAD
        ' colour, so Input5 never reaches the line output.
        If LineTpe = 1 Then 'thin
          LineColor = DXF2KFunctions.CADMediumLineColor
          tnum += 1
          DX2K.AddRange(DXF2KFunctions.DXF2KLine(startX, StartY, EndX, EndY, LineColor, layername, tnum))
        ElseIf LineTpe = 2 Then 'thick
          LineColor = DXF2KFunctions.CADThickLineColor
          tnum += 1
          DX2K.AddRange(DXF2KFunctions.DXF2KLine(startX, StartY, EndX, EndY, LineColor, layername, tnum))
        End If

      ElseIf DF.TypeName = "MText" Then
        Dim mtx As Double = DF.Input1
        Dim mty As Double = DF.Input2
        Dim mtWidth As Double = DF.Input3
        ' Only the width is converted from millimetres (for example, 254 mm becomes 10). Position
        ' and text height pass through unchanged.
        If InchesVsMmComboBox.Text = "mm" Then
          mtWidth = mtWidth / 25.4
        End If

        Dim rotate As Double = DF.Input4
        Dim attachMode As Integer = DF.Input5
        Dim mtHeight As Double = DF.Input6
        Dim mtStr As String = DF.Input7
        Dim mtBold As String = DF.Input8
        Dim mtItal As String = DF.Input9
        Dim mtULine As String = DF.Input10
        Dim mtFont As String = DF.Input11

        Dim b As String 'Bold
        Dim t As String 'Italic

        Dim splitline() As String
        ReDim Preserve splitline(1)

        Dim temp As String
        Dim PrevI As Integer = 0
        temp = mtStr

' Finds the first CR or LF, stores the text before it in splitline, drops that break, and
' rescans the remainder until no break is left. A CR LF pair counts as one break, so
' "A"&vbCrLf&"B" yields "A" and "B".
reLoop:

        For i = 1 To Len(temp)
          If Mid(temp, i, 1) = vbLf Or Mid(temp, i, 1) = vbCrLf Or Mid(temp, i, 1) = vbCr Then
            Dim longMid As Integer = i
            mtStr = Mid(temp, 1, longMid - 1)
            ' The array is grown one slot past PrevI, so a slot always exists for the remaining
            ' tail stored after the loop.
            ReDim Preserve splitline(PrevI + 1)

            splitline(PrevI) = Mid(temp, 1, longMid - 1)
            PrevI += 1
            If Mid(temp, longMid, 2) = vbCrLf Then longMid += 1
            temp = Mid(temp, longMid + 1, Len(temp))

            GoTo reLoop

          End If
        Next
        splitline(PrevI) = temp

        mtStr = ""

        ' Joins the pieces with \P, the MTEXT paragraph break, so "A" and "B" become "A\PB".
        For z = 0 To PrevI
          If z > 0 Then
            mtStr = mtStr & "\P"
          End If

          mtStr = mtStr & splitline(z)
        Next

        If mtBold = "True" Then
          b = "b1"
        Else
          b = "b0"
        End If

        If mtItal = "True" Then
          t = "i1"
        Else
          t = "i0"
        End If

        ' Builds the inline MTEXT format prefix: font, b1/b0, i1/i0, c0 and p34, then an optional
        ' \L underline, and wraps the text in braces. For example, Arial, bold, not italic,
        ' underlined, "Hi" gives {\fArial|b1|i0|c0|p34;\LHi}. Only the exact string "True" turns
        ' an option on.
        Dim plai As String = "{\f" & mtFont & "|" & b & "|" & t & "|c0|p34;"
        Dim plai2 As String

        If mtULine = "True" Then
          plai2 = "\L"
        Else
          plai2 = ""
        End If

        mtStr = plai & plai2 & mtStr & "}"

        tnum += 1
        DX2K.AddRange(DXF2KFunctions.DXF2KMText(mtx, mty, mtWidth, rotate, attachMode, mtHeight, mtStr, tnum))

      End If
    Next
    DX2K.AddRange(DXF2KFunctions.EndDXF2KFile())

    ' The list becomes a String array, which already implements IEnumerable(Of String), so the
    ' cast succeeds and WriteAllLines gets one DXF line per element.
    Dim vArr As Array = DX2K.ToArray
    Dim vList As IEnumerable(Of String) = TryCast(vArr, IEnumerable(Of String))

    System.IO.File.WriteAllLines(fName, vList, System.Text.Encoding.GetEncoding(1252))

  End Sub


#Region "Buttons - Start"

  ''' <summary>
  ''' Selects every grid row so the remove and update buttons act on all entries.
  ''' </summary>
  Private Sub SelectAllButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SelectAllButton.Click
    Dim row As DataGridViewRow

    For Each row In DataGridView1.Rows
      row.Selected = True
    Next
  End Sub

  ''' <summary>
  ''' Clears row selection on every grid row.
  ''' </summary>
  Private Sub SelectNoneButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SelectNoneButton.Click
    Dim row As DataGridViewRow

    For Each row In DataGridView1.Rows
      row.Selected = False
    Next
  End Sub

  ''' <summary>
  ''' First promotes each selected cell to a whole-row selection, so SelectedRows also covers rows
  ''' where the user picked only cells. Each row is then rebuilt as five tab-separated fields with a
  ''' trailing tab, in the same order UpdateSelectedButton writes them, and handed to
  ''' RemoveLineInTextFile.
  ''' </summary>
  Private Sub RemoveSelectedButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RemoveSelectedButton.Click

    Dim Cell As DataGridViewCell

    For Each Cell In DataGridView1.SelectedCells
      DataGridView1.Rows.Item(Cell.RowIndex).Selected = True
    Next

    'removeselected from file

    Dim fileName As String = GetDraftXLFilePath()
    Dim newLineInTextFile As String

    Dim row As DataGridViewRow
    Dim newDraftXLProjectFile As DraftXLProjectFile


    For Each row In DataGridView1.SelectedRows

      newDraftXLProjectFile = GetDraftXLProjectFileFromSelectedDataGridRow(row)

      newLineInTextFile = newDraftXLProjectFile.Source & vbTab & _
                          newDraftXLProjectFile.Range & vbTab & _
                          newDraftXLProjectFile.RevitView & vbTab & _
                          newDraftXLProjectFile.CADFile & vbTab & _
                          newDraftXLProjectFile.DateUpdated & vbTab

      RemoveLineInTextFile(fileName, newLineInTextFile)

    Next

    ' Reloads the grid from the project file so the removals show.
    RefreshDataGridWithProjectFiles(fileName)


  End Sub


  ''' <summary>
  ''' For each selected row, runs RunDrawingCommandsFromDXLFile, stamps DateUpdated with the current
  ''' time, and writes the rebuilt line back through AddOrReplaceLineInTextFile. Rows whose source
  ''' spreadsheet is missing get a message and keep their old date. The Cancel button is enabled
  ''' only while this runs.
  ''' </summary>
  Private Sub UpdateSelectedButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles UpdateSelectedButton.Click

    Dim Cell As DataGridViewCell
    For Each Cell In DataGridView1.SelectedCells
      DataGridView1.Rows.Item(Cell.RowIndex).Selected = True
    Next

    CancelButton.Enabled = True

    Dim fileName As String = GetDraftXLFilePath()
    Dim newLineInTextFile As String

    Dim row As DataGridViewRow

    Dim newDraftXLProjectFile As DraftXLProjectFile

    For Each row In DataGridView1.SelectedRows

      newDraftXLProjectFile = GetDraftXLProjectFileFromSelectedDataGridRow(row)

      If IO.File.Exists(newDraftXLProjectFile.Source) = False Then
        MsgBox("File does not exist: " & newDraftXLProjectFile.Source, MsgBoxStyle.OkOnly, "Missing File")
      Else

        RunDrawingCommandsFromDXLFile(newDraftXLProjectFile)

        newDraftXLProjectFile.DateUpdated = ConvertDateToConcatenatedString(DateTime.Now)

        newLineInTextFile = newDraftXLProjectFile.Source & vbTab & _
                            newDraftXLProjectFile.Range & vbTab & _
                            newDraftXLProjectFile.RevitView & vbTab & _
                            newDraftXLProjectFile.CADFile & vbTab & _
                            newDraftXLProjectFile.DateUpdated & vbTab

        AddOrReplaceLineInTextFile(fileName, newLineInTextFile)

      End If
    Next

    RefreshDataGridWithProjectFiles(fileName)

    CancelButton.Enabled = False

    MsgBox("Finished.", MsgBoxStyle.OkOnly, "Process Complete")

  End Sub

  ''' <summary>
  ''' Only records the request in HasCancelled and disables the button. It does not stop any work by
  ''' itself.
  ''' </summary>
  Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CancelButton.Click

    HasCancelled = True
    CancelButton.Enabled = False

  End Sub


#End Region 'Buttons - End

#Region "Private Functions - Start"

  ''' <summary>
  ''' Maps grid columns 1 to 5 to Source, Range, RevitView, CADFile and DateUpdated, and column 0 is
  ''' not read. CurrentGridRow is typed Object, so Cells is resolved late-bound at run time, and a
  ''' cell whose Value is Nothing throws on ToString.
  ''' </summary>
  Private Function GetDraftXLProjectFileFromSelectedDataGridRow(ByVal CurrentGridRow As Object) As DraftXLProjectFile

    Dim newDraftXLProjectFile As DraftXLProjectFile

    newDraftXLProjectFile.Source = CurrentGridRow.Cells(1).Value.ToString
    newDraftXLProjectFile.Range = CurrentGridRow.Cells(2).Value.ToString
    newDraftXLProjectFile.RevitView = CurrentGridRow.Cells(3).Value.ToString
    newDraftXLProjectFile.CADFile = CurrentGridRow.Cells(4).Value.ToString
    newDraftXLProjectFile.DateUpdated = CurrentGridRow.Cells(5).Value.ToString

    Return newDraftXLProjectFile

  End Function

#End Region 'Private Functions - End

#End Region 'Private Events - End

End Class
