Option Strict On
Option Explicit On
Imports System.IO
Imports System.Reflection
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports System.Collections
Imports System.Collections.Generic
Imports Microsoft.Office.Interop
Imports System.Windows.Forms
Imports System.Math

Partial Public Class ParameterXfmrForm
  Inherits System.Windows.Forms.Form

#Region "   CLASS LEVEL VARIABLES  "
  Private mExcelAppWasRunning As Boolean

#End Region 'CLASS VARIABLES

#Region " EXCEL CONTROL CODES "

  Private Sub InitializeExcel(ByVal strXlsFile As String, _
                              ByVal VisibleMode As Boolean, _
                              ByVal WindowState As Microsoft.Office.Interop.Excel.XlWindowState)
    '==================================================================================
    'Initialize Excel and open the specified workbook

    Dim FileSafeForBinding As Boolean

    ' A missing file returns before any Excel object is touched; the worksheet field is cleared
    ' and the other two Excel fields keep whatever values they had before.
    If IO.File.Exists(strXlsFile) = False Then
      MsgBox("Could not locate file: " & strXlsFile, vbOKOnly, "Missing File")
      Me.mExcelWorksheet = Nothing
      Exit Sub
    End If

    DebugID = "RFT1m"
    Dim FileIO As New System.IO.FileInfo(strXlsFile)
    ' IsFileLocked returns True when the file cannot be opened exclusively; such a file is taken
    ' to be open already, so the next branch attaches to it through its file moniker instead of
    ' starting a new Excel.
    mExcelAppWasRunning = False
    Try
      FileSafeForBinding = IsFileLocked(FileIO)
      DebugID = "RFT1n"

      If FileSafeForBinding = True Then
        mExcelWorkbook = DirectCast(Runtime.InteropServices.Marshal.BindToMoniker(strXlsFile), _
                                    Microsoft.Office.Interop.Excel.Workbook)
        ' A workbook reached through its moniker gives its owning Excel application through
        ' Parent, so later calls drive that same instance.
        mExcelApplication = DirectCast(mExcelWorkbook.Parent, _
                                       Microsoft.Office.Interop.Excel.Application)
        mExcelAppWasRunning = True
      Else
        Me.mExcelApplication = _
          New Microsoft.Office.Interop.Excel.Application()

        mExcelWorkbook = _
          mExcelApplication.Workbooks.Open(strXlsFile)
      End If

    Catch ex As Exception
      DebugID = "RFT1o"
      ' Any failure while binding or opening falls back to a fresh Excel instance that opens the
      ' file directly, whether or not the file was locked.
      Try
        Me.mExcelApplication = Nothing
        Me.mExcelApplication = _
          New Microsoft.Office.Interop.Excel.Application()

        mExcelWorkbook = _
          mExcelApplication.Workbooks.Open(strXlsFile)

      Catch ex2 As Exception
        If Me.mExcelApplication IsNot Nothing Then
          Try
            Me.mExcelApplication.Quit()
          Catch
          End Try
          Me.mExcelApplication = Nothing
        End If
        MsgBox("Unable to initialize Microsoft Excel on this computer.  Verify that Microsoft Excel is installed or contact support if you continue to receive this error." & _
               vbNewLine & vbNewLine & "Error: " & ex2.Message, vbOKOnly, "Microsoft Excel Missing")

      End Try

    End Try
    DebugID = "RFT1p"

    Dim TryAtLeastOnce As Boolean
    TryAtLeastOnce = False
' Both the automatic retry and the user-confirmed retry jump back here to repeat the window and
' activation steps.
Retry:
    Try
      DebugID = "RFT1nx2"
    Catch ex As Exception
      DebugID = "RFTBIND2F"
    End Try
    Try
      ' Setting the window state is best effort; a failure here does not stop activation from
      ' being tried.
      mExcelApplication.WindowState = WindowState
    Catch exWindows2 As Exception
    End Try
    Try
      mExcelWorkbook.Activate()
      DebugID = "RFT1q1"
      mExcelApplication.Visible = True
      DebugID = "RFT1q2"
      Try
        ' Only the workbook's first window is made visible; if that call throws, every window of
        ' the workbook is made visible instead.
        mExcelWorkbook.Windows.Item(1).Visible = True
      Catch exWindows As Exception
        Try
          For Each w As Microsoft.Office.Interop.Excel.Window In mExcelWorkbook.Windows
            w.Visible = True
          Next
        Catch ex2 As Exception
        End Try
      End Try
      DebugID = "RFT1q3"
      ' Screen updating stays off while cells are written; FinalizeExcel, SetParamListByTemplate
      ' and CreateNewExcelTemplateWithParamNames turn it back on.
      mExcelApplication.ScreenUpdating = False
    Catch ex As Exception
      'Not ready yet or a dialog box has popped up on launch
      If TryAtLeastOnce = False Then
        TryAtLeastOnce = True
        ' Excel may still be starting or showing a dialog, so one automatic retry happens after a
        ' 2.5 second pause; any later failure asks the user.
        System.Threading.Thread.Sleep(2500)
        GoTo Retry
      Else
        Dim dr As System.Windows.Forms.DialogResult
        dr = MessageBox.Show("Unable to communicate with Excel worksheet.  Verify that any Excel dialog boxes are closed or manually open the excel file then click OK to continue." & _
                    vbNewLine & vbNewLine & "Error result: " & ex.Message, "Excel Not Ready", MessageBoxButtons.OKCancel, _
                            MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
        ' OK retries with no limit, and Cancel leaves mExcelWorksheet as Nothing, which every
        ' caller treats as an abandoned start-up.
        If dr = System.Windows.Forms.DialogResult.OK Then
          GoTo Retry
        End If
        Me.mExcelWorksheet = Nothing
        Exit Sub
      End If
    End Try

    Me.mExcelWorksheet = Nothing
    DebugID = "RFT1q4"
    ' A sheet named "Sheet1" is preferred; the loop keeps going to the end, so if several sheets
    ' share that name the last one is used.
    For Each w As Microsoft.Office.Interop.Excel.Worksheet In mExcelWorkbook.Worksheets
      If w.Name = "Sheet1" Then
        Me.mExcelWorksheet = w
      End If
    Next
    DebugID = "RFT1r"
    Try
      ' With no "Sheet1", the first sheet in the Worksheets enumeration is used; if enumeration
      ' throws, Worksheets(1) is tried, and a further failure leaves the worksheet as Nothing.
      If mExcelWorksheet Is Nothing Then
        For Each w As Microsoft.Office.Interop.Excel.Worksheet In mExcelWorkbook.Worksheets
          Me.mExcelWorksheet = w
          Exit For
        Next
      End If
    Catch ex As Exception
      Try
        Me.mExcelWorksheet = DirectCast(mExcelWorkbook.Worksheets(1), _
                                        Microsoft.Office.Interop.Excel.Worksheet)
      Catch
      End Try
    End Try
    DebugID = "RFT1s"

  End Sub
  ''' <summary>
  ''' An exclusive read/write open tells whether another process holds the file: an IOException
  ''' means locked, and success means free. Any other exception type is not caught here and reaches
  ''' the caller.
  ''' </summary>
  Protected Overridable Function IsFileLocked(ByVal file As System.IO.FileInfo) As Boolean
    Dim stream As System.IO.FileStream = Nothing

    Try
      stream = file.Open(IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None)
    Catch ex As IO.IOException
      Return True
    Finally
      If stream IsNot Nothing Then
        ' The probe stream is closed in Finally, so the check itself never keeps the file locked.
        stream.Close()
      End If
    End Try

    Return False
  End Function
  Private Sub FinalizeExcel()
    '==================================================================================
    'Close and finalize excel
    Try
      ' Before quitting, the workbook's windows are made visible again and screen updating is
      ' restored, each as a best-effort step.
      mExcelWorkbook.Windows.Item(1).Visible = True
    Catch ex As Exception
      Try
        For Each w As Microsoft.Office.Interop.Excel.Window In mExcelWorkbook.Windows
          w.Visible = True
        Next
      Catch ex2 As Exception
      End Try
    End Try
    Try
      mExcelApplication.ScreenUpdating = True
    Catch ex As Exception
    End Try
    mExcelWorkbook = Nothing
    If mExcelAppWasRunning = False Then
      ' With alerts off, Quit closes Excel without stopping on save prompts.
      mExcelApplication.DisplayAlerts = False
      mExcelApplication.Quit()
    End If
    mExcelApplication = Nothing
  End Sub

  Private Sub SetParamListByTemplate()

    ' The export list is cleared first, so a failed template read leaves it empty or showing only
    ' the invalid-template marker.
    ListBoxParamsToExport.Items.Clear()

    If IO.File.Exists(TemplatePathTextBox.Text) = True Then
      InitializeExcel(TemplatePathTextBox.Text, True, Microsoft.Office.Interop.Excel.XlWindowState.xlMinimized)
      Try
        mExcelApplication.WindowState = Microsoft.Office.Interop.Excel.XlWindowState.xlMinimized
      Catch ex As Exception
      End Try
      If mExcelWorksheet Is Nothing Then
        'XL initialize failed
        If mExcelAppWasRunning = False AndAlso mExcelApplication IsNot Nothing Then
          Try
            mExcelApplication.DisplayAlerts = False
            mExcelApplication.Quit()
          Catch ex As Exception
          End Try
          mExcelApplication = Nothing
        End If
        MsgBox("Process Cancelled.", vbOKOnly, "Excel Initialization Failed")
        Exit Sub
      End If
      ' The template's parameter names go into ParameterNamesToWrite and are then copied into the
      ' export list.
      ReadXLToArray(False)
      ListBoxParamsToExport.Items.AddRange(ParameterNamesToWrite)
      Try
        mExcelWorkbook.Windows.Item(1).Visible = True
      Catch ex As Exception
        Try
          For Each w As Microsoft.Office.Interop.Excel.Window In mExcelWorkbook.Windows
            w.Visible = True
          Next
        Catch ex2 As Exception
        End Try
      End Try
      Try
        mExcelApplication.ScreenUpdating = True
      Catch ex As Exception
      End Try
      ' The template is saved and closed, and Excel quits only when no other workbooks remain
      ' open, so a session the user already had open stays alive.
      mExcelWorkbook.Save()
      mExcelWorkbook.Close()
      mExcelWorkbook = Nothing
      If mExcelApplication.Workbooks.Count = 0 Then
        mExcelApplication.Quit()
        mExcelApplication = Nothing
      End If

    Else
      ListBoxParamsToExport.Items.Add("<Invalid Template>")
    End If

  End Sub

  Private Sub SetupTemplateNew()
    Try
      ' Writes the embedded workbook over MyFilePath; if that write fails, the error is shown and
      ' the file is still opened below.
      IO.File.WriteAllBytes(MyFilePath, My.Resources.XLParameterWriterData)
    Catch ex As Exception
      MsgBox("Failed to create new Excel File: " & MyFilePath & " from template." & vbNewLine & "Error: " & ex.ToString)
    End Try

    Try
      Dim myProcess As New System.Diagnostics.ProcessStartInfo
      ' Shell execution opens the file with the program registered for its extension rather than
      ' through Interop.
      myProcess.UseShellExecute = True
      myProcess.FileName = MyFilePath
      System.Diagnostics.Process.Start(myProcess)
    Catch ex As Exception
      MsgBox("Cannot load Excel File: " & MyFilePath & vbNewLine & "Error: " & ex.ToString & vbNewLine & vbNewLine _
             & "Try running the tool again while the file is not busy.")
    End Try

  End Sub
  Private Sub SetupTemplateExisting()
    Dim OFD As New OpenFileDialog
    Dim MyPersonalDocumentsFolder As String
    MyPersonalDocumentsFolder = _
        System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
    Dim strPath As String
    strPath = MyPersonalDocumentsFolder & "\RFTools Files\"
    ' Creates the RFTools Files folder under Documents if it is missing, so the dialog can start
    ' there.
    My.Computer.FileSystem.CreateDirectory(strPath)

    Dim FoundLocation As String
    FoundLocation = ""

    FoundLocation = strPath
    OFD.FileName = "XLParameterWriterData.xlsx"
    OFD.InitialDirectory = FoundLocation

    OFD.Filter = "Excel files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*"

    Dim drResult As Windows.Forms.DialogResult
    drResult = OFD.ShowDialog()
    ' Cancelling the dialog leaves MyFilePath unchanged and opens nothing.
    If drResult = Windows.Forms.DialogResult.OK Then
      MyFilePath = OFD.FileName
      Try
        Dim myProcess As New System.Diagnostics.ProcessStartInfo
        myProcess.UseShellExecute = True
        myProcess.FileName = MyFilePath
        System.Diagnostics.Process.Start(myProcess)
      Catch ex As Exception
        MsgBox("Cannot load Excel File: " & MyFilePath & vbNewLine & "Error: " & ex.ToString)
      End Try
    End If
  End Sub
  Private Function SetupTemplateFromParameters() As Boolean
    If ListBoxParamsToExport.Items.Count > 0 Then
      Dim ParamNamesToWrite As String()
      Dim counter As Integer
      counter = 0
      Try
        ' Copies the export list into an array that grows by one slot per item; an item that is
        ' not a String throws, and the catch below reports it.
        For Each itm As String In ListBoxParamsToExport.Items
          ReDim Preserve ParamNamesToWrite(counter)
          ParamNamesToWrite(counter) = itm
          counter = counter + 1
        Next
        If Not ParamNamesToWrite Is Nothing Then

          Dim boolResult As Boolean
          boolResult = CreateNewExcelTemplateWithParamNames(ParamNamesToWrite)
          Return boolResult
        Else
          MsgBox("No Parameter Names found.")
          Return False
        End If
      Catch ex As Exception
        MsgBox("Unable to Send Parameters.  " & ex.Message)
        Return False
      End Try
    Else
      MsgBox("No parameters selected.")
      Return False
    End If
  End Function
  Private Function CreateNewExcelTemplateWithParamNames(ByVal AllSchedulesList As String()) As Boolean
    'Returns True if process was either successfully executed or succesfully aborted by user
    'Returns False if process failed for some reason
    Dim sc As String

    Try
      ' Resets MyFilePath to the embedded workbook; a write failure is ignored, and the existing
      ' file at that path is opened instead.
      IO.File.WriteAllBytes(MyFilePath, My.Resources.XLParameterWriterData)
    Catch ex As Exception
    End Try
    'The excel file is now set up from template.  Need to strip columns and recreate schedule headers for column titles
    Dim FirstColumnLetter As String
    Try
      InitializeExcel(MyFilePath, True, Microsoft.Office.Interop.Excel.XlWindowState.xlMinimized)
      If mExcelWorksheet Is Nothing Then
        'XL initialize failed
        MsgBox("Process Cancelled.", vbOKOnly, "Excel Initialization Failed")
        ' A start-up the user abandoned counts as a successful abort, so True is returned as the
        ' header comment describes.
        Return True
      End If
    Catch ex As Exception
      MsgBox("Unable to initialize Excel.  Try opening the workbook first then exporting." & _
          vbNewLine & vbNewLine & "Error: " & ex.Message, vbOKOnly, "Excel Initialization")

      Return True
    End Try

    Dim ColumnCounter As Integer
    ColumnCounter = 0
    If mExcelWorksheet Is Nothing Then
      MsgBox("Unable to establish communications with Excel.  Try opening the workbook first then exporting.", vbOKOnly, "Excel Initialization")
    Else
      ' Columns start at index 3 and move one per name. For example, names "A" and "B" in list
      ' mode put "A" in rows 5 and 6 at index 3, and "B" in rows 5 and 6 at index 4.
      FirstColumnLetter = ColumnLetter(ColumnCounter + 3)
      Try
        For Each sc In AllSchedulesList
          ' Row 5 always gets the parameter name; row 6 gets either the schedule column heading
          ' or, outside schedule mode, the name again.
          mExcelWorksheet.Range(FirstColumnLetter & 5).Value = sc
          ' In schedule mode with a schedule selected, row 6 gets the selected schedule's heading
          ' for this parameter instead of the raw name.
          If RadioButtonScheduledParams.Checked = True And Not ListBoxSchedules.SelectedItem Is Nothing Then
            'Make sure the selected item is a viewschedule
            Dim vs As ViewSchedule
            vs = Nothing
            Dim FilterCollector As New FilteredElementCollector(Me.MyDoc)
            Dim SingleFilter As ElementFilter
            SingleFilter = New ElementClassFilter(GetType(ViewSchedule))
            ' Walks the project's schedules until one is found whose name equals the selected list
            ' entry.
            For Each ElemX As Element In FilterCollector.WherePasses(SingleFilter).ToElements
              vs = TryCast(ElemX, ViewSchedule)
              If vs Is Nothing Then
                Continue For
              End If
              If ListBoxSchedules.SelectedItem.ToString = vs.Name Then
                Exit For

              End If
            Next
            If Not vs Is Nothing Then
              Dim sfa As IList(Of ScheduleFieldId) = vs.Definition.GetFieldOrder()
              For Each sfid As ScheduleFieldId In sfa
                Dim sf As ScheduleField = vs.Definition.GetField(sfid)
                Try
                  ' Fields are compared by schedulable field name; the first match supplies its
                  ' ColumnHeading, so a renamed heading still lines up with its parameter.
                  If vs.Definition.GetField(sfid).GetSchedulableField.GetName(MyDoc) = sc Then
                    mExcelWorksheet.Range(FirstColumnLetter & 6).Value = vs.Definition.GetField(sfid).ColumnHeading
                    Exit For
                  End If
                Catch ex As Exception
                  Continue For
                End Try
              Next
            End If
          Else
            mExcelWorksheet.Range(FirstColumnLetter & 6).Value = sc

          End If

          ColumnCounter = ColumnCounter + 1
          FirstColumnLetter = ColumnLetter(ColumnCounter + 3)

        Next
        Try
          mExcelApplication.ScreenUpdating = True
        Catch ex As Exception
        End Try
        ' The workbook is saved but left open with Excel running, so the user can keep working in
        ' it.
        mExcelWorkbook.Save()
      Catch ex As Exception
        MsgBox("Unable to setup Excel Columns: " & ex.Message, vbOKOnly, "Excel Column Setup")

      End Try

      ' True is returned even after a column setup error, because that error has already been
      ' shown to the user.
      Return True

    End If
  End Function
#End Region 'XLControlCodes

#Region "METHODS"

  Private Sub RunRadioRefresh()
    ' Any mode change clears the search text.
    ParamListSearchTextBox.Text = ""
    Dim ScheduleNames As String()
    Dim counter As Integer
    If RadioButtonExistingTemplate.Checked = True Then
      TemplateBrowseButton.Visible = True
      TemplatePathTextBox.Visible = True
      ListBoxParams.Visible = False
      ParamListSearchTextBox.Visible = False
      SearchLabel.Visible = False
      RemoveFromListButton.Visible = False
      AddToListButton.Visible = False
      MoveDownButton.Visible = False
      MoveUpButton.Visible = False
      EditExistingButton.Visible = False
      ListBoxSchedules.Visible = False
      ClearParamToUseButton.Visible = False
      UseScheduledElementsButton.Visible = False
      ListBoxParamsToExport.Visible = True
      ' An empty template path defaults to XLParameterWriterData.xlsx in the RFTools Files folder;
      ' the template is then read straight away, which starts Excel.
      If TemplatePathTextBox.Text = "" Then
        TemplatePathTextBox.Text = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal) & _
          "\RFTools Files\XLParameterWriterData.xlsx"
      End If
      SetParamListByTemplate()
    ElseIf RadioButtonScheduledParams.Checked = True Then
      TemplateBrowseButton.Visible = False
      TemplatePathTextBox.Visible = False
      ParamListSearchTextBox.Visible = False
      SearchLabel.Visible = False
      ListBoxParams.Visible = False
      ListBoxParamsToExport.Visible = True
      RemoveFromListButton.Visible = False
      AddToListButton.Visible = False
      MoveDownButton.Visible = True
      MoveUpButton.Visible = True
      EditExistingButton.Visible = False
      ClearParamToUseButton.Visible = False
      UseScheduledElementsButton.Visible = True
      counter = 0
      Dim FilterCollector As New FilteredElementCollector(Me.MyDoc)
      Dim SingleFilter As ElementClassFilter
      SingleFilter = New ElementClassFilter(GetType(ViewSchedule))
      ' Collects all schedule names except those whose lower-cased name contains "<revision"; with
      ' none left, the schedule list is cleared and a message is shown.
      For Each ElemX As Element In FilterCollector.WherePasses(SingleFilter).ToElements
        Dim vs As ViewSchedule = TryCast(ElemX, ViewSchedule)
        'Skip revision schedules
        If Not vs.Name.ToLower.Contains("<revision") Then
          ReDim Preserve ScheduleNames(counter)
          ScheduleNames(counter) = vs.Name
          counter = counter + 1
        End If
      Next
      ListBoxSchedules.Items.Clear()
      If Not ScheduleNames Is Nothing Then
        ListBoxSchedules.Items.AddRange(ScheduleNames)
      Else
        MsgBox("No Schedules found in project")
      End If
      ListBoxSchedules.Visible = True
    ElseIf RadioButtonExistingFile.Checked = True Then
      ListBoxParams.Visible = False
      ParamListSearchTextBox.Visible = False
      SearchLabel.Visible = False
      RemoveFromListButton.Visible = False
      AddToListButton.Visible = False
      MoveDownButton.Visible = False
      MoveUpButton.Visible = False
      EditExistingButton.Visible = False
      ListBoxSchedules.Visible = False
      ClearParamToUseButton.Visible = False
      UseScheduledElementsButton.Visible = False
      ListBoxParamsToExport.Visible = False
      TemplateBrowseButton.Visible = False
      TemplatePathTextBox.Visible = False
    Else
      ' The remaining mode is manual selection, which shows the parameter list, search box and
      ' editing buttons.
      UseScheduledElementsButton.Visible = False
      ParamListSearchTextBox.Visible = True
      SearchLabel.Visible = True
      TemplateBrowseButton.Visible = False
      TemplatePathTextBox.Visible = False
      ListBoxParams.Visible = True
      ListBoxParamsToExport.Visible = True
      RemoveFromListButton.Visible = True
      AddToListButton.Visible = True
      MoveDownButton.Visible = True
      MoveUpButton.Visible = True
      ClearParamToUseButton.Visible = True
      EditExistingButton.Visible = False
      ListBoxSchedules.Visible = False
    End If
  End Sub

#End Region 'Methods

#Region "PRESETS"
  Private Sub PresetsComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles PresetsComboBox.SelectedIndexChanged
    Dim MyPersonalDocumentsFolder As String
    MyPersonalDocumentsFolder = _
        System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)

    Dim strPath As String
    Dim strFile As String
    strPath = MyPersonalDocumentsFolder & "\RFTools Files\"
    My.Computer.FileSystem.CreateDirectory(strPath)
    ' Preset names are read from RFSettings.ini in the RFTools Files folder, and the folder is
    ' created first if it is missing.
    strFile = strPath & "RFSettings.ini"
    Dim InstructionPresetsList As New List(Of String)
    InstructionPresetsList = GetListOfPTPresetsFromFile(strFile)
    For Each sItem As String In InstructionPresetsList
      ' The first preset whose name equals the combo text is applied, and the handler returns
      ' without refreshing the item list.
      If sItem = Me.PresetsComboBox.Text Then
        SetFieldsFromPresetName(sItem)
        Exit Sub
      End If
    Next

    ' Text that matches no preset refreshes the item list, unless DontRunRefresh suppresses the
    ' refresh.
    If Me.DontRunRefresh = False Then
      RefreshItemList()
    End If
  End Sub


#End Region 'Presets

End Class
