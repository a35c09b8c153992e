Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.Attributes
Imports System
Imports System.IO
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Runtime.InteropServices.Marshal

Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    Delegate Function TransferElementSetToParameterArrayDelegate(ByVal ElementsToModify As ElementSet) As Object(,)
    Structure PTPresetTemplate 'This creates a series of data fields that are used to save the user's settings for use with presets in the future
        Dim TemplateName As String
        Dim ListOfCategories As String
        Dim IncludeFilter As String
        Dim RunFilter As String
        Dim FilterParameter As String
        Dim FilterComparator As String
        Dim FilterValue As String
        Dim ParameterScope As String
    End Structure

    Public Structure RevisionInfo
        Public Property RevisionNumber As String
        Public Property RevisionType As String
        Public Property RevisionDate As String
        Public Property RevisionIssuedBy As String
        Public Property RevisionIssuedTo As String
        Public Property RevisionWorkset As String
        Public Property RevisionSheetNumber As String
        Public Property RevisionSheetName As String
        Public Property RevisionSheetElementID As String
    End Structure

    Public Structure XLParameterInfo
        Public Value1ToMatch As String
        Public Value2ToMatch As String
        Public ValuesToWrite As String
    End Structure

    ''' <summary>
    ''' Opens the preset manager pre-filled with this form's current categories and filter settings
    ''' so they can be saved under a name.
    ''' </summary>
    Private Sub SaveAsPresetButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsPresetButton.Click
        Dim ManagePresetsForm As New ManagePresets 'Creates an instance of the manage presets form

        ' A preset needs at least one category; with an empty list the dialog is never shown.
        If CategoriesToUseListBox.Items.Count < 1 Then
            MsgBox("Please add categories to your filter before saving as a template.", 0, "Specify Categories")
            ManagePresetsForm.Dispose()
            Exit Sub
        End If

        ' The default name comes from the first category, e.g. "Walls" becomes "Walls Filter".
        ManagePresetsForm.TemplateNameTextBox.Text = CategoriesToUseListBox.Items(0) & " Filter"

        Dim Category As String 'Establishes a string variable to load each category from the categoriestouseListBox to the ListOfCategories in the Pt...Template structure
        For Each Category In CategoriesToUseListBox.Items
            ManagePresetsForm.CategoriesListBox.Items.Add(Category) 'Add each item from the listbox to the listbox on that form
        Next

        ' The include-filter box is ticked only when a filter parameter has been chosen, while
        ' run-filter always starts unticked, leaving that choice to the user in the dialog.
        If Not FilterByParamComboBox.Text = "" Then 'Sets the IncludeFilter string if a filter is specified
            ManagePresetsForm.IncludeParameterFilterCheckBox.Checked = True
        Else
            ManagePresetsForm.IncludeParameterFilterCheckBox.Checked = False
        End If
        ManagePresetsForm.RunFilterCheckBox.Checked = False
        ManagePresetsForm.FilterParameterTextBox.Text = FilterByParamComboBox.Text 'Assign the parameter to the parameter filter text box
        ManagePresetsForm.FilterByCompareTypeComboBox.Text = FilterByCompareTypeComboBox.Text 'Assign comparison type
        ManagePresetsForm.FilterByValueTextBox.Text = FilterByValueTextBox.Text 'Assign the value to filter by

        ' All three scope buttons are copied so the dialog shows the same single choice as this
        ' form.
        ManagePresetsForm.FilterByTypeRadioButton.Checked = FilterByTypeRadioButton.Checked 'Assign radio button
        ManagePresetsForm.FilterByInstanceRadioButton.Checked = FilterByInstanceRadioButton.Checked
        ManagePresetsForm.FilterByEitherRadioButton.Checked = FilterByEitherRadioButton.Checked

        ' ShowDialog blocks until the manager closes. The selector is then rebuilt whatever the
        ' dialog's result, so edits and deletions made there are picked up too.
        ManagePresetsForm.ShowDialog()
        ManagePresetsForm.Dispose()
        RefreshPresetsCombobox()
    End Sub

    Private Sub ManagePresetsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManagePresetsButton.Click
        Dim ManagePresetsForm As New ManagePresets 'Creates an instance of the manage presets form
        ' Assigning Nothing gives Color.Empty, which resets the name box to its default background
        ' colour.
        ManagePresetsForm.TemplateNameTextBox.BackColor = Nothing
        ManagePresetsForm.ShowDialog() 'Shows this form modally
        ManagePresetsForm.Dispose()
        RefreshPresetsCombobox() 'Update the presets selector
    End Sub

    ''' <summary>
    ''' Looks up the preset whose name equals PresetNameToFind in RFSettings.ini and copies its
    ''' stored categories and filter settings into this form's controls. Nothing changes if the file
    ''' or a matching preset is missing.
    ''' </summary>
    Private Sub SetFieldsFromPresetName(ByVal PresetNameToFind As String) 'Sets the various fields from the template structure
        Dim SettingsPreserved As String
        Dim appDataPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        ' The settings folder is built under My Documents, despite the variable name.
        Dim iniFilePath As String = appDataPath & "\RFTools Files\"
        Dim RFSettings As String

        ' Makes sure the folder exists before the file path is built; the file itself is only
        ' read, never created here.
        My.Computer.FileSystem.CreateDirectory(iniFilePath)
        RFSettings = iniFilePath & "RFSettings.ini"

        ' Dir returns an empty string when the file is absent, so a missing settings file leaves
        ' every control untouched.
        If Dir(RFSettings) <> "" Then 'Then the file exists and we should open and read it
            Dim ListOfLines As New List(Of String) 'New list of strings
            Dim LineArray As Array = File.ReadAllLines(RFSettings) 'read all the lines from RFSettings.ini into an array
            Dim index As Integer
            Dim CloseBracketLocation As Integer
            Dim TempString As String
            Dim PresetName As String
            Dim FilterValues As String
            Dim ParameterType As String
            Dim SplitListOfCategories As String
            Dim CategoryString As String
            Dim RunFilterString As String

            ListOfLines.AddRange(LineArray) 'converts the line array to the List of Lines
            Array.Clear(LineArray, 0, LineArray.Length) 'Empty the array that was used to store the lines that were imported

            ' Lines are scanned in file order and the routine exits on the first name match, so if
            ' a preset name appears twice only its first line is ever applied.
            For index = 0 To ListOfLines.Count - 1 'goes through each string in the List of Lines
                If InStr(ListOfLines(index), "[ParameterTransformerPreset") Then 'Found a Parameter Transfomer Preset line
                    CloseBracketLocation = ListOfLines(index).IndexOf("]=")
                    ' The name is taken from index 28 up to the "]=" marker, skipping the
                    ' 27-character "[ParameterTransformerPreset" prefix and one more character.
                    ' For example, "[ParameterTransformerPreset:Walls]=..." has "]=" at 33, giving
                    ' Substring(28, 5) = "Walls". A line whose marker is at 28 or earlier is
                    ' skipped.
                    If CloseBracketLocation > 28 Then
                        PresetName = ListOfLines(index).Substring(28, CloseBracketLocation - 28) 'Gets the preset name from the string
                        If PresetName = PresetNameToFind Then
                            ' Everything after "]=" holds positional fields read by
                            ' GetSpecificValueFromString: 1 categories, 2 run-filter flag, 3
                            ' preserved flag, 4 parameter, 5 comparator, 6 value, 7 scope.
                            FilterValues = ListOfLines(index).Substring(ListOfLines(index).IndexOf("]=") + 2) 'Load filtervalues with the stuff after the ]= location
                            SplitListOfCategories = GetSpecificValueFromString(FilterValues, 1)
                            ' Categories are separated by semicolons; empty pieces, such as the
                            ' one after a trailing ";", are dropped by the check below.
                            Dim CategoryArray() As String = SplitListOfCategories.Split(";")
                            ' The list is replaced rather than merged, so loading a preset
                            ' discards any categories the user had added.
                            CategoriesToUseListBox.Items.Clear() 'Clear the current categories and then populate them based on the preset
                            Dim Category As String
                            For Each Category In CategoryArray
                                If Not Category = "" Then 'If the category is not blank then add it to the categories to use list.
                                    CategoriesToUseListBox.Items.Add(Category)
                                End If
                            Next
                            RunFilterString = GetSpecificValueFromString(FilterValues, 2) 'Sets these variables based on the string
                            SettingsPreserved = GetSpecificValueFromString(FilterValues, 3)
                            ' The filter controls are written only when field 2 is exactly "True".
                            ' Otherwise they keep whatever values they held before the preset was
                            ' loaded.
                            If RunFilterString = "True" Then
                                FilterByParamComboBox.Text = GetSpecificValueFromString(FilterValues, 4)
                                FilterByCompareTypeComboBox.Text = GetSpecificValueFromString(FilterValues, 5)
                                FilterByValueTextBox.Text = GetSpecificValueFromString(FilterValues, 6)
                                ParameterType = GetSpecificValueFromString(FilterValues, 7)
                                ' Any scope other than "Type" or "Instance", including an empty
                                ' field, selects the Either option.
                                If ParameterType = "Type" Then
                                    FilterByTypeRadioButton.Checked = True
                                ElseIf ParameterType = "Instance" Then
                                    FilterByInstanceRadioButton.Checked = True
                                Else
                                    FilterByEitherRadioButton.Checked = True
                                End If
                            End If

                            ' Set on every successful load, whether or not the filter fields were
                            ' applied.
                            OtherRadioButton.Checked = True
                            ' When field 3 is "True" the filter runs immediately, using the
                            ' controls as set above (or as they were, if field 2 was not "True").
                            If SettingsPreserved = "True" Then
                                RunParameterFilter()
                            End If
                            Exit Sub
                        End If
                    End If
                End If
            Next

        End If

    End Sub
End Class
