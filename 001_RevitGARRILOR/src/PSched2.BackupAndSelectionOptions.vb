#Region "Namespaces"

Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

#End Region '   Namespaces

Partial Public Class PSched2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes every template entry as UTF-16, tab-separated text with a fixed 15-column header.
    ''' Each line ends with a trailing tab. With MyTemplatesFilePath "C:\T\Office.rfps", the name is
    ''' "Office.rfps" minus five characters plus ".rfps", so the same file is rewritten. A name
    ''' shorter than five characters makes Substring throw.
    ''' </summary>
    Private Sub TransferAllParametersToText()
        Dim TemplateFileName As String
        Dim TemplateFilePath As String
        If MyTemplatesFilePath <> "" Then
            Dim fileNow As New FileInfo(MyTemplatesFilePath)
            ' DirectoryName has no trailing separator, so one is added here. The Else branch
            ' relies on RFToolsFilesPath already ending with one.
            TemplateFilePath = fileNow.DirectoryName & "\"
            TemplateFileName = (fileNow.Name.Substring(0, fileNow.Name.Length - 5)) & ".rfps"
        Else
            TemplateFilePath = RFToolsFilesPath
            TemplateFileName = "ParameterSchedulerTemplates.rfps"
        End If
        Dim myDatafile As String = TemplateFilePath & TemplateFileName
        ' FileMode.Create truncates any existing file, so the whole template set is always
        ' rewritten rather than appended.
        Dim fsNow As System.IO.FileStream = New System.IO.FileStream(myDatafile, FileMode.Create, FileAccess.Write)
        Dim MyWriter As New StreamWriter(fsNow, System.Text.Encoding.Unicode)
        ' The header order must match the field order written below, so that a reader splitting on
        ' tabs pairs each value with its column.
        MyWriter.WriteLine("TemplateName" & vbTab & "GUID" & vbTab & "Name" & vbTab & "DataType" & vbTab & _
                           "GroupNumber" & vbTab & "GroupName" & vbTab & "Visible" & vbTab & "InstanceOrType" & _
                           vbTab & "GroupUnder" & vbTab & "Source" & vbTab & "ParamToReplace" & vbTab & _
                           "MapToElecConnector" & vbTab & "Value" & vbTab & "Formula" & vbTab & "SortOrder" & vbTab)

        ' Each entry's fields are joined with tabs as written, so a tab inside a value would move
        ' later fields into the wrong column.
        For Each ParameterNow In AllParametersFromTemplateList
            MyWriter.WriteLine(ParameterNow.TemplateName & vbTab & ParameterNow.GUID & vbTab & ParameterNow.Name & vbTab & _
                               ParameterNow.DataType & vbTab & ParameterNow.GroupNumber & vbTab & ParameterNow.GroupName & _
                               vbTab & ParameterNow.Visible & vbTab & ParameterNow.InstanceOrType & vbTab & ParameterNow.GroupUnder & _
                               vbTab & ParameterNow.Source & vbTab & ParameterNow.ParamToReplace & vbTab & ParameterNow.MapToElecConnector & _
                               vbTab & ParameterNow.Data & vbTab & ParameterNow.Formula & vbTab & ParameterNow.SortOrder & vbTab)
        Next
        ' Closing the writer flushes the buffered text and closes the underlying FileStream.
        MyWriter.Close()
    End Sub
    ''' <summary>
    ''' Converts a 1-based column number to spreadsheet letters. The "/" is floating division and
    ''' Int floors it. For 28: Int(27/26)=1 gives "A", and 27 Mod 26=1 gives "B", so the result is
    ''' "AB". For 26 the single-letter branch gives "Z". The two-letter form covers up to 702, which
    ''' is "ZZ".
    ''' </summary>
    Function ColumnLetter(ByVal ColumnNumber As Integer) As String
        If ColumnNumber > 26 Then
            Return Chr(Int((ColumnNumber - 1) / 26) + 64) & Chr(((ColumnNumber - 1) Mod 26) + 65)
        Else
            Return Chr(ColumnNumber + 64)
        End If
    End Function
    ''' <summary>
    ''' Suggests "&lt;name&gt;_Backup.rfps" in the template's own folder, for example "Office.rfps"
    ''' becomes "Office_Backup.rfps". It then copies the current template file to whatever path the
    ''' user picks.
    ''' </summary>
    Private Sub CreateBackupButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CreateBackupButton.Click

        Dim TemplateFileName As String
        Dim TemplateFilePath As String
        If MyTemplatesFilePath <> "" Then
            Dim fileNow As New FileInfo(MyTemplatesFilePath)
            TemplateFilePath = fileNow.DirectoryName

            TemplateFileName = (fileNow.Name.Substring(0, fileNow.Name.Length - 5)) & "_Backup.rfps"
        Else
            TemplateFilePath = RFToolsFilesPath
            TemplateFileName = "ParameterSchedulerTemplates_Backup.rfps"
        End If

        '######    Use the SaveFileDialog to get a file name from the user
        Dim MyDialogBox As New SaveFileDialog()
        MyDialogBox.FileName = TemplateFileName ' Default file name
        MyDialogBox.InitialDirectory = TemplateFilePath ' Default file path
        MyDialogBox.Filter = "Template files|*.rfps|All files (*.*)|*.*" ' Filter files by extension
        Dim myLevelDBResult As System.Windows.Forms.DialogResult = MyDialogBox.ShowDialog
        If myLevelDBResult = Windows.Forms.DialogResult.OK Then
            Try
                ' Overwrite is True, so an existing file at the chosen path is replaced. An empty
                ' template path falls back to the default templates file. Any copy failure reaches
                ' the Catch and is reported rather than thrown.
                System.IO.File.Copy(If(MyTemplatesFilePath <> "", MyTemplatesFilePath, RFToolsFilesPath & "ParameterSchedulerTemplates.rfps"), MyDialogBox.FileName, True)
                MsgBox("Finished saving file to '" & MyDialogBox.FileName & "'")
            Catch ex As Exception
                MsgBox("Unable to create backup.  Check the file names.", , "File Not Saved")
            End Try
        End If


    End Sub

    ''' <summary>
    ''' Captured on mouse down as well as up, so a click that changes the selection is seen before
    ''' any typing starts.
    ''' </summary>
    Private Sub SelectedParamsDataGrid_CellMouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles SelectedParamsDataGrid.CellMouseDown
        selected = SelectedParamsDataGrid.SelectedCells
    End Sub

    ''' <summary>
    ''' Re-captured on mouse up so a drag selection is recorded in full.
    ''' </summary>
    Private Sub SelectedParamsDataGrid_CellMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles SelectedParamsDataGrid.CellMouseUp
        selected = SelectedParamsDataGrid.SelectedCells
    End Sub


    ''' <summary>
    ''' Runs when the current cell first becomes dirty. It only acts if more than one cell is
    ''' selected. The current cell's uncommitted text is copied into every selected cell. For each
    ''' affected row, the matching ParameterInfo is rebuilt, removed, updated for that column and
    ''' added back. Finally the pending edit is committed.
    ''' </summary>
    Private Sub SelectedParamsDataGrid_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectedParamsDataGrid.CurrentCellDirtyStateChanged
        Try
            selected = SelectedParamsDataGrid.SelectedCells
            If selected.Count > 1 Then
                Dim dgView As DataGridView
                Dim dgCell As DataGridViewCell
                Dim dataNow As String
                dgView = CType(sender, DataGridView)
                dgCell = dgView.CurrentCell
                If dgCell.RowIndex >= 0 Then
                    ' dataNow stays Nothing when the edited text equals the stored value, so an
                    ' unchanged cell is not copied to the others.
                    If Not dgView.Rows(dgCell.RowIndex).Cells(dgCell.ColumnIndex).EditedFormattedValue Is Nothing _
                    And dgView.Rows(dgCell.RowIndex).Cells(dgCell.ColumnIndex).EditedFormattedValue <> _
                    dgView.Rows(dgCell.RowIndex).Cells(dgCell.ColumnIndex).Value Then

                        dataNow = dgView.Rows(dgCell.RowIndex).Cells(dgCell.ColumnIndex).EditedFormattedValue
                    End If

                    If dataNow IsNot Nothing Then
                        For i As Integer = 0 To selected.Count - 1
                            Try
                                ' A cell that rejects the value, such as a combo cell without that
                                ' item, is skipped silently and keeps its old value.
                                dgView.Rows(selected(i).RowIndex).Cells(selected(i).ColumnIndex).Value = dataNow  'change here for each selected cell
                            Catch ex As Exception
                                Dim msg As String = ""
                            End Try
                            Dim dgCellTemp As DataGridViewCell = dgView.Rows(selected(i).RowIndex).Cells(selected(i).ColumnIndex)

                            If Not dgCellTemp Is Nothing Then
                                ' The entry is rebuilt from the row's cells. Remove finds the list
                                ' entry only if ParameterInfo equality matches the rebuilt object.
                                ' Add then appends it, so edited entries move to the end of
                                ' SelectedParameterList.
                                Dim thisParameter As ParameterInfo = GetParameterInfoFromSelectedDataGridRow(SelectedParamsDataGrid.Rows(dgCellTemp.RowIndex))
                                SelectedParameterList.Remove(thisParameter)
                                'Now change the value in the SelectedParameterList
                                If dgCellTemp.ColumnIndex = 1 Then
                                    thisParameter.InstanceOrType = dgCellTemp.Value.ToString

                                ElseIf dgCellTemp.ColumnIndex = 2 Then
                                    thisParameter.GroupUnder = dgCellTemp.Value.ToString()

                                ElseIf dgCellTemp.ColumnIndex = 7 Then
                                    thisParameter.Visible = dgCellTemp.Value.ToString

                                ElseIf dgCellTemp.ColumnIndex = 5 Then
                                    thisParameter.GroupName = dgCellTemp.Value.ToString

                                ElseIf dgCellTemp.ColumnIndex = 8 Then
                                    If dgCellTemp.Value Is Nothing Then thisParameter.ParamToReplace = "" Else thisParameter.ParamToReplace = dgCellTemp.Value.ToString

                                ElseIf dgCellTemp.ColumnIndex = 9 Then
                                    If dgCellTemp.Value Is Nothing Then thisParameter.MapToElecConnector = "" Else thisParameter.MapToElecConnector = dgCellTemp.Value.ToString

                                ElseIf dgCellTemp.ColumnIndex = 10 Then
                                    If dgCellTemp.Value Is Nothing Then thisParameter.Data = "" Else thisParameter.Data = dgCellTemp.Value.ToString

                                ElseIf dgCellTemp.ColumnIndex = 11 Then
                                    If dgCellTemp.Value Is Nothing Then thisParameter.Formula = "" Else thisParameter.Formula = dgCellTemp.Value.ToString

                                End If
                                SelectedParameterList.Add(thisParameter)

                            End If
                        Next
                        ' Commits the current cell's pending edit so its stored value matches the
                        ' value just copied to the other cells.
                        SelectedParamsDataGrid.CommitEdit(DataGridViewDataErrorContexts.Commit)

                    End If
                End If
            End If
        Catch ex As Exception
            ' All errors end the handler quietly, including a Nothing selected before any click.
            Dim msg As String = ""
        End Try
    End Sub

    ''' <summary>
    ''' Process.Start passes the address to the shell, which opens the user guide in the default
    ''' handler. If that fails, a message tells the user where to find the documentation.
    ''' </summary>
    Private Sub ViewUserGuideButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewUserGuideButton.Click
        Try
            System.Diagnostics.Process.Start("www.toolsuite.example/files/ToolsForRevitUserGuide.pdf")
        Catch ex As Exception
            MsgBox("Unable to open document.  Please go to www.toolsuite.example and click on the Documentation page.", , "Web error")
        End Try
    End Sub

    ''' <summary>
    ''' The open dialog is used as a folder picker. Name validation and the existence check are off,
    ''' and a placeholder file name lets the user accept a folder. Only the directory of the
    ''' returned path is used. Every .rfa file in it, and optionally in its subfolders, is opened,
    ''' updated and saved.
    ''' </summary>
    Private Sub ProcessFolderOfFamiliesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProcessFolderOfFamiliesButton.Click
        Try
            If SelectedParamsDataGrid.Rows.Count = 0 Then
                MsgBox("No parameters are selected.", , "Select Parameters")
                Exit Sub
            End If
            Dim MyDlg As New OpenFileDialog
            MyDlg.CheckPathExists = True
            MyDlg.ShowReadOnly = False
            MyDlg.ReadOnlyChecked = True
            MyDlg.CheckFileExists = False
            MyDlg.ValidateNames = False
            MyDlg.FileName = "[CURRENT FOLDER]"
            MyDlg.Filter = "Folders Only|Folders"
            Dim iDO As DialogResult = MyDlg.ShowDialog

            If iDO = Windows.Forms.DialogResult.OK Then
                Dim fileNow As New FileInfo(MyDlg.FileName)
                Dim MyStartingDirectory As DirectoryInfo = fileNow.Directory
                Dim MyCancelDialogResult As DialogResult = MessageBox.Show("Would you like to include sub-folders as well?", "Process Sub-Folders?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                Dim RevitFiles As System.IO.FileInfo()
                If MyCancelDialogResult = Windows.Forms.DialogResult.Yes Then
                    RevitFiles = MyStartingDirectory.GetFiles("*.rfa", SearchOption.AllDirectories)
                Else
                    RevitFiles = MyStartingDirectory.GetFiles("*.rfa", SearchOption.TopDirectoryOnly)
                End If

                If RevitFiles.Length = 0 Then
                    MsgBox("No families exist in selected folder", , "Missing Families")
                    Exit Sub
                Else
                    ProgressBar1.Maximum = RevitFiles.Length
                    ProgressBar1.Value = 0
                    ProgressBar1.Visible = True
                    HasCancelled = False
                    ProgressCancelButton.Visible = ProgressBar1.Visible

                    Dim NewPath As String = ""
                    Dim OpenDoc As Document
                    For Each fiNow In RevitFiles
                        If HasCancelled Then
                            HasCancelled = False
                            MsgBox("User Cancelled.", , "Cancelled")
                            Exit For
                        End If
                        Try
                            NewPath = fiNow.FullName
                            Try
                                ' Skips numbered backup copies, such as "Door.0001.rfa", whose
                                ' last nine characters begin with ".00". GoTo still reaches
                                ' NextLoop, so the progress bar advances.
                                If NewPath.Length > 9 AndAlso _
                            NewPath.Substring(NewPath.Length - 9, 3) = ".00" Then GoTo NextLoop
                            Catch ex As Exception
                            End Try

                            ' Opening fails for files that cannot be read or upgraded. The inner
                            ' Catch reports the error and moves on to the next file.
                            OpenDoc = MyApp.Application.OpenDocumentFile(NewPath)

                            If OpenDoc.IsFamilyDocument Then
                                Try
                                    SetFamilyDocumentParameters(OpenDoc, SelectedParameterList)
                                Catch ex As Exception
                                    If NewPath <> MyApp.ActiveUIDocument.Document.PathName Then OpenDoc.Close(False)
                                    Throw
                                End Try
                            End If
                            ' Every opened file except the active document is closed with save set
                            ' to True, which writes the parameter changes to disk. The active
                            ' document stays open.
                            If NewPath <> MyApp.ActiveUIDocument.Document.PathName Then
                                Try
                                    OpenDoc.Close(True)
                                Catch ex As Exception
                                    MsgBox("Unable to save family '" & NewPath & "'.  Error: " & ex.Message, , "File Not Saved")
                                End Try
                            End If
                        Catch ex As Exception
                            MsgBox("Cannot complete changes.  Please verify that the family is editable or cancel and try again.  Error: " & ex.Message)
                        End Try

' Each file advances the bar exactly once, whether it was processed, skipped or failed, so Value
' never exceeds Maximum.
NextLoop:
                        ProgressBar1.Value += 1
                        Me.Refresh()
                        ' DoEvents lets the form handle clicks between files, such as the cancel
                        ' button, which is checked at the top of the next pass.
                        Windows.Forms.Application.DoEvents()
                    Next
                    ProgressBar1.Value = 0
                    ProgressBar1.Visible = False
                    ProgressCancelButton.Visible = ProgressBar1.Visible
                    MsgBox("Done Setting Parameters", , "Parameter Scheduler")
                End If
            End If
        Catch ex As Exception
            MsgBox("Cannot complete changes.  Please verify that the family is editable or cancel and try again.  Error: " & ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Applies the grid's parameters to the selection. Family instances open their family with
    ''' EditFamily, are updated and loaded back into the project. Other elements are updated per
    ''' category in the project. FamilyList ensures each family string and each category name is
    ''' processed only once.
    ''' </summary>
    Private Sub AddToSelectedElementsButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddToSelectedElementsButton.Click
        Try
            If SelectedParamsDataGrid.Rows.Count = 0 Then
                MsgBox("No parameters are selected.", , "Select Parameters")
                Exit Sub
            End If
            Dim myElems As ElementSet = MyUIDoc.Selection.Elements
            If myElems.Size = 0 Then
                MsgBox("No elements are selected.", , "Select Elements")
                Exit Sub
            Else
                Dim FamilyList As New List(Of String)
                ProgressBar1.Maximum = myElems.Size
                ProgressBar1.Value = 0
                ProgressBar1.Visible = True
                HasCancelled = False
                ProgressCancelButton.Visible = ProgressBar1.Visible
                For Each myElem As Element In myElems
                    If HasCancelled Then
                        HasCancelled = False
                        MsgBox("User Cancelled.", , "Cancelled")
                        Exit For
                    End If
                    Dim myFamySymbol As FamilyInstance = TryCast(myElem, FamilyInstance)
                    If Not myFamySymbol Is Nothing Then
                        Dim MyFamyString As String = New GeneralTools().GetFamilyStringFromElement(myElem, MyDoc)
                        If FamilyList.Contains(MyFamyString) Then
                            GoTo NextLoop
                        Else
                            ' The edited family copy is loaded back with LoadFamilyOption, which
                            ' decides how existing family and parameter values are treated on
                            ' reload.
                            Dim OpenDoc As Document = MyDoc.EditFamily(myFamySymbol.Symbol.Family)
                            Try
                                SetFamilyDocumentParameters(OpenDoc, SelectedParameterList)
                                Dim MyLoadOption As IFamilyLoadOptions = New LoadFamilyOption
                                OpenDoc.LoadFamily(MyDoc, MyLoadOption)
                            Catch ex As Exception
                                OpenDoc.Close(False)
                                Throw
                            End Try
                            ' Closed without saving because LoadFamily has already pushed the
                            ' changes into the project. The temporary family document is not
                            ' needed afterwards.
                            OpenDoc.Close(False)
                            FamilyList.Add(MyFamyString)
                        End If
                    Else
                        ' An element with no Category throws here, and that element is skipped
                        ' without a message.
                        Try
                            If FamilyList.Contains(myElem.Category.Name) Then
                                GoTo NextLoop
                            Else
                                SetProjectDocumentParametersForCategory(MyDoc, myElem.Category)
                                FamilyList.Add(myElem.Category.Name)

                            End If

                        Catch ex As Exception
                            If myElem.Category IsNot Nothing Then MsgBox("Cannot set parameters for category '" & myElem.Category.Name & "'.  Error: " & ex.Message)
                        End Try

                    End If
NextLoop:
                    ProgressBar1.Value += 1
                    Me.Refresh()
                    Windows.Forms.Application.DoEvents()
                Next

                ProgressBar1.Value = 0
                ProgressBar1.Visible = False
                ProgressCancelButton.Visible = ProgressBar1.Visible
                MsgBox("Done Setting Parameters", , "Parameter Scheduler")
            End If
        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Shows the schedule list enabled and hides the family controls. If no schedule is selected,
    ''' selecting the first one raises SelectedIndexChanged, which reloads the grid. Otherwise the
    ''' grid is reloaded directly, so it refreshes once either way.
    ''' </summary>
    Private Sub ScheduledParamsRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ScheduledParamsRadioButton.CheckedChanged
        If Not DoneInitializing Then Exit Sub
        If ScheduledParamsRadioButton.Checked Then
            ListBoxSchedules.Enabled = True
            SetScheduledElementsButton.Enabled = ListBoxSchedules.Enabled
            ListBoxSchedules.Visible = True
            SetScheduledElementsButton.Visible = True
            SetSelectedFamiliesButton.Visible = False
            SelectedFamiliesListBox.Visible = False
            ExtractFormulasCheckBox.Visible = SelectedFamiliesListBox.Visible
            ExtractValuesCheckBox.Visible = SelectedFamiliesListBox.Visible
            If ListBoxSchedules.Items.Count > 0 Then
                If ListBoxSchedules.SelectedIndex < 0 Then
                    ListBoxSchedules.SetSelected(0, True)
                Else
                    GetCurrentParameterListFromSelectedSchedules()
                    FillListFromCurrentParameterList()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Keeps the schedule list visible but disabled, then loads parameters from the current project
    ''' document.
    ''' </summary>
    Private Sub ProjectParamsRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ProjectParamsRadioButton.CheckedChanged
        If Not DoneInitializing Then Exit Sub
        If ProjectParamsRadioButton.Checked Then
            ListBoxSchedules.Enabled = False
            SetScheduledElementsButton.Enabled = ListBoxSchedules.Enabled
            ListBoxSchedules.Visible = True
            SetScheduledElementsButton.Visible = True
            SetSelectedFamiliesButton.Visible = False
            SelectedFamiliesListBox.Visible = False
            ExtractFormulasCheckBox.Visible = SelectedFamiliesListBox.Visible
            ExtractValuesCheckBox.Visible = SelectedFamiliesListBox.Visible
            GetCurrentParameterListFromCurrentDoc()
            FillListFromCurrentParameterList()
        End If

    End Sub

    ''' <summary>
    ''' Unlike the radio handlers, this does not check DoneInitializing, so any selection change
    ''' reloads the grid.
    ''' </summary>
    Private Sub ListBoxSchedules_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBoxSchedules.SelectedIndexChanged
        GetCurrentParameterListFromSelectedSchedules()
        FillListFromCurrentParameterList()
    End Sub

    ''' <summary>
    ''' Rebuilds the family list from the current Revit selection and selects every item while
    ''' DoneInitializing is False. It then loads parameters from the selected elements once.
    ''' </summary>
    Private Sub SelectedElemsRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectedElemsRadioButton.CheckedChanged
        If Not DoneInitializing Then Exit Sub
        If SelectedElemsRadioButton.Checked Then
            ListBoxSchedules.Enabled = False
            SetScheduledElementsButton.Enabled = ListBoxSchedules.Enabled
            ListBoxSchedules.Visible = False
            SetScheduledElementsButton.Visible = False
            SetSelectedFamiliesButton.Visible = True
            SelectedFamiliesListBox.Visible = True
            ExtractFormulasCheckBox.Visible = SelectedFamiliesListBox.Visible
            ExtractValuesCheckBox.Visible = SelectedFamiliesListBox.Visible
            DoneInitializing = False
            FillSelectedFamiliesListboxFromSelection()
            For i As Integer = 0 To SelectedFamiliesListBox.Items.Count - 1
                SelectedFamiliesListBox.SetSelected(i, True)
            Next
            DoneInitializing = True
            GetCurrentParameterListFromSelectedElements()
            FillListFromCurrentParameterList()
        End If
    End Sub

    ''' <summary>
    ''' Lists each distinct family string in the current selection. Elements whose string lookup
    ''' throws are left out. An empty selection leaves the list cleared.
    ''' </summary>
    Private Sub FillSelectedFamiliesListboxFromSelection()
        SelectedFamiliesListBox.Items.Clear()
        Dim myElems As ElementSet = MyUIDoc.Selection.Elements
        If myElems.Size = 0 Then Exit Sub
        For Each myElem As Element In myElems
            Try
                Dim MyFamyString As String = New GeneralTools().GetFamilyStringFromElement(myElem, MyDoc)
                If Not SelectedFamiliesListBox.Items.Contains(MyFamyString) Then SelectedFamiliesListBox.Items.Add(MyFamyString)


            Catch ex As Exception

            End Try
        Next

    End Sub

End Class
