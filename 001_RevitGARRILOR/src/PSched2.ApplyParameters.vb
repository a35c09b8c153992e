Imports System.Collections.Generic
Imports System.Windows.Forms
Imports Revit.GARRILOR.GeneralTransaction
Imports Revit.GARRILOR.AddinUtilities.ElementPicker
Imports Revit.GARRILOR.FamilyParameterCreator
Imports Revit.GARRILOR.SharedParameters
Imports Revit.GARRILOR.AddinUtilities
Imports Revit.GARRILOR.TextFiles
Imports Autodesk.Revit.DB
Imports System.IO
Imports Autodesk.Revit.DB.Electrical
Partial Public Class PSched2
    Inherits System.Windows.Forms.Form

#Region "Transfer to Selected Grid"
    ''' <summary>
    ''' Rebuilds the selected grid from SelectedParameterList and refreshes the replace-parameter
    ''' drop-down column; every add, remove or clear of the list ends with a call here so grid and
    ''' list stay in step.
    ''' </summary>
    Private Sub TransferSelectedListToSelectedGrid(ByVal HighlightAll As Boolean)
        SelectedParamsDataGrid.Rows.Clear()
        ' The column is looked up by name, so the TryCast returns Nothing if the designer column
        ' is renamed.
        Dim PTRCombo As DataGridViewComboBoxColumn = TryCast(SelectedParamsDataGrid.Columns("ParamParamToReplace"), DataGridViewComboBoxColumn)
        'add parameters from family to ParamToReplace combobox
        If MyDoc.IsFamilyDocument Then
            Dim iter As FamilyParameterSetIterator
            ' In a family, the drop-down is filled with the names of the family's current
            ' parameters so a new shared parameter can take one of them over.
            iter = MyDoc.FamilyManager.Parameters.GetEnumerator
            If PTRCombo IsNot Nothing Then
                PTRCombo.Items.Clear()
                ' The blank first entry is the "replace nothing" choice and matches the empty
                ' ParamToReplace set on each row below.
                PTRCombo.Items.Add("")
                While iter.MoveNext
                    Dim FamPar As FamilyParameter = iter.Current
                    Try
                        ' A parameter whose name cannot be read is skipped instead of stopping the
                        ' fill.
                        PTRCombo.Items.Add(FamPar.Definition.Name)
                    Catch ex As Exception
                    End Try
                End While
            End If
        Else
            If PTRCombo IsNot Nothing Then
                ' Projects have no family parameters to replace, so the drop-down is left empty.
                PTRCombo.Items.Clear()
            End If
        End If
        'fill selected grid with parameters
        Dim i As ParameterInfo
        For Each i In SelectedParameterList
            ' A missing ParamToReplace is turned into an empty string so it matches the blank
            ' drop-down entry and can go into the grid.
            If i.ParamToReplace Is Nothing Then i.ParamToReplace = ""
            ' A combo cell whose value is not among its column's items makes the DataGridView
            ' raise a data error, so any stored name that is missing (for example one kept from an
            ' earlier family) is added first.
            If Not PTRCombo.Items.Contains(i.ParamToReplace) Then PTRCombo.Items.Add(i.ParamToReplace)
            ' The values are given by position, so their order must match the grid's column order;
            ' GroupUnder is shown upper-cased.
            SelectedParamsDataGrid.Rows.Add(i.Name, i.InstanceOrType, i.GroupUnder.ToUpper, i.DataType, i.Source, i.GroupName, i.GUID, i.Visible, i.ParamToReplace, i.MapToElecConnector, i.Data, i.Formula)
        Next
        'option to highlight all added parameters
        If HighlightAll Then
            ' Used after a transfer so that the newly added rows are selected together.
            For Each r As DataGridViewRow In SelectedParamsDataGrid.Rows
                r.Selected = True
            Next
        End If
    End Sub
#End Region 'done

#Region "From Selected Grid"
    'remove from list button shared parameter
    Private Sub RemoveFromListButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveFromListButton.Click
        ' Widens any selected cell to its whole row, so that a user who picked only one cell still
        ' removes that parameter through SelectedRows.
        For Each c As DataGridViewCell In SelectedParamsDataGrid.SelectedCells
            SelectedParamsDataGrid.Rows(c.RowIndex).Selected = True
        Next
        For Each r As DataGridViewRow In SelectedParamsDataGrid.SelectedRows
            Dim selectedParameter As ParameterInfo
            ' Rebuilds a ParameterInfo from the row's cells and removes the matching entry from
            ' the list, so removal depends on the rebuilt value equalling the stored one.
            selectedParameter = GetParameterInfoFromSelectedDataGridRow(r)
            SelectedParameterList.Remove(selectedParameter)
        Next
        ' The grid is rebuilt from the trimmed list instead of deleting rows directly, keeping the
        ' list as the single source.
        TransferSelectedListToSelectedGrid(False)
    End Sub
#End Region 'done

#Region "Form Load"
    ''' <summary>
    ''' Fills the available-parameter grid from the template file, selects every row, makes sure
    ''' Revit's current shared parameter file is offered in the path box, and opens the schedule tab
    ''' when a schedule is active.
    ''' </summary>
    Private Sub PSched2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'display standalone version and fill the list box of shared parameters.
        Me.Show()
        ' The help and video buttons are shown unless the user's domain name contains the text
        ' checked here.
        If Not Environment.UserDomainName.ToUpper.Contains("GARNETRA") Then
            ViewUserGuideButton.Visible = True
            WatchVideoButton.Visible = True
        End If

        'check if template file is excel file or text file.  If text file, just read it to array.  If Excel file then give it another try
        'to open the file through Excel.  If it still fails, then show msgbox.
        If MyTemplatesFilePath.EndsWith("xlsx", StringComparison.OrdinalIgnoreCase) Then
            ' The ending check ignores case, so a name ending in "XLSX" also goes to the Excel
            ' reader.
            ReadExcelTemplateToArray()
        Else
            ReadTextTemplateToArray()
        End If
        ' Columns and rows are sized only after the data has been read, so the widths fit the
        ' loaded text.
        SPListDataGrid.AutoResizeColumns()
        SPListDataGrid.AutoResizeRows()
        'select all rows (it is a multiselect data grid)
        For Each r As DataGridViewRow In SPListDataGrid.Rows
            r.Selected = True
        Next
        'if Revit's current SP file path is not in the ComboBox then add it.
        Dim Exists As Boolean = False
        Dim FilePath As String
        For Each FilePath In New System.Collections.ArrayList(SPFilePathBox.Items)
            ' Paths are compared without regard to case, so "C:\SP.txt" and "c:\sp.txt" count as
            ' the same file and are not added twice.
            If FilePath.ToLower = MyDoc.Application.SharedParametersFilename.ToLower Then
                Exists = True
            End If
            If FilePath.ToLower = "" Then
                SPFilePathBox.Items.Remove("")
            End If
        Next
        If Exists = False Then
            ' Adds Revit's active shared parameter file when none of the listed paths matches it.
            SPFilePathBox.Items.Add(MyDoc.Application.SharedParametersFilename)
        End If
        'select schedule templates tab if project document with schedule selected.
        Dim TestSched As ViewSchedule
        ' The active view is fetched as an element and cast; the cast gives Nothing for any view
        ' that is not a schedule.
        TestSched = TryCast(MyDoc.GetElement(MyDoc.ActiveView.Id), ViewSchedule)
        If TestSched IsNot Nothing Then
            ' Tab index 1 is the schedule templates tab; it is chosen only when the user started
            ' from a schedule view.
            TabControl1.SelectedIndex = 1
        End If
    End Sub
#End Region 'done

#Region "Search Box Text Changed"
    ''' <summary>
    ''' Fill the list of available shared parameters from the search box.
    ''' </summary>
    Private Sub SPListSearchBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SPListSearchBox.TextChanged
        'fill the list of available parameters from the search box.
        FillListFromCurrentParameterList()
    End Sub
#End Region 'done

#Region "Clear selected sharedparameterlist"
    ''' <summary>
    ''' Clear the list of selected shared parameters to create
    ''' </summary>
    Private Sub ClearSelectedSPListBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearSelectedSPListBox.Click
        ' Only the pending selection is emptied; nothing in the document changes.
        SelectedParameterList.Clear()
        TransferSelectedListToSelectedGrid(False)
    End Sub
#End Region 'done

#Region "Apply Shared Parameters Button Click."
    ''' <summary>
    ''' Create selected parameters
    ''' </summary>
    Private Sub ApplySelectedParametersButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplySelectedParametersButton.Click
        ' Any exception from either creation path ends up in the single message below, together
        ' with its text.
        Try
            'check that there is at least one parameter selected.
            If SelectedParamsDataGrid.Rows.Count = 0 Then
                MsgBox("No parameters are selected.", , "Select Parameters")
                Exit Sub
            End If

            'create shared parameters for either project or family
            If MyDoc.IsFamilyDocument Then
                ' SelectedParameterList is passed as the list object itself, so the schedule-type
                ' parameter the family path may append stays in the selection afterwards.
                SetFamilyDocumentParameters(MyDoc, SelectedParameterList)
            Else
                SetProjectDocumentParameters(MyDoc)
            End If

            'let user know parameters are created.
            MsgBox("Done Setting Parameters", , "Parameter Scheduler")
        Catch ex As Exception
            MsgBox("Cannot complete changes.  Please verify that the correct family is still open or cancel and try again.  Error: " & ex.Message)
        End Try

    End Sub
#End Region

    ''' <summary>
    ''' Starts the transaction, loops through all parameters and creates for the project doc
    ''' </summary>
    ''' <param name="MyDoc">Revit active document</param>
    Private Sub SetProjectDocumentParameters(ByVal MyDoc As Document)
        'check to make sure there are parameters selected
        If SelectedParameterList.Count = 0 Then
            ' This check runs before the transaction starts, so an empty selection leaves the
            ' document untouched.
            MsgBox("No parameters are selected.", , "Select Parameters")
            Exit Sub
        End If

        'start the transaction
        Dim t As New Transaction(MyDoc, "Parameter Scheduler")
        ' All bindings below happen inside this one transaction and are committed together at the
        ' end.
        t.Start()

        'initialize variables
        Dim AllCatSel As IList(Of Category)
        Dim CatSel As CategorySelector
        ' Unless per-parameter selection is checked, the user picks categories once and the same
        ' set is used for every parameter.
        If Not IndividualCategorySelectionCheckBox.Checked Then
            CatSel = New CategorySelector(revit, "All Parameters")
            CatSel.ShowDialog()
            AllCatSel = CatSel.SelectedCategories
        End If

        'get revit's current shared parameters file to set back at the end
        Dim CurrentSharedParametersFile As String
        ' Saved so that the user's own shared parameter file can be made current again once the
        ' parameters are bound.
        CurrentSharedParametersFile = MyDoc.Application.SharedParametersFilename

        'Create temp shared parameter file with my stuff.
        Dim TempParamFile As String
        ' GetTempFileName already creates an empty file; adding ".txt" gives a second path, which
        ' is created empty on the next line.
        Dim TempBaseFile As String = System.IO.Path.GetTempFileName
        TempParamFile = TempBaseFile & ".txt"
        Using fs As IO.FileStream = IO.File.Create(TempParamFile)
        End Using
        ' The empty temporary file is made Revit's current shared parameter file before the
        ' selected parameters are written to it, so the user's own file is not written to.
        MyDoc.Application.SharedParametersFilename = TempParamFile

        'create parameters in my temp parameters file
        If ExportSelectedParametersToFile(TempParamFile, SelectedParameterList) Then
            For Each ParamToCreate As ParameterInfo In SelectedParameterList
                If IndividualCategorySelectionCheckBox.Checked = True Then 'get category selection from user for each parameter
                    ' With per-parameter selection, one dialog is shown for each parameter, titled
                    ' with that parameter's name.
                    Dim CatSel2 As New CategorySelector(revit, ParamToCreate.Name)
                    CatSel2.ShowDialog()
                    AllCatSel = CatSel2.SelectedCategories
                End If

                'Set ParameterGroup and Visible
                Dim ParameterGroupName As String
                ParameterGroupName = ParamToCreate.GroupName
                ' A parameter with no group name is filed under "Exported Parameters" when bound.
                If ParameterGroupName = "" Then ParameterGroupName = "Exported Parameters"
                Dim VisibleCheckbox As Boolean
                Dim InstanceCheckBox As Boolean

                ' The data type text is mapped to a ParameterType; a name that maps to the enum's
                ' default value makes this parameter be skipped.
                Dim ParameterType As ParameterType = ReturnParameterTypeFromName(ParamToCreate.DataType)
                If ParameterType = Nothing Then
                    Continue For
                End If
                'set visibility boolean
                If ParamToCreate.Visible = "0" Then
                    VisibleCheckbox = False
                Else
                    VisibleCheckbox = True
                End If
                'set project/instance parameter boolean
                If ParamToCreate.InstanceOrType.ToLower = "type" Then
                    InstanceCheckBox = False
                Else
                    InstanceCheckBox = True
                End If
                ' Each chosen category gets its own BindSharedParam call with the same settings;
                ' the returned value is kept but not acted on.
                For Each cat As Category In AllCatSel
                    'Bind shared parameter to MyDoc
                    'get parameter group
                    Dim ReturnValue As Boolean 'variable for determining if shared parameter created or not.
                    Dim ParamGroup As BuiltInParameterGroup
                    ' Maps the GroupUnder text to the Revit group under which the parameter is
                    ' shown in properties.
                    ParamGroup = ReturnParameterGroupFromName(ParamToCreate.GroupUnder)
                    ReturnValue = BindSharedParam(MyDoc, cat, ParamToCreate.Name, ParameterGroupName, ParameterType, VisibleCheckbox, InstanceCheckBox, ParamGroup)
                Next
            Next
        End If

        'Set the Revit shared parameters file back to the original users file.
        MyDoc.Application.SharedParametersFilename = CurrentSharedParametersFile

        ' Runs after the shared parameter file is set back, so the user's file is current again
        ' when the changes are committed.
        t.Commit()
        Try
            IO.File.Delete(TempParamFile)
            IO.File.Delete(TempBaseFile)
        Catch exDeleteTemp As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Takes a single category, starts the transaction, loops through all parameters and creates for the project doc
    ''' </summary>
    ''' <param name="MyDoc">Revit active document</param>
    ''' <param name="ApplyToCategory">Category to bind the parameters to</param>
    Private Sub SetProjectDocumentParametersForCategory(ByVal MyDoc As Document, ByVal ApplyToCategory As Category)
        'start the transaction
        Using t As New Transaction(MyDoc, "Project Category Parameters")
        ' Same flow as SetProjectDocumentParameters, but every selected parameter is bound to the
        ' one category passed in and no category dialog is shown.
        t.Start()

        'get revit's current shared parameters file to set back at the end
        Dim CurrentSharedParametersFile As String
        CurrentSharedParametersFile = MyDoc.Application.SharedParametersFilename

        'Create temp shared parameter file with my stuff.
        Dim TempParamFile As String
        Dim TempBaseFile As String = System.IO.Path.GetTempFileName
        TempParamFile = TempBaseFile & ".txt"
        ' As in the project method, the ".txt" path is a separate empty file created so it can
        ' become Revit's shared parameter file.
        Using fs As IO.FileStream = IO.File.Create(TempParamFile)
        End Using
        ' The temporary file stays current while BindSharedParam runs below and is swapped back
        ' before the commit.
        MyDoc.Application.SharedParametersFilename = TempParamFile

        'create parameters in my temp parameters file
        If ExportSelectedParametersToFile(TempParamFile, SelectedParameterList) Then
            For Each ParamToCreate As ParameterInfo In SelectedParameterList
                'Set ParameterGroup and Visible
                Dim ParameterGroupName As String
                ParameterGroupName = ParamToCreate.GroupName
                If ParameterGroupName = "" Then ParameterGroupName = "Exported Parameters"
                Dim VisibleCheckbox As Boolean
                Dim InstanceCheckBox As Boolean

                Dim ParameterType As ParameterType = ReturnParameterTypeFromName(ParamToCreate.DataType)
                ' Parameters whose data type maps to the enum's default value are skipped here as
                ' well.
                If ParameterType = Nothing Then
                    Continue For
                End If
                'set visibility boolean
                If ParamToCreate.Visible = "0" Then
                    VisibleCheckbox = False
                Else
                    VisibleCheckbox = True
                End If
                'set project/instance parameter boolean
                If ParamToCreate.InstanceOrType.ToLower = "type" Then
                    InstanceCheckBox = False
                Else
                    InstanceCheckBox = True
                End If
                'Bind shared parameter to MyDoc
                'get parameter group
                Dim ReturnValue As Boolean 'variable for determining if shared parameter created or not.
                Dim ParamGroup As BuiltInParameterGroup
                ParamGroup = ReturnParameterGroupFromName(ParamToCreate.GroupUnder)
                ' There is no per-category loop here; ApplyToCategory is the only category each
                ' parameter is bound to.
                ReturnValue = BindSharedParam(MyDoc, ApplyToCategory, ParamToCreate.Name, ParameterGroupName, ParameterType, VisibleCheckbox, InstanceCheckBox, ParamGroup)
            Next
        End If

        'Set the Revit shared parameters file back to the original users file.
        MyDoc.Application.SharedParametersFilename = CurrentSharedParametersFile

        ' Commits after the user's shared parameter file has been put back.
        t.Commit()
        Try
            IO.File.Delete(TempParamFile)
            IO.File.Delete(TempBaseFile)
        Catch exDeleteTemp As Exception
        End Try
        End Using
    End Sub

    ''' <summary>
    ''' Create parameters for family type in active document
    ''' </summary>
    ''' <param name="MyDoc">Active document</param>
    ''' <param name="MyParameterListToCreate">ParameterList to create</param>
    Private Sub SetFamilyDocumentParameters(ByVal MyDoc As Document, ByVal MyParameterListToCreate As IList(Of ParameterInfo))
        'check for selected parameters.  If none, get out of here.
        If MyParameterListToCreate.Count = 0 Then
            ' This check runs before the transaction starts, so an empty list changes nothing.
            MsgBox("No parameters are selected.", , "Select Parameters")
            Exit Sub
        End If

        'Start Transaction for making parameters in family
        Using t As New Transaction(MyDoc, "Parameter Scheduler")
        ' Every removal, replacement and addition below belongs to this transaction; it is rolled
        ' back when the transfer file cannot be found or a step throws.
        t.Start()

        'Make sure family has at least one new type if no types are defined:
        If MyDoc.FamilyManager.CurrentType Is Nothing Then MyDoc.FamilyManager.NewType("Standard")

        'Create an iterator to check for existing parameter
        Dim itor As FamilyParameterSetIterator
        itor = MyDoc.FamilyManager.Parameters.GetEnumerator

        'delete temp transfer file if it already exists then reset file.
        Dim TempFile As String = RFToolsFilesPath & "TempParamTransfer.txt"
        Try
            ' Clears any transfer file left from an earlier run; a failed delete, such as when the
            ' file does not exist, is ignored.
            My.Computer.FileSystem.DeleteFile(TempFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
        Catch ex As Exception

        End Try

        'get parameters from Revit's current shared parameters file to set back at the end
        Dim CurrentSharedParameters As String
        ' Saved so the user's shared parameter file can be restored just before the commit.
        CurrentSharedParameters = MyDoc.Application.SharedParametersFilename

        'Create the schedule type parameter.
        Dim NewSharedParam As ParameterInfo
        ' The schedule-type parameter is added only on the first tab, with schedule templates
        ' chosen and a schedule type picked in the list.
        If TabControl1.SelectedIndex = 0 And ScheduleTemplatesRadioButton.Checked And ScheduleTypeListBox.SelectedItem IsNot Nothing Then
            ' A fixed GUID is used so the parameter is found again by GUID in the transfer file
            ' during the search below.
            NewSharedParam.GUID = "59f49c8a-1880-4b22-9972-ebd7fc03425d"
            ' The parameter's name suffix depends on the same domain name check that is used on
            ' load.
            If Environment.UserDomainName.ToUpper.Contains("GARNETRA") Then
                NewSharedParam.Name = "ScheduleType |G|"
            Else
                NewSharedParam.Name = "ScheduleType |RF|"
            End If
            NewSharedParam.DataType = "TEXT"
            NewSharedParam.GroupName = ""
            NewSharedParam.GroupNumber = ""
            NewSharedParam.GroupUnder = "OTHER"
            NewSharedParam.InstanceOrType = "Type"
            NewSharedParam.Source = ""
            NewSharedParam.TemplateName = ""
            NewSharedParam.Visible = "1"
            NewSharedParam.MapToElecConnector = "0"
            ' The chosen schedule type becomes this parameter's value, which is written into the
            ' family types after creation.
            NewSharedParam.Data = ScheduleTypeListBox.SelectedItem
            NewSharedParam.Formula = ""
            NewSharedParam.SortOrder = ""
            ' An earlier entry with the same GUID is replaced, so a second click on Apply does not
            ' add the same parameter again to the shared selection list.
            Dim ExistingIndex As Integer = -1
            For idx As Integer = 0 To MyParameterListToCreate.Count - 1
                If String.Equals(MyParameterListToCreate(idx).GUID, NewSharedParam.GUID, StringComparison.OrdinalIgnoreCase) Then ExistingIndex = idx
            Next
            If ExistingIndex < 0 Then
                MyParameterListToCreate.Add(NewSharedParam)
            Else
                MyParameterListToCreate(ExistingIndex) = NewSharedParam
            End If
        End If

        If ExportSelectedParametersToFile(TempFile, MyParameterListToCreate) Then
            ' The transfer file must be made current before OpenSharedParameterFile below, since
            ' that call reads whichever file Revit currently uses.
            MyDoc.Application.SharedParametersFilename = TempFile
            If Not System.IO.File.Exists(TempFile) Then
                Dim Result As DialogResult
                ' While the user answers Yes and the file is still missing the messages are shown
                ' again; after No the transaction is rolled back and no parameter is created.
                Do
                    'Pop up a new message and ask to try again
                    MsgBox("Cannot locate shared parameter file at: " & TempFile)
                    Result = MessageBox.Show("Cannot access shared parameter file at:" & TempFile & vbCrLf & vbCrLf & "Try again?", "File Access", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
                Loop While (Result = DialogResult.Yes) AndAlso Not System.IO.File.Exists(TempFile)
                If Result <> DialogResult.Yes Then
                    t.RollBack()
                    Exit Sub
                End If
            End If
            'declare  variables    
            Dim TempIsInstance As Boolean
            Dim ParamToDelete As FamilyParameter = Nothing
            Dim ParamToReplace As FamilyParameter = Nothing
            Dim ParamToReplaceFound As FamilyParameter = Nothing
            Dim NewParameter As FamilyParameter = Nothing
            Dim ParamRename As FamilyParameter = Nothing

            'create a variable to put Not in project rpt
            Dim NotInProjectList As String
            ' Collects the names of parameters whose GUID is not found in any group of the
            ' transfer file, for one report at the end.
            NotInProjectList = ""

            Try
                ' open Revit's current Shared Parameter file

                Dim SharedParamFile As DefinitionFile
                ' Every definition below is searched for in this file, which is the transfer file
                ' written by the export.
                SharedParamFile = MyDoc.Application.OpenSharedParameterFile

                'define datatables for use in the next command
                Dim FamParmDA As New List(Of ParamDataFormulaGroup)

                ' Inside this loop only the parameter objects are created; their values are set in
                ' a second loop, after every parameter exists.
                For Each MyParam As ParameterInfo In MyParameterListToCreate
                    'create iterator for loop through shared parameters
                    Dim itDef As DefinitionGroups
                    itDef = SharedParamFile.Groups

                    'loop through icollection of shared parameter groups
                    Dim bFound As Boolean = False 'temp variable to determine if the SP was found for error handling.
                    Dim NewType As FamilyParameter = Nothing 'create the newtype variable for setting/replacing
                    Dim ParamGUID As New Guid
                    If MyParam.GUID <> "" Then
                        ' The Guid constructor throws on malformed text, and the catch at the end
                        ' of this block then stops all remaining parameters.
                        ParamGUID = New Guid(MyParam.GUID)
                    End If
                    For Each iGroup As DefinitionGroup In itDef
                        'create iterator for each shared parameter in SP file
                        Dim idef As Definitions
                        idef = iGroup.Definitions

                        'check for exportable schedule parameter GUID in ParameterInfo to make sure this is the right
                        'shared parameter if there are two with the same name.
                        'Loop through every parameter in shared parameter file's current group if the parameter has the
                        'GUID, set the definition equal to the iDefinition
                        Dim iDefinition As Definition = Nothing
                        ' Every definition in every group is compared by GUID, not by name, so two
                        ' parameters with the same name cannot be confused.
                        For Each iDefinition In idef

                            'create temporary definition
                            Dim tempdef As ExternalDefinition = DirectCast(iDefinition, ExternalDefinition)

                            'if the guid matches the selected parameter then use but also use a boolean to double check
                            'that it is found in the shared parameter file later.
                            If tempdef.GUID = ParamGUID Then
                                bFound = True
                                'set parameter instance or type
                                If MyParam.InstanceOrType = "Instance" Then
                                    TempIsInstance = True
                                Else
                                    TempIsInstance = False
                                End If
                                'set parameter group from either windows form (for the selection area) or 
                                'from the data grid if user is filling from spreadsheet or text file
                                'first make sure that the Family Editor has a proper roll-down setting for the 
                                'parameter group.  If not put in "Other"
                                Dim ParamGroup As BuiltInParameterGroup
                                ParamGroup = ReturnParameterGroupFromName(MyParam.GroupUnder)


                                'flag used to quit trying in next loop if an error occurred in first loop.
                                Dim NoGoAfterGetParamError As Boolean = False

                                ''check for existing parameter existing in the family.  If it exists, then first try to 
                                ''delete it so that you don't erase any parameter that may be associated with the family.
                                ''then do "AddParameter" and get the newparameter and assign it to the actual name and then
                                'create a loop here that tries twice: first to try and make the parameter.  If it errors then
                                'try to make the parameter by renaming (go to second part of do loop)

                                'first loop: See if new can be made without renaming or deleting an existing parameter.
                                '1a. See if the replace parameter already exists in the family.  
                                '1b. If it does then try to delete it 
                                '1c. If there's a problem with deleting then set should be renamed to true.
                                '1d. If not, then add the parameter with addparameter then assign newparameter to the 
RetryParameter:
                                ' Looks up, by GUID, whether this shared parameter is already in
                                ' the family.
                                ParamToDelete = MyDoc.FamilyManager.Parameter(ParamGUID)
                                If ParamToDelete IsNot Nothing Then
                                    Try
                                        ' When the user chose a parameter to replace, the existing
                                        ' copy of the shared parameter is simply removed so the
                                        ' replacement can add it again.
                                        If MyParam.ParamToReplace <> "" Then
                                            MyDoc.FamilyManager.RemoveParameter(ParamToDelete)
                                        Else
                                            'before removing parameter, see if "TempParamToReplace" exists and if so, be sure
                                            'to remove that parameter before trying to replace the actual paramtodelete with it
                                            'parameter (if needed) .
                                            ParamRename = MyDoc.FamilyManager.Parameter("TempParamToReplace")
                                            If ParamRename IsNot Nothing Then
                                                Try
                                                    MyDoc.FamilyManager.RemoveParameter(ParamRename)
                                                Catch Eparamrename As Exception

                                                End Try
                                            End If
                                            ' The existing shared parameter is turned into a plain
                                            ' family parameter named "TempParamToReplace";
                                            ' pointing ParamToReplace at it below makes the
                                            ' replacement step restore the shared parameter over
                                            ' it, keeping its values and links.
                                            NewType = MyDoc.FamilyManager.ReplaceParameter(ParamToDelete, "TempParamToReplace", ParamGroup, TempIsInstance)
                                            'set paramtoreplace to temp value so that the type values can be set afterwards.
                                            MyParam.ParamToReplace = "TempParamToReplace"
                                            'set paramtodelete so you can delete it should replace fail during typevalue set.           
                                            MyDoc.FamilyManager.RemoveParameter(ParamToDelete)
                                        End If
                                    Catch exRemoveParamtoDelete As Exception
                                    End Try
                                End If

                                'rename the parameter to replace if paramtodelete does exist in the family so any stray type values are not removed.
                                ParamRename = MyDoc.FamilyManager.Parameter(MyParam.Name)
                                If ParamRename IsNot Nothing Then
                                    Try
                                        ' A failed rename is ignored; the add or replace below
                                        ' will then raise its own error.
                                        MyDoc.FamilyManager.RenameParameter(ParamRename, ParamRename.Definition.Name & "_old")
                                    Catch exRenameParamtoDelete As Exception
                                    End Try
                                End If
                                'try to replace the old parameter with the new one.
                                Try
                                    If MyParam.ParamToReplace <> "" Then
                                        'ParamToReplace set to existing familyparamter of name ParamToReplace
                                        ParamToReplaceFound = MyDoc.FamilyManager.Parameter(MyParam.ParamToReplace)
                                        'if PTR not found, see if ParamToReplace had previously been renamed by the rename statement above.
                                        If ParamToReplaceFound Is Nothing Then ParamToReplaceFound = MyDoc.FamilyManager.Parameter(MyParam.ParamToReplace & "_old")
                                        If ParamToReplaceFound IsNot Nothing And Not NoGoAfterGetParamError Then
                                            Try
                                                Dim InstanceToType As Boolean = False
                                                ' Set when the replaced parameter is instance and
                                                ' the requested one is type, or the reverse.
                                                If TempIsInstance <> ParamToReplaceFound.IsInstance Then
                                                    InstanceToType = True
                                                End If
                                                ' The replacement keeps the old parameter's instance
                                                ' or type setting; the MakeInstance or MakeType call
                                                ' below then switches it to the requested kind.
                                                NewType = MyDoc.FamilyManager.ReplaceParameter(ParamToReplaceFound, tempdef, ParamGroup, ParamToReplaceFound.IsInstance)
                                                Dim TempParamDataFormulaGroup As ParamDataFormulaGroup
                                                ' Each new parameter is stored with its
                                                ' ParameterInfo so its data and formula can be
                                                ' applied after all parameters exist.
                                                TempParamDataFormulaGroup.NewParameter = NewType
                                                TempParamDataFormulaGroup.ParamInfoToCreate = MyParam
                                                FamParmDA.Add(TempParamDataFormulaGroup)
                                                Try
                                                    If InstanceToType Then
                                                        If TempIsInstance Then
                                                            MyDoc.FamilyManager.MakeInstance(NewType)
                                                        Else
                                                            MyDoc.FamilyManager.MakeType(NewType)
                                                        End If
                                                    End If
                                                Catch ExMakeInstanceOrType As Exception
                                                End Try
                                            Catch exReplaceParam As Exception
                                                ' The flag makes the retry skip the replacement
                                                ' branch and add the shared parameter beside the old
                                                ' one, which is why the message says both stay.
                                                NoGoAfterGetParamError = True
                                                MsgBox("Failed to replace '" & MyParam.ParamToReplace & "' with '" & MyParam.Name & "'.  Both parameters will remain in the family.  Error:" & vbCrLf & exReplaceParam.Message, , "Parameter Error")
                                                ' Goes back to the start for the same parameter,
                                                ' repeating the GUID lookup, the rename and the add
                                                ' with the flag set.
                                                GoTo RetryParameter
                                            End Try
                                        Else
                                            'if paramtoreplace isn't found then add the shared parameter.
                                            NewType = MyDoc.FamilyManager.AddParameter(tempdef, ParamGroup, TempIsInstance)
                                            Dim TempParamDataFormulaGroup As ParamDataFormulaGroup
                                            TempParamDataFormulaGroup.NewParameter = NewType
                                            TempParamDataFormulaGroup.ParamInfoToCreate = MyParam
                                            FamParmDA.Add(TempParamDataFormulaGroup)
                                        End If
                                    Else
                                        'paramtoreplace is empty, so just add the shared parameters.
                                        NewType = MyDoc.FamilyManager.AddParameter(tempdef, ParamGroup, TempIsInstance)
                                        Dim TempParamDataFormulaGroup As ParamDataFormulaGroup
                                        TempParamDataFormulaGroup.NewParameter = NewType
                                        TempParamDataFormulaGroup.ParamInfoToCreate = MyParam
                                        FamParmDA.Add(TempParamDataFormulaGroup)
                                    End If
                                Catch ex1 As Exception
                                    ' After a failed replacement the user has already been told
                                    ' once, so a second error for the same parameter is not shown.
                                    If Not NoGoAfterGetParamError Then
                                        MsgBox("Error adding parameter: " & tempdef.Name & ":  This Parameter will be skipped for the following reason: " & vbCrLf & ex1.Message, , "Parameter Error")
                                    End If
                                End Try
                                ' Leaves both definition loops after the first GUID match, so only
                                ' one definition is used per parameter and bFound stays True.
                                GoTo NextParameter
                            End If
                        Next
                    Next
                    'this is nested in the for each MyParam in Paramstoload loop below the for each group in itdef
                    If bFound = False Then
                        ' Builds a comma-separated list, for example "A" and then "A, B".
                        If NotInProjectList <> "" Then NotInProjectList &= ", " 'add comma and space if name already added
                        NotInProjectList &= MyParam.Name
                    End If
NextParameter:
                Next
                'get setparamdata values into typecatalog:
                For Each TempParamDataFormulaGroup As ParamDataFormulaGroup In FamParmDA
                    ' Runs only after every add and replace is done, writing each new parameter's
                    ' data and formula into the family's types.
                    SetParamDataForFamilyTypes(MyDoc, TempParamDataFormulaGroup.NewParameter, TempParamDataFormulaGroup.ParamInfoToCreate)
                Next

                'tell user which parameters were not found in the shared parameter file
                If NotInProjectList <> "" Then MsgBox("Parameter(s) not found in Shared Parameter text file: " & NotInProjectList)
            Catch ex3 As Exception
                ' Any error not handled above, including a bad GUID, stops the remaining
                ' parameters, but the commit below still keeps the changes already made.
                MsgBox(ex3.Message)
            End Try
        End If

        ' Reset Revit shared parameter file to user's original file
        MyDoc.Application.SharedParametersFilename = CurrentSharedParameters
        ' Changes already made are committed after the user's shared parameter file has been
        ' restored, even when some parameters failed or were not found.
        t.Commit()
        End Using

    End Sub
End Class
