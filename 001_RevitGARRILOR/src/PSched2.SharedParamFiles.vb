Imports System
Imports System.IO
Imports System.Collections.Generic
Imports System.Text

Imports Forms = System.Windows.Forms
Imports System.Windows.Forms

Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.Attributes

Partial Public Class PSched2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns False without touching anything when Dir finds no such file. Otherwise it applies
    ''' each pair in list order to every line and rewrites the whole file as UTF-16. Because pairs
    ''' run in sequence, text produced by one pair can be matched by a later one: with pairs A→B
    ''' then B→C, an A in the file ends up as C.
    ''' </summary>
    Private Function ReplaceGUIsForSharedParameters(ByVal FileName As String, ByVal GUIDPairs As IList(Of GUIDPair)) As Boolean
        ' Read in file

        Dim FileContent As String(), ListOfLines As List(Of String), Line As Integer

        If Dir(FileName) <> "" Then
            ListOfLines = New List(Of String)
            ' The whole file is held in memory as a list of lines, so every pair can be applied
            ' line by line before a single write.
            FileContent = IO.File.ReadAllLines(FileName)
            ListOfLines.AddRange(FileContent)
            Array.Clear(FileContent, 0, FileContent.Length)

            For Each p As GUIDPair In GUIDPairs
                ' Pairs with an empty GUIDNew are skipped, so a GUID is never replaced with empty
                ' text.
                If p.GUIDNew = "" Then
                Else
                    For Line = 0 To ListOfLines.Count - 1
                        ListOfLines(Line) = ListOfLines(Line).Replace(p.GUIDToFind, p.GUIDNew)
                    Next
                End If
            Next
            FileContent = ListOfLines.ToArray
            ' The file is always written back as UTF-16 (Encoding.Unicode) with a byte order mark,
            ' whatever encoding it had when read.
            IO.File.WriteAllLines(FileName, FileContent, System.Text.Encoding.Unicode)
            Return True
        Else 'File not found
            Return False
        End If
    End Function

    ''' <summary>
    ''' Binds a shared parameter to one category. The caller needs an open transaction, since
    ''' binding changes the document. If a binding with the same name, ignoring case, already covers
    ''' the category, nothing changes and the result only says whether the requested type and
    ''' instance/type kind match. For example, asking for an instance binding where a TypeBinding
    ''' exists gives False. Otherwise it keeps the categories already bound, adds the new one and
    ''' inserts or replaces the binding. Any exception gives False with no message.
    ''' </summary>
    Public Shared Function BindSharedParam(ByVal doc As Document, _
                                           ByVal cat As Category, _
                                           ByVal paramName As String, _
                                           ByVal grpName As String, _
                                           ByVal paramType As ParameterType, _
                                           ByVal visible As Boolean, _
                                           ByVal instanceBinding As Boolean, _
                                           ByVal GroupUnderGroup As BuiltInParameterGroup) As Boolean

        Try
            Dim app As Autodesk.Revit.ApplicationServices.Application = doc.Application
            Dim catSet As CategorySet = app.Create.NewCategorySet
            Dim defFile As DefinitionFile
            Dim defGrp As DefinitionGroup
            Dim def As Definition
            Dim existingDef As Definition = Nothing
            ' Walks every definition-to-binding pair in the document. A later pair with the same
            ' name overwrites existingDef, so the last match is the one reused.
            Dim iter As DefinitionBindingMapIterator = doc.ParameterBindings.ForwardIterator
            While iter.MoveNext
                Dim tmpDef As Definition = iter.Key
                Dim eleBind As ElementBinding = CType(iter.Current, ElementBinding)

                ' Check to see if a parameter with this name is in the Param Bindings
                If (paramName.Equals(tmpDef.Name, StringComparison.CurrentCultureIgnoreCase)) Then
                    ' Remembered so the binding is made on the definition already in the document
                    ' instead of one looked up or created in the shared parameter file.
                    existingDef = tmpDef

                    ' if this parameter is bound to this cat already, need changes  
                    If (eleBind.Categories.Contains(cat)) Then

                        ' for existing binding, param_type & instance/type binding type has to match
                        If paramType <> tmpDef.ParameterType _
                                OrElse (instanceBinding AndAlso eleBind.GetType IsNot GetType(InstanceBinding)) _
                                OrElse (Not instanceBinding AndAlso eleBind.GetType IsNot GetType(TypeBinding)) Then
                            Return False
                        Else
                            Return True
                        End If

                    Else ' not yet bound to the cat
                        ' copy over the cats to the new cat set
                        For Each existingCat As Category In eleBind.Categories
                            ' Existing categories go into the new set, so the rebinding below
                            ' widens the parameter's binding instead of dropping the categories it
                            ' already had.
                            catSet.Insert(existingCat)
                        Next
                    End If
                End If
            End While

            ' The file and group are fetched even when an existing definition will be reused, so
            ' this can create a shared parameter file as a side effect. The helpers report their
            ' own failures with a message box and return Nothing.
            defFile = GetOrCreateSharedParamsFile(app)
            defGrp = GetOrCreateSharedParamsGroup(defFile, grpName)
            If existingDef Is Nothing Then
                def = GetOrCreateSharedParamDefinition(defGrp, paramType, paramName, visible)
            Else
                def = existingDef
            End If

            ' The target category is added last, so the set holds any previously bound categories
            ' plus this one.
            catSet.Insert(cat)

            If instanceBinding Then

                Dim instanceBind As InstanceBinding = Nothing
                instanceBind = app.Create.NewInstanceBinding(catSet)

                ' Insert returns False when the definition is already bound. ReInsert then
                ' replaces that binding with the widened category set, so an unbound parameter and
                ' one bound to other categories both end in True.
                If doc.ParameterBindings.Insert(def, instanceBind, GroupUnderGroup) Then
                    Return True
                ElseIf doc.ParameterBindings.ReInsert(def, instanceBind, GroupUnderGroup) Then
                    Return True
                Else
                    Return False
                End If
            Else  ' type binding
                ' Same insert-then-reinsert sequence as the instance branch, but with a type
                ' binding over the same category set.
                Dim typeBind As TypeBinding = Nothing
                typeBind = app.Create.NewTypeBinding(catSet)

                If doc.ParameterBindings.Insert(def, typeBind, GroupUnderGroup) Then
                    Return True
                ElseIf doc.ParameterBindings.ReInsert(def, typeBind, GroupUnderGroup) Then
                    Return True
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns the application's shared parameter file. If none is configured, it first creates an
    ''' empty file named MyRevitSharedParams.txt in the user's Documents folder and makes it the
    ''' application setting. Failures show a message and return Nothing.
    ''' </summary>
    Public Shared Function GetOrCreateSharedParamsFile(ByVal app As Autodesk.Revit.ApplicationServices.Application) As DefinitionFile
        Dim sharedParamsFilename As String = String.Empty

        Try
            sharedParamsFilename = app.SharedParametersFilename

            ' no shared params file name set, gotta set one
            If String.Empty = sharedParamsFilename Then
                sharedParamsFilename = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\MyRevitSharedParams.txt"

                ' FileMode.Create truncates a file of that name if one already exists in
                ' Documents.
                Dim fs As FileStream = New FileStream(sharedParamsFilename, FileMode.Create, FileAccess.Write)
                Dim outf As StreamWriter = New StreamWriter(fs, System.Text.Encoding.Unicode)
                ' Closing the writer also closes the stream, leaving the created file released
                ' before the application is pointed at it.
                outf.Close()

                app.SharedParametersFilename = sharedParamsFilename
            End If

            Return app.OpenSharedParameterFile
        Catch ex As Exception
            MessageBox.Show("ERROR: Failed to get or create Shared Params File: " + ex.Message)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Points the application at the given file, creating it empty only when it is missing. An
    ''' existing file keeps its contents. This changes the application-wide setting, so later calls
    ''' to GetOrCreateSharedParamsFile open this file.
    ''' </summary>
    Public Shared Function CreateOrAppendSharedParamsFile(ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal filename As String) As DefinitionFile
        Dim FileStream As System.IO.FileStream
        Dim StreamWriter As System.IO.StreamWriter
        Try
            If Not IO.File.Exists(filename) Then

                FileStream = New System.IO.FileStream(filename, FileMode.Create, FileAccess.Write)
                StreamWriter = New System.IO.StreamWriter(FileStream, System.Text.Encoding.Unicode)
                StreamWriter.Close()
            End If
            app.SharedParametersFilename = filename

            Return app.OpenSharedParameterFile
        Catch ex As Exception
            MessageBox.Show("ERROR: Failed to create Shared Params File: " + ex.Message)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Looks the group up by name and creates it only when absent, so repeated calls with one name
    ''' share one group. A Nothing defFile ends in the catch, which shows a message and returns
    ''' Nothing.
    ''' </summary>
    Public Shared Function GetOrCreateSharedParamsGroup(ByVal defFile As DefinitionFile, ByVal grpName As String) As DefinitionGroup
        Try
            Dim defGrp As DefinitionGroup = defFile.Groups(grpName)

            If defGrp Is Nothing Then
                defGrp = defFile.Groups.Create(grpName)
            End If

            Return defGrp
        Catch ex As Exception
            MessageBox.Show(String.Format("ERROR: Failed to get or create Shared Params Group: {0}", ex.Message))
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Looks the definition up by name in the group and creates it only when absent. An existing
    ''' definition is returned as is, so parType and visible take effect only when the definition is
    ''' first created.
    ''' </summary>
    Public Shared Function GetOrCreateSharedParamDefinition(ByVal defGrp As DefinitionGroup, ByVal parType As ParameterType, ByVal parName As String, ByVal visible As Boolean) As Definition
        Try
            Dim def As Definition = defGrp.Definitions(parName)

            If def Is Nothing Then
                def = defGrp.Definitions.Create(parName, parType, visible)
            End If

            Return def
        Catch ex As Exception
            MessageBox.Show(String.Format("ERROR: Failed to get or create Shared Params Definition: {0}", ex.Message))
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Writes every ParameterType name, sorted, one per line (a single-column CSV in UTF-16) to
    ''' RFToolsFilesPath, replacing any earlier export. It then asks the shell to open the file with
    ''' its associated program.
    ''' </summary>
    Private Sub ExportDataTypesToCSV()
        Dim MemberArray() As String
        Dim MemInfo As String

        Dim FileName As String = RFToolsFilesPath & "ParameterDataTypesList.csv"

        Dim fs As FileStream = New FileStream(FileName, FileMode.Create, FileAccess.Write)
        Dim CSVWriter As StreamWriter = New StreamWriter(fs, System.Text.Encoding.Unicode)

        ' gather the parameter types we are interested in
        ' the reflection code needs to be used because in both Revit 2011 and Revit 2012, 
        ' new and/or removed items are possible, and we don't want the code to blow up between versions
        ' when new items (such as EnergyAnalysis group or WaterTreatment data types) are added
        MemberArray = System.Enum.GetNames(GetType(ParameterType))
        Array.Sort(MemberArray)

        For Each MemInfo In MemberArray
            CSVWriter.WriteLine(MemInfo)
        Next
        CSVWriter.Close()

        ' Opening the file is separate from writing it: if the shell cannot open it, the file is
        ' still written and only a message is shown.
        Try
            Dim myProcess As New System.Diagnostics.ProcessStartInfo()
            myProcess.UseShellExecute = True
            myProcess.FileName = FileName
            System.Diagnostics.Process.Start(myProcess)
        Catch er As Exception
            MsgBox("Cannot open File: " & FileName & vbCrLf & "Error: " & er.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Builds a sorted single-column list of parameter group names and writes it as UTF-16. Enum
    ''' names lose their "PG_" text, INVALID is listed as OTHER, and two extra names are added. The
    ''' file is then opened through the shell, as in ExportDataTypesToCSV.
    ''' </summary>
    Private Sub ExportGroupsToCSV()
        Dim MemberArray() As String
        Dim MemInfo As String

        Dim FileName As String = RFToolsFilesPath & "ParameterGroupsList.csv"

        Dim fs As FileStream = New FileStream(FileName, FileMode.Create, FileAccess.Write)
        Dim CSVWriter As StreamWriter = New StreamWriter(fs, System.Text.Encoding.Unicode)

        ' get list of BuiltInParameterGroups into array
        MemberArray = System.Enum.GetNames(GetType(BuiltInParameterGroup))
        Dim MemberLST As New List(Of String)
        ' add special builtInParameterGroups 
        MemberLST.Add("ELECTRICAL_ENGINEERING")
        MemberLST.Add("DIMENSIONS")

        For Each MemInfo In MemberArray

            Dim strResult As String
            ' The check ignores case. Replace removes every "PG_" in the name, so a member named
            ' "PG_ABC" is written as "ABC", while a name without the prefix is written unchanged.
            If MemInfo.ToUpper = "INVALID" Then
                strResult = "OTHER"
            Else
                strResult = MemInfo.Replace("PG_", "")
            End If

            MemberLST.Add(strResult)

        Next


        MemberArray = MemberLST.ToArray

        ' Sorting after renaming keeps OTHER and the added names in alphabetical order with the
        ' rest.
        Array.Sort(MemberArray)


        For Each MemInfo In MemberArray
            CSVWriter.WriteLine(MemInfo)
        Next
        CSVWriter.Close()

        Try
            Dim myProcess As New System.Diagnostics.ProcessStartInfo()
            myProcess.UseShellExecute = True
            myProcess.FileName = FileName
            System.Diagnostics.Process.Start(myProcess)

        Catch er As Exception
            MsgBox("Cannot open File: " & FileName & vbCrLf & "Error: " & er.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Takes the ParameterInfo built from the edited row, removes the matching entry from
    ''' SelectedParameterList, updates the one field tied to the edited column and appends the entry
    ''' again. Edited entries therefore move to the end of the list, and list order can differ from
    ''' grid order. List.Remove matches by Equals. If no equal entry is found, nothing is removed
    ''' and the edited entry is still appended.
    ''' </summary>
    Private Sub SelectedParamsDataGrid_CellEndEdit(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles SelectedParamsDataGrid.CellEndEdit
        ' Used to update info if a cell value changes.  Also check for dups here
        Dim SelectedCell As DataGridViewCell = SelectedParamsDataGrid.CurrentCell
        Dim pi As ParameterInfo
        If SelectedCell Is Nothing Then
            Return
        End If

        ' retrieve data from selected row
        pi = GetParameterInfoFromSelectedDataGridRow(SelectedParamsDataGrid.Rows(SelectedCell.RowIndex))

        ' remove parameter from list to edit and return to list
        SelectedParameterList.Remove(pi)


        ' Columns 1, 2, 5 and 7 expect a value in the cell, while columns 8 to 11 store an empty
        ' string for an empty cell. Edits in other columns change no field but still move the
        ' entry to the end.
        If SelectedCell.ColumnIndex = 1 Then ' Instance or Type Binding
            pi.InstanceOrType = SelectedCell.Value.ToString
        ElseIf SelectedCell.ColumnIndex = 2 Then ' GroupUnder
            pi.GroupUnder = SelectedCell.Value.ToString
        ElseIf SelectedCell.ColumnIndex = 7 Then ' Visible
            pi.Visible = SelectedCell.Value.ToString
        ElseIf SelectedCell.ColumnIndex = 5 Then ' GroupName
            pi.GroupName = SelectedCell.Value.ToString
        ElseIf SelectedCell.ColumnIndex = 8 Then ' ParamToReplace
            If SelectedCell.Value Is Nothing Then
                pi.ParamToReplace = ""
            Else
                pi.ParamToReplace = SelectedCell.Value.ToString
            End If
        ElseIf SelectedCell.ColumnIndex = 9 Then ' ConnectorName
            If SelectedCell.Value Is Nothing Then
                pi.MapToElecConnector = ""
            Else
                pi.MapToElecConnector = SelectedCell.Value.ToString
            End If
        ElseIf SelectedCell.ColumnIndex = 10 Then ' Data 3.0 Col
            If SelectedCell.Value Is Nothing Then
                pi.Data = ""
            Else
                pi.Data = SelectedCell.Value.ToString
            End If
        ElseIf SelectedCell.ColumnIndex = 11 Then ' Formula Col
            If SelectedCell.Value Is Nothing Then
                pi.Formula = ""
            Else
                pi.Formula = SelectedCell.Value.ToString
            End If
        End If

        ' Appended at the end, after whichever single field the edited column maps to has been
        ' updated.
        SelectedParameterList.Add(pi)

    End Sub
    ''' <summary>
    ''' Deletes the rows selected in SPListDataGrid from the active source. In a family document
    ''' parameters are removed inside one transaction and the list is reloaded. In template mode the
    ''' current template's entries are rebuilt in AllParametersFromTemplateList without the selected
    ''' ones. Other sources only show a message.
    ''' </summary>
    Private Sub DeleteFromSourceButton_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles DeleteFromSourceButton.Click
        ' If current document selected as data source, remove parameter(s) from current family doc
        ' If a spFile is selected as source, remove parameter from shared params file.  Only works if param is a shared param
        ' If a specific template is selected as data source, remove parameter from template in template file
        If CurrentDocumentRadioButton.Checked Then
            ' code to remove parameter from a family doc
            Try
                Dim app As Autodesk.Revit.ApplicationServices.Application = MyDoc.Application
                If MyDoc.IsFamilyDocument Then
                    Dim proceed As DialogResult = MessageBox.Show("Are you sure you want to delete selected parameters from the current family?", _
                                                                   "Confirm Delete", _
                                                                   MessageBoxButtons.YesNo, _
                                                                   MessageBoxIcon.Question, _
                                                                   MessageBoxDefaultButton.Button1)
                    If proceed = System.Windows.Forms.DialogResult.No Then Exit Sub

                    ' All removals share this one transaction. Each removal catches its own error,
                    ' so one failed parameter does not stop the others, and the transaction is
                    ' committed once after the loop.
                    Dim t As Transaction = New Transaction(MyDoc, "Delete Parameters")
                    t.Start()
                    Dim nSelected As Integer = SPListDataGrid.SelectedRows.Count


                    If nSelected <> 0 Then
                        ' for each selected row in grid, delete the param
                        For i = nSelected - 1 To 0 Step -1
                            Dim row As DataGridViewRow = SPListDataGrid.SelectedRows.Item(i)

                            ' Column 2 holds either a GUID or the text "<Not Shared>", and column
                            ' 0 holds the name. Shared parameters are looked up by GUID, others by
                            ' name.
                            Dim sharedParamGUID As String = row.Cells.Item(2).Value.ToString
                            Dim ParamName As String = row.Cells.Item(0).Value.ToString

                            If sharedParamGUID <> "" And sharedParamGUID <> "<Not Shared>" Then
                                ' Text in column 2 that is not a valid GUID makes this constructor
                                ' throw, and the outer catch then shows the message.
                                Dim S As Guid = New Guid(sharedParamGUID)
                                Dim fP As FamilyParameter = MyDoc.FamilyManager.Parameter(S)
                                If Not fP Is Nothing Then
                                    Try
                                        MyDoc.FamilyManager.RemoveParameter(fP)
                                    Catch er As Exception
                                        MsgBox("Unable to delete parameter: " & ParamName & vbCrLf & er.Message)
                                    End Try
                                End If
                            Else ' this is a nonshared param
                                If ParamName <> "" Then
                                    Dim fP As FamilyParameter = MyDoc.FamilyManager.Parameter(ParamName)
                                    If Not fP Is Nothing Then
                                        Try
                                            MyDoc.FamilyManager.RemoveParameter(fP)
                                        Catch er As Exception
                                            ' Errors whose message contains "builtIn" are not
                                            ' reported, which is why the final message speaks of
                                            ' non-BuiltIn parameters.
                                            If Not er.Message.Contains("builtIn") Then
                                                MsgBox("Unable to delete parameter: " & ParamName & vbCrLf & er.Message)
                                            End If
                                        End Try
                                    End If
                                End If
                            End If
                        Next i
                    End If
                    t.Commit()
                    ' Reloading after the commit refreshes the grid from the document, so removed
                    ' parameters disappear and failed ones stay listed.
                    GetCurrentParameterListFromCurrentDoc()
                    FillListFromCurrentParameterList()
                    MsgBox("Selected parameters (non-BuiltIn) have been deleted from the family.", , "Finished Delete")

                Else
                    MsgBox("This button has not been programmed yet for projects.")
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

        ElseIf SPFileRadioButton.Checked Then
            MsgBox("This button has not been programmed yet for SP Files.")
        ElseIf ScheduleTemplatesRadioButton.Checked Then
            Dim proceed As DialogResult = MessageBox.Show("Are you sure you want to delete selected parameters from the schedule template?", _
                                                           "Confirm Delete", _
                                                           MessageBoxButtons.YesNo, _
                                                           MessageBoxIcon.Question, _
                                                           MessageBoxDefaultButton.Button1)
            If proceed = System.Windows.Forms.DialogResult.No Then Exit Sub

            Dim CurrentTemplateName As String = Convert.ToString(ScheduleTypeListBox.SelectedItem)

            ' create subset list to make sure that we do not accidentally remove parameters from
            ' other templates
            If CurrentTemplateName <> "" Then
                Dim SubsetList As IList(Of ParameterInfo) = New List(Of ParameterInfo)
                For Each ParInf As ParameterInfo In AllParametersFromTemplateList
                    If ParInf.TemplateName = CurrentTemplateName Then
                        SubsetList.Add(ParInf)
                    End If
                Next
                For Each ParInf As ParameterInfo In SubsetList
                    AllParametersFromTemplateList.Remove(ParInf)
                Next

                Dim SelectedParams As IList(Of ParameterInfo) = New List(Of ParameterInfo)
                Dim nSelected As Integer = SPListDataGrid.SelectedRows.Count
                If nSelected <> 0 Then

                    ' for each selected row in grid, collect the param
                    For i = nSelected - 1 To 0 Step -1
                        Dim row As DataGridViewRow = Me.SPListDataGrid.SelectedRows.Item(i)

                        Dim sharedParamGUID As String = row.Cells.Item(2).Value.ToString
                        Dim ParamName As String = row.Cells.Item(0).Value.ToString
                        For Each ParInf As ParameterInfo In CurrentParameterList
                            ' A row matches only on GUID, name and template together. Exit For
                            ' takes the first match, so one selected row removes one entry even
                            ' when duplicates exist.
                            If ParInf.GUID = sharedParamGUID And ParInf.Name = ParamName And ParInf.TemplateName = CurrentTemplateName Then
                                SelectedParams.Add(ParInf)
                                Exit For
                            End If
                        Next
                    Next
                End If

                For Each ParInf As ParameterInfo In SelectedParams
                    CurrentParameterList.Remove(ParInf)
                Next

                For Each ParInf As ParameterInfo In CurrentParameterList
                    AllParametersFromTemplateList.Add(ParInf)
                Next

                ' A template left with no parameters is removed from both the list box and the
                ' name list, so it is not offered again.
                If CurrentParameterList.Count = 0 Then
                    ScheduleTypeListBox.Items.Remove(CurrentTemplateName)
                    CurrentTemplateList.Remove(CurrentTemplateName)
                End If
                ' The full list is handed on only after its entries have been rebuilt, so
                ' TransferAllParametersToText receives every template, including the changed one.
                TransferAllParametersToText()

                ' Keeps a template selected after the deletion, falling back to the first item
                ' when none is selected.
                If ScheduleTypeListBox.Items.Count > 0 Then
                    If ScheduleTypeListBox.SelectedIndex >= 0 Then
                        ScheduleTypeListBox.SetSelected(ScheduleTypeListBox.SelectedIndex, True)
                    Else
                        ScheduleTypeListBox.SetSelected(0, True)
                    End If
                End If
                MsgBox("Selected parameters have been deleted from the template.", , "Finished Delete")

            End If
        End If

    End Sub
    ''' <summary>
    ''' A SaveFileDialog with OverwritePrompt off lets the user pick an existing file or type a new
    ''' name. A missing file is created from the embedded ParameterSchedulerTemplates resource. The
    ''' old and new paths are saved to RFSettings.ini, the combo box is rebuilt with just those two,
    ''' and templates are read again only when the template source is active.
    ''' </summary>
    Private Sub TemplateBrowseButton_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles TemplateBrowseButton.Click
        ' Purpose: Allow the user to locate and define an EXCEL template file.
        '          The user can create a new file, or retrieve an existing one.
        ' Logic:   Use import file dialog to locate file
        ' check for path, if none found, create it

        Dim sRFToolsFilesPath As String = RFToolsFilesPath

        ' Makes sure the folder exists so the dialog can open there. The call does nothing when
        ' the folder is already present.
        My.Computer.FileSystem.CreateDirectory(sRFToolsFilesPath)

        'create the dialog instance
        Dim ofd As New SaveFileDialog()

        ofd.InitialDirectory = sRFToolsFilesPath
        ofd.AddExtension = True
        ofd.OverwritePrompt = False
        ofd.Title = "Open or Create"
        ofd.Filter = "Template files|*.rfps|Excel files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*"
        'display the dialog
        Dim result As DialogResult = ofd.ShowDialog()
        ' make sure the user clicked OK
        If result = Windows.Forms.DialogResult.OK Then
            Try
                Dim OldFileName As String = Me.CurrentTemplateFileBox.Text
                Dim IniFileName As String = RFToolsFilesPath & "RFSettings.ini"
                MyTemplatesFilePath = ofd.FileName
                If Not IO.File.Exists(MyTemplatesFilePath) Then
                    Try
                        ' If seeding the file fails, only a message is shown and the steps below
                        ' still run with the chosen path.
                        IO.File.WriteAllBytes(MyTemplatesFilePath, My.Resources.ParameterSchedulerTemplates)
                    Catch Ex As Exception
                        MsgBox("Unable to find or create templates file: " & MyTemplatesFilePath, , "Missing File")
                    End Try
                End If
                FileRoutines.WriteorCreateValueAndIni(IniFileName, "ParameterSchedulerTemplatePreviousPath", OldFileName)

                ' With the gate off, setting the text here does not run the SelectedIndexChanged
                ' handler's own ini writes and reload.
                DoneInitializing = False
                CurrentTemplateFileBox.Text = MyTemplatesFilePath
                DoneInitializing = True

                FileRoutines.WriteorCreateValueAndIni(IniFileName, "ParameterSchedulerTemplatePath", MyTemplatesFilePath)

                ' After a browse the combo box holds exactly two entries, the new path first and
                ' then the previous one, which can be empty text.
                CurrentTemplateFileBox.Items.Clear()
                CurrentTemplateFileBox.Items.Add(MyTemplatesFilePath)
                CurrentTemplateFileBox.Items.Add(OldFileName)

                RefreshVisibilityFromRadionSelection()
                If Me.ScheduleTemplatesRadioButton.Checked Then
                    ' Only a name ending in "xlsx", ".xls" or ".xlsm", in any case, is sent to the
                    ' Excel reader; every other name goes to the text reader.
                    If MyTemplatesFilePath.EndsWith("xlsx", StringComparison.OrdinalIgnoreCase) _
                            OrElse MyTemplatesFilePath.EndsWith(".xls", StringComparison.OrdinalIgnoreCase) _
                            OrElse MyTemplatesFilePath.EndsWith(".xlsm", StringComparison.OrdinalIgnoreCase) Then
                        ReadExcelTemplateToArray()
                    Else
                        ReadTextTemplateToArray()
                    End If

                End If

            Catch er As Exception
                MsgBox("Cannot load File: " & ofd.FileName & vbCrLf & "Error: " & er.ToString)
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Switches to the template file chosen in the combo box and records the previous and new paths
    ''' in RFSettings.ini. It reloads templates only when the template source is active.
    ''' </summary>
    Private Sub CurrentTemplateFileBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CurrentTemplateFileBox.SelectedIndexChanged
        ' Purpose: To update the grid when the user selects a file with the Template radio button selected
        ' Logic:   Relay on code inside the radio buttons to refresh form based on which model is selected

        If DoneInitializing = False Then Exit Sub

        Dim OldFileName As String = MyTemplatesFilePath
        Dim IniFileName As String = RFToolsFilesPath & "RFSettings.ini"
        MyTemplatesFilePath = CurrentTemplateFileBox.Text
        FileRoutines.WriteorCreateValueAndIni(IniFileName, "ParameterSchedulerTemplatePreviousPath", OldFileName)
        FileRoutines.WriteorCreateValueAndIni(IniFileName, "ParameterSchedulerTemplatePath", MyTemplatesFilePath)

        If Me.ScheduleTemplatesRadioButton.Checked Then
            If MyTemplatesFilePath.EndsWith("xlsx", StringComparison.OrdinalIgnoreCase) Then
                ReadExcelTemplateToArray()
            Else
                ReadTextTemplateToArray()
            End If
        End If
    End Sub
    Private Sub SaveTemplateButton_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles SaveTemplateButton.Click
        ' Purpose: To save the selected template into the same template file or
        'to save a current template under a different name (sortof saving As a new template in the template file)
        ' Logic:
        '   First, ask user to select template name.  Then save selected template with new name when user OKs
        ' WriteTextTemplateFile function at the end will handle replacing or saving a new template in the template text file

        If FileInUse(MyTemplatesFilePath) Then
            MsgBox("File: " & MyTemplatesFilePath & " is in use or read-only.  Check file permissions or try saving to a different file.", , "Permission Denied")
            Exit Sub
        End If
        ' Rereads the file when the loaded templates came from another file, so the merge below
        ' works on this file's templates and does not write another file's templates into it.
        If LastReadTemplateFile <> MyTemplatesFilePath Then

            If MyTemplatesFilePath.EndsWith("xlsx", StringComparison.OrdinalIgnoreCase) Then
                ReadExcelTemplateToArray()
            Else
                ReadTextTemplateToArray()
            End If

        End If


        ' The dialog gets the current template names to choose from. An empty SelectedName
        ' afterwards means no name was chosen.
        Dim SaveNameForm As SPTemplateSave = New SPTemplateSave(CurrentTemplateList)
        SaveNameForm.ShowDialog()
        Dim SelectedName As String = SaveNameForm.SelectedName
        ' Saving under a name replaces that template: its old entries are removed from the full
        ' list and every entry of SelectedParameterList is tagged with the name and appended. For
        ' example, saving three grid rows as "Lights" leaves exactly those three under "Lights".
        If SelectedName <> "" Then

            ' create a list of params from all params by template name
            Dim SublistOfParamsForChosenTemplate As IList(Of ParameterInfo) = New List(Of ParameterInfo)
            For Each PInfo As ParameterInfo In AllParametersFromTemplateList
                If PInfo.TemplateName = SelectedName Then
                    SublistOfParamsForChosenTemplate.Add(PInfo)
                End If
            Next

            ' Delete existing list from all params by template name
            For Each PInfo As ParameterInfo In SublistOfParamsForChosenTemplate
                AllParametersFromTemplateList.Remove(PInfo)
            Next
            ' Create a new list of params for the selected template name from the screen
            For Each PInfo As ParameterInfo In SelectedParameterList
                PInfo.TemplateName = SelectedName
                AllParametersFromTemplateList.Add(PInfo)
            Next
            TransferAllParametersToText()

            ' if selected template is a new name, add to listbox and select it
            If Not CurrentTemplateList.Contains(SelectedName) Then
                CurrentTemplateList.Add(SelectedName)
                ScheduleTypeListBox.Items.Add(SelectedName)
            End If
            If ScheduleTypeListBox.Items.Count > 0 Then
                If ScheduleTypeListBox.SelectedIndex >= 0 Then
                    ScheduleTypeListBox.SetSelected(ScheduleTypeListBox.SelectedIndex, True)
                Else
                    ScheduleTypeListBox.SetSelected(0, True)
                End If
            End If

        Else
            MsgBox("Cancelled.", , "No Template Name Selected")
        End If

    End Sub
    ''' <summary>
    ''' Returns True only when the file exists and cannot be opened for read and write with an
    ''' exclusive lock, which also covers read-only files. A missing file skips the check, and the
    ''' function ends without a Return, so it yields False and a save can go on to create it.
    ''' </summary>
    Public Function FileInUse(ByVal sFile As String) As Boolean
        If System.IO.File.Exists(sFile) Then
            Try
                ' FreeFile gives the next unused file number for the VB file functions; the file
                ' is closed right away, since the open only tests access.
                Dim F As Short = FreeFile()
                FileOpen(F, sFile, OpenMode.Binary, OpenAccess.ReadWrite, OpenShare.LockReadWrite)
                FileClose(F)
            Catch
                Return True
            End Try
        End If
    End Function
End Class
