Option Explicit On

Partial Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ParameterXfmrForm))
        Me.ItemListBox = New System.Windows.Forms.ListBox
        Me.RadioButton_selecteditemsonly = New System.Windows.Forms.RadioButton
        Me.RadioButton_sequential = New System.Windows.Forms.RadioButton
        Me.RadioButton_value = New System.Windows.Forms.RadioButton
        Me.RadioButton_contains = New System.Windows.Forms.RadioButton
        Me.RadioButton_byname = New System.Windows.Forms.RadioButton
        Me.RadioButton_entireproject = New System.Windows.Forms.RadioButton
        Me.button_runvaluechanger = New System.Windows.Forms.Button
        Me.ItemTypeGroup = New System.Windows.Forms.GroupBox
        Me.ManagePresetsButton = New System.Windows.Forms.Button
        Me.SaveAsPresetButton = New System.Windows.Forms.Button
        Me.ClearCategoriesButton = New System.Windows.Forms.Button
        Me.RemoveCategoryFromListButton = New System.Windows.Forms.Button
        Me.AddCategoryToListButton = New System.Windows.Forms.Button
        Me.CategoriesToUseListBox = New System.Windows.Forms.ListBox
        Me.PresetsRadioButton = New System.Windows.Forms.RadioButton
        Me.PresetsComboBox = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.DisciplineComboBox = New System.Windows.Forms.ComboBox
        Me.TextBoxCategoryFilter = New System.Windows.Forms.TextBox
        Me.CategoryListBox = New System.Windows.Forms.ListBox
        Me.OtherRadioButton = New System.Windows.Forms.RadioButton
        Me.ParameterGroup = New System.Windows.Forms.GroupBox
        Me.textbox_byname = New System.Windows.Forms.ComboBox
        Me.ParamStatsButton = New System.Windows.Forms.Button
        Me.ValueGroup = New System.Windows.Forms.GroupBox
        Me.TextBox_replace = New System.Windows.Forms.ComboBox
        Me.textbox_value = New System.Windows.Forms.ComboBox
        Me.CheckBox_FindReplace = New System.Windows.Forms.CheckBox
        Me.ContainsLabel = New System.Windows.Forms.Label
        Me.SequenceGroup = New System.Windows.Forms.GroupBox
        Me.TextBox_digits = New System.Windows.Forms.ComboBox
        Me.textbox_useparamasprefix = New System.Windows.Forms.ComboBox
        Me.textbox_prefix = New System.Windows.Forms.ComboBox
        Me.textbox_startat = New System.Windows.Forms.ComboBox
        Me.Label_digits = New System.Windows.Forms.Label
        Me.Label_Maintain = New System.Windows.Forms.Label
        Me.CheckBox_ForceZeros = New System.Windows.Forms.CheckBox
        Me.CheckBox_useparamasprefix = New System.Windows.Forms.CheckBox
        Me.CheckBox_Prefix = New System.Windows.Forms.CheckBox
        Me.Label_StartAt = New System.Windows.Forms.Label
        Me.Label_truefalse2 = New System.Windows.Forms.Label
        Me.Label_truefalse = New System.Windows.Forms.Label
        Me.SelectionGroup = New System.Windows.Forms.GroupBox
        Me.RadioButton_CurrentView = New System.Windows.Forms.RadioButton
        Me.IncludeLinkedFilesCheckBox = New System.Windows.Forms.CheckBox
        Me.ParameterLocationGroup = New System.Windows.Forms.GroupBox
        Me.RadioButton_TypeOrInstance = New System.Windows.Forms.RadioButton
        Me.RadioButton_TypeOnly = New System.Windows.Forms.RadioButton
        Me.RadioButton_InstanceOnly = New System.Windows.Forms.RadioButton
        Me.Label_listbox = New System.Windows.Forms.Label
        Me.FilterSelectionButton = New System.Windows.Forms.Button
        Me.FormSkin1 = New Skinner.FormSkin()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.RegisterButton = New System.Windows.Forms.Button
        Me.ItemizeTypesCheckBox = New System.Windows.Forms.CheckBox
        Me.RegLabel = New System.Windows.Forms.Label
        Me.FilterByParamComboBox = New System.Windows.Forms.ComboBox
        Me.FilterByValueTextBox = New System.Windows.Forms.TextBox
        Me.FilterByParamGroupBox = New System.Windows.Forms.GroupBox
        Me.FilterByTypeRadioButton = New System.Windows.Forms.RadioButton
        Me.FilterByEitherRadioButton = New System.Windows.Forms.RadioButton
        Me.FilterByInstanceRadioButton = New System.Windows.Forms.RadioButton
        Me.Label5 = New System.Windows.Forms.Label
        Me.FilterByCompareTypeComboBox = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.FilterWholeSelectionButton = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.DeleteElementsButton = New System.Windows.Forms.Button
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.ImportDataNotInFilterCheckBox = New System.Windows.Forms.CheckBox
        Me.EnableParamCreateCheckBox = New System.Windows.Forms.CheckBox
        Me.WriteParamFromXLButton = New System.Windows.Forms.Button
        Me.ImportLabel = New System.Windows.Forms.Label
        Me.FinishedLabel = New System.Windows.Forms.Label
        Me.ExcelCancelButton = New System.Windows.Forms.Button
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.UseProjectPathCheckBox = New System.Windows.Forms.CheckBox
        Me.SearchLabel = New System.Windows.Forms.Label
        Me.ParamListSearchTextBox = New System.Windows.Forms.TextBox
        Me.ExportOneInstancePerTypeCheckBox = New System.Windows.Forms.CheckBox
        Me.UseScheduledElementsButton = New System.Windows.Forms.Button
        Me.TemplateBrowseButton = New System.Windows.Forms.Button
        Me.TemplatePathTextBox = New System.Windows.Forms.TextBox
        Me.EnableDataValidationCheckbox = New System.Windows.Forms.CheckBox
        Me.ClearParamToUseButton = New System.Windows.Forms.Button
        Me.EditExistingButton = New System.Windows.Forms.Button
        Me.MoveUpButton = New System.Windows.Forms.Button
        Me.ExportLabel = New System.Windows.Forms.Label
        Me.ExportToExcelButton = New System.Windows.Forms.Button
        Me.MoveDownButton = New System.Windows.Forms.Button
        Me.RemoveFromListButton = New System.Windows.Forms.Button
        Me.AddToListButton = New System.Windows.Forms.Button
        Me.ListBoxParamsToExport = New System.Windows.Forms.ListBox
        Me.ListBoxParams = New System.Windows.Forms.ListBox
        Me.ListBoxSchedules = New System.Windows.Forms.ListBox
        Me.RadioButtonExistingFile = New System.Windows.Forms.RadioButton
        Me.RadioButtonExistingTemplate = New System.Windows.Forms.RadioButton
        Me.RadioButtonScheduledParams = New System.Windows.Forms.RadioButton
        Me.RadioButtonSelectedParams = New System.Windows.Forms.RadioButton
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.SelectAllButton = New System.Windows.Forms.Button
        Me.SelectNoneButton = New System.Windows.Forms.Button
        Me.PurgeButton = New System.Windows.Forms.Button
        Me.PurgeItemsListBox = New System.Windows.Forms.CheckedListBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.ParallelProcessesCountTextBox = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.AdditionalProgressLabel = New System.Windows.Forms.Label
        Me.AdditionalToolsCancelButton = New System.Windows.Forms.Button
        Me.AdditionalToolsProgressBar = New System.Windows.Forms.ProgressBar
        Me.ListOfRevisedSheetsButton = New System.Windows.Forms.Button
        Me.ItemCountLabel = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ViewUserGuideButton = New System.Windows.Forms.Button
        Me.ItemTypeGroup.SuspendLayout()
        Me.ParameterGroup.SuspendLayout()
        Me.ValueGroup.SuspendLayout()
        Me.SequenceGroup.SuspendLayout()
        Me.SelectionGroup.SuspendLayout()
        Me.ParameterLocationGroup.SuspendLayout()
        Me.FilterByParamGroupBox.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'ItemListBox
        '
        Me.ItemListBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ItemListBox.FormattingEnabled = True
        Me.ItemListBox.Location = New System.Drawing.Point(535, 65)
        Me.ItemListBox.Name = "ItemListBox"
        Me.ItemListBox.ScrollAlwaysVisible = True
        Me.ItemListBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ItemListBox.Size = New System.Drawing.Size(364, 446)
        Me.ItemListBox.Sorted = True
        Me.ItemListBox.TabIndex = 2
        '
        'RadioButton_selecteditemsonly
        '
        Me.RadioButton_selecteditemsonly.AutoSize = True
        Me.RadioButton_selecteditemsonly.Checked = True
        Me.RadioButton_selecteditemsonly.Location = New System.Drawing.Point(22, 18)
        Me.RadioButton_selecteditemsonly.Name = "RadioButton_selecteditemsonly"
        Me.RadioButton_selecteditemsonly.Size = New System.Drawing.Size(95, 17)
        Me.RadioButton_selecteditemsonly.TabIndex = 0
        Me.RadioButton_selecteditemsonly.TabStop = True
        Me.RadioButton_selecteditemsonly.Text = "Selected Items"
        Me.RadioButton_selecteditemsonly.UseVisualStyleBackColor = True
        '
        'RadioButton_sequential
        '
        Me.RadioButton_sequential.AutoSize = True
        Me.RadioButton_sequential.Location = New System.Drawing.Point(18, 45)
        Me.RadioButton_sequential.Name = "RadioButton_sequential"
        Me.RadioButton_sequential.Size = New System.Drawing.Size(78, 17)
        Me.RadioButton_sequential.TabIndex = 1
        Me.RadioButton_sequential.TabStop = True
        Me.RadioButton_sequential.Text = "Sequential:"
        Me.RadioButton_sequential.UseVisualStyleBackColor = True
        '
        'RadioButton_value
        '
        Me.RadioButton_value.AutoSize = True
        Me.RadioButton_value.Checked = True
        Me.RadioButton_value.Location = New System.Drawing.Point(18, 22)
        Me.RadioButton_value.Name = "RadioButton_value"
        Me.RadioButton_value.Size = New System.Drawing.Size(55, 17)
        Me.RadioButton_value.TabIndex = 0
        Me.RadioButton_value.TabStop = True
        Me.RadioButton_value.Text = "Value:"
        Me.RadioButton_value.UseVisualStyleBackColor = True
        '
        'RadioButton_contains
        '
        Me.RadioButton_contains.AutoSize = True
        Me.RadioButton_contains.Location = New System.Drawing.Point(97, 19)
        Me.RadioButton_contains.Name = "RadioButton_contains"
        Me.RadioButton_contains.Size = New System.Drawing.Size(69, 17)
        Me.RadioButton_contains.TabIndex = 1
        Me.RadioButton_contains.Text = "Contains:"
        Me.RadioButton_contains.UseVisualStyleBackColor = True
        '
        'RadioButton_byname
        '
        Me.RadioButton_byname.AutoSize = True
        Me.RadioButton_byname.Checked = True
        Me.RadioButton_byname.Location = New System.Drawing.Point(20, 19)
        Me.RadioButton_byname.Name = "RadioButton_byname"
        Me.RadioButton_byname.Size = New System.Drawing.Size(71, 17)
        Me.RadioButton_byname.TabIndex = 0
        Me.RadioButton_byname.TabStop = True
        Me.RadioButton_byname.Text = "By Name:"
        Me.RadioButton_byname.UseVisualStyleBackColor = True
        '
        'RadioButton_entireproject
        '
        Me.RadioButton_entireproject.AutoSize = True
        Me.RadioButton_entireproject.Location = New System.Drawing.Point(218, 18)
        Me.RadioButton_entireproject.Name = "RadioButton_entireproject"
        Me.RadioButton_entireproject.Size = New System.Drawing.Size(88, 17)
        Me.RadioButton_entireproject.TabIndex = 1
        Me.RadioButton_entireproject.Text = "Entire Project"
        Me.RadioButton_entireproject.UseVisualStyleBackColor = True
        '
        'button_runvaluechanger
        '
        Me.button_runvaluechanger.BackColor = System.Drawing.Color.White
        Me.button_runvaluechanger.Location = New System.Drawing.Point(329, 299)
        Me.button_runvaluechanger.Name = "button_runvaluechanger"
        Me.button_runvaluechanger.Size = New System.Drawing.Size(128, 23)
        Me.button_runvaluechanger.TabIndex = 7
        Me.button_runvaluechanger.Text = "Modify Parameters"
        Me.ToolTip1.SetToolTip(Me.button_runvaluechanger, "Does not modify elements in linked models.")
        Me.button_runvaluechanger.UseVisualStyleBackColor = True
        '
        'ItemTypeGroup
        '
        Me.ItemTypeGroup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ItemTypeGroup.Controls.Add(Me.ManagePresetsButton)
        Me.ItemTypeGroup.Controls.Add(Me.SaveAsPresetButton)
        Me.ItemTypeGroup.Controls.Add(Me.ClearCategoriesButton)
        Me.ItemTypeGroup.Controls.Add(Me.RemoveCategoryFromListButton)
        Me.ItemTypeGroup.Controls.Add(Me.AddCategoryToListButton)
        Me.ItemTypeGroup.Controls.Add(Me.CategoriesToUseListBox)
        Me.ItemTypeGroup.Controls.Add(Me.PresetsRadioButton)
        Me.ItemTypeGroup.Controls.Add(Me.PresetsComboBox)
        Me.ItemTypeGroup.Controls.Add(Me.Label3)
        Me.ItemTypeGroup.Controls.Add(Me.DisciplineComboBox)
        Me.ItemTypeGroup.Controls.Add(Me.TextBoxCategoryFilter)
        Me.ItemTypeGroup.Controls.Add(Me.CategoryListBox)
        Me.ItemTypeGroup.Controls.Add(Me.OtherRadioButton)
        Me.ItemTypeGroup.Location = New System.Drawing.Point(6, 54)
        Me.ItemTypeGroup.Name = "ItemTypeGroup"
        Me.ItemTypeGroup.Size = New System.Drawing.Size(451, 294)
        Me.ItemTypeGroup.TabIndex = 1
        Me.ItemTypeGroup.TabStop = False
        Me.ItemTypeGroup.Text = "Filter Categories:"
        '
        'ManagePresetsButton
        '
        Me.ManagePresetsButton.Location = New System.Drawing.Point(283, 16)
        Me.ManagePresetsButton.Name = "ManagePresetsButton"
        Me.ManagePresetsButton.Size = New System.Drawing.Size(108, 23)
        Me.ManagePresetsButton.TabIndex = 44
        Me.ManagePresetsButton.Text = "Manage Presets"
        Me.ManagePresetsButton.UseVisualStyleBackColor = True
        '
        'SaveAsPresetButton
        '
        Me.SaveAsPresetButton.Enabled = False
        Me.SaveAsPresetButton.Location = New System.Drawing.Point(261, 262)
        Me.SaveAsPresetButton.Name = "SaveAsPresetButton"
        Me.SaveAsPresetButton.Size = New System.Drawing.Size(108, 23)
        Me.SaveAsPresetButton.TabIndex = 43
        Me.SaveAsPresetButton.Text = "Save As Preset"
        Me.SaveAsPresetButton.UseVisualStyleBackColor = True
        '
        'ClearCategoriesButton
        '
        Me.ClearCategoriesButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ClearCategoriesButton.Enabled = False
        Me.ClearCategoriesButton.Location = New System.Drawing.Point(375, 262)
        Me.ClearCategoriesButton.Name = "ClearCategoriesButton"
        Me.ClearCategoriesButton.Size = New System.Drawing.Size(52, 23)
        Me.ClearCategoriesButton.TabIndex = 42
        Me.ClearCategoriesButton.TabStop = False
        Me.ClearCategoriesButton.Text = "Clear"
        Me.ClearCategoriesButton.UseVisualStyleBackColor = True
        '
        'RemoveCategoryFromListButton
        '
        Me.RemoveCategoryFromListButton.Enabled = False
        Me.RemoveCategoryFromListButton.Location = New System.Drawing.Point(219, 170)
        Me.RemoveCategoryFromListButton.Name = "RemoveCategoryFromListButton"
        Me.RemoveCategoryFromListButton.Size = New System.Drawing.Size(33, 23)
        Me.RemoveCategoryFromListButton.TabIndex = 41
        Me.RemoveCategoryFromListButton.TabStop = False
        Me.RemoveCategoryFromListButton.Text = "<<"
        Me.RemoveCategoryFromListButton.UseVisualStyleBackColor = True
        '
        'AddCategoryToListButton
        '
        Me.AddCategoryToListButton.Enabled = False
        Me.AddCategoryToListButton.Location = New System.Drawing.Point(219, 141)
        Me.AddCategoryToListButton.Name = "AddCategoryToListButton"
        Me.AddCategoryToListButton.Size = New System.Drawing.Size(33, 23)
        Me.AddCategoryToListButton.TabIndex = 40
        Me.AddCategoryToListButton.TabStop = False
        Me.AddCategoryToListButton.Text = ">>"
        Me.AddCategoryToListButton.UseVisualStyleBackColor = True
        '
        'CategoriesToUseListBox
        '
        Me.CategoriesToUseListBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CategoriesToUseListBox.Enabled = False
        Me.CategoriesToUseListBox.FormattingEnabled = True
        Me.CategoriesToUseListBox.Location = New System.Drawing.Point(261, 73)
        Me.CategoriesToUseListBox.Name = "CategoriesToUseListBox"
        Me.CategoriesToUseListBox.Size = New System.Drawing.Size(166, 186)
        Me.CategoriesToUseListBox.Sorted = True
        Me.CategoriesToUseListBox.TabIndex = 39
        Me.CategoriesToUseListBox.TabStop = False
        '
        'PresetsRadioButton
        '
        Me.PresetsRadioButton.AutoSize = True
        Me.PresetsRadioButton.Checked = True
        Me.PresetsRadioButton.Location = New System.Drawing.Point(22, 19)
        Me.PresetsRadioButton.Name = "PresetsRadioButton"
        Me.PresetsRadioButton.Size = New System.Drawing.Size(60, 17)
        Me.PresetsRadioButton.TabIndex = 38
        Me.PresetsRadioButton.TabStop = True
        Me.PresetsRadioButton.Text = "Presets"
        Me.PresetsRadioButton.UseVisualStyleBackColor = True
        '
        'PresetsComboBox
        '
        Me.PresetsComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.PresetsComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.PresetsComboBox.DropDownWidth = 200
        Me.PresetsComboBox.FormattingEnabled = True
        Me.PresetsComboBox.Items.AddRange(New Object() {"All Items", "All Items (Non-system)", "Views", "Sheets", "____________________________________________", "Plumbing Fixtures", "Mechanical Equipment", "Mechanical Equip w/Elec Connectors", "Spaces", "Air Terminals", "____________________________________________", "Electrical Equipment", "Electrical Fixtures", "Lighting Fixtures", "Lighting Devices", "Circuits"})
        Me.PresetsComboBox.Location = New System.Drawing.Point(88, 18)
        Me.PresetsComboBox.Name = "PresetsComboBox"
        Me.PresetsComboBox.Size = New System.Drawing.Size(176, 21)
        Me.PresetsComboBox.TabIndex = 37
        Me.PresetsComboBox.Text = "All Items"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(122, 51)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(44, 13)
        Me.Label3.TabIndex = 25
        Me.Label3.Text = "Search:"
        '
        'DisciplineComboBox
        '
        Me.DisciplineComboBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DisciplineComboBox.Enabled = False
        Me.DisciplineComboBox.FormattingEnabled = True
        Me.DisciplineComboBox.Location = New System.Drawing.Point(84, 264)
        Me.DisciplineComboBox.Name = "DisciplineComboBox"
        Me.DisciplineComboBox.Size = New System.Drawing.Size(123, 21)
        Me.DisciplineComboBox.TabIndex = 24
        Me.DisciplineComboBox.TabStop = False
        Me.DisciplineComboBox.Visible = False
        '
        'TextBoxCategoryFilter
        '
        Me.TextBoxCategoryFilter.Enabled = False
        Me.TextBoxCategoryFilter.Location = New System.Drawing.Point(170, 47)
        Me.TextBoxCategoryFilter.Name = "TextBoxCategoryFilter"
        Me.TextBoxCategoryFilter.Size = New System.Drawing.Size(111, 20)
        Me.TextBoxCategoryFilter.TabIndex = 23
        Me.TextBoxCategoryFilter.TabStop = False
        '
        'CategoryListBox
        '
        Me.CategoryListBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CategoryListBox.Enabled = False
        Me.CategoryListBox.FormattingEnabled = True
        Me.CategoryListBox.Location = New System.Drawing.Point(41, 73)
        Me.CategoryListBox.Name = "CategoryListBox"
        Me.CategoryListBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.CategoryListBox.Size = New System.Drawing.Size(166, 186)
        Me.CategoryListBox.Sorted = True
        Me.CategoryListBox.TabIndex = 16
        Me.CategoryListBox.TabStop = False
        '
        'OtherRadioButton
        '
        Me.OtherRadioButton.AutoSize = True
        Me.OtherRadioButton.Location = New System.Drawing.Point(22, 49)
        Me.OtherRadioButton.Name = "OtherRadioButton"
        Me.OtherRadioButton.Size = New System.Drawing.Size(85, 17)
        Me.OtherRadioButton.TabIndex = 13
        Me.OtherRadioButton.Text = "Custom Filter"
        Me.OtherRadioButton.UseVisualStyleBackColor = True
        '
        'ParameterGroup
        '
        Me.ParameterGroup.Controls.Add(Me.textbox_byname)
        Me.ParameterGroup.Controls.Add(Me.RadioButton_byname)
        Me.ParameterGroup.Controls.Add(Me.RadioButton_contains)
        Me.ParameterGroup.Location = New System.Drawing.Point(6, 6)
        Me.ParameterGroup.Name = "ParameterGroup"
        Me.ParameterGroup.Size = New System.Drawing.Size(451, 45)
        Me.ParameterGroup.TabIndex = 4
        Me.ParameterGroup.TabStop = False
        Me.ParameterGroup.Text = "Parameter to Change:"
        '
        'textbox_byname
        '
        Me.textbox_byname.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.textbox_byname.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.textbox_byname.FormattingEnabled = True
        Me.textbox_byname.Location = New System.Drawing.Point(172, 15)
        Me.textbox_byname.Name = "textbox_byname"
        Me.textbox_byname.Size = New System.Drawing.Size(157, 21)
        Me.textbox_byname.Sorted = True
        Me.textbox_byname.TabIndex = 10
        '
        'ParamStatsButton
        '
        Me.ParamStatsButton.Location = New System.Drawing.Point(256, 16)
        Me.ParamStatsButton.Name = "ParamStatsButton"
        Me.ParamStatsButton.Size = New System.Drawing.Size(118, 20)
        Me.ParamStatsButton.TabIndex = 7
        Me.ParamStatsButton.Text = "Parameter Statistics"
        Me.ParamStatsButton.UseVisualStyleBackColor = True
        '
        'ValueGroup
        '
        Me.ValueGroup.Controls.Add(Me.TextBox_replace)
        Me.ValueGroup.Controls.Add(Me.textbox_value)
        Me.ValueGroup.Controls.Add(Me.CheckBox_FindReplace)
        Me.ValueGroup.Controls.Add(Me.ContainsLabel)
        Me.ValueGroup.Controls.Add(Me.RadioButton_value)
        Me.ValueGroup.Controls.Add(Me.SequenceGroup)
        Me.ValueGroup.Controls.Add(Me.RadioButton_sequential)
        Me.ValueGroup.Controls.Add(Me.Label_truefalse2)
        Me.ValueGroup.Controls.Add(Me.Label_truefalse)
        Me.ValueGroup.Location = New System.Drawing.Point(6, 109)
        Me.ValueGroup.Name = "ValueGroup"
        Me.ValueGroup.Size = New System.Drawing.Size(451, 184)
        Me.ValueGroup.TabIndex = 5
        Me.ValueGroup.TabStop = False
        Me.ValueGroup.Text = "Value:"
        '
        'TextBox_replace
        '
        Me.TextBox_replace.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.TextBox_replace.FormattingEnabled = True
        Me.TextBox_replace.Location = New System.Drawing.Point(226, 158)
        Me.TextBox_replace.Name = "TextBox_replace"
        Me.TextBox_replace.Size = New System.Drawing.Size(135, 21)
        Me.TextBox_replace.Sorted = True
        Me.TextBox_replace.TabIndex = 33
        Me.TextBox_replace.Visible = False
        '
        'textbox_value
        '
        Me.textbox_value.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.textbox_value.FormattingEnabled = True
        Me.textbox_value.Location = New System.Drawing.Point(84, 21)
        Me.textbox_value.Name = "textbox_value"
        Me.textbox_value.Size = New System.Drawing.Size(112, 21)
        Me.textbox_value.Sorted = True
        Me.textbox_value.TabIndex = 11
        '
        'CheckBox_FindReplace
        '
        Me.CheckBox_FindReplace.AutoSize = True
        Me.CheckBox_FindReplace.Location = New System.Drawing.Point(15, 162)
        Me.CheckBox_FindReplace.Name = "CheckBox_FindReplace"
        Me.CheckBox_FindReplace.Size = New System.Drawing.Size(211, 17)
        Me.CheckBox_FindReplace.TabIndex = 31
        Me.CheckBox_FindReplace.Text = "Find (case sensitive) and Replace with:"
        Me.CheckBox_FindReplace.UseVisualStyleBackColor = True
        '
        'ContainsLabel
        '
        Me.ContainsLabel.AutoSize = True
        Me.ContainsLabel.Location = New System.Drawing.Point(33, 24)
        Me.ContainsLabel.Name = "ContainsLabel"
        Me.ContainsLabel.Size = New System.Drawing.Size(51, 13)
        Me.ContainsLabel.TabIndex = 29
        Me.ContainsLabel.Text = "Contains:"
        Me.ContainsLabel.Visible = False
        '
        'SequenceGroup
        '
        Me.SequenceGroup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SequenceGroup.Controls.Add(Me.TextBox_digits)
        Me.SequenceGroup.Controls.Add(Me.textbox_useparamasprefix)
        Me.SequenceGroup.Controls.Add(Me.textbox_prefix)
        Me.SequenceGroup.Controls.Add(Me.textbox_startat)
        Me.SequenceGroup.Controls.Add(Me.Label_digits)
        Me.SequenceGroup.Controls.Add(Me.Label_Maintain)
        Me.SequenceGroup.Controls.Add(Me.CheckBox_ForceZeros)
        Me.SequenceGroup.Controls.Add(Me.CheckBox_useparamasprefix)
        Me.SequenceGroup.Controls.Add(Me.CheckBox_Prefix)
        Me.SequenceGroup.Controls.Add(Me.Label_StartAt)
        Me.SequenceGroup.Location = New System.Drawing.Point(15, 68)
        Me.SequenceGroup.Name = "SequenceGroup"
        Me.SequenceGroup.Size = New System.Drawing.Size(430, 93)
        Me.SequenceGroup.TabIndex = 6
        Me.SequenceGroup.TabStop = False
        Me.SequenceGroup.Text = "Sequence"
        Me.SequenceGroup.Visible = False
        '
        'TextBox_digits
        '
        Me.TextBox_digits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.TextBox_digits.FormattingEnabled = True
        Me.TextBox_digits.Location = New System.Drawing.Point(278, 16)
        Me.TextBox_digits.Name = "TextBox_digits"
        Me.TextBox_digits.Size = New System.Drawing.Size(21, 21)
        Me.TextBox_digits.Sorted = True
        Me.TextBox_digits.TabIndex = 36
        Me.TextBox_digits.Text = "2"
        Me.TextBox_digits.Visible = False
        '
        'textbox_useparamasprefix
        '
        Me.textbox_useparamasprefix.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.textbox_useparamasprefix.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.textbox_useparamasprefix.FormattingEnabled = True
        Me.textbox_useparamasprefix.Location = New System.Drawing.Point(188, 64)
        Me.textbox_useparamasprefix.Name = "textbox_useparamasprefix"
        Me.textbox_useparamasprefix.Size = New System.Drawing.Size(158, 21)
        Me.textbox_useparamasprefix.Sorted = True
        Me.textbox_useparamasprefix.TabIndex = 35
        Me.textbox_useparamasprefix.Visible = False
        '
        'textbox_prefix
        '
        Me.textbox_prefix.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.textbox_prefix.FormattingEnabled = True
        Me.textbox_prefix.Location = New System.Drawing.Point(74, 42)
        Me.textbox_prefix.Name = "textbox_prefix"
        Me.textbox_prefix.Size = New System.Drawing.Size(46, 21)
        Me.textbox_prefix.Sorted = True
        Me.textbox_prefix.TabIndex = 34
        Me.textbox_prefix.Visible = False
        '
        'textbox_startat
        '
        Me.textbox_startat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.textbox_startat.FormattingEnabled = True
        Me.textbox_startat.Location = New System.Drawing.Point(56, 16)
        Me.textbox_startat.Name = "textbox_startat"
        Me.textbox_startat.Size = New System.Drawing.Size(46, 21)
        Me.textbox_startat.Sorted = True
        Me.textbox_startat.TabIndex = 33
        Me.textbox_startat.Text = "1"
        '
        'Label_digits
        '
        Me.Label_digits.AutoSize = True
        Me.Label_digits.Location = New System.Drawing.Point(305, 19)
        Me.Label_digits.Name = "Label_digits"
        Me.Label_digits.Size = New System.Drawing.Size(31, 13)
        Me.Label_digits.TabIndex = 20
        Me.Label_digits.Text = "digits"
        Me.Label_digits.Visible = False
        '
        'Label_Maintain
        '
        Me.Label_Maintain.AutoSize = True
        Me.Label_Maintain.Location = New System.Drawing.Point(225, 19)
        Me.Label_Maintain.Name = "Label_Maintain"
        Me.Label_Maintain.Size = New System.Drawing.Size(47, 13)
        Me.Label_Maintain.TabIndex = 18
        Me.Label_Maintain.Text = "Maintain"
        Me.Label_Maintain.Visible = False
        '
        'CheckBox_ForceZeros
        '
        Me.CheckBox_ForceZeros.AutoSize = True
        Me.CheckBox_ForceZeros.Location = New System.Drawing.Point(108, 18)
        Me.CheckBox_ForceZeros.Name = "CheckBox_ForceZeros"
        Me.CheckBox_ForceZeros.Size = New System.Drawing.Size(121, 17)
        Me.CheckBox_ForceZeros.TabIndex = 17
        Me.CheckBox_ForceZeros.Text = "Force leading zeros:"
        Me.CheckBox_ForceZeros.UseVisualStyleBackColor = True
        '
        'CheckBox_useparamasprefix
        '
        Me.CheckBox_useparamasprefix.AutoSize = True
        Me.CheckBox_useparamasprefix.Location = New System.Drawing.Point(13, 67)
        Me.CheckBox_useparamasprefix.Name = "CheckBox_useparamasprefix"
        Me.CheckBox_useparamasprefix.Size = New System.Drawing.Size(177, 17)
        Me.CheckBox_useparamasprefix.TabIndex = 16
        Me.CheckBox_useparamasprefix.Text = "Include Parameter before Prefix:"
        Me.CheckBox_useparamasprefix.UseVisualStyleBackColor = True
        '
        'CheckBox_Prefix
        '
        Me.CheckBox_Prefix.AutoSize = True
        Me.CheckBox_Prefix.Location = New System.Drawing.Point(13, 44)
        Me.CheckBox_Prefix.Name = "CheckBox_Prefix"
        Me.CheckBox_Prefix.Size = New System.Drawing.Size(55, 17)
        Me.CheckBox_Prefix.TabIndex = 15
        Me.CheckBox_Prefix.Text = "Prefix:"
        Me.CheckBox_Prefix.UseVisualStyleBackColor = True
        '
        'Label_StartAt
        '
        Me.Label_StartAt.AutoSize = True
        Me.Label_StartAt.Location = New System.Drawing.Point(10, 19)
        Me.Label_StartAt.Name = "Label_StartAt"
        Me.Label_StartAt.Size = New System.Drawing.Size(44, 13)
        Me.Label_StartAt.TabIndex = 14
        Me.Label_StartAt.Text = "Start at:"
        '
        'Label_truefalse2
        '
        Me.Label_truefalse2.AutoSize = True
        Me.Label_truefalse2.Location = New System.Drawing.Point(199, 33)
        Me.Label_truefalse2.Name = "Label_truefalse2"
        Me.Label_truefalse2.Size = New System.Drawing.Size(171, 13)
        Me.Label_truefalse2.TabIndex = 30
        Me.Label_truefalse2.Text = "1 for True, 0 for False, -1 for 'None'"
        '
        'Label_truefalse
        '
        Me.Label_truefalse.AutoSize = True
        Me.Label_truefalse.Location = New System.Drawing.Point(199, 20)
        Me.Label_truefalse.Name = "Label_truefalse"
        Me.Label_truefalse.Size = New System.Drawing.Size(126, 13)
        Me.Label_truefalse.TabIndex = 7
        Me.Label_truefalse.Text = "Use decimal for distance,"
        '
        'SelectionGroup
        '
        Me.SelectionGroup.BackColor = System.Drawing.Color.Transparent
        Me.SelectionGroup.Controls.Add(Me.RadioButton_CurrentView)
        Me.SelectionGroup.Controls.Add(Me.IncludeLinkedFilesCheckBox)
        Me.SelectionGroup.Controls.Add(Me.RadioButton_selecteditemsonly)
        Me.SelectionGroup.Controls.Add(Me.RadioButton_entireproject)
        Me.SelectionGroup.Location = New System.Drawing.Point(6, 6)
        Me.SelectionGroup.Name = "SelectionGroup"
        Me.SelectionGroup.Size = New System.Drawing.Size(451, 42)
        Me.SelectionGroup.TabIndex = 0
        Me.SelectionGroup.TabStop = False
        Me.SelectionGroup.Text = "Elements In:"
        '
        'RadioButton_CurrentView
        '
        Me.RadioButton_CurrentView.AutoSize = True
        Me.RadioButton_CurrentView.Location = New System.Drawing.Point(125, 18)
        Me.RadioButton_CurrentView.Name = "RadioButton_CurrentView"
        Me.RadioButton_CurrentView.Size = New System.Drawing.Size(85, 17)
        Me.RadioButton_CurrentView.TabIndex = 3
        Me.RadioButton_CurrentView.Text = "Current View"
        Me.RadioButton_CurrentView.UseVisualStyleBackColor = True
        '
        'IncludeLinkedFilesCheckBox
        '
        Me.IncludeLinkedFilesCheckBox.AutoSize = True
        Me.IncludeLinkedFilesCheckBox.Location = New System.Drawing.Point(313, 19)
        Me.IncludeLinkedFilesCheckBox.Name = "IncludeLinkedFilesCheckBox"
        Me.IncludeLinkedFilesCheckBox.Size = New System.Drawing.Size(128, 17)
        Me.IncludeLinkedFilesCheckBox.TabIndex = 2
        Me.IncludeLinkedFilesCheckBox.Text = "Include linked models"
        Me.IncludeLinkedFilesCheckBox.UseVisualStyleBackColor = True
        '
        'ParameterLocationGroup
        '
        Me.ParameterLocationGroup.Controls.Add(Me.ParamStatsButton)
        Me.ParameterLocationGroup.Controls.Add(Me.RadioButton_TypeOrInstance)
        Me.ParameterLocationGroup.Controls.Add(Me.RadioButton_TypeOnly)
        Me.ParameterLocationGroup.Controls.Add(Me.RadioButton_InstanceOnly)
        Me.ParameterLocationGroup.Location = New System.Drawing.Point(6, 57)
        Me.ParameterLocationGroup.Name = "ParameterLocationGroup"
        Me.ParameterLocationGroup.Size = New System.Drawing.Size(451, 46)
        Me.ParameterLocationGroup.TabIndex = 26
        Me.ParameterLocationGroup.TabStop = False
        Me.ParameterLocationGroup.Text = "Parameter Location"
        '
        'RadioButton_TypeOrInstance
        '
        Me.RadioButton_TypeOrInstance.AutoSize = True
        Me.RadioButton_TypeOrInstance.Checked = True
        Me.RadioButton_TypeOrInstance.Location = New System.Drawing.Point(190, 19)
        Me.RadioButton_TypeOrInstance.Name = "RadioButton_TypeOrInstance"
        Me.RadioButton_TypeOrInstance.Size = New System.Drawing.Size(52, 17)
        Me.RadioButton_TypeOrInstance.TabIndex = 2
        Me.RadioButton_TypeOrInstance.TabStop = True
        Me.RadioButton_TypeOrInstance.Text = "Either"
        Me.RadioButton_TypeOrInstance.UseVisualStyleBackColor = True
        '
        'RadioButton_TypeOnly
        '
        Me.RadioButton_TypeOnly.AutoSize = True
        Me.RadioButton_TypeOnly.Location = New System.Drawing.Point(111, 19)
        Me.RadioButton_TypeOnly.Name = "RadioButton_TypeOnly"
        Me.RadioButton_TypeOnly.Size = New System.Drawing.Size(73, 17)
        Me.RadioButton_TypeOnly.TabIndex = 1
        Me.RadioButton_TypeOnly.Text = "Type Only"
        Me.RadioButton_TypeOnly.UseVisualStyleBackColor = True
        '
        'RadioButton_InstanceOnly
        '
        Me.RadioButton_InstanceOnly.AutoSize = True
        Me.RadioButton_InstanceOnly.Location = New System.Drawing.Point(15, 19)
        Me.RadioButton_InstanceOnly.Name = "RadioButton_InstanceOnly"
        Me.RadioButton_InstanceOnly.Size = New System.Drawing.Size(90, 17)
        Me.RadioButton_InstanceOnly.TabIndex = 0
        Me.RadioButton_InstanceOnly.Text = "Instance Only"
        Me.RadioButton_InstanceOnly.UseVisualStyleBackColor = True
        '
        'Label_listbox
        '
        Me.Label_listbox.AutoSize = True
        Me.Label_listbox.Location = New System.Drawing.Point(534, 46)
        Me.Label_listbox.Name = "Label_listbox"
        Me.Label_listbox.Size = New System.Drawing.Size(151, 13)
        Me.Label_listbox.TabIndex = 27
        Me.Label_listbox.Text = "Selected Families [and Types]:"
        '
        'FilterSelectionButton
        '
        Me.FilterSelectionButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.FilterSelectionButton.Location = New System.Drawing.Point(289, 443)
        Me.FilterSelectionButton.Name = "FilterSelectionButton"
        Me.FilterSelectionButton.Size = New System.Drawing.Size(168, 23)
        Me.FilterSelectionButton.TabIndex = 27
        Me.FilterSelectionButton.Text = "Filter Selection by Parameter"
        Me.FilterSelectionButton.UseVisualStyleBackColor = True
        '
        'FormSkin1
        '
        Me.FormSkin1.BackColor = System.Drawing.Color.FromArgb(CType(CType(1, Byte), Integer), CType(CType(1, Byte), Integer), CType(CType(1, Byte), Integer))
        Me.FormSkin1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FormSkin1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(171, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.FormSkin1.Location = New System.Drawing.Point(0, 0)
        Me.FormSkin1.Name = "FormSkin1"
        Me.FormSkin1.Size = New System.Drawing.Size(923, 584)
        Me.FormSkin1.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(755, 559)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(150, 13)
        Me.Label2.TabIndex = 31
        Me.Label2.Text = "© 2010-2014 Sample Developer"
        '
        'RegisterButton
        '
        Me.RegisterButton.BackColor = System.Drawing.Color.Transparent
        Me.RegisterButton.ForeColor = System.Drawing.Color.Red
        Me.RegisterButton.Location = New System.Drawing.Point(237, 6)
        Me.RegisterButton.Name = "RegisterButton"
        Me.RegisterButton.Size = New System.Drawing.Size(264, 23)
        Me.RegisterButton.TabIndex = 32
        Me.RegisterButton.Text = "Click Here to Register This Computer"
        Me.RegisterButton.UseVisualStyleBackColor = False
        Me.RegisterButton.Visible = False
        '
        'ItemizeTypesCheckBox
        '
        Me.ItemizeTypesCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ItemizeTypesCheckBox.AutoSize = True
        Me.ItemizeTypesCheckBox.Location = New System.Drawing.Point(808, 45)
        Me.ItemizeTypesCheckBox.Name = "ItemizeTypesCheckBox"
        Me.ItemizeTypesCheckBox.Size = New System.Drawing.Size(91, 17)
        Me.ItemizeTypesCheckBox.TabIndex = 33
        Me.ItemizeTypesCheckBox.Text = "Itemize Types"
        Me.ItemizeTypesCheckBox.UseVisualStyleBackColor = True
        '
        'RegLabel
        '
        Me.RegLabel.AutoSize = True
        Me.RegLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RegLabel.ForeColor = System.Drawing.Color.Red
        Me.RegLabel.Location = New System.Drawing.Point(314, 9)
        Me.RegLabel.Name = "RegLabel"
        Me.RegLabel.Size = New System.Drawing.Size(378, 16)
        Me.RegLabel.TabIndex = 34
        Me.RegLabel.Text = "Use 'Licensing/Activation' button in Revit ribbon to register"
        Me.RegLabel.Visible = False
        '
        'FilterByParamComboBox
        '
        Me.FilterByParamComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.FilterByParamComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.FilterByParamComboBox.CausesValidation = False
        Me.FilterByParamComboBox.FormattingEnabled = True
        Me.FilterByParamComboBox.Location = New System.Drawing.Point(81, 24)
        Me.FilterByParamComboBox.Name = "FilterByParamComboBox"
        Me.FilterByParamComboBox.Size = New System.Drawing.Size(253, 21)
        Me.FilterByParamComboBox.Sorted = True
        Me.FilterByParamComboBox.TabIndex = 24
        '
        'FilterByValueTextBox
        '
        Me.FilterByValueTextBox.Location = New System.Drawing.Point(213, 51)
        Me.FilterByValueTextBox.Name = "FilterByValueTextBox"
        Me.FilterByValueTextBox.Size = New System.Drawing.Size(121, 20)
        Me.FilterByValueTextBox.TabIndex = 26
        '
        'FilterByParamGroupBox
        '
        Me.FilterByParamGroupBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.FilterByParamGroupBox.Controls.Add(Me.FilterByTypeRadioButton)
        Me.FilterByParamGroupBox.Controls.Add(Me.FilterByEitherRadioButton)
        Me.FilterByParamGroupBox.Controls.Add(Me.FilterByInstanceRadioButton)
        Me.FilterByParamGroupBox.Controls.Add(Me.Label5)
        Me.FilterByParamGroupBox.Controls.Add(Me.FilterByCompareTypeComboBox)
        Me.FilterByParamGroupBox.Controls.Add(Me.Label4)
        Me.FilterByParamGroupBox.Controls.Add(Me.FilterByValueTextBox)
        Me.FilterByParamGroupBox.Controls.Add(Me.FilterByParamComboBox)
        Me.FilterByParamGroupBox.Location = New System.Drawing.Point(6, 354)
        Me.FilterByParamGroupBox.Name = "FilterByParamGroupBox"
        Me.FilterByParamGroupBox.Size = New System.Drawing.Size(451, 83)
        Me.FilterByParamGroupBox.TabIndex = 36
        Me.FilterByParamGroupBox.TabStop = False
        Me.FilterByParamGroupBox.Text = "Filter by Parameter (Optional)"
        '
        'FilterByTypeRadioButton
        '
        Me.FilterByTypeRadioButton.AutoSize = True
        Me.FilterByTypeRadioButton.Location = New System.Drawing.Point(355, 37)
        Me.FilterByTypeRadioButton.Name = "FilterByTypeRadioButton"
        Me.FilterByTypeRadioButton.Size = New System.Drawing.Size(73, 17)
        Me.FilterByTypeRadioButton.TabIndex = 1
        Me.FilterByTypeRadioButton.Text = "Type Only"
        Me.FilterByTypeRadioButton.UseVisualStyleBackColor = True
        '
        'FilterByEitherRadioButton
        '
        Me.FilterByEitherRadioButton.AutoSize = True
        Me.FilterByEitherRadioButton.Checked = True
        Me.FilterByEitherRadioButton.Location = New System.Drawing.Point(355, 14)
        Me.FilterByEitherRadioButton.Name = "FilterByEitherRadioButton"
        Me.FilterByEitherRadioButton.Size = New System.Drawing.Size(52, 17)
        Me.FilterByEitherRadioButton.TabIndex = 2
        Me.FilterByEitherRadioButton.TabStop = True
        Me.FilterByEitherRadioButton.Text = "Either"
        Me.FilterByEitherRadioButton.UseVisualStyleBackColor = True
        '
        'FilterByInstanceRadioButton
        '
        Me.FilterByInstanceRadioButton.AutoSize = True
        Me.FilterByInstanceRadioButton.Location = New System.Drawing.Point(355, 60)
        Me.FilterByInstanceRadioButton.Name = "FilterByInstanceRadioButton"
        Me.FilterByInstanceRadioButton.Size = New System.Drawing.Size(90, 17)
        Me.FilterByInstanceRadioButton.TabIndex = 0
        Me.FilterByInstanceRadioButton.Text = "Instance Only"
        Me.FilterByInstanceRadioButton.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(19, 26)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(58, 13)
        Me.Label5.TabIndex = 38
        Me.Label5.Text = "Parameter:"
        '
        'FilterByCompareTypeComboBox
        '
        Me.FilterByCompareTypeComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.FilterByCompareTypeComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.FilterByCompareTypeComboBox.FormattingEnabled = True
        Me.FilterByCompareTypeComboBox.Items.AddRange(New Object() {"equals", "does not equal", "is greater than", "is greater than or equal to", "is less than", "is less than or equal to", "contains", "does not contain", "begins with", "does not begin with", "ends with", "does not end with"})
        Me.FilterByCompareTypeComboBox.Location = New System.Drawing.Point(81, 51)
        Me.FilterByCompareTypeComboBox.Name = "FilterByCompareTypeComboBox"
        Me.FilterByCompareTypeComboBox.Size = New System.Drawing.Size(126, 21)
        Me.FilterByCompareTypeComboBox.TabIndex = 25
        Me.FilterByCompareTypeComboBox.Text = "equals"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(19, 54)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(37, 13)
        Me.Label4.TabIndex = 36
        Me.Label4.Text = "Value:"
        '
        'FilterWholeSelectionButton
        '
        Me.FilterWholeSelectionButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilterWholeSelectionButton.Location = New System.Drawing.Point(732, 515)
        Me.FilterWholeSelectionButton.Name = "FilterWholeSelectionButton"
        Me.FilterWholeSelectionButton.Size = New System.Drawing.Size(167, 23)
        Me.FilterWholeSelectionButton.TabIndex = 37
        Me.FilterWholeSelectionButton.Text = "Set Highlighted As Selection"
        Me.ToolTip1.SetToolTip(Me.FilterWholeSelectionButton, "Creates selection that only includes the families and types selected in the list " & _
                "above.  A quick way to isolate desired families or types.")
        Me.FilterWholeSelectionButton.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Location = New System.Drawing.Point(53, 43)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(471, 499)
        Me.TabControl1.TabIndex = 38
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.White
        Me.TabPage1.Controls.Add(Me.FilterByParamGroupBox)
        Me.TabPage1.Controls.Add(Me.FilterSelectionButton)
        Me.TabPage1.Controls.Add(Me.ItemTypeGroup)
        Me.TabPage1.Controls.Add(Me.SelectionGroup)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(463, 473)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "FILTER"
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.White
        Me.TabPage2.Controls.Add(Me.DeleteElementsButton)
        Me.TabPage2.Controls.Add(Me.ParameterGroup)
        Me.TabPage2.Controls.Add(Me.ValueGroup)
        Me.TabPage2.Controls.Add(Me.ParameterLocationGroup)
        Me.TabPage2.Controls.Add(Me.button_runvaluechanger)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(463, 473)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "MODIFY"
        '
        'DeleteElementsButton
        '
        Me.DeleteElementsButton.Location = New System.Drawing.Point(6, 299)
        Me.DeleteElementsButton.Name = "DeleteElementsButton"
        Me.DeleteElementsButton.Size = New System.Drawing.Size(204, 23)
        Me.DeleteElementsButton.TabIndex = 27
        Me.DeleteElementsButton.TabStop = False
        Me.DeleteElementsButton.Text = "Delete Filtered Categories/Elements"
        Me.ToolTip1.SetToolTip(Me.DeleteElementsButton, "Does not modify elements in linked models.")
        Me.DeleteElementsButton.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.Color.White
        Me.TabPage3.Controls.Add(Me.GroupBox2)
        Me.TabPage3.Controls.Add(Me.FinishedLabel)
        Me.TabPage3.Controls.Add(Me.ExcelCancelButton)
        Me.TabPage3.Controls.Add(Me.ProgressBar1)
        Me.TabPage3.Controls.Add(Me.GroupBox1)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(463, 473)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "EXCEL"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.ImportDataNotInFilterCheckBox)
        Me.GroupBox2.Controls.Add(Me.EnableParamCreateCheckBox)
        Me.GroupBox2.Controls.Add(Me.WriteParamFromXLButton)
        Me.GroupBox2.Controls.Add(Me.ImportLabel)
        Me.GroupBox2.Location = New System.Drawing.Point(4, 380)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(451, 69)
        Me.GroupBox2.TabIndex = 48
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Import"
        '
        'ImportDataNotInFilterCheckBox
        '
        Me.ImportDataNotInFilterCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ImportDataNotInFilterCheckBox.AutoSize = True
        Me.ImportDataNotInFilterCheckBox.Checked = True
        Me.ImportDataNotInFilterCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ImportDataNotInFilterCheckBox.Location = New System.Drawing.Point(6, 46)
        Me.ImportDataNotInFilterCheckBox.Name = "ImportDataNotInFilterCheckBox"
        Me.ImportDataNotInFilterCheckBox.Size = New System.Drawing.Size(218, 17)
        Me.ImportDataNotInFilterCheckBox.TabIndex = 46
        Me.ImportDataNotInFilterCheckBox.Text = "All Excel Elements (not just those filtered)"
        Me.ToolTip1.SetToolTip(Me.ImportDataNotInFilterCheckBox, "Unchecking this will only import data for those elements filtered/listed at the r" & _
                "ight in the Parameter Transformer selected items ")
        Me.ImportDataNotInFilterCheckBox.UseVisualStyleBackColor = True
        '
        'EnableParamCreateCheckBox
        '
        Me.EnableParamCreateCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.EnableParamCreateCheckBox.AutoSize = True
        Me.EnableParamCreateCheckBox.Location = New System.Drawing.Point(6, 23)
        Me.EnableParamCreateCheckBox.Name = "EnableParamCreateCheckBox"
        Me.EnableParamCreateCheckBox.Size = New System.Drawing.Size(177, 17)
        Me.EnableParamCreateCheckBox.TabIndex = 44
        Me.EnableParamCreateCheckBox.Text = "Enable New Parameter Creation"
        Me.EnableParamCreateCheckBox.UseVisualStyleBackColor = True
        '
        'WriteParamFromXLButton
        '
        Me.WriteParamFromXLButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.WriteParamFromXLButton.BackgroundImage = CType(resources.GetObject("WriteParamFromXLButton.BackgroundImage"), System.Drawing.Image)
        Me.WriteParamFromXLButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.WriteParamFromXLButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WriteParamFromXLButton.Location = New System.Drawing.Point(313, 10)
        Me.WriteParamFromXLButton.Name = "WriteParamFromXLButton"
        Me.WriteParamFromXLButton.Size = New System.Drawing.Size(133, 53)
        Me.WriteParamFromXLButton.TabIndex = 33
        Me.ToolTip1.SetToolTip(Me.WriteParamFromXLButton, "Does not modify elements in linked models.")
        Me.WriteParamFromXLButton.UseVisualStyleBackColor = True
        '
        'ImportLabel
        '
        Me.ImportLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ImportLabel.AutoSize = True
        Me.ImportLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ImportLabel.Location = New System.Drawing.Point(227, 23)
        Me.ImportLabel.Name = "ImportLabel"
        Me.ImportLabel.Size = New System.Drawing.Size(77, 25)
        Me.ImportLabel.TabIndex = 37
        Me.ImportLabel.Text = "Import:"
        '
        'FinishedLabel
        '
        Me.FinishedLabel.AutoSize = True
        Me.FinishedLabel.Location = New System.Drawing.Point(177, 454)
        Me.FinishedLabel.Name = "FinishedLabel"
        Me.FinishedLabel.Size = New System.Drawing.Size(49, 13)
        Me.FinishedLabel.TabIndex = 46
        Me.FinishedLabel.Text = "Finished!"
        Me.FinishedLabel.Visible = False
        '
        'ExcelCancelButton
        '
        Me.ExcelCancelButton.Location = New System.Drawing.Point(405, 450)
        Me.ExcelCancelButton.Name = "ExcelCancelButton"
        Me.ExcelCancelButton.Size = New System.Drawing.Size(51, 23)
        Me.ExcelCancelButton.TabIndex = 45
        Me.ExcelCancelButton.Text = "Cancel"
        Me.ExcelCancelButton.UseVisualStyleBackColor = True
        Me.ExcelCancelButton.Visible = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(6, 454)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(393, 14)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar1.TabIndex = 13
        Me.ProgressBar1.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.UseProjectPathCheckBox)
        Me.GroupBox1.Controls.Add(Me.SearchLabel)
        Me.GroupBox1.Controls.Add(Me.ParamListSearchTextBox)
        Me.GroupBox1.Controls.Add(Me.ExportOneInstancePerTypeCheckBox)
        Me.GroupBox1.Controls.Add(Me.UseScheduledElementsButton)
        Me.GroupBox1.Controls.Add(Me.TemplateBrowseButton)
        Me.GroupBox1.Controls.Add(Me.TemplatePathTextBox)
        Me.GroupBox1.Controls.Add(Me.EnableDataValidationCheckbox)
        Me.GroupBox1.Controls.Add(Me.ClearParamToUseButton)
        Me.GroupBox1.Controls.Add(Me.EditExistingButton)
        Me.GroupBox1.Controls.Add(Me.MoveUpButton)
        Me.GroupBox1.Controls.Add(Me.ExportLabel)
        Me.GroupBox1.Controls.Add(Me.ExportToExcelButton)
        Me.GroupBox1.Controls.Add(Me.MoveDownButton)
        Me.GroupBox1.Controls.Add(Me.RemoveFromListButton)
        Me.GroupBox1.Controls.Add(Me.AddToListButton)
        Me.GroupBox1.Controls.Add(Me.ListBoxParamsToExport)
        Me.GroupBox1.Controls.Add(Me.ListBoxParams)
        Me.GroupBox1.Controls.Add(Me.ListBoxSchedules)
        Me.GroupBox1.Controls.Add(Me.RadioButtonExistingFile)
        Me.GroupBox1.Controls.Add(Me.RadioButtonExistingTemplate)
        Me.GroupBox1.Controls.Add(Me.RadioButtonScheduledParams)
        Me.GroupBox1.Controls.Add(Me.RadioButtonSelectedParams)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(450, 373)
        Me.GroupBox1.TabIndex = 12
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Parameters to Export"
        '
        'UseProjectPathCheckBox
        '
        Me.UseProjectPathCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.UseProjectPathCheckBox.AutoSize = True
        Me.UseProjectPathCheckBox.Location = New System.Drawing.Point(4, 335)
        Me.UseProjectPathCheckBox.Name = "UseProjectPathCheckBox"
        Me.UseProjectPathCheckBox.Size = New System.Drawing.Size(193, 17)
        Me.UseProjectPathCheckBox.TabIndex = 58
        Me.UseProjectPathCheckBox.Text = "Default Save Path to Central Folder"
        Me.ToolTip1.SetToolTip(Me.UseProjectPathCheckBox, "Default save path to start in central path.")
        Me.UseProjectPathCheckBox.UseVisualStyleBackColor = True
        '
        'SearchLabel
        '
        Me.SearchLabel.AutoSize = True
        Me.SearchLabel.Location = New System.Drawing.Point(46, 55)
        Me.SearchLabel.Name = "SearchLabel"
        Me.SearchLabel.Size = New System.Drawing.Size(44, 13)
        Me.SearchLabel.TabIndex = 57
        Me.SearchLabel.Text = "Search:"
        '
        'ParamListSearchTextBox
        '
        Me.ParamListSearchTextBox.Location = New System.Drawing.Point(95, 52)
        Me.ParamListSearchTextBox.Name = "ParamListSearchTextBox"
        Me.ParamListSearchTextBox.Size = New System.Drawing.Size(100, 20)
        Me.ParamListSearchTextBox.TabIndex = 56
        '
        'ExportOneInstancePerTypeCheckBox
        '
        Me.ExportOneInstancePerTypeCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ExportOneInstancePerTypeCheckBox.AutoSize = True
        Me.ExportOneInstancePerTypeCheckBox.Location = New System.Drawing.Point(4, 351)
        Me.ExportOneInstancePerTypeCheckBox.Name = "ExportOneInstancePerTypeCheckBox"
        Me.ExportOneInstancePerTypeCheckBox.Size = New System.Drawing.Size(193, 17)
        Me.ExportOneInstancePerTypeCheckBox.TabIndex = 55
        Me.ExportOneInstancePerTypeCheckBox.Text = "Export Only One Instance Per Type"
        Me.ToolTip1.SetToolTip(Me.ExportOneInstancePerTypeCheckBox, "Great for editing type parameters.  Edits to instance parameters will only affec" & _
                "t the instance exported.")
        Me.ExportOneInstancePerTypeCheckBox.UseVisualStyleBackColor = True
        '
        'UseScheduledElementsButton
        '
        Me.UseScheduledElementsButton.Location = New System.Drawing.Point(38, 278)
        Me.UseScheduledElementsButton.Name = "UseScheduledElementsButton"
        Me.UseScheduledElementsButton.Size = New System.Drawing.Size(157, 36)
        Me.UseScheduledElementsButton.TabIndex = 54
        Me.UseScheduledElementsButton.Text = "Use Scheduled Elements as Selection Set"
        Me.ToolTip1.SetToolTip(Me.UseScheduledElementsButton, "Unless set, export will use elements filtered/selected by this tool and not the s" & _
                "chedule filters in Revit.")
        Me.UseScheduledElementsButton.UseVisualStyleBackColor = True
        Me.UseScheduledElementsButton.Visible = False
        '
        'TemplateBrowseButton
        '
        Me.TemplateBrowseButton.Location = New System.Drawing.Point(212, 50)
        Me.TemplateBrowseButton.Name = "TemplateBrowseButton"
        Me.TemplateBrowseButton.Size = New System.Drawing.Size(28, 23)
        Me.TemplateBrowseButton.TabIndex = 52
        Me.TemplateBrowseButton.Text = "..."
        Me.TemplateBrowseButton.UseVisualStyleBackColor = True
        '
        'TemplatePathTextBox
        '
        Me.TemplatePathTextBox.Location = New System.Drawing.Point(20, 52)
        Me.TemplatePathTextBox.Name = "TemplatePathTextBox"
        Me.TemplatePathTextBox.Size = New System.Drawing.Size(186, 20)
        Me.TemplatePathTextBox.TabIndex = 51
        Me.TemplatePathTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'EnableDataValidationCheckbox
        '
        Me.EnableDataValidationCheckbox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.EnableDataValidationCheckbox.AutoSize = True
        Me.EnableDataValidationCheckbox.Enabled = False
        Me.EnableDataValidationCheckbox.Location = New System.Drawing.Point(4, 320)
        Me.EnableDataValidationCheckbox.Name = "EnableDataValidationCheckbox"
        Me.EnableDataValidationCheckbox.Size = New System.Drawing.Size(191, 17)
        Me.EnableDataValidationCheckbox.TabIndex = 47
        Me.EnableDataValidationCheckbox.Text = "Enable Excel Drop Downs (Slower)"
        Me.EnableDataValidationCheckbox.UseVisualStyleBackColor = True
        Me.EnableDataValidationCheckbox.Visible = False
        '
        'ClearParamToUseButton
        '
        Me.ClearParamToUseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ClearParamToUseButton.Location = New System.Drawing.Point(197, 278)
        Me.ClearParamToUseButton.Name = "ClearParamToUseButton"
        Me.ClearParamToUseButton.Size = New System.Drawing.Size(52, 23)
        Me.ClearParamToUseButton.TabIndex = 43
        Me.ClearParamToUseButton.TabStop = False
        Me.ClearParamToUseButton.Text = "Reset"
        Me.ClearParamToUseButton.UseVisualStyleBackColor = True
        '
        'EditExistingButton
        '
        Me.EditExistingButton.Location = New System.Drawing.Point(317, 50)
        Me.EditExistingButton.Name = "EditExistingButton"
        Me.EditExistingButton.Size = New System.Drawing.Size(86, 23)
        Me.EditExistingButton.TabIndex = 11
        Me.EditExistingButton.TabStop = False
        Me.EditExistingButton.Text = "Edit"
        Me.EditExistingButton.UseVisualStyleBackColor = True
        '
        'MoveUpButton
        '
        Me.MoveUpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.MoveUpButton.Location = New System.Drawing.Point(268, 278)
        Me.MoveUpButton.Name = "MoveUpButton"
        Me.MoveUpButton.Size = New System.Drawing.Size(75, 23)
        Me.MoveUpButton.TabIndex = 10
        Me.MoveUpButton.TabStop = False
        Me.MoveUpButton.Text = "Move Up"
        Me.MoveUpButton.UseVisualStyleBackColor = True
        '
        'ExportLabel
        '
        Me.ExportLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ExportLabel.AutoSize = True
        Me.ExportLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExportLabel.Location = New System.Drawing.Point(225, 327)
        Me.ExportLabel.Name = "ExportLabel"
        Me.ExportLabel.Size = New System.Drawing.Size(80, 25)
        Me.ExportLabel.TabIndex = 36
        Me.ExportLabel.Text = "Export:"
        '
        'ExportToExcelButton
        '
        Me.ExportToExcelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ExportToExcelButton.BackgroundImage = CType(resources.GetObject("ExportToExcelButton.BackgroundImage"), System.Drawing.Image)
        Me.ExportToExcelButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.ExportToExcelButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExportToExcelButton.Location = New System.Drawing.Point(311, 314)
        Me.ExportToExcelButton.Name = "ExportToExcelButton"
        Me.ExportToExcelButton.Size = New System.Drawing.Size(133, 53)
        Me.ExportToExcelButton.TabIndex = 34
        Me.ExportToExcelButton.UseVisualStyleBackColor = True
        '
        'MoveDownButton
        '
        Me.MoveDownButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.MoveDownButton.Location = New System.Drawing.Point(350, 278)
        Me.MoveDownButton.Name = "MoveDownButton"
        Me.MoveDownButton.Size = New System.Drawing.Size(75, 23)
        Me.MoveDownButton.TabIndex = 9
        Me.MoveDownButton.TabStop = False
        Me.MoveDownButton.Text = "Move Down"
        Me.MoveDownButton.UseVisualStyleBackColor = True
        '
        'RemoveFromListButton
        '
        Me.RemoveFromListButton.Location = New System.Drawing.Point(207, 157)
        Me.RemoveFromListButton.Name = "RemoveFromListButton"
        Me.RemoveFromListButton.Size = New System.Drawing.Size(33, 23)
        Me.RemoveFromListButton.TabIndex = 8
        Me.RemoveFromListButton.TabStop = False
        Me.RemoveFromListButton.Text = "<<"
        Me.RemoveFromListButton.UseVisualStyleBackColor = True
        '
        'AddToListButton
        '
        Me.AddToListButton.Location = New System.Drawing.Point(207, 130)
        Me.AddToListButton.Name = "AddToListButton"
        Me.AddToListButton.Size = New System.Drawing.Size(33, 23)
        Me.AddToListButton.TabIndex = 7
        Me.AddToListButton.TabStop = False
        Me.AddToListButton.Text = ">>"
        Me.AddToListButton.UseVisualStyleBackColor = True
        '
        'ListBoxParamsToExport
        '
        Me.ListBoxParamsToExport.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ListBoxParamsToExport.FormattingEnabled = True
        Me.ListBoxParamsToExport.Location = New System.Drawing.Point(250, 50)
        Me.ListBoxParamsToExport.Name = "ListBoxParamsToExport"
        Me.ListBoxParamsToExport.Size = New System.Drawing.Size(175, 225)
        Me.ListBoxParamsToExport.TabIndex = 6
        Me.ListBoxParamsToExport.TabStop = False
        Me.ListBoxParamsToExport.Visible = False
        '
        'ListBoxParams
        '
        Me.ListBoxParams.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ListBoxParams.FormattingEnabled = True
        Me.ListBoxParams.HorizontalScrollbar = True
        Me.ListBoxParams.Location = New System.Drawing.Point(38, 76)
        Me.ListBoxParams.Name = "ListBoxParams"
        Me.ListBoxParams.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ListBoxParams.Size = New System.Drawing.Size(157, 199)
        Me.ListBoxParams.Sorted = True
        Me.ListBoxParams.TabIndex = 5
        Me.ListBoxParams.TabStop = False
        '
        'ListBoxSchedules
        '
        Me.ListBoxSchedules.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ListBoxSchedules.FormattingEnabled = True
        Me.ListBoxSchedules.HorizontalScrollbar = True
        Me.ListBoxSchedules.Location = New System.Drawing.Point(38, 50)
        Me.ListBoxSchedules.Name = "ListBoxSchedules"
        Me.ListBoxSchedules.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ListBoxSchedules.Size = New System.Drawing.Size(157, 225)
        Me.ListBoxSchedules.Sorted = True
        Me.ListBoxSchedules.TabIndex = 4
        Me.ListBoxSchedules.TabStop = False
        Me.ListBoxSchedules.Visible = False
        '
        'RadioButtonExistingFile
        '
        Me.RadioButtonExistingFile.AutoSize = True
        Me.RadioButtonExistingFile.Location = New System.Drawing.Point(364, 27)
        Me.RadioButtonExistingFile.Name = "RadioButtonExistingFile"
        Me.RadioButtonExistingFile.Size = New System.Drawing.Size(80, 17)
        Me.RadioButtonExistingFile.TabIndex = 53
        Me.RadioButtonExistingFile.Text = "Existing File"
        Me.ToolTip1.SetToolTip(Me.RadioButtonExistingFile, resources.GetString("RadioButtonExistingFile.ToolTip"))
        Me.RadioButtonExistingFile.UseVisualStyleBackColor = True
        '
        'RadioButtonExistingTemplate
        '
        Me.RadioButtonExistingTemplate.AutoSize = True
        Me.RadioButtonExistingTemplate.Location = New System.Drawing.Point(253, 27)
        Me.RadioButtonExistingTemplate.Name = "RadioButtonExistingTemplate"
        Me.RadioButtonExistingTemplate.Size = New System.Drawing.Size(108, 17)
        Me.RadioButtonExistingTemplate.TabIndex = 1
        Me.RadioButtonExistingTemplate.Text = "Existing Template"
        Me.ToolTip1.SetToolTip(Me.RadioButtonExistingTemplate, "Creates new Excel file with columns matching the parameter names from the selecte" & _
                "d Excel file.  Does not preserve formatting, formulas, or macros if overwriting " & _
                "a file." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        Me.RadioButtonExistingTemplate.UseVisualStyleBackColor = True
        '
        'RadioButtonScheduledParams
        '
        Me.RadioButtonScheduledParams.AutoSize = True
        Me.RadioButtonScheduledParams.Location = New System.Drawing.Point(149, 27)
        Me.RadioButtonScheduledParams.Name = "RadioButtonScheduledParams"
        Me.RadioButtonScheduledParams.Size = New System.Drawing.Size(98, 17)
        Me.RadioButtonScheduledParams.TabIndex = 2
        Me.RadioButtonScheduledParams.Text = "Revit Schedule"
        Me.ToolTip1.SetToolTip(Me.RadioButtonScheduledParams, resources.GetString("RadioButtonScheduledParams.ToolTip"))
        Me.RadioButtonScheduledParams.UseVisualStyleBackColor = True
        '
        'RadioButtonSelectedParams
        '
        Me.RadioButtonSelectedParams.AutoSize = True
        Me.RadioButtonSelectedParams.Checked = True
        Me.RadioButtonSelectedParams.Location = New System.Drawing.Point(20, 27)
        Me.RadioButtonSelectedParams.Name = "RadioButtonSelectedParams"
        Me.RadioButtonSelectedParams.Size = New System.Drawing.Size(123, 17)
        Me.RadioButtonSelectedParams.TabIndex = 3
        Me.RadioButtonSelectedParams.TabStop = True
        Me.RadioButtonSelectedParams.Text = "Selected Parameters"
        Me.ToolTip1.SetToolTip(Me.RadioButtonSelectedParams, "Creates new Excel file with columns matching the parameter names selected.  Does " & _
                "not preserve formatting, formulas, or macros if overwriting a file.")
        Me.RadioButtonSelectedParams.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.BackColor = System.Drawing.Color.White
        Me.TabPage4.Controls.Add(Me.GroupBox4)
        Me.TabPage4.Controls.Add(Me.GroupBox3)
        Me.TabPage4.Controls.Add(Me.AdditionalProgressLabel)
        Me.TabPage4.Controls.Add(Me.AdditionalToolsCancelButton)
        Me.TabPage4.Controls.Add(Me.AdditionalToolsProgressBar)
        Me.TabPage4.Controls.Add(Me.ListOfRevisedSheetsButton)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(463, 473)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "PURGE and Additional Tools"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.SelectAllButton)
        Me.GroupBox4.Controls.Add(Me.SelectNoneButton)
        Me.GroupBox4.Controls.Add(Me.PurgeButton)
        Me.GroupBox4.Controls.Add(Me.PurgeItemsListBox)
        Me.GroupBox4.Location = New System.Drawing.Point(19, 47)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(266, 311)
        Me.GroupBox4.TabIndex = 53
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Model Clean/Purge"
        '
        'SelectAllButton
        '
        Me.SelectAllButton.Location = New System.Drawing.Point(80, 19)
        Me.SelectAllButton.Name = "SelectAllButton"
        Me.SelectAllButton.Size = New System.Drawing.Size(81, 23)
        Me.SelectAllButton.TabIndex = 55
        Me.SelectAllButton.Text = "Check All"
        Me.SelectAllButton.UseVisualStyleBackColor = True
        '
        'SelectNoneButton
        '
        Me.SelectNoneButton.Location = New System.Drawing.Point(167, 19)
        Me.SelectNoneButton.Name = "SelectNoneButton"
        Me.SelectNoneButton.Size = New System.Drawing.Size(81, 23)
        Me.SelectNoneButton.TabIndex = 54
        Me.SelectNoneButton.Text = "Check None"
        Me.SelectNoneButton.UseVisualStyleBackColor = True
        '
        'PurgeButton
        '
        Me.PurgeButton.Location = New System.Drawing.Point(99, 282)
        Me.PurgeButton.Name = "PurgeButton"
        Me.PurgeButton.Size = New System.Drawing.Size(149, 23)
        Me.PurgeButton.TabIndex = 53
        Me.PurgeButton.Text = "Purge Selected Categories"
        Me.ToolTip1.SetToolTip(Me.PurgeButton, "This tool is not the same as the built in Purge command in Revit.  This tool does" & _
                " not remove system, annotation, or embedded families.")
        Me.PurgeButton.UseVisualStyleBackColor = True
        '
        'PurgeItemsListBox
        '
        Me.PurgeItemsListBox.CheckOnClick = True
        Me.PurgeItemsListBox.FormattingEnabled = True
        Me.PurgeItemsListBox.Items.AddRange(New Object() {"3D Views (except default)", "All Section Views", "CAD Links", "Drafting Views", "DWF Links", "Elevation Views", "Legends", "Revit Links", "Schedules", "Sheets", "Unreferenced Section Views", "Unused Families", "Unused Groups"})
        Me.PurgeItemsListBox.Location = New System.Drawing.Point(9, 47)
        Me.PurgeItemsListBox.Name = "PurgeItemsListBox"
        Me.PurgeItemsListBox.Size = New System.Drawing.Size(239, 229)
        Me.PurgeItemsListBox.Sorted = True
        Me.PurgeItemsListBox.TabIndex = 52
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.ParallelProcessesCountTextBox)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Location = New System.Drawing.Point(19, 364)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(425, 57)
        Me.GroupBox3.TabIndex = 51
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Options"
        Me.GroupBox3.Visible = False
        '
        'ParallelProcessesCountTextBox
        '
        Me.ParallelProcessesCountTextBox.Location = New System.Drawing.Point(257, 26)
        Me.ParallelProcessesCountTextBox.Name = "ParallelProcessesCountTextBox"
        Me.ParallelProcessesCountTextBox.Size = New System.Drawing.Size(49, 20)
        Me.ParallelProcessesCountTextBox.TabIndex = 49
        Me.ParallelProcessesCountTextBox.Text = "4"
        Me.ParallelProcessesCountTextBox.Visible = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 29)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(242, 13)
        Me.Label6.TabIndex = 50
        Me.Label6.Text = "Max hyper-threading parallel processes for exports"
        Me.Label6.Visible = False
        '
        'AdditionalProgressLabel
        '
        Me.AdditionalProgressLabel.AutoSize = True
        Me.AdditionalProgressLabel.Location = New System.Drawing.Point(7, 435)
        Me.AdditionalProgressLabel.Name = "AdditionalProgressLabel"
        Me.AdditionalProgressLabel.Size = New System.Drawing.Size(108, 13)
        Me.AdditionalProgressLabel.TabIndex = 48
        Me.AdditionalProgressLabel.Text = "Processing Revisions"
        Me.AdditionalProgressLabel.Visible = False
        '
        'AdditionalToolsCancelButton
        '
        Me.AdditionalToolsCancelButton.Location = New System.Drawing.Point(405, 450)
        Me.AdditionalToolsCancelButton.Name = "AdditionalToolsCancelButton"
        Me.AdditionalToolsCancelButton.Size = New System.Drawing.Size(51, 23)
        Me.AdditionalToolsCancelButton.TabIndex = 47
        Me.AdditionalToolsCancelButton.Text = "Cancel"
        Me.AdditionalToolsCancelButton.UseVisualStyleBackColor = True
        Me.AdditionalToolsCancelButton.Visible = False
        '
        'AdditionalToolsProgressBar
        '
        Me.AdditionalToolsProgressBar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.AdditionalToolsProgressBar.Location = New System.Drawing.Point(6, 454)
        Me.AdditionalToolsProgressBar.Name = "AdditionalToolsProgressBar"
        Me.AdditionalToolsProgressBar.Size = New System.Drawing.Size(393, 14)
        Me.AdditionalToolsProgressBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.AdditionalToolsProgressBar.TabIndex = 46
        Me.AdditionalToolsProgressBar.Visible = False
        '
        'ListOfRevisedSheetsButton
        '
        Me.ListOfRevisedSheetsButton.Location = New System.Drawing.Point(19, 18)
        Me.ListOfRevisedSheetsButton.Name = "ListOfRevisedSheetsButton"
        Me.ListOfRevisedSheetsButton.Size = New System.Drawing.Size(161, 23)
        Me.ListOfRevisedSheetsButton.TabIndex = 0
        Me.ListOfRevisedSheetsButton.Text = "List of Sheets with Revisions"
        Me.ToolTip1.SetToolTip(Me.ListOfRevisedSheetsButton, "Create a list in Excel of all revised sheets including revision information (REVI" & _
                "SION CLOUDS ONLY, NOT MANUALLY APPLIED REVISION LISTS).")
        Me.ListOfRevisedSheetsButton.UseVisualStyleBackColor = True
        '
        'ItemCountLabel
        '
        Me.ItemCountLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ItemCountLabel.AutoSize = True
        Me.ItemCountLabel.Location = New System.Drawing.Point(534, 514)
        Me.ItemCountLabel.Name = "ItemCountLabel"
        Me.ItemCountLabel.Size = New System.Drawing.Size(154, 13)
        Me.ItemCountLabel.TabIndex = 40
        Me.ItemCountLabel.Text = "0 Elements in Filtered Selection"
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 7000
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.ReshowDelay = 100
        Me.ToolTip1.Tag = ""
        '
        'ViewUserGuideButton
        '
        Me.ViewUserGuideButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ViewUserGuideButton.FlatAppearance.BorderSize = 3
        Me.ViewUserGuideButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewUserGuideButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ViewUserGuideButton.ForeColor = System.Drawing.Color.Blue
        Me.ViewUserGuideButton.Location = New System.Drawing.Point(698, 5)
        Me.ViewUserGuideButton.Name = "ViewUserGuideButton"
        Me.ViewUserGuideButton.Size = New System.Drawing.Size(146, 27)
        Me.ViewUserGuideButton.TabIndex = 41
        Me.ViewUserGuideButton.Text = "VIEW USER GUIDE"
        Me.ViewUserGuideButton.UseVisualStyleBackColor = True
        Me.ViewUserGuideButton.Visible = False
        '
        'ParameterXfmrForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(923, 584)
        Me.Controls.Add(Me.ViewUserGuideButton)
        Me.Controls.Add(Me.ItemListBox)
        Me.Controls.Add(Me.ItemCountLabel)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.FilterWholeSelectionButton)
        Me.Controls.Add(Me.RegLabel)
        Me.Controls.Add(Me.ItemizeTypesCheckBox)
        Me.Controls.Add(Me.RegisterButton)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label_listbox)
        Me.Controls.Add(Me.FormSkin1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(923, 584)
        Me.Name = "ParameterXfmrForm"
        Me.Text = "Parameter Transformer"
        Me.TransparencyKey = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(1, Byte), Integer), CType(CType(1, Byte), Integer), CType(CType(1, Byte), Integer))
        Me.ItemTypeGroup.ResumeLayout(False)
        Me.ItemTypeGroup.PerformLayout()
        Me.ParameterGroup.ResumeLayout(False)
        Me.ParameterGroup.PerformLayout()
        Me.ValueGroup.ResumeLayout(False)
        Me.ValueGroup.PerformLayout()
        Me.SequenceGroup.ResumeLayout(False)
        Me.SequenceGroup.PerformLayout()
        Me.SelectionGroup.ResumeLayout(False)
        Me.SelectionGroup.PerformLayout()
        Me.ParameterLocationGroup.ResumeLayout(False)
        Me.ParameterLocationGroup.PerformLayout()
        Me.FilterByParamGroupBox.ResumeLayout(False)
        Me.FilterByParamGroupBox.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
