Imports Microsoft.Office.Interop
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB


Partial Public Class PSched2
    Inherits System.Windows.Forms.Form


    Private Sub ReadTextTemplateToArray()
        Dim aItem As ParameterInfo
        ' This flag is declared above the label, so the GoTo at the bottom keeps it True and the
        ' defaults can be restored at most once per call.
        Dim TryAgain As Boolean = False
TryAgain:
        WaitLabel.Visible = True
        ' Both lists are cleared at each start and restart, so a file read after defaults are
        ' restored does not mix with partial results.
        AllParametersFromTemplateList.Clear()
        CurrentTemplateList.Clear()
        If Not System.IO.File.Exists(MyTemplatesFilePath) Then
            MsgBox("Unable to find schedules template: " & MyTemplatesFilePath, MsgBoxStyle.OkOnly, "Missing Schedules Template")
            WaitLabel.Visible = False
            Exit Sub
        End If
        LastReadTemplateFile = MyTemplatesFilePath
        Dim AllText As New List(Of String)
        ' The whole file is read into memory. A read error here is not inside any Try, so it
        ' reaches the caller.
        Dim allLines() As String = System.IO.File.ReadAllLines(MyTemplatesFilePath)
        AllText.AddRange(allLines)
        Dim TempStr() As String
        Dim j As Integer
        Dim AlreadyContains As Boolean

        Try
            For j = 1 To AllText.Count - 1 'first line is headers
                Try
                    aItem = New ParameterInfo
                    If Trim(AllText(j)) = "" Then Continue For
                    ' Columns 0 to 11 are required. A missing one throws IndexOutOfRange, which
                    ' the Catch below turns into a skipped line or a reset to defaults.
                    TempStr = AllText(j).Split(ControlChars.Tab)
                    aItem.TemplateName = TempStr(0)
                    aItem.GUID = TempStr(1)
                    aItem.Name = TempStr(2)
                    aItem.DataType = TempStr(3)
                    aItem.GroupNumber = TempStr(4)
                    aItem.GroupName = TempStr(5)
                    aItem.Visible = TempStr(6)
                    ' Visible becomes "1" or "0": "true" or "TRUE" gives "1", "false" gives "0",
                    ' an empty value gives "1", and any other text is kept as it is.
                    If aItem.Visible.ToLower = "true" Then
                        aItem.Visible = "1"
                    ElseIf aItem.Visible.ToLower = "false" Then
                        aItem.Visible = "0"
                    End If
                    If aItem.Visible = "" Then aItem.Visible = "1"
                    aItem.InstanceOrType = TempStr(7)
                    aItem.GroupUnder = TempStr(8)
                    ' Display names become upper-case tokens and "true" or "false" become an empty
                    ' string. Unmatched values keep their case here, while the Excel reader
                    ' upper-cases them first.
                    If aItem.GroupUnder.ToLower = "true" Then
                        aItem.GroupUnder = ""
                    ElseIf aItem.GroupUnder.ToLower = "electrical - loads" Then
                        aItem.GroupUnder = "ELECTRICAL_LOADS"
                    ElseIf aItem.GroupUnder.ToLower = "mechanical - airflow" Then
                        aItem.GroupUnder = "MECHANICAL_AIRFLOW"
                    ElseIf aItem.GroupUnder.ToLower = "mechanical - loads" Then
                        aItem.GroupUnder = "MECHANICAL_LOADS"
                    ElseIf aItem.GroupUnder.ToLower = "identity data" Then
                        aItem.GroupUnder = "IDENTITY_DATA"
                    ElseIf aItem.GroupUnder.ToLower = "false" Then
                        aItem.GroupUnder = ""
                    End If
                    aItem.Source = TempStr(9)
                    aItem.ParamToReplace = TempStr(10)
                    aItem.MapToElecConnector = TempStr(11)
                    If aItem.MapToElecConnector.ToLower = "true" Then
                        aItem.MapToElecConnector = "1"
                    ElseIf aItem.MapToElecConnector.ToLower = "false" Then
                        aItem.MapToElecConnector = "0"
                    End If
                    ' An empty connector flag defaults to "0", the opposite of Visible's default
                    ' of "1".
                    If aItem.MapToElecConnector = "" Then aItem.MapToElecConnector = "0"
                    ' Columns 12 to 14 are optional. The swallowed index error lets older lines
                    ' with only 12 columns load.
                    Try
                        aItem.Data = TempStr(12)
                    Catch ex As Exception

                    End Try
                    Try
                        aItem.Formula = TempStr(13)
                    Catch ex As Exception

                    End Try
                    Try
                        aItem.SortOrder = TempStr(14)
                    Catch ex As Exception

                    End Try

                    'make old template versions compatible with new versions
                    If Not SPFilesListFromTemplate.Contains(aItem.Source) Then SPFilesListFromTemplate.Add(aItem.Source)

                    'add items to dropdown selectiondrop box
                    AlreadyContains = False
                    ' The match is case-insensitive, so a path already listed with different
                    ' casing is not added twice.
                    For Each anItem As String In SPFilePathBox.Items()
                        If anItem.ToLower = aItem.Source.ToLower Then
                            AlreadyContains = True
                            Exit For
                        End If
                    Next
                    ' Only sources ending in lower-case ".txt" reach the dropdown, because
                    ' EndsWith is case-sensitive. "Shared.TXT" would be left out.
                    If Not AlreadyContains And aItem.Source.EndsWith(".txt") Then SPFilePathBox.Items.Add(aItem.Source)

                    If Not CurrentTemplateList.Contains(aItem.TemplateName) Then CurrentTemplateList.Add(aItem.TemplateName)

                    AllParametersFromTemplateList.Add(aItem)

                Catch ex As Exception
                    ' Only a failure on the first data line, and only once, counts as an
                    ' unreadable file. A bad later line is reported and skipped.
                    If j = 1 And Not TryAgain Then
                        TryAgain = True
                        ' Replaces the five-character extension. For example, "C:\T\Sched.rfps"
                        ' becomes "C:\T\Sched_Backup.rfps", and an older backup there is
                        ' overwritten.
                        Dim backupFileName As String = MyTemplatesFilePath.Substring(0, MyTemplatesFilePath.Length - 5) & "_Backup.rfps"
                        System.IO.File.Copy(MyTemplatesFilePath, backupFileName, True)
                        ' The embedded default templates overwrite the user's file before the jump
                        ' back rereads it.
                        Dim MyDefaultTemplates() As Byte = My.Resources.ParameterSchedulerTemplates
                        System.IO.File.WriteAllBytes(MyTemplatesFilePath, MyDefaultTemplates)
                        GoTo TryAgain
                    Else
                        MsgBox("Error reading line " & j + 1 & " of templates file: " & _
                               MyTemplatesFilePath & " .  This line will be skipped." & vbCrLf & vbCrLf & _
                               "Contents of entry with error: " & AllText(j) & vbCrLf & vbCrLf & ex.Message,
                               MsgBoxStyle.OkOnly, "Templates Read Error")
                    End If
                End Try
            Next
            ' The list box is rebuilt only after all lines are parsed. Selecting item 0 raises
            ' SelectedIndexChanged, which fills the grid only when DoneInitializing is True.
            ScheduleTypeListBox.Items.Clear()
            For Each aStr0 As String In CurrentTemplateList
                ScheduleTypeListBox.Items.Add(aStr0)
            Next
            If ScheduleTypeListBox.Items.Count > 0 Then ScheduleTypeListBox.SetSelected(0, True)

        Catch ex As Exception
            ' This outer catch covers the list-box refill. Errors on single lines are handled
            ' inside the loop.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Templates Read Error")
        End Try

        WaitLabel.Visible = False

    End Sub


    Private Sub ReadExcelTemplateToArray()
        Dim aItem As ParameterInfo

        'This Sub reads an Excel Spreadsheet and add data to AllParametersFromTemplate

        WaitLabel.Visible = True
        AllParametersFromTemplateList.Clear()
        CurrentTemplateList.Clear()
        If Not System.IO.File.Exists(MyTemplatesFilePath) Then
            MsgBox("Unable to find schedules template: " & MyTemplatesFilePath, MsgBoxStyle.OkOnly, "Missing Schedules Template")
            WaitLabel.Visible = False
            Exit Sub
        End If
        LastReadTemplateFile = MyTemplatesFilePath
        ' The row loop below relies on InitializeExcel having set mExcelWorksheet and
        ' mExcelApplication for this path.
        InitializeExcel(MyTemplatesFilePath, True)


        Dim i, j, Row As Integer
        Dim AlreadyContains As Boolean
        Dim RowsRead As Boolean = False

        Try
            ' Minimizing is best effort, and any failure is ignored. Activate then returns focus
            ' to this form.
            mExcelApplication.WindowState = Excel.XlWindowState.xlMinimized
        Catch ex As Exception

        End Try

        Me.Activate()

        j = 0
        i = 0
        ' Row 2 is the first data row under the header, and i counts data rows. For example, with
        ' data in A2 to A40 and A41 empty, 39 rows are read.
        Row = 2
        Try
            ' Reading stops at the first row with an empty column A. An empty cell returns
            ' Nothing, which ConvertToString maps to "", so any rows after a blank row are
            ' ignored.
            While ConvertToString(mExcelWorksheet.Range("A" & (i + Row)).Value) <> ""
                If HasCancelled = True Then Exit While
                aItem.TemplateName = ConvertToString(mExcelWorksheet.Range("A" & (i + Row)).Value)
                If Not CurrentTemplateList.Contains(aItem.TemplateName) Then CurrentTemplateList.Add(aItem.TemplateName)
                aItem.GUID = ConvertToString(mExcelWorksheet.Range("B" & (i + Row)).Value)
                aItem.Name = ConvertToString(mExcelWorksheet.Range("C" & (i + Row)).Value)
                aItem.DataType = ConvertToString(mExcelWorksheet.Range("D" & (i + Row)).Value)
                aItem.GroupNumber = ConvertToString(mExcelWorksheet.Range("E" & (i + Row)).Value)
                aItem.GroupName = ConvertToString(mExcelWorksheet.Range("F" & (i + Row)).Value)
                aItem.Visible = ConvertToString(mExcelWorksheet.Range("G" & (i + Row)).Value)
                If aItem.Visible.ToLower = "true" Then
                    aItem.Visible = "1"
                ElseIf aItem.Visible.ToLower = "false" Then
                    aItem.Visible = "0"
                End If
                If aItem.Visible = "" Then aItem.Visible = "1"
                aItem.InstanceOrType = ConvertToString(mExcelWorksheet.Range("H" & (i + Row)).Value)
                ' The value is upper-cased before matching. The comparisons use ToLower, so
                ' display names still match, and unmatched values are stored in upper case.
                aItem.GroupUnder = ConvertToString(mExcelWorksheet.Range("I" & (i + Row)).Value).ToUpper
                If aItem.GroupUnder.ToLower = "true" Then
                    aItem.GroupUnder = ""
                ElseIf aItem.GroupUnder.ToLower = "electrical - loads" Then
                    aItem.GroupUnder = "ELECTRICAL_LOADS"
                ElseIf aItem.GroupUnder.ToLower = "mechanical - airflow" Then
                    aItem.GroupUnder = "MECHANICAL_AIRFLOW"
                ElseIf aItem.GroupUnder.ToLower = "mechanical - loads" Then
                    aItem.GroupUnder = "MECHANICAL_LOADS"
                ElseIf aItem.GroupUnder.ToLower = "identity data" Then
                    aItem.GroupUnder = "IDENTITY_DATA"
                ElseIf aItem.GroupUnder.ToLower = "false" Then
                    aItem.GroupUnder = ""
                End If
                aItem.Source = ConvertToString(mExcelWorksheet.Range("J" & (i + Row)).Value)
                'make old template versions compatible with new versions
                If Not SPFilesListFromTemplate.Contains(aItem.Source) Then SPFilesListFromTemplate.Add(aItem.Source)

                'add items to dropdown selectiondrop box
                AlreadyContains = False
                For Each anItem As String In SPFilePathBox.Items()
                    If anItem.ToLower = aItem.Source.ToLower Then
                        AlreadyContains = True
                        Exit For
                    End If
                Next
                If Not AlreadyContains And aItem.Source.EndsWith(".txt") Then SPFilePathBox.Items.Add(aItem.Source)

                aItem.ParamToReplace = ConvertToString(mExcelWorksheet.Range("K" & (i + Row)).Value)
                aItem.MapToElecConnector = ConvertToString(mExcelWorksheet.Range("L" & (i + Row)).Value)
                If aItem.MapToElecConnector.ToLower = "true" Then
                    aItem.MapToElecConnector = "1"
                ElseIf aItem.MapToElecConnector.ToLower = "false" Then
                    aItem.MapToElecConnector = "0"
                End If
                If aItem.MapToElecConnector = "" Then aItem.MapToElecConnector = "0"
                ' Columns M to O are wrapped like the text reader's optional columns, so a failed
                ' cell read does not stop the row.
                Try
                    aItem.Data = ConvertToString(mExcelWorksheet.Range("M" & (i + Row)).Value)
                Catch ex As Exception

                End Try
                Try
                    aItem.Formula = ConvertToString(mExcelWorksheet.Range("N" & (i + Row)).Value)
                Catch ex As Exception

                End Try
                Try
                    aItem.SortOrder = ConvertToString(mExcelWorksheet.Range("O" & (i + Row)).Value)
                Catch ex As Exception

                End Try
                AllParametersFromTemplateList.Add(aItem)
                i = i + 1
            End While
            RowsRead = True

            ScheduleTypeListBox.Items.Clear()
            For Each aStr0 As String In CurrentTemplateList
                ScheduleTypeListBox.Items.Add(aStr0)
            Next
            If ScheduleTypeListBox.Items.Count > 0 Then ScheduleTypeListBox.SetSelected(0, True)

            Try
                ' The workbook window is made visible again before closing. A failure here is
                ' ignored.
                mExcelWorkbook.Windows(1).Visible = True
            Catch ex As Exception

            End Try

            mExcelApplication.ScreenUpdating = True
            ' Close(False) discards changes. Excel quits only when no other workbooks remain open,
            ' so workbooks the user already had open stay open.
            mExcelWorkbook.Close(False)
            mExcelWorkbook = Nothing
            If mExcelApplication.Workbooks.Count = 0 Then
                mExcelApplication.Quit()
                mExcelApplication = Nothing
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            If mExcelWorkbook IsNot Nothing Then
                Try
                    mExcelApplication.ScreenUpdating = True
                    mExcelWorkbook.Close(False)
                    mExcelWorkbook = Nothing
                    If mExcelApplication.Workbooks.Count = 0 Then
                        mExcelApplication.Quit()
                        mExcelApplication = Nothing
                    End If
                Catch ex2 As Exception

                End Try
            End If
        End Try

        If Not RowsRead Then
            WaitLabel.Visible = False
            Exit Sub
        End If

        ' The workbook's path is kept for the backup and delete steps. For example, "C:\T\Sched.xlsx"
        ' becomes "C:\T\Sched.rfps" as the new active path.
        Dim tempStr2 As String = MyTemplatesFilePath
        MyTemplatesFilePath = System.IO.Path.ChangeExtension(MyTemplatesFilePath, ".rfps")


        ' The flag is lowered so that handlers guarded by it do not react while the new path is
        ' added and shown.
        DoneInitializing = False
        CurrentTemplateFileBox.Items.Add(MyTemplatesFilePath)
        CurrentTemplateFileBox.Text = MyTemplatesFilePath
        DoneInitializing = True
        ' Runs after MyTemplatesFilePath already points at the .rfps path and the rows are in
        ' AllParametersFromTemplateList.
        TransferAllParametersToText()

        Dim SettingsFileName As String = RFToolsFilesPath & "RFSettings.ini"
        ' Stores the .rfps path under the ParameterSchedulerTemplatePath key in RFSettings.ini.
        FileRoutines.WriteorCreateValueAndIni(SettingsFileName, "ParameterSchedulerTemplatePath", MyTemplatesFilePath)

        ' The spreadsheet is copied to "<name>_Backup.<its extension>" before it is deleted. A failed delete
        ' is ignored, so the original may remain.
        System.IO.File.Copy(tempStr2, System.IO.Path.ChangeExtension(tempStr2, Nothing) & "_Backup" & System.IO.Path.GetExtension(tempStr2), True)
        Try
            System.IO.File.Delete(tempStr2)
        Catch ex As Exception

        End Try

        MsgBox("Your template file has been converted from Excel to a text based file for increased performance.", MsgBoxStyle.OkOnly, "Template Converted")

        WaitLabel.Visible = False

    End Sub

    ''' <summary>
    ''' Turns an Excel cell value into text. Nothing, which Excel returns for empty cells, becomes
    ''' "". Other values go through CStr, so the number 3.0 becomes "3".
    ''' </summary>
    Private Function ConvertToString(ByVal MyObject As Object) As String
        Dim aStr As String
        aStr = ""
        If MyObject Is Nothing Then Return aStr
        Return CStr(MyObject)
    End Function


    Private Sub ScheduleTypeListBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScheduleTypeListBox.SelectedIndexChanged
        ' Skipped while the form is loading so that selecting item 0 during a template read does
        ' not rebuild the grid early.
        If Not DoneInitializing Then Exit Sub
        SetCurrentParamsFromSelectedTemplate()
        FillListFromCurrentParameterList()
    End Sub


    ''' <summary>
    ''' Keeps only rows whose TemplateName exactly matches the selected item, with case-sensitive
    ''' comparison. When nothing is selected, CurrentParameterList is left empty.
    ''' </summary>
    Private Sub SetCurrentParamsFromSelectedTemplate()
        Dim aTempItem As ParameterInfo

        CurrentParameterList.Clear()
        NoFoundParametersLabel.Visible = False
        If ScheduleTypeListBox.SelectedItem Is Nothing Then Exit Sub
        For Each aTempItem In AllParametersFromTemplateList
            If aTempItem.TemplateName = ScheduleTypeListBox.SelectedItem.ToString Then CurrentParameterList.Add(aTempItem)
        Next
    End Sub

    ''' <summary>
    ''' The dropdown widens to fit its longest item and never shrinks below its current
    ''' DropDownWidth. When there are more items than MaxDropDownItems, the scrollbar width is added
    ''' so text is not hidden.
    ''' </summary>
    Private Sub SPFilePathBox_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SPFilePathBox.DropDown
        ' introduce variables.
        Dim Width As Integer = SPFilePathBox.DropDownWidth
        Dim g As Graphics = SPFilePathBox.CreateGraphics()
        Dim Font As System.Drawing.Font = SPFilePathBox.Font

        Dim vertScrollBarWidth As Integer = If((SPFilePathBox.Items.Count > SPFilePathBox.MaxDropDownItems), SystemInformation.VerticalScrollBarWidth, 0)

        For Each s As String In SPFilePathBox.Items
            Dim newWidth As Integer = CInt(g.MeasureString(s, Font).Width) + vertScrollBarWidth
            If Width < newWidth Then
                Width = newWidth
            End If
        Next

        g.Dispose()
        SPFilePathBox.DropDownWidth = Width
    End Sub

    Private Sub SPFilePathBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SPFilePathBox.SelectedIndexChanged
        ' Ignored during initialization. Otherwise the chosen file's parameters replace the grid
        ' contents.
        If Not DoneInitializing Then Exit Sub

        GetCurrentParameterListFromSPFile(SPFilePathBox.Text)


        FillListFromCurrentParameterList()

    End Sub


    Private Sub AddToListButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddToListButton.Click
        ' EraseFirst is False, so each click adds to earlier choices instead of replacing them.
        TransferSelectedCurrentParamsToSelectedParamsList(False)
        TransferSelectedListToSelectedGrid(False)
    End Sub

    Private Sub TransferSelectedCurrentParamsToSelectedParamsList(ByVal EraseFirst As Boolean)
        If EraseFirst Then
            SelectedParameterList.Clear()
        End If

        Dim aRow As DataGridViewRow
        Dim aGUID, aName As String
        Dim i As Integer
        Dim aRowCount As Integer = SPListDataGrid.SelectedRows.Count

        ' Nothing is added when no grid rows are selected.
        If aRowCount = 0 Then Exit Sub
        'add selected params in dataGridView in list
        For i = aRowCount - 1 To 0 Step -1
            aRow = SPListDataGrid.SelectedRows(i)
            aGUID = aRow.Cells(2).Value.ToString
            aName = aRow.Cells(0).Value.ToString
            ' A non-shared parameter has no GUID to match, so it is matched by name. It is skipped
            ' when a selected parameter has the same name. Otherwise the first entry with that
            ' name is given a new GUID and added.
            If aGUID = "<Not Shared>" Then
                For Each aParam As ParameterInfo In SelectedParameterList
                    If aName = aParam.Name Then GoTo nextRowNew
                Next
                For Each aParam As ParameterInfo In CurrentParameterList
                    If aParam.Name = aName Then
                        aParam.ParamToReplace = aName
                        Dim aGUIDStr As String = GetNewGUIDForParamInfo(aParam)
                        If aGUIDStr = "" Then GoTo nextRowNew
                        aParam.GUID = aGUIDStr
                        SelectedParameterList.Add(aParam) 'removes gist of user choice if multiple occurences of same schedule name - must do better
                        ' Jumps past the GUID search, which a "<Not Shared>" row must not enter.
                        GoTo nextRowNew
                    End If
                Next
            End If
            ' Only the first parameter with the row's GUID is considered. It is dropped when its
            ' GUID is already selected.
            For Each aParam As ParameterInfo In CurrentParameterList
                If aParam.GUID = aGUID Then
                    Dim FoundAlready As Boolean = False
                    For Each aParam2 As ParameterInfo In SelectedParameterList
                        If aParam.GUID = aParam2.GUID Then
                            FoundAlready = True
                            Exit For
                        End If
                    Next
                    If FoundAlready Then Exit For
                    ' In template mode the parameter is added only if it belongs to the selected
                    ' template. In shared-parameter-file mode it is added directly.
                    If ScheduleTemplatesRadioButton.Checked Then
                        If aParam.TemplateName = ScheduleTypeListBox.SelectedItem.ToString Then SelectedParameterList.Add(aParam) 'removes gist of user choice if multiple occurences of same schedule name - must do better
                    Else 'keeping loop from having to go through twice
                        SelectedParameterList.Add(aParam) 'removes gist of user choice if multiple occurences of same schedule name - must do better
                    End If
                    Exit For 'the within paramlist items loop
                End If
            Next
nextRowNew:
        Next
    End Sub

    Private Function GetNewGUIDForParamInfo(ByVal TempParamInfo As ParameterInfo) As String

        ' GetTempFileName makes a unique path, and appending ".txt" gives a second path next to
        ' it. The Using block creates that file empty and closes it before Revit opens it.
        Dim TempBasePath As String = System.IO.Path.GetTempFileName
        Dim TempLibPath As String = TempBasePath & ".txt"

        Using System.IO.File.Create(TempLibPath)

        End Using

        Dim SPFilename As String

        Dim app As Autodesk.Revit.ApplicationServices.Application = MyDoc.Application
        ' The application's current shared-parameters file is saved here and restored on every
        ' return path below, so the user's setting is kept after the temporary file is used.
        Dim currentSharedParamsFilename As String = app.SharedParametersFilename
        Try
            SPFilename = TempLibPath
            Dim defFile As DefinitionFile = CreateOrAppendSharedParamsFile(app, SPFilename)
            Dim sharedParamName As String = TempParamInfo.Name
            Dim Visible As Boolean
            If TempParamInfo.Visible = "0" Then
                Visible = False
            Else
                Visible = True
            End If
            Dim aDef As String = TempParamInfo.DataType
            Dim paramType As ParameterType = ReturnParameterTypeFromName(aDef)
            Dim groupname As String = TempParamInfo.GroupName
            ' Parameters with no group name are put in a group called "Exported Parameters" in the
            ' temporary file.
            If groupname = "" Then groupname = "Exported Parameters"
            Dim defGroup As DefinitionGroup = GetOrCreateSharedParamsGroup(defFile, groupname)
            Dim def As Definition = GetOrCreateSharedParamDefinition(defGroup, paramType, sharedParamName, True)
            Dim extDef As ExternalDefinition = TryCast(def, ExternalDefinition)
            If extDef IsNot Nothing Then
                app.SharedParametersFilename = currentSharedParamsFilename
                ' The file is new and empty, so the definition is created there and its GUID is
                ' newly generated. That GUID becomes the parameter's shared identifier.
                Return extDef.GUID.ToString
            End If
            app.SharedParametersFilename = currentSharedParamsFilename
            ' A definition that is not an ExternalDefinition, or an exception, gives an empty
            ' string. The caller skips the parameter when that string is empty.
            Return ""
        Catch ex As Exception
            app.SharedParametersFilename = currentSharedParamsFilename
            MsgBox(ex.Message)
            Return ""
        Finally
            Try
                System.IO.File.Delete(TempBasePath)
                System.IO.File.Delete(TempLibPath)
            Catch ex As Exception

            End Try
        End Try

    End Function

End Class
