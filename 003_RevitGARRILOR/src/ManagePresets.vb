Imports System.IO

Public Class ManagePresets

    ''' <summary>
    ''' Holds one preset as the strings that are written to and read from the settings file.
    ''' Booleans are kept as "True"/"False" text and the scope as "Type", "Instance" or "Either", so
    ''' every field can be joined into a single tab-separated line.
    ''' </summary>
    Public Structure PTPresetTemplate

        Public TemplateName As String
        Public ListOfCategories As String
        Public IncludeFilter As String
        Public RunFilter As String
        Public FilterParameter As String
        Public FilterComparator As String
        Public FilterValue As String
        Public ParameterScope As String
    End Structure

    ''' <summary>
    ''' Builds a preset from the form, writes it to the settings file under the key
    ''' "ParameterTransformerPreset:" plus the preset name, then reloads the presets list from the
    ''' file so that the list matches what was saved. Saving under an existing name replaces that
    ''' preset instead of adding a second one.
    ''' </summary>
    Private Sub SaveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveButton.Click

        If TemplateNameTextBox.Text = "" Then
            MsgBox("Please enter a template name.", MsgBoxStyle.OkOnly, "Missing Template Name")
            Exit Sub
        End If

        ' The category list only gets filled by loading a preset, so a save with no categories is
        ' refused here.
        If CategoriesListBox.Items.Count < 1 Then
            MsgBox("No categories are selected.   Use the custom filter options in the Parameter Tranformer to create new presets.", MsgBoxStyle.OkOnly, "Missing Categories")
            Exit Sub
        End If

        'Get data
        Dim MyTemplate As New PTPresetTemplate
        MyTemplate.TemplateName = TemplateNameTextBox.Text
        ' Categories are joined with ";" and no trailing separator. For example, Walls and Doors
        ' become "Walls;Doors". SetFieldsFromPresetName splits on the same character, so a
        ' category name that contains ";" would come back as two entries.
        MyTemplate.ListOfCategories = ""
        For Each item In CategoriesListBox.Items
            Dim MyCatName As String = CStr(item)
            If MyTemplate.ListOfCategories = "" Then
                MyTemplate.ListOfCategories = MyCatName
            Else
                MyTemplate.ListOfCategories = MyTemplate.ListOfCategories & ";" & MyCatName
            End If

        Next

        If IncludeParameterFilterCheckBox.Checked = True Then
            MyTemplate.IncludeFilter = "True"
        Else
            MyTemplate.IncludeFilter = "False"
        End If

        If RunFilterCheckBox.Checked = True Then
            MyTemplate.RunFilter = "True"
        Else
            MyTemplate.RunFilter = "False"
        End If

        MyTemplate.FilterParameter = FilterParameterTextBox.Text
        MyTemplate.FilterComparator = FilterByCompareTypeComboBox.Text
        MyTemplate.FilterValue = FilterByValueTextBox.Text


        ' If neither the Type nor the Instance button is checked, the scope falls back to
        ' "Either", which matches the button the designer checks by default.
        If FilterByTypeRadioButton.Checked = True Then
            MyTemplate.ParameterScope = "Type"
        ElseIf FilterByInstanceRadioButton.Checked = True Then
            MyTemplate.ParameterScope = "Instance"
        Else
            MyTemplate.ParameterScope = "Either"
        End If

        Dim strName As String
        Dim strGetPath As String

        ' Every handler rebuilds the same path, Documents\RFTools Files\RFSettings.ini. Creating
        ' the folder first lets the later reads and writes succeed on a first run, and it has no
        ' effect when the folder already exists.
        strName = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim strPath As String = strName & "\RFTools Files\"
        My.Computer.FileSystem.CreateDirectory(strPath)

        strGetPath = strPath & "RFSettings.ini"

        'Save Preset
        WriteorCreateValueAndIni(strGetPath, "ParameterTransformerPreset:" & MyTemplate.TemplateName, MyTemplate.TemplateName & vbTab & MyTemplate.ListOfCategories & vbTab & MyTemplate.IncludeFilter & vbTab & MyTemplate.RunFilter _
                                 & vbTab & MyTemplate.FilterParameter & vbTab & MyTemplate.FilterComparator & vbTab & MyTemplate.FilterValue & vbTab & MyTemplate.ParameterScope & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab)


        'Refresh Presets List
        Dim PTPresetsList As New List(Of String)
        PTPresetsList = GetListOfPTPresetsFromFile(strGetPath)

        PresetsListBox.Items.Clear()
        For Each OnePresetName In PTPresetsList
            PresetsListBox.Items.Add(OnePresetName)
        Next

        ' Clears the light yellow background set in the designer once a name has been saved.
        TemplateNameTextBox.BackColor = Color.Empty

        MsgBox("Template Saved.", MsgBoxStyle.OkOnly, "Template Saved")

    End Sub


    ''' <summary>
    ''' Performs an upsert of one line of the form "[key]=value". The method reads every line of the
    ''' file, replaces the first line that contains "[key]=", or appends a new line if none does,
    ''' then rewrites the whole file in UTF-16. If the file does not exist, it is created holding
    ''' just that one line.
    ''' </summary>
    Function WriteorCreateValueAndIni(ByVal IniFilePath As String, ByVal ParameterName As String, ByVal ValueToWrite As String) As Boolean

        Dim arrAppFile As Array

        Dim MyListOfItems As New List(Of String)

        If System.IO.File.Exists(IniFilePath) Then

            arrAppFile = File.ReadAllLines(IniFilePath)
            MyListOfItems.AddRange(arrAppFile)
            ' The list already holds the lines, so clearing the array does not affect the list.
            Array.Clear(arrAppFile, 0, arrAppFile.Length)

            Dim xCntr As Integer
            Dim NodeFoundIdx As Integer = -1

            For xCntr = 0 To MyListOfItems.Count - 1

                ' The match is a substring search, not a check of where the line starts, and only
                ' the first matching line is replaced.
                If InStr((MyListOfItems(xCntr)), "[" & ParameterName & "]=") <> 0 Then
                    NodeFoundIdx = xCntr
                    Exit For
                End If

            Next


            If NodeFoundIdx = -1 Then  ''not found
                'Add node, and the parameter name to list
                MyListOfItems.Insert(MyListOfItems.Count, "[" & ParameterName & "]=" & ValueToWrite)
            Else  'found
                MyListOfItems(NodeFoundIdx) = "[" & ParameterName & "]=" & ValueToWrite
            End If

            arrAppFile = MyListOfItems.ToArray
            Dim stringValues As IEnumerable(Of String) = TryCast(arrAppFile, IEnumerable(Of String))
            File.WriteAllLines(IniFilePath, stringValues, System.Text.Encoding.Unicode)

            Return True


        Else
            MyListOfItems.Add("[" & ParameterName & "]=" & ValueToWrite)
            arrAppFile = MyListOfItems.ToArray
            Dim stringValues As IEnumerable(Of String) = TryCast(arrAppFile, IEnumerable(Of String))
            File.WriteAllLines(IniFilePath, stringValues, System.Text.Encoding.Unicode)
            Return True

        End If


    End Function


    ''' <summary>
    ''' Rewrites the file without any line that contains "[key]=", so duplicate entries for one key
    ''' are all removed. If the file is missing, nothing is written and the function returns its
    ''' default value, False.
    ''' </summary>
    Public Function RemoveSettingFromIni(ByVal IniFilePath As String, ByVal ParameterName As String) As Boolean

        'Return false If the task fails

        Dim arrAppFile As Array

        Dim MyListOfItems As New List(Of String)
        Dim MyUpdatedList As New List(Of String)

        If System.IO.File.Exists(IniFilePath) Then

            arrAppFile = File.ReadAllLines(IniFilePath)
            MyListOfItems.AddRange(arrAppFile)
            Array.Clear(arrAppFile, 0, arrAppFile.Length)

            Dim xCntr As Integer


            For xCntr = 0 To MyListOfItems.Count - 1

                If InStr((MyListOfItems(xCntr)), "[" & ParameterName & "]=") <> 0 Then
                    Continue For
                Else
                    MyUpdatedList.Add(MyListOfItems(xCntr))
                End If

            Next


            arrAppFile = MyUpdatedList.ToArray
            Dim stringValues As IEnumerable(Of String) = TryCast(arrAppFile, IEnumerable(Of String))
            File.WriteAllLines(IniFilePath, stringValues, System.Text.Encoding.Unicode)

            Return True

        End If


    End Function


    ''' <summary>
    ''' Fills the presets list from the file when the form opens. Because the list box is sorted,
    ''' presets are shown in alphabetical order rather than file order.
    ''' </summary>
    Private Sub ManagePresets_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        'Load List of Presets

        Dim strName As String
        Dim strGetPath As String

        strName = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim strPath As String = strName & "\RFTools Files\"
        My.Computer.FileSystem.CreateDirectory(strPath)

        strGetPath = strPath & "RFSettings.ini"

        Dim PTPresetsList As New List(Of String)
        PTPresetsList = GetListOfPTPresetsFromFile(strGetPath)

        For Each OnePresetName In PTPresetsList
            PresetsListBox.Items.Add(OnePresetName)
        Next


        ' The "no templates" notice appears only when the file has no presets and the name box is
        ' still empty.
        If PresetsListBox.Items.Count < 1 And TemplateNameTextBox.Text = "" Then
            DontExistLabel.Visible = True
        End If


        PathLabel.Text = "Preset settings are saved here: " & strGetPath


    End Sub

    ''' <summary>
    ''' Returns the names of all preset lines in file order. The prefix
    ''' "[ParameterTransformerPreset:" is 28 characters long, so the name runs from index 28 up to
    ''' the first "]=". For example, in "[ParameterTransformerPreset:Walls]=..." the "]=" is at 33,
    ''' which gives Substring(28, 5) = "Walls".
    ''' </summary>
    Function GetListOfPTPresetsFromFile(ByVal INIPathToRead As String) As List(Of String)

        '***THIS READS ONLY PARAMETER TRANSFORMER PRESETS***

        Dim xCntr As Integer
        Dim NodeFoundIdx As Integer
        Dim MyList As New List(Of String)
        ' Dir returns an empty string when the file is absent, so a missing file produces an empty
        ' list instead of an exception.
        Dim strFileFound As String = Dir(INIPathToRead)
        Dim arrAppFile As Array

        Dim MyListOfItems As New List(Of String)

        If strFileFound = "" Then
            Return MyList
        End If


        arrAppFile = File.ReadAllLines(INIPathToRead)
        MyListOfItems.AddRange(arrAppFile)
        Array.Clear(arrAppFile, 0, arrAppFile.Length)

        For xCntr = 0 To MyListOfItems.Count - 1

            If InStr((MyListOfItems(xCntr)), "[ParameterTransformerPreset") <> 0 Then

                NodeFoundIdx = MyListOfItems(xCntr).IndexOf("]=")

                ' Requiring a position greater than 28 skips lines whose name is empty.
                If NodeFoundIdx > 28 Then
                    MyList.Add(MyListOfItems(xCntr).Substring(28, NodeFoundIdx - 28))
                End If

            End If

        Next

        Return MyList

    End Function

    ''' <summary>
    ''' A non-empty selection loads that preset's fields from the file. When the selection becomes
    ''' empty, a message is shown instead.
    ''' </summary>
    Private Sub PresetsListBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PresetsListBox.SelectedIndexChanged

        If PresetsListBox.SelectedItem Is Nothing = False Then
            SetFieldsFromPresetName(CStr(PresetsListBox.SelectedItem))
        Else
            MsgBox("Select a valid preset.", MsgBoxStyle.OkOnly, "Select Preset")
        End If

    End Sub

    ''' <summary>
    ''' Re-reads the settings file and fills every form control from the first preset line whose
    ''' name equals the given name exactly. If no line matches, or the file is missing, the controls
    ''' are left unchanged.
    ''' </summary>
    Private Sub SetFieldsFromPresetName(ByVal PresetNameToFind As String)

        Dim strName As String
        Dim strGetPath As String

        strName = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim strPath As String = strName & "\RFTools Files\"
        My.Computer.FileSystem.CreateDirectory(strPath)

        strGetPath = strPath & "RFSettings.ini"

        '**READS AND FIND PatameterTransformerPresets to set form fields
        Dim strFileFound As String = Dir(strGetPath)
        Dim arrAppFile As Array

        Dim MyListOfItems As New List(Of String)


        If strFileFound <> "" Then

            arrAppFile = File.ReadAllLines(strGetPath)
            MyListOfItems.AddRange(arrAppFile)
            Array.Clear(arrAppFile, 0, arrAppFile.Length)

            Dim xCntr As Integer
            Dim NodeFoundIdx As Integer

            For xCntr = 0 To MyListOfItems.Count - 1

                If InStr((MyListOfItems(xCntr)), "[ParameterTransformerPreset") <> 0 Then

                    NodeFoundIdx = MyListOfItems(xCntr).IndexOf("]=")

                    If NodeFoundIdx > 28 Then
                        Dim test As String = MyListOfItems(xCntr).Substring(28, NodeFoundIdx - 28)

                        ' This uses the same 28-character prefix extraction as
                        ' GetListOfPTPresetsFromFile, so the names shown in the list and the names
                        ' matched here stay consistent.
                        If test = PresetNameToFind Then
                            'Fill all fields like it came from a node

                            Dim PresetValuesString As String = MyListOfItems(xCntr).Substring(MyListOfItems(xCntr).IndexOf("]=") + 2)  'get values
                            ' The values start two characters past "]=", and field 0 is the stored
                            ' name, which puts it back in the name box.
                            TemplateNameTextBox.Text = GetSpecificValueFromString(PresetValuesString, 0)

                            '********************************************************************************************************
                            'Parse List OF Categories
                            '********************************************************************************************************

                            Dim LisofCategories As String = CStr(GetSpecificValueFromString(PresetValuesString, 1))
                            Dim delimStr As String = ";" 'this splits the data into an array
                            Dim delimiter As Char() = delimStr.ToCharArray() 'this splits the data into an array

                            Dim CategoriesArray As String() = LisofCategories.Split(delimiter) 'load all names into an array
                            Dim RFFamilyName As String
                            ' The category list is cleared before being refilled, and empty pieces
                            ' are skipped. For example, ";Walls;" would add only "Walls".
                            CategoriesListBox.Items.Clear()

                            For Each RFFamilyName In CategoriesArray
                                If RFFamilyName <> "" Then
                                    CategoriesListBox.Items.Add(RFFamilyName)
                                End If

                            Next


                            '********************************************************************************************************
                            'End List OF Categories
                            '********************************************************************************************************


                            Dim strIncludeFilter As String = CStr(GetSpecificValueFromString(PresetValuesString, 2))
                            Dim strRunFilter As String = CStr(GetSpecificValueFromString(PresetValuesString, 3))

                            ' Any text other than exactly "True", including different casing,
                            ' leaves the box unchecked.
                            If strIncludeFilter = "True" Then
                                IncludeParameterFilterCheckBox.Checked = True
                            Else
                                IncludeParameterFilterCheckBox.Checked = False
                            End If


                            FilterParameterTextBox.Text = CStr(GetSpecificValueFromString(PresetValuesString, 4))
                            FilterByCompareTypeComboBox.Text = CStr(GetSpecificValueFromString(PresetValuesString, 5))
                            FilterByValueTextBox.Text = CStr(GetSpecificValueFromString(PresetValuesString, 6))

                            Dim ParameterTypeValue As String = CStr(GetSpecificValueFromString(PresetValuesString, 7))
                            ' A scope that is not recognised selects "Either", the same fallback
                            ' that SaveButton_Click uses.
                            If ParameterTypeValue = "Type" Then
                                FilterByTypeRadioButton.Checked = True
                            ElseIf ParameterTypeValue = "Instance" Then
                                FilterByInstanceRadioButton.Checked = True
                            Else
                                FilterByEitherRadioButton.Checked = True
                            End If

                            If strRunFilter = "True" Then
                                RunFilterCheckBox.Checked = True
                            Else
                                RunFilterCheckBox.Checked = False
                            End If

                            'all found. done reading file. exit loop
                            Exit For


                        End If


                    End If

                End If

            Next

        End If

    End Sub

    ''' <summary>
    ''' Splits the value string on tab characters and returns the piece at the given zero-based
    ''' index. For example, "A\tB;C\tTrue" with index 1 gives "B;C". An index past the last piece
    ''' throws. No return type is declared, so the result is an Object, which is why callers wrap it
    ''' in CStr.
    ''' </summary>
    Public Function GetSpecificValueFromString(ByVal StringToParse As String, ByVal MyIndex As Integer)
        GetSpecificValueFromString = ""
        Dim mStringToParse As String = StringToParse
        Dim tabStr As String = Chr(9) 'this splits the data into an array
        Dim delimiter As Char() = tabStr.ToCharArray() 'this splits the data into an array
        'Parse into array
        Dim PathArray As String() = mStringToParse.Split(delimiter) 'load all names into an array

        ' Empty fields still occupy a slot when splitting, so consecutive tabs keep every later
        ' index in place.
        GetSpecificValueFromString = PathArray(MyIndex)

    End Function

    ''' <summary>
    ''' Removes the selected preset's line from the file, reloads the list, and selects the first
    ''' remaining preset. That selection raises SelectedIndexChanged, which refills the form fields
    ''' from the file.
    ''' </summary>
    Private Sub DeleteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteButton.Click
        'Delete This Item
        If PresetsListBox.SelectedIndex >= 0 Then


            Dim strName As String
            Dim strGetPath As String

            strName = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            Dim strPath As String = strName & "\RFTools Files\"
            My.Computer.FileSystem.CreateDirectory(strPath)

            strGetPath = strPath & "RFSettings.ini"

            ' The key has to be built exactly as SaveButton_Click builds it, or no line will match
            ' and nothing is removed.
            RemoveSettingFromIni(strGetPath, "ParameterTransformerPreset:" & PresetsListBox.SelectedItem)

            'Load List of Presets
            Dim PTPresetsList As New List(Of String)
            PTPresetsList = GetListOfPTPresetsFromFile(strGetPath)

            PresetsListBox.Items.Clear()
            For Each OnePresetName In PTPresetsList
                PresetsListBox.Items.Add(OnePresetName)
            Next

            ' If no presets remain, nothing is selected, and the form keeps the fields of the
            ' deleted preset.
            If PresetsListBox.Items.Count > 0 Then
                PresetsListBox.SetSelected(0, True)
            End If

            MsgBox("Finished delete.", MsgBoxStyle.OkOnly, "Finished Delete")

        Else

            MsgBox("Please select a template.", MsgBoxStyle.OkOnly, "No Template Selected")
        End If
    End Sub


End Class
