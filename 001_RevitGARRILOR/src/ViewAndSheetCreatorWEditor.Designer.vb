Partial Class ViewAndSheetCreatorWEditor
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ViewAndSheetCreatorWEditor))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.ResetLevelsButton = New System.Windows.Forms.Button()
        Me.GoToListsTabButton = New System.Windows.Forms.Button()
        Me.EditTemplateLabel = New System.Windows.Forms.Label()
        Me.OpenExcelSheet2 = New System.Windows.Forms.Button()
        Me.TemplateEditToggle = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ResetButton = New System.Windows.Forms.Button()
        Me.BrowseButton = New System.Windows.Forms.Button()
        Me.SelectedTemplateTextBox = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.SaveToTemplateButton = New System.Windows.Forms.Button()
        Me.ReloadTemplateButton = New System.Windows.Forms.Button()
        Me.Sheet2Label = New System.Windows.Forms.Label()
        Me.ResetLabel = New System.Windows.Forms.Label()
        Me.LevelDataGrid = New System.Windows.Forms.DataGridView()
        Me.LevelName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LevelID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewSheetsTemplateTabControl = New System.Windows.Forms.TabControl()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.ViewsPerProjectDataGrid = New System.Windows.Forms.DataGridView()
        Me.ViewsPerProjectName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsPerProjectSubDiscipline = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsPerProjectTemplate1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsPerProjectTemplate2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsPerProjectTemplate3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsPerProjectTemplate4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsPerProjectViewType = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.VeiwsPerProjectSheet = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsPerLevelDataGrid = New System.Windows.Forms.DataGridView()
        Me.ViewsPerLevelName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsPerLevelSubDiscipline = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsPerLevelTemplate1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsPerLevelTemplate2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsPerLevelTemplate3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsPerLevelTemplate4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsPerLevelViewType = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.VeiwsPerLevelSheet = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.SheetsPerProjectDataGrid = New System.Windows.Forms.DataGridView()
        Me.SheesPerProjectNumber = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SheetsPerProjectName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SheetsPerLevelDataGrid = New System.Windows.Forms.DataGridView()
        Me.SheetNumber1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SheetName1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.UseTitleOnSheetCheckBox = New System.Windows.Forms.CheckBox()
        Me.UnitsComboBox = New System.Windows.Forms.ComboBox()
        Me.YOffsetTextBox = New System.Windows.Forms.TextBox()
        Me.XOffsetTextBox = New System.Windows.Forms.TextBox()
        Me.ViewSheetProgressLabel = New System.Windows.Forms.Label()
        Me.ViewSheetProgressBar = New System.Windows.Forms.ProgressBar()
        Me.LockViewTemplateCheckBox = New System.Windows.Forms.CheckBox()
        Me.CreateViewsSheetsButton = New System.Windows.Forms.Button()
        Me.TitleBlockComboBox = New System.Windows.Forms.ComboBox()
        Me.TitleblockLabel = New System.Windows.Forms.Label()
        Me.CreateViewsCheckBox = New System.Windows.Forms.CheckBox()
        Me.CreateSheetsCheckBox = New System.Windows.Forms.CheckBox()
        Me.YLabel = New System.Windows.Forms.Label()
        Me.XLabel = New System.Windows.Forms.Label()
        Me.PlaceViewOnSheetCheckBox = New System.Windows.Forms.CheckBox()
        Me.ReloadListsButton = New System.Windows.Forms.Button()
        Me.EditListsButton = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.SheetsToCreateDataGrid = New System.Windows.Forms.DataGridView()
        Me.SheetsToCreateNumber = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SheetsToCreateName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsToCreateDataGrid = New System.Windows.Forms.DataGridView()
        Me.ViewsToCreateName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsToCreateLevel = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsToCreateSubDiscipline = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsToCreateTemplate1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsToCreateTemplate2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsToCreateTemplate3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsToCreateTemplate4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsToCreateViewType = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ViewsToCreatePlaceOnSheet = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ClearButton = New System.Windows.Forms.Button()
        Me.ManualRadioButton = New System.Windows.Forms.RadioButton()
        Me.GenerateRadioButton = New System.Windows.Forms.RadioButton()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.LevelDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ViewSheetsTemplateTabControl.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        CType(Me.ViewsPerProjectDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ViewsPerLevelDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage4.SuspendLayout()
        CType(Me.SheetsPerProjectDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SheetsPerLevelDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.SheetsToCreateDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ViewsToCreateDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(849, 514)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.White
        Me.TabPage1.Controls.Add(Me.ResetLevelsButton)
        Me.TabPage1.Controls.Add(Me.GoToListsTabButton)
        Me.TabPage1.Controls.Add(Me.EditTemplateLabel)
        Me.TabPage1.Controls.Add(Me.OpenExcelSheet2)
        Me.TabPage1.Controls.Add(Me.TemplateEditToggle)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.ResetButton)
        Me.TabPage1.Controls.Add(Me.BrowseButton)
        Me.TabPage1.Controls.Add(Me.SelectedTemplateTextBox)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.SaveToTemplateButton)
        Me.TabPage1.Controls.Add(Me.ReloadTemplateButton)
        Me.TabPage1.Controls.Add(Me.Sheet2Label)
        Me.TabPage1.Controls.Add(Me.ResetLabel)
        Me.TabPage1.Controls.Add(Me.LevelDataGrid)
        Me.TabPage1.Controls.Add(Me.ViewSheetsTemplateTabControl)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(841, 488)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Template: Setup"
        '
        'ResetLevelsButton
        '
        Me.ResetLevelsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ResetLevelsButton.Location = New System.Drawing.Point(780, 17)
        Me.ResetLevelsButton.Name = "ResetLevelsButton"
        Me.ResetLevelsButton.Size = New System.Drawing.Size(45, 23)
        Me.ResetLevelsButton.TabIndex = 18
        Me.ResetLevelsButton.Text = "Reset"
        Me.ResetLevelsButton.UseVisualStyleBackColor = True
        '
        'GoToListsTabButton
        '
        Me.GoToListsTabButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GoToListsTabButton.Location = New System.Drawing.Point(614, 459)
        Me.GoToListsTabButton.Name = "GoToListsTabButton"
        Me.GoToListsTabButton.Size = New System.Drawing.Size(210, 23)
        Me.GoToListsTabButton.TabIndex = 17
        Me.GoToListsTabButton.Text = "Go To View and Sheet Generation ->"
        Me.GoToListsTabButton.UseVisualStyleBackColor = True
        '
        'EditTemplateLabel
        '
        Me.EditTemplateLabel.AutoSize = True
        Me.EditTemplateLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EditTemplateLabel.Location = New System.Drawing.Point(5, 135)
        Me.EditTemplateLabel.Name = "EditTemplateLabel"
        Me.EditTemplateLabel.Size = New System.Drawing.Size(246, 24)
        Me.EditTemplateLabel.TabIndex = 14
        Me.EditTemplateLabel.Text = "Edit Template for Project:"
        '
        'OpenExcelSheet2
        '
        Me.OpenExcelSheet2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OpenExcelSheet2.Location = New System.Drawing.Point(10, 459)
        Me.OpenExcelSheet2.Name = "OpenExcelSheet2"
        Me.OpenExcelSheet2.Size = New System.Drawing.Size(112, 23)
        Me.OpenExcelSheet2.TabIndex = 13
        Me.OpenExcelSheet2.Text = "Open Excel File"
        Me.OpenExcelSheet2.UseVisualStyleBackColor = True
        '
        'TemplateEditToggle
        '
        Me.TemplateEditToggle.Appearance = System.Windows.Forms.Appearance.Button
        Me.TemplateEditToggle.AutoSize = True
        Me.TemplateEditToggle.Location = New System.Drawing.Point(6, 157)
        Me.TemplateEditToggle.Name = "TemplateEditToggle"
        Me.TemplateEditToggle.Size = New System.Drawing.Size(133, 23)
        Me.TemplateEditToggle.TabIndex = 12
        Me.TemplateEditToggle.Text = "Edit Template for Project"
        Me.TemplateEditToggle.UseVisualStyleBackColor = True
        Me.TemplateEditToggle.Visible = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(585, 26)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(184, 13)
        Me.Label8.TabIndex = 11
        Me.Label8.Text = "Map Level Names to Sheet Numbers:"
        '
        'ResetButton
        '
        Me.ResetButton.Location = New System.Drawing.Point(292, 17)
        Me.ResetButton.Name = "ResetButton"
        Me.ResetButton.Size = New System.Drawing.Size(174, 23)
        Me.ResetButton.TabIndex = 9
        Me.ResetButton.Text = "Reset to Preset MEP Template"
        Me.ResetButton.UseVisualStyleBackColor = True
        '
        'BrowseButton
        '
        Me.BrowseButton.Location = New System.Drawing.Point(467, 41)
        Me.BrowseButton.Name = "BrowseButton"
        Me.BrowseButton.Size = New System.Drawing.Size(75, 23)
        Me.BrowseButton.TabIndex = 8
        Me.BrowseButton.Text = "Browse"
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'SelectedTemplateTextBox
        '
        Me.SelectedTemplateTextBox.Location = New System.Drawing.Point(10, 43)
        Me.SelectedTemplateTextBox.Name = "SelectedTemplateTextBox"
        Me.SelectedTemplateTextBox.Size = New System.Drawing.Size(456, 20)
        Me.SelectedTemplateTextBox.TabIndex = 7
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(6, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(159, 24)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Select template:"
        '
        'SaveToTemplateButton
        '
        Me.SaveToTemplateButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SaveToTemplateButton.Location = New System.Drawing.Point(247, 459)
        Me.SaveToTemplateButton.Name = "SaveToTemplateButton"
        Me.SaveToTemplateButton.Size = New System.Drawing.Size(154, 23)
        Me.SaveToTemplateButton.TabIndex = 5
        Me.SaveToTemplateButton.Text = "Save Changes to Excel"
        Me.SaveToTemplateButton.UseVisualStyleBackColor = True
        '
        'ReloadTemplateButton
        '
        Me.ReloadTemplateButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ReloadTemplateButton.Location = New System.Drawing.Point(128, 459)
        Me.ReloadTemplateButton.Name = "ReloadTemplateButton"
        Me.ReloadTemplateButton.Size = New System.Drawing.Size(113, 23)
        Me.ReloadTemplateButton.TabIndex = 4
        Me.ReloadTemplateButton.Text = "Reload from Excel"
        Me.ReloadTemplateButton.UseVisualStyleBackColor = True
        '
        'Sheet2Label
        '
        Me.Sheet2Label.AutoSize = True
        Me.Sheet2Label.Location = New System.Drawing.Point(7, 167)
        Me.Sheet2Label.Name = "Sheet2Label"
        Me.Sheet2Label.Size = New System.Drawing.Size(320, 13)
        Me.Sheet2Label.TabIndex = 3
        Me.Sheet2Label.Text = "Note: Template settings are stored in Sheet2 of Excel template file."
        '
        'ResetLabel
        '
        Me.ResetLabel.AutoSize = True
        Me.ResetLabel.Location = New System.Drawing.Point(162, 186)
        Me.ResetLabel.Name = "ResetLabel"
        Me.ResetLabel.Size = New System.Drawing.Size(250, 13)
        Me.ResetLabel.TabIndex = 2
        Me.ResetLabel.Text = "Note: Updating the template will reset the 'Lists"" tab"
        '
        'LevelDataGrid
        '
        Me.LevelDataGrid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LevelDataGrid.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.LevelDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.LevelDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.LevelName, Me.LevelID})
        Me.LevelDataGrid.Location = New System.Drawing.Point(585, 43)
        Me.LevelDataGrid.Name = "LevelDataGrid"
        Me.LevelDataGrid.Size = New System.Drawing.Size(240, 150)
        Me.LevelDataGrid.TabIndex = 1
        '
        'LevelName
        '
        Me.LevelName.HeaderText = "Level Name"
        Me.LevelName.Name = "LevelName"
        Me.LevelName.ReadOnly = True
        Me.LevelName.Width = 125
        '
        'LevelID
        '
        Me.LevelID.HeaderText = "Level ID"
        Me.LevelID.Name = "LevelID"
        Me.LevelID.Width = 70
        '
        'ViewSheetsTemplateTabControl
        '
        Me.ViewSheetsTemplateTabControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ViewSheetsTemplateTabControl.Controls.Add(Me.TabPage3)
        Me.ViewSheetsTemplateTabControl.Controls.Add(Me.TabPage4)
        Me.ViewSheetsTemplateTabControl.Location = New System.Drawing.Point(6, 186)
        Me.ViewSheetsTemplateTabControl.Name = "ViewSheetsTemplateTabControl"
        Me.ViewSheetsTemplateTabControl.SelectedIndex = 0
        Me.ViewSheetsTemplateTabControl.Size = New System.Drawing.Size(829, 269)
        Me.ViewSheetsTemplateTabControl.TabIndex = 0
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.ViewsPerProjectDataGrid)
        Me.TabPage3.Controls.Add(Me.ViewsPerLevelDataGrid)
        Me.TabPage3.Controls.Add(Me.Label2)
        Me.TabPage3.Controls.Add(Me.Label1)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(821, 243)
        Me.TabPage3.TabIndex = 0
        Me.TabPage3.Text = "Views"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'ViewsPerProjectDataGrid
        '
        Me.ViewsPerProjectDataGrid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ViewsPerProjectDataGrid.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ViewsPerProjectDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ViewsPerProjectDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ViewsPerProjectName, Me.ViewsPerProjectSubDiscipline, Me.ViewsPerProjectTemplate1, Me.ViewsPerProjectTemplate2, Me.ViewsPerProjectTemplate3, Me.ViewsPerProjectTemplate4, Me.ViewsPerProjectViewType, Me.VeiwsPerProjectSheet})
        Me.ViewsPerProjectDataGrid.Location = New System.Drawing.Point(415, 24)
        Me.ViewsPerProjectDataGrid.Name = "ViewsPerProjectDataGrid"
        Me.ViewsPerProjectDataGrid.Size = New System.Drawing.Size(400, 213)
        Me.ViewsPerProjectDataGrid.TabIndex = 1
        '
        'ViewsPerProjectName
        '
        Me.ViewsPerProjectName.HeaderText = "Name"
        Me.ViewsPerProjectName.Name = "ViewsPerProjectName"
        Me.ViewsPerProjectName.Width = 200
        '
        'ViewsPerProjectSubDiscipline
        '
        Me.ViewsPerProjectSubDiscipline.HeaderText = "SubDiscipline"
        Me.ViewsPerProjectSubDiscipline.Name = "ViewsPerProjectSubDiscipline"
        '
        'ViewsPerProjectTemplate1
        '
        Me.ViewsPerProjectTemplate1.HeaderText = "Template 1"
        Me.ViewsPerProjectTemplate1.Name = "ViewsPerProjectTemplate1"
        '
        'ViewsPerProjectTemplate2
        '
        Me.ViewsPerProjectTemplate2.HeaderText = "Template2"
        Me.ViewsPerProjectTemplate2.Name = "ViewsPerProjectTemplate2"
        '
        'ViewsPerProjectTemplate3
        '
        Me.ViewsPerProjectTemplate3.HeaderText = "Template 3"
        Me.ViewsPerProjectTemplate3.Name = "ViewsPerProjectTemplate3"
        '
        'ViewsPerProjectTemplate4
        '
        Me.ViewsPerProjectTemplate4.HeaderText = "Template 4"
        Me.ViewsPerProjectTemplate4.Name = "ViewsPerProjectTemplate4"
        '
        'ViewsPerProjectViewType
        '
        Me.ViewsPerProjectViewType.HeaderText = "View Type"
        Me.ViewsPerProjectViewType.Items.AddRange(New Object() {"Plan", "Ceiling", "Drafting"})
        Me.ViewsPerProjectViewType.Name = "ViewsPerProjectViewType"
        '
        'VeiwsPerProjectSheet
        '
        Me.VeiwsPerProjectSheet.HeaderText = "Place on Sheet #"
        Me.VeiwsPerProjectSheet.Name = "VeiwsPerProjectSheet"
        Me.VeiwsPerProjectSheet.Width = 120
        '
        'ViewsPerLevelDataGrid
        '
        Me.ViewsPerLevelDataGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ViewsPerLevelDataGrid.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ViewsPerLevelDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ViewsPerLevelDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ViewsPerLevelName, Me.ViewsPerLevelSubDiscipline, Me.ViewsPerLevelTemplate1, Me.ViewsPerLevelTemplate2, Me.ViewsPerLevelTemplate3, Me.ViewsPerLevelTemplate4, Me.ViewsPerLevelViewType, Me.VeiwsPerLevelSheet})
        Me.ViewsPerLevelDataGrid.Location = New System.Drawing.Point(6, 24)
        Me.ViewsPerLevelDataGrid.Name = "ViewsPerLevelDataGrid"
        Me.ViewsPerLevelDataGrid.Size = New System.Drawing.Size(400, 213)
        Me.ViewsPerLevelDataGrid.TabIndex = 0
        '
        'ViewsPerLevelName
        '
        Me.ViewsPerLevelName.HeaderText = "Name"
        Me.ViewsPerLevelName.Name = "ViewsPerLevelName"
        Me.ViewsPerLevelName.Width = 200
        '
        'ViewsPerLevelSubDiscipline
        '
        Me.ViewsPerLevelSubDiscipline.HeaderText = "SubDiscipline"
        Me.ViewsPerLevelSubDiscipline.Name = "ViewsPerLevelSubDiscipline"
        '
        'ViewsPerLevelTemplate1
        '
        Me.ViewsPerLevelTemplate1.HeaderText = "Template 1"
        Me.ViewsPerLevelTemplate1.Name = "ViewsPerLevelTemplate1"
        '
        'ViewsPerLevelTemplate2
        '
        Me.ViewsPerLevelTemplate2.HeaderText = "Template 2"
        Me.ViewsPerLevelTemplate2.Name = "ViewsPerLevelTemplate2"
        '
        'ViewsPerLevelTemplate3
        '
        Me.ViewsPerLevelTemplate3.HeaderText = "Template 3"
        Me.ViewsPerLevelTemplate3.Name = "ViewsPerLevelTemplate3"
        '
        'ViewsPerLevelTemplate4
        '
        Me.ViewsPerLevelTemplate4.HeaderText = "Template 4"
        Me.ViewsPerLevelTemplate4.Name = "ViewsPerLevelTemplate4"
        '
        'ViewsPerLevelViewType
        '
        Me.ViewsPerLevelViewType.HeaderText = "View Type"
        Me.ViewsPerLevelViewType.Items.AddRange(New Object() {"Plan", "Ceiling", "Drafting"})
        Me.ViewsPerLevelViewType.Name = "ViewsPerLevelViewType"
        '
        'VeiwsPerLevelSheet
        '
        Me.VeiwsPerLevelSheet.HeaderText = "Place on Sheet #"
        Me.VeiwsPerLevelSheet.Name = "VeiwsPerLevelSheet"
        Me.VeiwsPerLevelSheet.Width = 120
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(412, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(89, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Views per Project"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(244, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Views per Level ('#' indicates insertion of Level ID)"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.SheetsPerProjectDataGrid)
        Me.TabPage4.Controls.Add(Me.SheetsPerLevelDataGrid)
        Me.TabPage4.Controls.Add(Me.Label3)
        Me.TabPage4.Controls.Add(Me.Label4)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(821, 243)
        Me.TabPage4.TabIndex = 1
        Me.TabPage4.Text = "Sheets"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'SheetsPerProjectDataGrid
        '
        Me.SheetsPerProjectDataGrid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SheetsPerProjectDataGrid.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.SheetsPerProjectDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SheetsPerProjectDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SheesPerProjectNumber, Me.SheetsPerProjectName})
        Me.SheetsPerProjectDataGrid.Location = New System.Drawing.Point(415, 24)
        Me.SheetsPerProjectDataGrid.Name = "SheetsPerProjectDataGrid"
        Me.SheetsPerProjectDataGrid.Size = New System.Drawing.Size(400, 213)
        Me.SheetsPerProjectDataGrid.TabIndex = 5
        '
        'SheesPerProjectNumber
        '
        Me.SheesPerProjectNumber.HeaderText = "Number"
        Me.SheesPerProjectNumber.Name = "SheesPerProjectNumber"
        Me.SheesPerProjectNumber.Width = 50
        '
        'SheetsPerProjectName
        '
        Me.SheetsPerProjectName.HeaderText = "Name"
        Me.SheetsPerProjectName.Name = "SheetsPerProjectName"
        Me.SheetsPerProjectName.Width = 300
        '
        'SheetsPerLevelDataGrid
        '
        Me.SheetsPerLevelDataGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SheetsPerLevelDataGrid.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.SheetsPerLevelDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SheetsPerLevelDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SheetNumber1, Me.SheetName1})
        Me.SheetsPerLevelDataGrid.Location = New System.Drawing.Point(6, 24)
        Me.SheetsPerLevelDataGrid.Name = "SheetsPerLevelDataGrid"
        Me.SheetsPerLevelDataGrid.Size = New System.Drawing.Size(400, 213)
        Me.SheetsPerLevelDataGrid.TabIndex = 4
        '
        'SheetNumber1
        '
        Me.SheetNumber1.HeaderText = "Number"
        Me.SheetNumber1.Name = "SheetNumber1"
        Me.SheetNumber1.Width = 50
        '
        'SheetName1
        '
        Me.SheetName1.HeaderText = "Name"
        Me.SheetName1.Name = "SheetName1"
        Me.SheetName1.Width = 300
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(412, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(94, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Sheets per Project"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(249, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Sheets per Level ('#' indicates insertion of Level ID)"
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.White
        Me.TabPage2.Controls.Add(Me.GroupBox3)
        Me.TabPage2.Controls.Add(Me.ReloadListsButton)
        Me.TabPage2.Controls.Add(Me.EditListsButton)
        Me.TabPage2.Controls.Add(Me.Label9)
        Me.TabPage2.Controls.Add(Me.SheetsToCreateDataGrid)
        Me.TabPage2.Controls.Add(Me.ViewsToCreateDataGrid)
        Me.TabPage2.Controls.Add(Me.GroupBox1)
        Me.TabPage2.Controls.Add(Me.Label6)
        Me.TabPage2.Controls.Add(Me.Label5)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(841, 488)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Lists: Generate"
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.UseTitleOnSheetCheckBox)
        Me.GroupBox3.Controls.Add(Me.UnitsComboBox)
        Me.GroupBox3.Controls.Add(Me.YOffsetTextBox)
        Me.GroupBox3.Controls.Add(Me.XOffsetTextBox)
        Me.GroupBox3.Controls.Add(Me.ViewSheetProgressLabel)
        Me.GroupBox3.Controls.Add(Me.ViewSheetProgressBar)
        Me.GroupBox3.Controls.Add(Me.LockViewTemplateCheckBox)
        Me.GroupBox3.Controls.Add(Me.CreateViewsSheetsButton)
        Me.GroupBox3.Controls.Add(Me.TitleBlockComboBox)
        Me.GroupBox3.Controls.Add(Me.TitleblockLabel)
        Me.GroupBox3.Controls.Add(Me.CreateViewsCheckBox)
        Me.GroupBox3.Controls.Add(Me.CreateSheetsCheckBox)
        Me.GroupBox3.Controls.Add(Me.YLabel)
        Me.GroupBox3.Controls.Add(Me.XLabel)
        Me.GroupBox3.Controls.Add(Me.PlaceViewOnSheetCheckBox)
        Me.GroupBox3.Location = New System.Drawing.Point(137, 313)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(578, 170)
        Me.GroupBox3.TabIndex = 11
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Sheet and View Creation from List"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(58, 102)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(391, 13)
        Me.Label10.TabIndex = 19
        Me.Label10.Text = "Note: Use the Parameter Transformer to place existing views onto existing sheets."
        '
        'UseTitleOnSheetCheckBox
        '
        Me.UseTitleOnSheetCheckBox.AutoSize = True
        Me.UseTitleOnSheetCheckBox.Enabled = False
        Me.UseTitleOnSheetCheckBox.Location = New System.Drawing.Point(347, 59)
        Me.UseTitleOnSheetCheckBox.Name = "UseTitleOnSheetCheckBox"
        Me.UseTitleOnSheetCheckBox.Size = New System.Drawing.Size(218, 17)
        Me.UseTitleOnSheetCheckBox.TabIndex = 18
        Me.UseTitleOnSheetCheckBox.Text = "Set 'Title on Sheet' value to Sheet Name"
        Me.UseTitleOnSheetCheckBox.UseVisualStyleBackColor = True
        '
        'UnitsComboBox
        '
        Me.UnitsComboBox.FormattingEnabled = True
        Me.UnitsComboBox.Items.AddRange(New Object() {"inches", "mm"})
        Me.UnitsComboBox.Location = New System.Drawing.Point(424, 78)
        Me.UnitsComboBox.Name = "UnitsComboBox"
        Me.UnitsComboBox.Size = New System.Drawing.Size(79, 21)
        Me.UnitsComboBox.TabIndex = 17
        Me.UnitsComboBox.Text = "inches"
        '
        'YOffsetTextBox
        '
        Me.YOffsetTextBox.Location = New System.Drawing.Point(386, 79)
        Me.YOffsetTextBox.Name = "YOffsetTextBox"
        Me.YOffsetTextBox.Size = New System.Drawing.Size(32, 20)
        Me.YOffsetTextBox.TabIndex = 15
        Me.YOffsetTextBox.Text = "2.5"
        Me.YOffsetTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'XOffsetTextBox
        '
        Me.XOffsetTextBox.Location = New System.Drawing.Point(327, 79)
        Me.XOffsetTextBox.Name = "XOffsetTextBox"
        Me.XOffsetTextBox.Size = New System.Drawing.Size(32, 20)
        Me.XOffsetTextBox.TabIndex = 14
        Me.XOffsetTextBox.Text = "7"
        Me.XOffsetTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ViewSheetProgressLabel
        '
        Me.ViewSheetProgressLabel.AutoSize = True
        Me.ViewSheetProgressLabel.Location = New System.Drawing.Point(10, 152)
        Me.ViewSheetProgressLabel.Name = "ViewSheetProgressLabel"
        Me.ViewSheetProgressLabel.Size = New System.Drawing.Size(91, 13)
        Me.ViewSheetProgressLabel.TabIndex = 10
        Me.ViewSheetProgressLabel.Text = "Creating Sheets..."
        Me.ViewSheetProgressLabel.Visible = False
        '
        'ViewSheetProgressBar
        '
        Me.ViewSheetProgressBar.Location = New System.Drawing.Point(107, 151)
        Me.ViewSheetProgressBar.Name = "ViewSheetProgressBar"
        Me.ViewSheetProgressBar.Size = New System.Drawing.Size(431, 16)
        Me.ViewSheetProgressBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ViewSheetProgressBar.TabIndex = 9
        Me.ViewSheetProgressBar.Visible = False
        '
        'LockViewTemplateCheckBox
        '
        Me.LockViewTemplateCheckBox.AutoSize = True
        Me.LockViewTemplateCheckBox.Location = New System.Drawing.Point(164, 59)
        Me.LockViewTemplateCheckBox.Name = "LockViewTemplateCheckBox"
        Me.LockViewTemplateCheckBox.Size = New System.Drawing.Size(177, 17)
        Me.LockViewTemplateCheckBox.TabIndex = 8
        Me.LockViewTemplateCheckBox.Text = "Lock View Template #1 to View"
        Me.LockViewTemplateCheckBox.UseVisualStyleBackColor = True
        '
        'CreateViewsSheetsButton
        '
        Me.CreateViewsSheetsButton.Location = New System.Drawing.Point(185, 120)
        Me.CreateViewsSheetsButton.Name = "CreateViewsSheetsButton"
        Me.CreateViewsSheetsButton.Size = New System.Drawing.Size(174, 30)
        Me.CreateViewsSheetsButton.TabIndex = 2
        Me.CreateViewsSheetsButton.Text = "Create Selected Views/Sheets"
        Me.CreateViewsSheetsButton.UseVisualStyleBackColor = True
        '
        'TitleBlockComboBox
        '
        Me.TitleBlockComboBox.FormattingEnabled = True
        Me.TitleBlockComboBox.Location = New System.Drawing.Point(164, 34)
        Me.TitleBlockComboBox.Name = "TitleBlockComboBox"
        Me.TitleBlockComboBox.Size = New System.Drawing.Size(285, 21)
        Me.TitleBlockComboBox.Sorted = True
        Me.TitleBlockComboBox.TabIndex = 6
        '
        'TitleblockLabel
        '
        Me.TitleblockLabel.AutoSize = True
        Me.TitleblockLabel.Location = New System.Drawing.Point(161, 18)
        Me.TitleblockLabel.Name = "TitleblockLabel"
        Me.TitleblockLabel.Size = New System.Drawing.Size(141, 13)
        Me.TitleblockLabel.TabIndex = 7
        Me.TitleblockLabel.Text = "Title Block to use for sheets:"
        '
        'CreateViewsCheckBox
        '
        Me.CreateViewsCheckBox.AutoSize = True
        Me.CreateViewsCheckBox.Checked = True
        Me.CreateViewsCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CreateViewsCheckBox.Location = New System.Drawing.Point(26, 59)
        Me.CreateViewsCheckBox.Name = "CreateViewsCheckBox"
        Me.CreateViewsCheckBox.Size = New System.Drawing.Size(88, 17)
        Me.CreateViewsCheckBox.TabIndex = 3
        Me.CreateViewsCheckBox.Text = "Create Views"
        Me.CreateViewsCheckBox.UseVisualStyleBackColor = True
        '
        'CreateSheetsCheckBox
        '
        Me.CreateSheetsCheckBox.AutoSize = True
        Me.CreateSheetsCheckBox.Checked = True
        Me.CreateSheetsCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CreateSheetsCheckBox.Location = New System.Drawing.Point(26, 36)
        Me.CreateSheetsCheckBox.Name = "CreateSheetsCheckBox"
        Me.CreateSheetsCheckBox.Size = New System.Drawing.Size(93, 17)
        Me.CreateSheetsCheckBox.TabIndex = 4
        Me.CreateSheetsCheckBox.Text = "Create Sheets"
        Me.CreateSheetsCheckBox.UseVisualStyleBackColor = True
        '
        'YLabel
        '
        Me.YLabel.AutoSize = True
        Me.YLabel.Location = New System.Drawing.Point(368, 82)
        Me.YLabel.Name = "YLabel"
        Me.YLabel.Size = New System.Drawing.Size(17, 13)
        Me.YLabel.TabIndex = 13
        Me.YLabel.Text = "Y:"
        '
        'XLabel
        '
        Me.XLabel.AutoSize = True
        Me.XLabel.Location = New System.Drawing.Point(306, 82)
        Me.XLabel.Name = "XLabel"
        Me.XLabel.Size = New System.Drawing.Size(20, 13)
        Me.XLabel.TabIndex = 12
        Me.XLabel.Text = "-X:"
        '
        'PlaceViewOnSheetCheckBox
        '
        Me.PlaceViewOnSheetCheckBox.AutoSize = True
        Me.PlaceViewOnSheetCheckBox.Location = New System.Drawing.Point(26, 82)
        Me.PlaceViewOnSheetCheckBox.Name = "PlaceViewOnSheetCheckBox"
        Me.PlaceViewOnSheetCheckBox.Size = New System.Drawing.Size(261, 17)
        Me.PlaceViewOnSheetCheckBox.TabIndex = 5
        Me.PlaceViewOnSheetCheckBox.Text = "Place Views on Sheets: Offset from lower right (ft):"
        Me.PlaceViewOnSheetCheckBox.UseVisualStyleBackColor = True
        '
        'ReloadListsButton
        '
        Me.ReloadListsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ReloadListsButton.Location = New System.Drawing.Point(638, 286)
        Me.ReloadListsButton.Name = "ReloadListsButton"
        Me.ReloadListsButton.Size = New System.Drawing.Size(116, 23)
        Me.ReloadListsButton.TabIndex = 7
        Me.ReloadListsButton.Text = "Reload from Excel"
        Me.ReloadListsButton.UseVisualStyleBackColor = True
        '
        'EditListsButton
        '
        Me.EditListsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EditListsButton.Location = New System.Drawing.Point(760, 286)
        Me.EditListsButton.Name = "EditListsButton"
        Me.EditListsButton.Size = New System.Drawing.Size(75, 23)
        Me.EditListsButton.TabIndex = 6
        Me.EditListsButton.Text = "Edit in Excel"
        Me.EditListsButton.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 283)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(258, 13)
        Me.Label9.TabIndex = 5
        Me.Label9.Text = "Note: Lists are stored in Sheet1 of Excel template file."
        '
        'SheetsToCreateDataGrid
        '
        Me.SheetsToCreateDataGrid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SheetsToCreateDataGrid.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.SheetsToCreateDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SheetsToCreateDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SheetsToCreateNumber, Me.SheetsToCreateName})
        Me.SheetsToCreateDataGrid.Location = New System.Drawing.Point(568, 80)
        Me.SheetsToCreateDataGrid.Name = "SheetsToCreateDataGrid"
        Me.SheetsToCreateDataGrid.Size = New System.Drawing.Size(267, 200)
        Me.SheetsToCreateDataGrid.TabIndex = 2
        '
        'SheetsToCreateNumber
        '
        Me.SheetsToCreateNumber.HeaderText = "Number"
        Me.SheetsToCreateNumber.Name = "SheetsToCreateNumber"
        Me.SheetsToCreateNumber.Width = 50
        '
        'SheetsToCreateName
        '
        Me.SheetsToCreateName.HeaderText = "Name"
        Me.SheetsToCreateName.Name = "SheetsToCreateName"
        Me.SheetsToCreateName.Width = 200
        '
        'ViewsToCreateDataGrid
        '
        Me.ViewsToCreateDataGrid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ViewsToCreateDataGrid.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ViewsToCreateDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ViewsToCreateDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ViewsToCreateName, Me.ViewsToCreateLevel, Me.ViewsToCreateSubDiscipline, Me.ViewsToCreateTemplate1, Me.ViewsToCreateTemplate2, Me.ViewsToCreateTemplate3, Me.ViewsToCreateTemplate4, Me.ViewsToCreateViewType, Me.ViewsToCreatePlaceOnSheet})
        Me.ViewsToCreateDataGrid.Location = New System.Drawing.Point(6, 80)
        Me.ViewsToCreateDataGrid.Name = "ViewsToCreateDataGrid"
        Me.ViewsToCreateDataGrid.Size = New System.Drawing.Size(547, 200)
        Me.ViewsToCreateDataGrid.TabIndex = 1
        '
        'ViewsToCreateName
        '
        Me.ViewsToCreateName.HeaderText = "Name"
        Me.ViewsToCreateName.Name = "ViewsToCreateName"
        Me.ViewsToCreateName.Width = 200
        '
        'ViewsToCreateLevel
        '
        Me.ViewsToCreateLevel.HeaderText = "Level"
        Me.ViewsToCreateLevel.Name = "ViewsToCreateLevel"
        '
        'ViewsToCreateSubDiscipline
        '
        Me.ViewsToCreateSubDiscipline.HeaderText = "SubDiscipline"
        Me.ViewsToCreateSubDiscipline.Name = "ViewsToCreateSubDiscipline"
        '
        'ViewsToCreateTemplate1
        '
        Me.ViewsToCreateTemplate1.HeaderText = "ViewTemplate1"
        Me.ViewsToCreateTemplate1.Name = "ViewsToCreateTemplate1"
        '
        'ViewsToCreateTemplate2
        '
        Me.ViewsToCreateTemplate2.HeaderText = "ViewTemplate2"
        Me.ViewsToCreateTemplate2.Name = "ViewsToCreateTemplate2"
        '
        'ViewsToCreateTemplate3
        '
        Me.ViewsToCreateTemplate3.HeaderText = "ViewTemplate3"
        Me.ViewsToCreateTemplate3.Name = "ViewsToCreateTemplate3"
        '
        'ViewsToCreateTemplate4
        '
        Me.ViewsToCreateTemplate4.HeaderText = "ViewTemplate4"
        Me.ViewsToCreateTemplate4.Name = "ViewsToCreateTemplate4"
        '
        'ViewsToCreateViewType
        '
        Me.ViewsToCreateViewType.HeaderText = "View Type"
        Me.ViewsToCreateViewType.Items.AddRange(New Object() {"Plan", "Ceiling", "Drafting"})
        Me.ViewsToCreateViewType.Name = "ViewsToCreateViewType"
        Me.ViewsToCreateViewType.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ViewsToCreateViewType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'ViewsToCreatePlaceOnSheet
        '
        Me.ViewsToCreatePlaceOnSheet.HeaderText = "Place On Sheet #"
        Me.ViewsToCreatePlaceOnSheet.Name = "ViewsToCreatePlaceOnSheet"
        Me.ViewsToCreatePlaceOnSheet.Width = 120
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ClearButton)
        Me.GroupBox1.Controls.Add(Me.ManualRadioButton)
        Me.GroupBox1.Controls.Add(Me.GenerateRadioButton)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(353, 49)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "List Creation Mode"
        '
        'ClearButton
        '
        Me.ClearButton.Location = New System.Drawing.Point(277, 16)
        Me.ClearButton.Name = "ClearButton"
        Me.ClearButton.Size = New System.Drawing.Size(51, 23)
        Me.ClearButton.TabIndex = 2
        Me.ClearButton.Text = "Clear"
        Me.ClearButton.UseVisualStyleBackColor = True
        Me.ClearButton.Visible = False
        '
        'ManualRadioButton
        '
        Me.ManualRadioButton.AutoSize = True
        Me.ManualRadioButton.Location = New System.Drawing.Point(184, 19)
        Me.ManualRadioButton.Name = "ManualRadioButton"
        Me.ManualRadioButton.Size = New System.Drawing.Size(87, 17)
        Me.ManualRadioButton.TabIndex = 1
        Me.ManualRadioButton.Text = "Manual Input"
        Me.ManualRadioButton.UseVisualStyleBackColor = True
        '
        'GenerateRadioButton
        '
        Me.GenerateRadioButton.AutoSize = True
        Me.GenerateRadioButton.Checked = True
        Me.GenerateRadioButton.Location = New System.Drawing.Point(6, 19)
        Me.GenerateRadioButton.Name = "GenerateRadioButton"
        Me.GenerateRadioButton.Size = New System.Drawing.Size(139, 17)
        Me.GenerateRadioButton.TabIndex = 0
        Me.GenerateRadioButton.TabStop = True
        Me.GenerateRadioButton.Text = "Generate from Template"
        Me.GenerateRadioButton.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(565, 64)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(86, 13)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "Sheets to Create"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 64)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(81, 13)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "Views to Create"
        '
        'ViewAndSheetCreatorWEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(874, 539)
        Me.Controls.Add(Me.TabControl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(890, 578)
        Me.Name = "ViewAndSheetCreatorWEditor"
        Me.Text = "View and Sheet Creator"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.LevelDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ViewSheetsTemplateTabControl.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        CType(Me.ViewsPerProjectDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ViewsPerLevelDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        CType(Me.SheetsPerProjectDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SheetsPerLevelDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.SheetsToCreateDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ViewsToCreateDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
