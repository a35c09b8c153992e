Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class DraftXL
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs one full conversion for the chosen workbook and range, then records it in the project
    ''' history. It builds a DraftXLProjectFile from the form (Source, Range, RevitView, CADFile),
    ''' and hands it to RunDrawingCommandsFromDXLFile. It then stamps DateUpdated and writes the
    ''' record as one line through AddOrReplaceLineInTextFile. Finally it reloads the grid from that
    ''' same history file. The history step is skipped when the path returned by GetDraftXLFilePath
    ''' contains no folder separator.
    ''' </summary>
    Private Sub ProcessFileButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProcessFileButton.Click


        ' An empty file name stops here, before Excel is opened or the cancel button is enabled.
        If ExcelFileNameTextBox.Text = "" Then
            MsgBox("Please select a file.", MsgBoxStyle.OkOnly, "Select File")
            Exit Sub
        End If

        ' A range must be chosen because its list text, minus the first character, feeds the Range
        ' key, the default view name and the default DXF name below.
        If ListBox1.SelectedItem Is Nothing Then
            MsgBox("Please select a Range.", MsgBoxStyle.OkOnly, "Select Range")
            Exit Sub
        End If

        ' The cancel button stays enabled only for the length of the run and is disabled again
        ' after the history has been written.
        CancelButton.Enabled = True

        Dim CurrentCentralPath As String

        ' For a workshared model the central model's visible path is kept for the DXF dialog's
        ' starting folder; for a non-workshared model the variable keeps its default value.
        If MyDoc.GetWorksharingCentralModelPath() IsNot Nothing Then
            CurrentCentralPath = ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath())
        End If


        ' The record is filled field by field here; DateUpdated is only set later, once the
        ' history path is known.
        Dim CurrentDraftXLProjectFile As DraftXLProjectFile

        CurrentDraftXLProjectFile.Source = ExcelFileNameTextBox.Text

        ' The Range key has two forms, and RunDrawingCommandsFromDXLFile tells them apart by the
        ' "_[" marker. With list item "/Rooms" a named range gives "Rooms". The cell form with
        ' corners A1 and S120 gives "Rooms_[A1:S120]".
        If NamedRangeRadioButton.Checked = True Then
            'example: SELECTEDFILELOCATION\FILENAME.xls /RANGENAME
            'example: C:\Data\SamplePlan.xlsx/Rooms
            CurrentDraftXLProjectFile.Range = Microsoft.VisualBasic.Right(ListBox1.SelectedItem.ToString, Len(ListBox1.SelectedItem.ToString) - 1)
        Else
            'example: SELECTEDFILELOCATION\FILENAME.xls /SHEET1$[A1:Z200]
            'example: C:\Data\SamplePlan.xlsx/Rooms[A1:S120]

            CurrentDraftXLProjectFile.Range = Microsoft.VisualBasic.Right(ListBox1.SelectedItem.ToString, Len(ListBox1.SelectedItem.ToString) - 1) & "_[" & _
                TopLeftCellTextBox.Text & ":" & BottomRightCellTextbox.Text & "]"

        End If

        ' An empty RevitView means no drafting view is drawn, because
        ' RunDrawingCommandsFromDXLFile only draws when this is not empty.
        CurrentDraftXLProjectFile.RevitView = ""
        If SaveAsRevitViewCheckBox.Checked = True Then
            If RevitViewNameTextBox.Text <> "" Then
                CurrentDraftXLProjectFile.RevitView = RevitViewNameTextBox.Text
            Else
                ' With no typed view name, the default is the workbook name up to its first dot,
                ' then "_", then the range name. "C:\Data\SamplePlan.xlsx" with "/Rooms" gives
                ' "SamplePlan_Rooms", and "Plan.v2.xlsx" would give just "Plan".
                Dim MyChoice As FileInfo
                MyChoice = New FileInfo(CurrentDraftXLProjectFile.Source)
                Dim fname As String
                fname = MyChoice.Name
                Dim NewFileNameParts As String()
                NewFileNameParts = fname.Split("."c)

                CurrentDraftXLProjectFile.RevitView = NewFileNameParts(0) & "_" & Microsoft.VisualBasic.Right(ListBox1.SelectedItem.ToString, Len(ListBox1.SelectedItem.ToString) - 1)
            End If
        End If


        ' CADFile stays empty, so no DXF is written, when the checkbox is off or the save dialog
        ' is cancelled.
        CurrentDraftXLProjectFile.CADFile = ""
        If SaveAsDXFCheckbox.Checked = True Then

            If DXFFilePathTextBox.Text = "" Then
                'if the DXFFilePathTextBox is empty, ask user for the file path
                Dim CADSaveFileDialog As SaveFileDialog
                CADSaveFileDialog = New SaveFileDialog

                ' The starting folder comes from the central model path found above; for a
                ' non-workshared model it receives that unassigned value.
                CADSaveFileDialog.InitialDirectory = CurrentCentralPath


                If ListBox1.SelectedItem IsNot Nothing Then
                    ' The suggested output name is the range name plus ".dxf", for example
                    ' "Rooms.dxf".
                    CADSaveFileDialog.FileName = Microsoft.VisualBasic.Right(ListBox1.SelectedItem.ToString, Len(ListBox1.SelectedItem.ToString) - 1) & ".dxf"
                End If

                CADSaveFileDialog.Title = "Select Location for CAD Output File ..."
                CADSaveFileDialog.Filter = "CAD DXF Files|*.dxf"
                ' Picking an existing file gives no overwrite warning; the chosen path goes
                ' straight to the DXF writer.
                CADSaveFileDialog.OverwritePrompt = False

                Dim result As DialogResult
                result = CADSaveFileDialog.ShowDialog()
                If result = Windows.Forms.DialogResult.OK Then
                    CurrentDraftXLProjectFile.CADFile = CADSaveFileDialog.FileName
                End If
            Else
                'if the DXFFilePathTextBox is filled in, use this as the file path
                CurrentDraftXLProjectFile.CADFile = DXFFilePathTextBox.Text
            End If

        End If

        'Now do all the things with DXL!
        RunDrawingCommandsFromDXLFile(CurrentDraftXLProjectFile)

        'Now add the DXL project to the DXL project files history in the central (shared) folder

        'the DraftXLProjectFile
        Dim CurrentDraftXLFilePath As String
        ' GetDraftXLFilePath may show message boxes and dialogs, write a stored folder into the
        ' model and create folders before it returns the history text file path.
        CurrentDraftXLFilePath = GetDraftXLFilePath()

        Dim i As Integer
        Dim RevitFilePathMarker As Integer
        ' The loop finds the 1-based position of the last slash or backslash. For
        ' "C:\Models\DraftXLProjectFiles_Tower.txt" the marker lands on the second backslash
        ' (position 10), giving the folder "C:\Models\".
        For i = 1 To Len(CurrentDraftXLFilePath)
            If Mid(CurrentDraftXLFilePath, i, 1) = "\" Or Mid(CurrentDraftXLFilePath, i, 1) = "/" Then
                RevitFilePathMarker = i
            End If
        Next

        Dim RevitFilePath As String
        RevitFilePath = ""
        If RevitFilePathMarker > 0 Then
            RevitFilePath = Mid(CurrentDraftXLFilePath, 1, RevitFilePathMarker)

        Else
            'user cancelled
        End If

        ' RevitFilePath is empty only when the history path has no separator, and that same
        ' condition selects the longer finish message below.
        If RevitFilePath = "" Then
            'user cancelled
        Else

            'Update the date of the current instace of this DracftXLProjectFile
            CurrentDraftXLProjectFile.DateUpdated = ConvertDateToConcatenatedString(DateTime.Now)

            'Convert the current instance of this object into a tab-delimited (vbtab) single line of text

            Dim CurrentDraftXLProjectFileTextLine As String
            ' Each field, including the last, is followed by a tab. The order is Source, Range,
            ' RevitView, CADFile, DateUpdated, which is also the column order
            ' FillDataGridWithProjectFiles adds after the status column. A value that itself
            ' contains a tab would shift every later field.
            CurrentDraftXLProjectFileTextLine = CurrentDraftXLProjectFile.Source & vbTab & CurrentDraftXLProjectFile.Range & vbTab & _
                CurrentDraftXLProjectFile.RevitView & vbTab & CurrentDraftXLProjectFile.CADFile & vbTab & CurrentDraftXLProjectFile.DateUpdated & vbTab

            'Add or Replace the current line of text in the existing project text file
            AddOrReplaceLineInTextFile(CurrentDraftXLFilePath, CurrentDraftXLProjectFileTextLine)

            'Get all the DXLProjectFiles from the exisiting project text file and update the datagridview on the form with this new information 
            RefreshDataGridWithProjectFiles(CurrentDraftXLFilePath)

        End If

        CancelButton.Enabled = False

        If RevitFilePath = "" Then
            MsgBox("Finished." & vbCrLf & vbCrLf & "Note: History of converted files for this project cannot be saved until the project is saved.", MsgBoxStyle.OkOnly, "Process Complete")

        Else
            MsgBox("Finished.", MsgBoxStyle.OkOnly, "Process Complete")
        End If


    End Sub

    ''' <summary>
    ''' Turns a timestamp into one underscore-joined word so it can sit in a single tab-separated
    ''' field. The parts are not zero-padded and the hour uses the 24-hour clock: 2 PM is written 14
    ''' and minute 5 is written 5. Because part lengths vary, readers must split on "_" rather than
    ''' cut at fixed positions, and the strings do not sort in time order.
    ''' </summary>
    Private Function ConvertDateToConcatenatedString(ByVal MyFileDate As DateTime) As String

        'get the file time in a form that can be stored as one word or number (remove spaces and commas)
        'Old Format: 12/5/2012 9:27:54 AM
        'New Format: 2012_12_5_9_27_54
        Dim year As String
        Dim month As String
        Dim day As String
        Dim hour As String
        Dim minute As String
        Dim second As String

        ' Each Integer property converts implicitly to its plain decimal text when assigned to
        ' these String variables.
        year = MyFileDate.Year
        month = MyFileDate.Month
        day = MyFileDate.Day
        hour = MyFileDate.Hour
        minute = MyFileDate.Minute
        second = MyFileDate.Second

        Dim ConcatenatedDateString As String
        ConcatenatedDateString = year & "_" & month & "_" & day & "_" & hour & "_" & minute & "_" & second

        Return ConcatenatedDateString

    End Function

    ''' <summary>
    ''' Reads the drawing commands for one history record, then removes exact duplicates and merges
    ''' overlapping lines. It then writes the DXF when CADFile is set and draws into a drafting view
    ''' when RevitView is set. If the Source file does not exist, the command list stays empty, but
    ''' the DXF and view steps still run with no commands.
    ''' </summary>
    Private Sub RunDrawingCommandsFromDXLFile(ByVal CurrentDraftXLProjectFile As DraftXLProjectFile)

        Dim MyDrawingCommandList As New List(Of DrawingCommand)

        'check if input file exists
        If IO.File.Exists(CurrentDraftXLProjectFile.Source) Then

            ' The cell-coordinate path is taken only when the key contains both "_[" and ":", the
            ' form built by ProcessFileButton_Click. Any other key is treated as a named range.
            If CurrentDraftXLProjectFile.Range.Contains("_[") = True And CurrentDraftXLProjectFile.Range.Contains(":") = True Then

                'IF RANGE IS IN CELL COORDINATES FORMAT
                'get drawing command set from Excel cell coordinate range - does not use named ranges in Excel

                'example: SELECTEDFILELOCATION\FILENAME.xls /SHEET1$A1:Z200
                'example: C:\Data\SamplePlan.xlsx/Rooms[A1:S120]

                Dim ExcelFile As String
                ExcelFile = CurrentDraftXLProjectFile.Source
                ' The worksheet loop below reads mExcelWorkbook, so the workbook must be opened
                ' here first.
                InitializeExcel(ExcelFile, True)

                Dim MySheet As String
                ' The sheet name is everything before "_[", so "Rooms_[A1:S120]" gives "Rooms".
                MySheet = CurrentDraftXLProjectFile.Range.Substring(0, (CurrentDraftXLProjectFile.Range.IndexOf("_[")))


                Dim MyRange As String
                ' Here "_[" sits at index 5 of the 15-character key. The substring starts at 7
                ' with length 15 - 5 - 3 = 7, giving "A1:S120"; the -3 drops the two marker
                ' characters and the closing "]".
                MyRange = CurrentDraftXLProjectFile.Range.Substring(CurrentDraftXLProjectFile.Range.IndexOf("_[") + 2, (CurrentDraftXLProjectFile.Range.Length - CurrentDraftXLProjectFile.Range.IndexOf("_[") - 3))
                Dim ws As Excel.Worksheet
                ' The last sheet whose name matches wins; if none matches, mExcelWorksheet keeps
                ' whatever value it already had.
                For Each ws In mExcelWorkbook.Worksheets
                    If ws.Name = MySheet Then
                        mExcelWorksheet = ws
                    End If
                Next

                Dim myRangeObject As Microsoft.Office.Interop.Excel.Range
                myRangeObject = mExcelWorksheet.Range(MyRange)

                ' Leaving here skips duplicate removal, the DXF and the drafting view for this
                ' run.
                If myRangeObject Is Nothing Then
                    MsgBox("Error reading specified range", MsgBoxStyle.OkOnly, "Read error")
                    Exit Sub
                End If

                MyDrawingCommandList = GetDrawingCommandsFromExcelRange(myRangeObject)

                ' Screen updating and window visibility are turned back on before the workbook is
                ' closed without saving.
                mExcelApplication.ScreenUpdating = True
                Dim win As Excel.Window
                For Each win In mExcelWorkbook.Windows
                    win.Visible = True
                Next

                CloseExcelWithoutSave()

                ' Releasing the COM references is best effort; any failure is ignored so the
                ' drawing steps still run.
                Try
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(win)
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(myRangeObject)
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(ws)
                Catch ex As Exception

                End Try

            Else
                'this is the original default drawing command retrival that uses named ranges in Excel

                'get drawing command set from Excel spreadsheet named range - does not use cell coordinates in Excel
                MyDrawingCommandList = GetDrawingCommandsFromExcelNamedRange(CurrentDraftXLProjectFile)
                ' The named-range reader receives the whole record and works out the range from
                ' its Range key.
                CloseExcelWithoutSave()
                If MyDrawingCommandList Is Nothing Then Exit Sub
            End If


        End If

        ' The progress bar and label are reset and repainted between stages, because the work runs
        ' on the UI thread.
        ProgressBar1.Value = 0
        ProgressLabel.Text = "Optimizing Commands..."
        Me.Refresh()

        'Eliminate duplicates
        MyDrawingCommandList = MyDrawingCommandList.Distinct.ToList

        MyDrawingCommandList = MergeDrawingCommandLines(MyDrawingCommandList)


        'if user chose to save to a .dxf file as well, then write dxf file
        ProgressBar1.Value = 0
        ' The label shows the CAD path even when it is empty and no file will be written.
        ProgressLabel.Text = "Creating CAD .dxf file..." & CurrentDraftXLProjectFile.CADFile
        Me.Refresh()

        If CurrentDraftXLProjectFile.CADFile <> "" Then
            WriteDXFFromDrawingCommands(MyDrawingCommandList, CurrentDraftXLProjectFile.CADFile)
        End If

        ProgressBar1.Value = 0
        ProgressLabel.Text = ""
        Me.Refresh()

        'draw on Revit drafting view instead
        If CurrentDraftXLProjectFile.RevitView <> "" Then


            Dim MyRevitView As View
            ' The view is activated only if one came back; the drawing call below still receives
            ' the returned value either way.
            MyRevitView = CreateOrReplaceDraftingView(MyDoc, MyUIDoc, CurrentDraftXLProjectFile.RevitView, True)

            If Not MyRevitView Is Nothing Then
                MyUIDoc.ActiveView = MyRevitView
            End If

            Using MyTransactionx As New Transaction(MyDoc, "Draw on drafting view")
                MyTransactionx.Start()

                ' Both global line styles are set inside the drawing transaction, before
                ' CreateDraftingViewFromDrawingCommands runs.
                GlobalThickLineStyle = GetOrCreateNormalLineStyle(MyDoc)
                GlobalThinLineStyle = GetOrCreateThinLineStyle(MyDoc)


                CreateDraftingViewFromDrawingCommands(MyDrawingCommandList, MyRevitView, MyDoc, MyUIDoc)
                MyTransactionx.Commit()
            End Using

            'now that line work is complete in model, make sure everything shows up!!!!

            Dim views As IList(Of UIView) = MyUIDoc.GetOpenUIViews()

            ' Only the open UI view that shows the active view is zoomed to fit, so the new line
            ' work is visible.
            For Each oV As UIView In views

                If oV.ViewId = MyDoc.ActiveView.Id Then

                    oV.ZoomToFit()


                    Exit For

                End If

            Next

        End If

        ' HasCancelled is cleared here so the next run starts uncancelled; GotSmallLineError is
        ' read below but not cleared in this method.
        HasCancelled = False
        ProgressBar1.Value = 0
        ProgressLabel.Text = ""
        Me.Refresh()

        If GotSmallLineError = True Then
            MsgBox("Some lines were too small for Revit to create and were omitted.", MsgBoxStyle.OkOnly, "Revit doesn't know how to draw small lines")
        End If

    End Sub

    ''' <summary>
    ''' Joins collinear pieces of horizontal and vertical "Line" commands that share the same style
    ''' (Input7) into single longer lines. Input1 to Input4 are StartX, StartY, EndX and EndY as
    ''' text. The tests assume a vertical line has StartY as its top and a horizontal line has
    ''' StartX as its left end. Non-line commands pass through unchanged and in order. Input5 and
    ''' Input6 are read but never compared, so layer and colour do not prevent a merge.
    ''' </summary>
    Private Function MergeDrawingCommandLines(ByVal MyDrawingCommandList As List(Of DrawingCommand)) As List(Of DrawingCommand)

        Dim ReturnDrawingCommandList As New List(Of DrawingCommand)

        For Each CommandA As DrawingCommand In MyDrawingCommandList
            If CommandA.TypeName = "Line" Then
                Dim CommandA_StartX As Double
                Dim CommandA_StartY As Double
                Dim CommandA_EndX As Double
                Dim CommandA_EndY As Double
                ' CDbl and CInt throw on text that is not numeric, so a malformed line command
                ' stops the whole merge.
                CommandA_StartX = CDbl(CommandA.Input1)
                CommandA_StartY = CDbl(CommandA.Input2)
                CommandA_EndX = CDbl(CommandA.Input3)
                CommandA_EndY = CDbl(CommandA.Input4)


                Dim CommandA_LineStyle As Integer
                CommandA_LineStyle = CInt(CommandA.Input7)

                Dim IsDuplicate As Boolean
                IsDuplicate = False

                ' A line is dropped when an output line of the same style already covers it,
                ' compared against the possibly extended lines added earlier. A horizontal line
                ' (2,5)-(4,5) is covered by an output line (0,5)-(10,5).
                For Each command_l1 In ReturnDrawingCommandList

                    If command_l1.TypeName = "Line" Then

                        Dim command_l1_StartX As Double
                        Dim command_l1_StartY As Double
                        Dim command_l1_EndX As Double
                        Dim command_l1_EndY As Double
                        command_l1_StartX = CDbl(command_l1.Input1)
                        command_l1_StartY = CDbl(command_l1.Input2)
                        command_l1_EndX = CDbl(command_l1.Input3)
                        command_l1_EndY = CDbl(command_l1.Input4)

                        Dim command_l1_Layer As String
                        Dim command_l1_Color As String
                        command_l1_Layer = CStr(command_l1.Input5)
                        command_l1_Color = CStr(command_l1.Input6)

                        Dim command_l1_LineStyle As Integer
                        command_l1_LineStyle = CInt(command_l1.Input7)


                        ' Both lines must share their X values, or both their Y values, and be
                        ' vertical or horizontal; diagonal lines never match, so they are always
                        ' kept.
                        If CommandA_LineStyle = command_l1_LineStyle Then
                            'check if the line lengths are identical and exactly overlap

                            If CommandA_StartX = command_l1_StartX And CommandA_EndX = command_l1_EndX And _
                                CommandA_StartX = CommandA_EndX And CommandA_EndY >= command_l1_EndY And CommandA_StartY <= command_l1_StartY Then
                                'we are vertical
                                'this line has already been added to ReturnDrawingCommandList (this is the beginning point of the line)
                                'do not add this line to ReturnDrawingCommandList
                                IsDuplicate = True
                                Exit For

                            ElseIf CommandA_StartY = command_l1_StartY And CommandA_EndY = command_l1_EndY And _
                                CommandA_StartY = CommandA_EndY And CommandA_StartX >= command_l1_StartX And CommandA_EndX <= command_l1_EndX Then
                                'we are horizontal
                                'this line has already been added to ReturnDrawingCommandList (this is the beginning point of the line)
                                'do not add this line to ReturnDrawingCommandList
                                IsDuplicate = True
                                Exit For

                            End If

                        End If

                    End If

                Next

                ' The alignment tests use CommandA's original coordinates, but the overlap tests
                ' use the running extended extent, so one scan can grow the line several times.
                If IsDuplicate = False Then
                    'this part finds all the lines that are framents of a single larger line and creates a single longer line

                    Dim Extended_CommandA_StartX As Double
                    Dim Extended_CommandA_StartY As Double
                    Dim Extended_CommandA_EndX As Double
                    Dim Extended_CommandA_EndY As Double
                    Extended_CommandA_StartX = CommandA_StartX
                    Extended_CommandA_StartY = CommandA_StartY
                    Extended_CommandA_EndX = CommandA_EndX
                    Extended_CommandA_EndY = CommandA_EndY

                    ' The scan is a single pass over the whole input in list order. With
                    ' horizontal pieces in order A(0..4), C(8..12), B(3..9), A reaches 0..9 but
                    ' misses C, and C later grows to 3..12, so the result depends on input order.
                    For Each CommandB As DrawingCommand In MyDrawingCommandList
                        If CommandB.TypeName = "Line" Then


                            Dim CommandB_StartX As Double
                            Dim CommandB_StartY As Double
                            Dim CommandB_EndX As Double
                            Dim CommandB_EndY As Double
                            CommandB_StartX = CDbl(CommandB.Input1)
                            CommandB_StartY = CDbl(CommandB.Input2)
                            CommandB_EndX = CDbl(CommandB.Input3)
                            CommandB_EndY = CDbl(CommandB.Input4)
                            Dim CommandB_Layer As String
                            Dim CommandB_Color As String
                            CommandB_Layer = CStr(CommandB.Input5)
                            CommandB_Color = CStr(CommandB.Input6)

                            Dim CommandB_LineStyle As Integer
                            CommandB_LineStyle = CInt(CommandB.Input7)
                            If CommandA_LineStyle = CommandB_LineStyle Then

                                If (CommandA_StartX = CommandB_StartX) And (CommandA_EndX = CommandB_EndX) And _
                                (CommandA_StartX = CommandA_EndX) Then
                                    'we are vertical
                                    If CommandB_EndY >= Extended_CommandA_EndY And CommandB_EndY <= Extended_CommandA_StartY _
                                        And CommandB_StartY > Extended_CommandA_StartY Then
                                        'then extend CommandA up
                                        Extended_CommandA_StartY = CommandB_StartY
                                        ' Extending up replaces the start (top) Y. For vertical
                                        ' lines at X=2, a start at 4 and end at 0, a piece from 7
                                        ' down to 3 moves the start to 7.
                                        CommandA.Input2 = CStr(Extended_CommandA_StartY)

                                    ElseIf CommandB_StartY >= Extended_CommandA_EndY And CommandB_StartY <= Extended_CommandA_StartY _
                                        And CommandB_EndY < Extended_CommandA_EndY Then
                                        'then extend CommandA down
                                        Extended_CommandA_EndY = CommandB_EndY
                                        CommandA.Input4 = CStr(Extended_CommandA_EndY)

                                    End If

                                ElseIf CommandA_StartY = CommandB_StartY And CommandA_EndY = CommandB_EndY And _
                                        CommandA_StartY = CommandA_EndY Then
                                    'we are horizontal
                                    If CommandB_StartX >= Extended_CommandA_StartX And CommandB_StartX <= Extended_CommandA_EndX _
                                        And CommandB_EndX > Extended_CommandA_EndX Then
                                        'then extend CommandA to the right
                                        Extended_CommandA_EndX = CommandB_EndX
                                        ' Extending right replaces the end X. A (0,5)-(4,5) plus a
                                        ' piece (3,5)-(10,5) becomes (0,5)-(10,5), and the later
                                        ' piece is then dropped as covered.
                                        CommandA.Input3 = CStr(Extended_CommandA_EndX)

                                    ElseIf CommandB_EndX >= Extended_CommandA_StartX And CommandB_EndX <= Extended_CommandA_EndX _
                                        And CommandB_StartX < Extended_CommandA_StartX Then
                                        'then extend CommandA to the left
                                        Extended_CommandA_StartX = CommandB_StartX
                                        CommandA.Input1 = CStr(Extended_CommandA_StartX)

                                    End If

                                End If

                            End If

                        End If

                    Next

                    ' CommandA itself, with its rewritten inputs, is what goes into the output
                    ' list.
                    ReturnDrawingCommandList.Add(CommandA)

                End If

            Else
                ReturnDrawingCommandList.Add(CommandA)

            End If

        Next

        Return ReturnDrawingCommandList

    End Function

    ''' <summary>
    ''' Works out where the project's shared history file lives and returns its full path. The
    ''' default folder is the one holding the central model, or the local file if the model is not
    ''' workshared. A folder stored in the model's project information overrides that default. The
    ''' user is asked to pick a folder only when nothing is stored and the default folder is
    ''' missing. If they cancel, a folder under the user's Documents is used. The history path is
    ''' also shown in ProjectPathLabel.
    ''' </summary>
    Private Function GetDraftXLFilePath() As String

        Dim CurrentCentralPath As String

        If MyDoc.GetWorksharingCentralModelPath() IsNot Nothing Then
            CurrentCentralPath = ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath())
        End If

        Dim CurrentRFPath As String
        CurrentRFPath = MyDoc.PathName

        Dim DraftXLFilePath As String
        Dim i As Integer
        Dim DraftXLFilePathMarker As Integer
        Dim MyExistingDetailClass As String
        Dim ProjectFilePath As String
        Dim ProjectName As String
        Dim RFPath As String
        Dim MyFieldBuilder As FieldBuilder


        ' In Visual Basic a String compared with Nothing is treated as empty text, so this picks
        ' the central path only when it is non-empty.
        If CurrentCentralPath <> Nothing Then
            RFPath = CurrentCentralPath
        Else
            RFPath = CurrentRFPath
        End If

        ' For "C:\Models\Tower.rvt" the last separator gives the folder "C:\Models\", and the name
        ' "Tower" once the last four characters are removed.
        For i = 1 To Len(RFPath)
            If Mid(RFPath, i, 1) = "\" Or Mid(RFPath, i, 1) = "/" Then
                DraftXLFilePathMarker = i
            End If
        Next

        ProjectFilePath = ""
        ProjectName = ""

        ' With no separator, as with an unsaved document whose PathName is empty, both the folder
        ' and the project name stay empty.
        If DraftXLFilePathMarker > 0 Then

            ProjectFilePath = Mid(RFPath, 1, DraftXLFilePathMarker)
            ProjectName = Mid(RFPath, DraftXLFilePathMarker + 1, Len(RFPath))
            ProjectName = Microsoft.VisualBasic.Left(ProjectName, Len(ProjectName) - 4)

        End If


        'Set the schema guid
        Dim g As Guid

        ' This GUID, schema name, vendor id and field name are repeated exactly in
        ' GetAndStoreUserSelectedProjectFilesPath, so both methods read and write the same stored
        ' field.
        g = New Guid("DF0080CB-DA99-40DC-9415-E53F280AA1FD")


        Dim sb As SchemaBuilder

        sb = New SchemaBuilder(g)

        'Allow all users to read the guid and its data fields
        sb.SetReadAccessLevel(AccessLevel.Public)

        'Only allow current user to modify any of the data fields
        sb.SetWriteAccessLevel(AccessLevel.Vendor)

        sb.SetVendorId("RUSH")

        'set fields using SchemaBuilder methods
        MyFieldBuilder = sb.AddSimpleField("RFSharedFilesPath", GetType(String))

        'name schema and finish
        sb.SetSchemaName("RFProjects")
        Dim myOtherSchema As Schema = sb.Finish()

        Dim myOtherEntity As Entity = New Entity(myOtherSchema)

        Dim myOtherField As Field = myOtherSchema.GetField("RFSharedFilesPath")

        'check if the schema guid is present on the current project information object

        Dim myGetEntity As Entity = MyDoc.ProjectInformation.GetEntity(myOtherSchema)

        If myGetEntity IsNot Nothing Then
            If myGetEntity.Schema IsNot Nothing Then

                Try
                    ' A stored folder replaces the default one and always ends in a backslash so
                    ' the file name can be appended directly.
                    MyExistingDetailClass = myGetEntity.Get(Of String)(myOtherField)

                    ProjectFilePath = MyExistingDetailClass
                    If Not Microsoft.VisualBasic.Right(ProjectFilePath, 1) = "\" Then 'if end doesn't have \, then add one
                        ProjectFilePath = ProjectFilePath & "\"
                    End If

                Catch ex As Exception

                End Try


            End If
        End If

        ' Nothing is turned into "" so the single empty test below covers both the unset and the
        ' unreadable cases.
        If MyExistingDetailClass Is Nothing Then
            MyExistingDetailClass = ""
        End If

        ' A stored folder skips this prompt even when that folder no longer exists; it is created
        ' further below instead.
        If MyExistingDetailClass = "" Then

            If Not IO.Directory.Exists(ProjectFilePath) Then


                'alert user that the tool requires access to the central folder path
                MsgBox("This tool cannot access the project central folder path.  Use the following dialog to select an alternate " & _
                       "folder for storing project settings for all users on this project.", MsgBoxStyle.OkOnly, "Central Folder Not Accessible")


                ' The chosen folder is written into the model, so later runs and other users of
                ' the project find it without being asked.
                MyExistingDetailClass = GetAndStoreUserSelectedProjectFilesPath(MyDoc)
                If MyExistingDetailClass <> "" Then
                    'choose a different folder path
                    ProjectFilePath = MyExistingDetailClass
                    If Not Microsoft.VisualBasic.Right(ProjectFilePath, 1) = "\" Then 'if end doesn't have \, then add one
                        ProjectFilePath = ProjectFilePath & "\"
                    End If

                Else
                    'create RFTools files folder in user's Documents folder 
                    Dim strMyDocuments As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal)

                    Dim myRFToolsFilesPath As String
                    myRFToolsFilesPath = strMyDocuments & "\RFTools Files\"

                    If Not IO.Directory.Exists(myRFToolsFilesPath) Then
                        Try
                            My.Computer.FileSystem.CreateDirectory(myRFToolsFilesPath)
                        Catch ex_mkdir As Exception
                            MsgBox("Unable to create folder: " & myRFToolsFilesPath)
                        End Try
                    End If

                    ProjectFilePath = myRFToolsFilesPath

                End If

            End If

        End If


        ' A failure to create the folder only shows a message; the path is still returned, and
        ' later file writes to it would fail.
        If Not IO.Directory.Exists(ProjectFilePath) Then
            'attempt to create the directory
            Try
                My.Computer.FileSystem.CreateDirectory(ProjectFilePath)
            Catch ex As Exception
                MsgBox("Unable to create folder: " & ProjectFilePath)
            End Try
        End If

        ' For example "C:\Models\DraftXLProjectFiles_Tower.txt", so each project keeps its own
        ' history file.
        DraftXLFilePath = ProjectFilePath & "DraftXLProjectFiles" & "_" & ProjectName & ".txt"

        ProjectPathLabel.Text = "Project Converted Files History Saved To: " & DraftXLFilePath


        Return DraftXLFilePath

    End Function

    ''' <summary>
    ''' Asks for a shared settings folder and, on OK, stores its full path in the model's project
    ''' information and returns it. On cancel it returns "" and stores nothing. An OpenFileDialog is
    ''' used as a folder picker: a placeholder file name, with file-existence checks and name
    ''' validation off, lets OK be pressed without choosing a real file.
    ''' </summary>
    Private Function GetAndStoreUserSelectedProjectFilesPath(ByVal MyDoc As Document) As String

        Dim ProjectFilePath As String
        ProjectFilePath = ""

        Dim ChooseFolderDialog As OpenFileDialog
        ChooseFolderDialog = New OpenFileDialog

        ChooseFolderDialog.CheckPathExists = True
        ChooseFolderDialog.ShowReadOnly = False
        ChooseFolderDialog.ReadOnlyChecked = True
        ChooseFolderDialog.CheckFileExists = False
        ChooseFolderDialog.ValidateNames = False
        ChooseFolderDialog.FileName = "[CURRENT FOLDER]"
        ChooseFolderDialog.Filter = "Folders Only|Folders"
        ChooseFolderDialog.Title = "Set common folder path for storing project settings.  Choose one folder for all project users."
        Dim result As DialogResult
        result = ChooseFolderDialog.ShowDialog()
        If result = Windows.Forms.DialogResult.OK Then
            Dim ChosenDirectoryInfo As DirectoryInfo
            Dim ChosenFileInfo As FileInfo
            ' The folder is taken from the returned file name: picking "D:\Shared" returns
            ' "D:\Shared\[CURRENT FOLDER]", whose Directory is "D:\Shared".
            ChosenFileInfo = New FileInfo(ChooseFolderDialog.FileName)
            ChosenDirectoryInfo = ChosenFileInfo.Directory
            ProjectFilePath = ChosenDirectoryInfo.FullName


            'store the value in the project information

            Dim tx As Transaction
            ' Writing to project information needs an open transaction; this is reached from
            ' ProcessFileButton_Click after the drawing transaction has already been committed and
            ' disposed.
            tx = New Transaction(MyDoc, "StoreProjectPath")
            tx.Start()


            'Set the schema guid
            Dim g As Guid

            g = New Guid("DF0080CB-DA99-40DC-9415-E53F280AA1FD")


            Dim sb As SchemaBuilder

            sb = New SchemaBuilder(g)

            'Allow all users to read the guid and its data fields

            sb.SetReadAccessLevel(AccessLevel.Public)

            'Only allow current user to modify any of the data fields
            sb.SetWriteAccessLevel(AccessLevel.Vendor)

            'setvendor id takes a string value representing the 'vendor'.
            '  valid values are found in the standardvendorids by autodesk
            sb.SetVendorId("RUSH")
            'set fields using SchemaBuilder methods

            Dim MyFieldBuilder As FieldBuilder
            MyFieldBuilder = sb.AddSimpleField("RFSharedFilesPath", GetType(String))


            'name schema and finish
            sb.SetSchemaName("RFProjects")
            Dim myOtherSchema As Schema = sb.Finish()

            Dim myOtherEntity As Entity = New Entity(myOtherSchema)

            Dim myOtherField As Field = myOtherSchema.GetField("RFSharedFilesPath")

            myOtherEntity.Set(Of String)(myOtherField, ProjectFilePath)
            ' SetEntity replaces any entity of this schema already on project information, so only
            ' the latest chosen folder is kept.
            MyDoc.ProjectInformation.SetEntity(myOtherEntity)
            tx.Commit()

        End If

        Return ProjectFilePath

    End Function

    ''' <summary>
    ''' Builds the same "DraftXLProjectFiles_&lt;project name&gt;.txt" file name as
    ''' GetDraftXLFilePath, but always inside the Documents folder. It ignores any folder stored in
    ''' the model and never prompts the user.
    ''' </summary>
    Private Function GetLocalDraftXLFilePath() As String
        Dim CurrentCentralPath As String

        If MyDoc.GetWorksharingCentralModelPath() IsNot Nothing Then
            CurrentCentralPath = ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath())
        End If

        Dim CurrentRFPath As String
        CurrentRFPath = MyDoc.PathName

        Dim DraftXLFilePath As String
        Dim i As Integer
        Dim DraftXLFilePathMarker As Integer
        Dim ProjectFilePath As String
        Dim ProjectName As String
        Dim RFPath As String

        If CurrentCentralPath <> Nothing Then
            RFPath = CurrentCentralPath
        Else
            RFPath = CurrentRFPath
        End If

        For i = 1 To Len(RFPath)
            If Mid(RFPath, i, 1) = "\" Or Mid(RFPath, i, 1) = "/" Then
                DraftXLFilePathMarker = i
            End If
        Next

        ProjectFilePath = ""
        ProjectName = ""

        If DraftXLFilePathMarker > 0 Then

            ProjectFilePath = Mid(RFPath, 1, DraftXLFilePathMarker)
            ProjectName = Mid(RFPath, DraftXLFilePathMarker + 1, Len(RFPath))
            ProjectName = Microsoft.VisualBasic.Left(ProjectName, Len(ProjectName) - 4)

        End If

        'create RFTools files folder in user's Documents folder (one path to handle cases where compnay policy restricts access to base machine hard drive location)
        Dim strMyDocuments As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal)

        Dim myRFToolsFilesPath As String
        myRFToolsFilesPath = strMyDocuments & "\RFTools Files\"

        ' CreateDirectory does nothing when the folder already exists, so no existence check is
        ' needed here.
        My.Computer.FileSystem.CreateDirectory(myRFToolsFilesPath)

        DraftXLFilePath = myRFToolsFilesPath & "DraftXLProjectFiles" & "_" & ProjectName & ".txt"

        Return DraftXLFilePath

    End Function

    ''' <summary>
    ''' A Nothing result leaves the grid's current rows untouched instead of clearing them.
    ''' </summary>
    Private Sub RefreshDataGridWithProjectFiles(ByVal DraftXLFilePath As String)

        Dim MyDraftXLProjectFileList As List(Of DraftXLProjectFile)
        MyDraftXLProjectFileList = GetDraftXLProjectFilesFromTxt(DraftXLFilePath)

        If MyDraftXLProjectFileList IsNot Nothing Then

            FillDataGridWithProjectFiles(MyDraftXLProjectFileList)

        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the grid with one row per history record. The first column holds a status: "File
    ''' Not Found", "Current", "Not Current", or "Unknown" when the stored stamp cannot be read. The
    ''' status compares the workbook's last write time with the stamp made by
    ''' ConvertDateToConcatenatedString.
    ''' </summary>
    Private Sub FillDataGridWithProjectFiles(ByVal MyDraftXLProjectFileList As List(Of DraftXLProjectFile))

        DataGridView1.Rows.Clear()

        For Each DraftXLProjectFile As DraftXLProjectFile In MyDraftXLProjectFileList

            Dim DateStatus As String
            DateStatus = ""

            If Not IO.File.Exists(DraftXLProjectFile.Source) Then
                DateStatus = "File Not Found"

            Else

                Try

                    Dim SourceFileInfo As IO.FileInfo
                    SourceFileInfo = New IO.FileInfo(DraftXLProjectFile.Source)

                    Dim MySourceFileDateTime As Date
                    MySourceFileDateTime = SourceFileInfo.LastWriteTime

                    Dim SFileYear As String
                    Dim SFileMonth As String
                    Dim SFileDate As String
                    Dim SFileHour As String
                    Dim SFileMinute As String
                    Dim SFileSecond As String

                    Dim SourceFileDateArray As String()
                    ' The stamp must split into at least six parts; a shorter or non-numeric stamp
                    ' throws, and the Catch turns that into "Unknown".
                    SourceFileDateArray = DraftXLProjectFile.DateUpdated.Split("_"c)

                    SFileYear = SourceFileDateArray(0)
                    SFileMonth = SourceFileDateArray(1)
                    SFileDate = SourceFileDateArray(2)
                    SFileHour = SourceFileDateArray(3)
                    SFileMinute = SourceFileDateArray(4)
                    SFileSecond = SourceFileDateArray(5)

                    'redo the date because of a some odd bug that corrupts the timestamp
                    Dim MyUDTRFDateTime As Date
                    ' The six text parts convert implicitly to Integers, so unpadded values such
                    ' as "5" work.
                    MyUDTRFDateTime = New Date(SFileYear, SFileMonth, SFileDate, SFileHour, SFileMinute, SFileSecond)


                    ' DateDiff("s", a, b) gives b minus a in whole seconds, so a negative value
                    ' means the workbook was saved after the conversion. A conversion at 10:00:00
                    ' and a save at 10:05:00 give -300, "Not Current"; equal times count as
                    ' "Current".
                    If DateDiff("s", MySourceFileDateTime, MyUDTRFDateTime) < 0 Then
                        DateStatus = "Not Current"
                        ' Both branches jump to the same row-adding line that would follow anyway.
                        GoTo AddLabel
                    Else
                        DateStatus = "Current"
                        GoTo AddLabel
                    End If

                Catch ex As Exception
                    DateStatus = "Unknown"

                End Try

            End If

AddLabel:
            DataGridView1.Rows.Add(DateStatus, DraftXLProjectFile.Source, DraftXLProjectFile.Range, _
                                   DraftXLProjectFile.RevitView, DraftXLProjectFile.CADFile, DraftXLProjectFile.DateUpdated)


        Next

        ' Only "Current" is coloured green; every other status, including "Unknown", is shown in
        ' red.
        For i As Integer = 0 To DataGridView1.Rows.Count - 1
            If DataGridView1.Rows(i).Cells(0).Value = "Current" Then
                DataGridView1.Rows(i).Cells(0).Style.ForeColor = System.Drawing.Color.Green
            Else
                DataGridView1.Rows(i).Cells(0).Style.ForeColor = System.Drawing.Color.Red
            End If
        Next

    End Sub


End Class
