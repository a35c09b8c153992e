<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ManagePresets
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ManagePresets))
        Me.PresetsListBox = New System.Windows.Forms.ListBox()
        Me.CategoriesListBox = New System.Windows.Forms.ListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TemplateNameTextBox = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.IncludeParameterFilterCheckBox = New System.Windows.Forms.CheckBox()
        Me.RunFilterCheckBox = New System.Windows.Forms.CheckBox()
        Me.FilterByParamGroupBox = New System.Windows.Forms.GroupBox()
        Me.FilterParameterTextBox = New System.Windows.Forms.TextBox()
        Me.FilterByTypeRadioButton = New System.Windows.Forms.RadioButton()
        Me.FilterByEitherRadioButton = New System.Windows.Forms.RadioButton()
        Me.FilterByInstanceRadioButton = New System.Windows.Forms.RadioButton()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.FilterByCompareTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.FilterByValueTextBox = New System.Windows.Forms.TextBox()
        Me.DeleteButton = New System.Windows.Forms.Button()
        Me.SaveButton = New System.Windows.Forms.Button()
        Me.DontExistLabel = New System.Windows.Forms.Label()
        Me.PathLabel = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.FilterByParamGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'PresetsListBox
        '
        Me.PresetsListBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PresetsListBox.FormattingEnabled = True
        Me.PresetsListBox.Location = New System.Drawing.Point(26, 30)
        Me.PresetsListBox.Name = "PresetsListBox"
        Me.PresetsListBox.Size = New System.Drawing.Size(216, 290)
        Me.PresetsListBox.Sorted = True
        Me.PresetsListBox.TabIndex = 0
        '
        'CategoriesListBox
        '
        Me.CategoriesListBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CategoriesListBox.FormattingEnabled = True
        Me.CategoriesListBox.Location = New System.Drawing.Point(485, 30)
        Me.CategoriesListBox.Name = "CategoriesListBox"
        Me.CategoriesListBox.Size = New System.Drawing.Size(220, 199)
        Me.CategoriesListBox.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(23, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(76, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Saved Presets"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(482, 14)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(57, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Categories"
        '
        'TemplateNameTextBox
        '
        Me.TemplateNameTextBox.BackColor = System.Drawing.Color.LightYellow
        Me.TemplateNameTextBox.Location = New System.Drawing.Point(254, 30)
        Me.TemplateNameTextBox.Name = "TemplateNameTextBox"
        Me.TemplateNameTextBox.Size = New System.Drawing.Size(207, 20)
        Me.TemplateNameTextBox.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(251, 14)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(71, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Preset Name:"
        '
        'IncludeParameterFilterCheckBox
        '
        Me.IncludeParameterFilterCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.IncludeParameterFilterCheckBox.AutoSize = True
        Me.IncludeParameterFilterCheckBox.Location = New System.Drawing.Point(254, 188)
        Me.IncludeParameterFilterCheckBox.Name = "IncludeParameterFilterCheckBox"
        Me.IncludeParameterFilterCheckBox.Size = New System.Drawing.Size(137, 17)
        Me.IncludeParameterFilterCheckBox.TabIndex = 6
        Me.IncludeParameterFilterCheckBox.Text = "Include Parameter Filter"
        Me.ToolTip1.SetToolTip(Me.IncludeParameterFilterCheckBox, "Save parameter filter information with preset.  The filter will run automatically" & _
        " if the run option is selected or manually by applying afterwards.")
        Me.IncludeParameterFilterCheckBox.UseVisualStyleBackColor = True
        '
        'RunFilterCheckBox
        '
        Me.RunFilterCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RunFilterCheckBox.AutoSize = True
        Me.RunFilterCheckBox.Location = New System.Drawing.Point(254, 211)
        Me.RunFilterCheckBox.Name = "RunFilterCheckBox"
        Me.RunFilterCheckBox.Size = New System.Drawing.Size(122, 17)
        Me.RunFilterCheckBox.TabIndex = 7
        Me.RunFilterCheckBox.Text = "Run Parameter Filter"
        Me.ToolTip1.SetToolTip(Me.RunFilterCheckBox, "Will automatically filter the selected categories by the parameter value shown wh" & _
        "en this preset is selected.  Not using this option allows you to edit the filter" & _
        " before it is applied.")
        Me.RunFilterCheckBox.UseVisualStyleBackColor = True
        '
        'FilterByParamGroupBox
        '
        Me.FilterByParamGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilterByParamGroupBox.Controls.Add(Me.FilterParameterTextBox)
        Me.FilterByParamGroupBox.Controls.Add(Me.FilterByTypeRadioButton)
        Me.FilterByParamGroupBox.Controls.Add(Me.FilterByEitherRadioButton)
        Me.FilterByParamGroupBox.Controls.Add(Me.FilterByInstanceRadioButton)
        Me.FilterByParamGroupBox.Controls.Add(Me.Label5)
        Me.FilterByParamGroupBox.Controls.Add(Me.FilterByCompareTypeComboBox)
        Me.FilterByParamGroupBox.Controls.Add(Me.Label4)
        Me.FilterByParamGroupBox.Controls.Add(Me.FilterByValueTextBox)
        Me.FilterByParamGroupBox.Location = New System.Drawing.Point(254, 237)
        Me.FilterByParamGroupBox.Name = "FilterByParamGroupBox"
        Me.FilterByParamGroupBox.Size = New System.Drawing.Size(451, 83)
        Me.FilterByParamGroupBox.TabIndex = 37
        Me.FilterByParamGroupBox.TabStop = False
        Me.FilterByParamGroupBox.Text = "Filter by Parameter (Optional)"
        '
        'FilterParameterTextBox
        '
        Me.FilterParameterTextBox.Location = New System.Drawing.Point(81, 24)
        Me.FilterParameterTextBox.Name = "FilterParameterTextBox"
        Me.FilterParameterTextBox.Size = New System.Drawing.Size(253, 20)
        Me.FilterParameterTextBox.TabIndex = 39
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
        'FilterByValueTextBox
        '
        Me.FilterByValueTextBox.Location = New System.Drawing.Point(213, 51)
        Me.FilterByValueTextBox.Name = "FilterByValueTextBox"
        Me.FilterByValueTextBox.Size = New System.Drawing.Size(121, 20)
        Me.FilterByValueTextBox.TabIndex = 26
        '
        'DeleteButton
        '
        Me.DeleteButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DeleteButton.Location = New System.Drawing.Point(167, 328)
        Me.DeleteButton.Name = "DeleteButton"
        Me.DeleteButton.Size = New System.Drawing.Size(75, 23)
        Me.DeleteButton.TabIndex = 38
        Me.DeleteButton.Text = "Delete"
        Me.DeleteButton.UseVisualStyleBackColor = True
        '
        'SaveButton
        '
        Me.SaveButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SaveButton.Location = New System.Drawing.Point(576, 328)
        Me.SaveButton.Name = "SaveButton"
        Me.SaveButton.Size = New System.Drawing.Size(129, 23)
        Me.SaveButton.TabIndex = 39
        Me.SaveButton.Text = "Save Preset"
        Me.SaveButton.UseVisualStyleBackColor = True
        '
        'DontExistLabel
        '
        Me.DontExistLabel.AutoSize = True
        Me.DontExistLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DontExistLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.DontExistLabel.Location = New System.Drawing.Point(85, 77)
        Me.DontExistLabel.Name = "DontExistLabel"
        Me.DontExistLabel.Size = New System.Drawing.Size(576, 16)
        Me.DontExistLabel.TabIndex = 40
        Me.DontExistLabel.Text = "No Templates Exist.  Use the custom filter option of the Parameter Transformer to" & _
    " create presets."
        Me.DontExistLabel.Visible = False
        '
        'PathLabel
        '
        Me.PathLabel.AutoSize = True
        Me.PathLabel.Location = New System.Drawing.Point(23, 354)
        Me.PathLabel.Name = "PathLabel"
        Me.PathLabel.Size = New System.Drawing.Size(156, 13)
        Me.PathLabel.TabIndex = 41
        Me.PathLabel.Text = "Preset settings are saved here: "
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 7000
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.ReshowDelay = 100
        Me.ToolTip1.Tag = ""
        '
        'ManagePresets
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(727, 376)
        Me.Controls.Add(Me.PathLabel)
        Me.Controls.Add(Me.DontExistLabel)
        Me.Controls.Add(Me.SaveButton)
        Me.Controls.Add(Me.DeleteButton)
        Me.Controls.Add(Me.FilterByParamGroupBox)
        Me.Controls.Add(Me.RunFilterCheckBox)
        Me.Controls.Add(Me.IncludeParameterFilterCheckBox)
        Me.Controls.Add(Me.TemplateNameTextBox)
        Me.Controls.Add(Me.CategoriesListBox)
        Me.Controls.Add(Me.PresetsListBox)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(743, 400)
        Me.Name = "ManagePresets"
        Me.Text = "Manage Presets"
        Me.FilterByParamGroupBox.ResumeLayout(False)
        Me.FilterByParamGroupBox.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PresetsListBox As System.Windows.Forms.ListBox
    Friend WithEvents CategoriesListBox As System.Windows.Forms.ListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TemplateNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents IncludeParameterFilterCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents RunFilterCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents FilterByParamGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents FilterByTypeRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents FilterByEitherRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents FilterByInstanceRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents FilterByCompareTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents FilterByValueTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DeleteButton As System.Windows.Forms.Button
    Friend WithEvents SaveButton As System.Windows.Forms.Button
    Friend WithEvents FilterParameterTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DontExistLabel As System.Windows.Forms.Label
    Friend WithEvents PathLabel As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
