Imports System.IO
Imports System.Runtime.InteropServices

Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes

Partial Public Class PSched2
    Inherits System.Windows.Forms.Form


    Dim HasCancelled As Boolean = False

    Dim SPFilesListFromTemplate As New List(Of String)
    Dim SPFilesListFromCurrentSession As New List(Of String)
    ''' <summary>
    ''' Feeds the parameter grid; each GetCurrentParameterList method rebuilds it before
    ''' FillListFromCurrentParameterList runs.
    ''' </summary>
    Dim CurrentParameterList As New List(Of ParameterInfo)
    ''' <summary>
    ''' Accumulates the parameters to be added; NewParamButton_Click appends to it and then redraws
    ''' the selected grid from it.
    ''' </summary>
    Dim SelectedParameterList As New List(Of ParameterInfo)
    Dim AllParametersFromTemplateList As New List(Of ParameterInfo)
    Dim CurrentTemplateList As New List(Of String)
    ''' <summary>
    ''' False until the constructor has filled the template box, and set False again while
    ''' CurrentDocumentRadioButton_CheckedChanged selects list items in code.
    ''' </summary>
    Dim DoneInitializing As Boolean = False


    Public Sub New(ByVal RevitData As ExternalCommandData)

        ' Must be set before the document is read further down the constructor.
        revit = RevitData

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        MyDocsPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        RFToolsFilesPath = MyDocsPath & "\RFTools Files\"

        ' Makes sure the folder exists so the settings file and the default templates file can be
        ' written there.
        My.Computer.FileSystem.CreateDirectory(RFToolsFilesPath)

        Dim RFSettingsFile As String = RFToolsFilesPath & "RFSettings.ini"
        ' A blank stored path is treated as unreadable and replaced with a default, which is then
        ' saved back to the settings file.
        If File.Exists(RFSettingsFile) Then
            MyTemplatesFilePath = FileRoutines.ReadValueFromIni("ParameterSchedulerTemplatePath", RFSettingsFile)
            If MyTemplatesFilePath = "" Then
                'unable to read from file; we should reset it
                If Environment.UserDomainName.ToUpper.Contains("GARNETRA") Then
                    If Environment.UserDomainName.ToUpper = "GLUMACSH" Then
                        MyTemplatesFilePath = "\\fileserver1.example\Data\GARNETRA RESOURCE\STANDARDS\Revit\Tools\Shared Parameters\ParameterSchedulerTemplates - GARNETRA.rfps"
                    Else
                        MyTemplatesFilePath = "\\fileserver2.example\Revit\Tools\Shared Parameters\ParameterSchedulerTemplates - GARNETRA.rfps"
                    End If
                Else
                    MyTemplatesFilePath = RFToolsFilesPath & "ParameterSchedulerTemplates.rfps"
                End If

                ' Saving the default lets the next launch read it instead of choosing it again.
                FileRoutines.WriteorCreateValueAndIni(RFSettingsFile, "ParameterSchedulerTemplatePath", MyTemplatesFilePath)
            End If
        Else
            'file may be blocked; may be a problem in the newer Win7 OSs with the file permissions
            If Environment.UserDomainName.ToUpper.Contains("GARNETRA") Then
                MyTemplatesFilePath = "\\fileserver3.example\Revit\Tools\Shared Parameters\ParameterSchedulerTemplates - GARNETRA.rfps"
            Else
                MyTemplatesFilePath = RFToolsFilesPath & "ParameterSchedulerTemplates.rfps"
            End If
            FileRoutines.WriteorCreateValueAndIni(RFSettingsFile, "ParameterSchedulerTemplatePath", MyTemplatesFilePath)
        End If

        ' An .xlsx path is kept unless a .rfps file with the same base name exists; for example
        ' "C:\T\Templates.xlsx" loses its last 5 characters and becomes "C:\T\Templates.rfps",
        ' which is then stored in the settings file.
        If MyTemplatesFilePath.EndsWith(".xlsx", StringComparison.OrdinalIgnoreCase) Then
            'need to test for .rfps file before going all the way; if we see it has been upgraded, we'll use .rfps afterwards
            Dim TestPath As String = MyTemplatesFilePath.Substring(0, MyTemplatesFilePath.Length - 5) & ".rfps"
            If File.Exists(TestPath) Then
                MyTemplatesFilePath = TestPath
                FileRoutines.WriteorCreateValueAndIni(RFSettingsFile, "ParameterSchedulerTemplatePath", MyTemplatesFilePath)
            End If
        ElseIf Not File.Exists(MyTemplatesFilePath) Then
            'need to export the file
            Try
                ' The folder is created first because a share or Documents subfolder from the
                ' settings may not exist yet.
                Dim FileFolder = FolderFromFileName(MyTemplatesFilePath)
                My.Computer.FileSystem.CreateDirectory(FileFolder)
                File.WriteAllBytes(MyTemplatesFilePath, My.Resources.ParameterSchedulerTemplates)
            Catch ex As Exception
                ' A failure only shows a message, and construction carries on with the unreachable
                ' path.
                MsgBox("Unable to find or create templates file: " & MyTemplatesFilePath, Title:="Missing File")
            End Try
        End If

        ' The previous path is offered as a second choice only when it is non-empty; the current
        ' path stays the displayed text.
        Dim MyTemplatesFilePathPrevious As String = FileRoutines.ReadValueFromIni("ParameterSchedulerTemplatePreviousPath", RFSettingsFile)
        CurrentTemplateFileBox.Items.Clear()
        CurrentTemplateFileBox.Items.Add(MyTemplatesFilePath)
        If Not MyTemplatesFilePathPrevious = "" Then
            CurrentTemplateFileBox.Items.Add(MyTemplatesFilePathPrevious)
        End If
        CurrentTemplateFileBox.Text = MyTemplatesFilePath

        DoneInitializing = True

        MyApp = revit.Application
        MyUIDoc = MyApp.ActiveUIDocument
        MyDoc = MyApp.ActiveUIDocument.Document

        ' Projects get the per-category and selected-elements options; families get the formulas
        ' option instead.
        If Not MyDoc.IsFamilyDocument Then
            ApplySelectedParametersButton.Text = "Add Parameters to Project"
            IndividualCategorySelectionCheckBox.Visible = True
            AddToSelectedElementsButton.Visible = True
            DontSetFormulasCheckBox.Visible = False
        Else
            ApplySelectedParametersButton.Text = "Add Parameters to Family"
            IndividualCategorySelectionCheckBox.Visible = False
            AddToSelectedElementsButton.Visible = False
            DontSetFormulasCheckBox.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Returns everything up to and including the last backslash: for "C:\A\b.rfps" the index is 4,
    ''' plus 1 gives 5, so the result is "C:\A\". With no backslash the index is -1, plus 1 gives 0,
    ''' and the result is an empty string. Forward slashes are not treated as separators.
    ''' </summary>
    Function FolderFromFileName(FileFullPath As String) As String
        Dim LastSepLoc As Integer
        LastSepLoc = FileFullPath.LastIndexOfAny("\")
        LastSepLoc = LastSepLoc + 1
        Return FileFullPath.Substring(0, LastSepLoc)
    End Function

    ''' <summary>
    ''' Returns what follows the last backslash: "C:\A\b.rfps" gives "b.rfps", and a string with no
    ''' backslash comes back whole.
    ''' </summary>
    Function NameOnlyFromFullPath(FileFullPath As String) As String
        Dim LastSepLoc As Integer
        LastSepLoc = FileFullPath.LastIndexOfAny("\")
        LastSepLoc = LastSepLoc + 1
        Return FileFullPath.Substring(LastSepLoc, Len(FileFullPath) - LastSepLoc)
    End Function

    Private Sub NewParamButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewParamButton.Click

        Dim NewSP As New SPNewDialog()


        ' Modal; CreatedSP is read only after the dialog closes, and a Nothing name is taken to
        ' mean no parameter was created.
        NewSP.ShowDialog()

        Dim NewSPInfo As ParameterInfo = NewSP.CreatedSP
        If Not NewSPInfo.Name Is Nothing Then
            SelectedParameterList.Add(NewSPInfo)

            ' The .txt suffix gives a different path from the temporary file just made, so
            ' File.Create makes that empty file before the whole selected list is exported into
            ' it.
            Dim BaseTempFilePath As String = System.IO.Path.GetTempFileName()
            Dim TempFilePath As String = BaseTempFilePath + ".txt"
            Try
                Using fs As FileStream = File.Create(TempFilePath)
                End Using
                ExportSelectedParametersToFile(TempFilePath, SelectedParameterList)
            Finally
                File.Delete(TempFilePath)
                File.Delete(BaseTempFilePath)
            End Try

            ' Redraws the selected grid from the updated list so that the new entry appears.
            TransferSelectedListToSelectedGrid(False)

        End If

    End Sub

    ''' <summary>
    ''' CheckedChanged fires on uncheck as well, so the work runs only when the option becomes
    ''' checked.
    ''' </summary>
    Private Sub CurrentDocumentRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CurrentDocumentRadioButton.CheckedChanged

        If CurrentDocumentRadioButton.Checked = True Then
            ' Clears any search text first, so the list built below is shown unfiltered.
            RefreshVisibilityFromRadionSelection()
            ' Whole-document mode shows the schedule list but disables it, because schedules play
            ' no part in this mode.
            If ProjectParamsRadioButton.Checked = True Then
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

            If ScheduledParamsRadioButton.Checked Then
                ListBoxSchedules.Enabled = True
                SetScheduledElementsButton.Enabled = ListBoxSchedules.Enabled
                ListBoxSchedules.Visible = True
                SetScheduledElementsButton.Visible = True
                SetSelectedFamiliesButton.Visible = False
                SelectedFamiliesListBox.Visible = False
                ExtractFormulasCheckBox.Visible = SelectedFamiliesListBox.Visible
                ExtractValuesCheckBox.Visible = SelectedFamiliesListBox.Visible
                ' When nothing is selected, the first schedule is selected and no list is built
                ' here; otherwise the selected schedules are read and shown. With no schedules the
                ' grid is left as it was.
                If ListBoxSchedules.Items.Count > 0 Then
                    If ListBoxSchedules.SelectedIndex < 0 Then
                        ListBoxSchedules.SetSelected(0, True)
                    Else
                        GetCurrentParameterListFromSelectedSchedules()
                        FillListFromCurrentParameterList()
                    End If
                End If
            End If

            If SelectedElemsRadioButton.Checked Then
                ListBoxSchedules.Enabled = False
                SetScheduledElementsButton.Enabled = ListBoxSchedules.Enabled
                ListBoxSchedules.Visible = False
                SetScheduledElementsButton.Visible = False
                SetSelectedFamiliesButton.Visible = True
                SelectedFamiliesListBox.Visible = True
                ExtractFormulasCheckBox.Visible = SelectedFamiliesListBox.Visible
                ExtractValuesCheckBox.Visible = SelectedFamiliesListBox.Visible

                ' Every listed family is selected in code while DoneInitializing is False, then
                ' the flag is restored before the parameters are read once.
                DoneInitializing = False
                FillSelectedFamiliesListboxFromSelection()
                'all of these items should be selected
                For sfi = 0 To SelectedFamiliesListBox.Items.Count - 1
                    SelectedFamiliesListBox.SetSelected(sfi, True)
                Next
                DoneInitializing = True
                GetCurrentParameterListFromSelectedElements()
                FillListFromCurrentParameterList()

            End If
        End If
    End Sub

    Private Sub RefreshVisibilityFromRadionSelection()

        ' Text is assigned only when it differs, so an empty box is left untouched.
        If Not SPListSearchBox.Text = "" Then
            SPListSearchBox.Text = ""
        End If

        If CurrentDocumentRadioButton.Checked Then
            SPFilePathBox.Visible = False
            SPBrowseButton.Visible = False
            ScheduleTypeLabel.Visible = False
            ScheduleTypeListBox.Visible = False

            ' In a family, deletion acts on the family itself and the project options are replaced
            ' by a label.
            If MyDoc.IsFamilyDocument Then
                DeleteFromSourceButton.Text = "Delete From Family"
                DeleteFromSourceButton.Visible = True
                ProjectGroupBox.Visible = False
                ProjectOptionsLabel.Visible = True
            Else
                ProjectOptionsLabel.Visible = False
                ProjectGroupBox.Visible = True
                DeleteFromSourceButton.Visible = False
                'need to re-fill this from the project document since we may have changed documents
                Dim ScheduleArray() As String
                Dim ScheduleCount As Integer = 0
                Dim SchedulesCollector As New FilteredElementCollector(MyDoc)
                Dim SchedulesFilter As New ElementClassFilter(GetType(ViewSchedule))
                Dim AllSchedules As ICollection(Of Element) = SchedulesCollector.WherePasses(SchedulesFilter).ToElements
                For Each CurrentSchedule In AllSchedules
                    Dim CurrentScheduleView As ViewSchedule = TryCast(CurrentSchedule, ViewSchedule)
                    ' Skips schedules whose lower-cased name contains "<revision" and view
                    ' templates; the class filter means every element cast here is a ViewSchedule.
                    If CurrentScheduleView.Name.ToLower.Contains("<revision") Or CurrentScheduleView.IsTemplate Then
                    Else
                        ' The array grows by one slot per kept schedule, so it stays Nothing when
                        ' none qualify, which the check below uses.
                        ReDim Preserve ScheduleArray(ScheduleCount)
                        ScheduleArray(ScheduleCount) = CurrentScheduleView.Name
                        ScheduleCount = ScheduleCount + 1
                    End If

                Next

                ListBoxSchedules.Items.Clear()
                If Not ScheduleArray Is Nothing Then
                    ListBoxSchedules.Items.AddRange(ScheduleArray)
                Else
                    MsgBox("No Schedules found in project")
                End If

            End If

        ElseIf SPFileRadioButton.Checked Then
            ProjectOptionsLabel.Visible = False
            ProjectGroupBox.Visible = False
            DeleteFromSourceButton.Visible = False
            SPFilePathBox.Visible = True
            SPBrowseButton.Visible = True
            ScheduleTypeLabel.Visible = False
            ScheduleTypeListBox.Visible = False

        Else
            ProjectOptionsLabel.Visible = False
            ProjectGroupBox.Visible = False
            DeleteFromSourceButton.Text = "Delete From Template"
            DeleteFromSourceButton.Visible = True
            SPFilePathBox.Visible = False
            SPBrowseButton.Visible = False
            ScheduleTypeLabel.Visible = True
            ScheduleTypeListBox.Visible = True

        End If


    End Sub

    Private Sub FillListFromCurrentParameterList()
        'clear the list
        SPListDataGrid.Rows.Clear()


        ' With a search text, matching is a case-insensitive substring test on name, data type or
        ' GUID only; for example "len" keeps a parameter named "Length", while a match in the
        ' value or formula alone is ignored.
        If SPListSearchBox.Text = "" Then
            'fill from all
            For Each SPEntry In CurrentParameterList
                SPListDataGrid.Rows.Add(SPEntry.Name, SPEntry.DataType, SPEntry.GUID, SPEntry.Data, SPEntry.Formula)
            Next
        Else
            For Each SPEntry In CurrentParameterList
                If SPEntry.Name.ToLower.Contains(SPListSearchBox.Text.ToLower) _
                Or SPEntry.DataType.ToLower.Contains(SPListSearchBox.Text.ToLower) _
                Or SPEntry.GUID.ToLower.Contains(SPListSearchBox.Text.ToLower) Then

                    SPListDataGrid.Rows.Add(SPEntry.Name, SPEntry.DataType, SPEntry.GUID, SPEntry.Data, SPEntry.Formula)
                End If
            Next
        End If

        SPListDataGrid.AutoResizeRows()
        SPListDataGrid.AutoResizeColumns()

        ' Rows whose GUID column is not "<Not Shared>" start selected, so shared parameters are
        ' preselected.
        For Each GridRow As DataGridViewRow In SPListDataGrid.Rows
            If Not GridRow.Cells(2).Value.ToString = "<Not Shared>" Then
                GridRow.Selected = True
            End If
        Next

        ' Sorts ascending by the first column (Mono's GetFirstColumn(None) gives Nothing) after the rows and selection are
        ' set.
        SPListDataGrid.Sort(SPListDataGrid.Columns(0), System.ComponentModel.ListSortDirection.Ascending)

    End Sub

End Class
