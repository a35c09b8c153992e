<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FamilyParamFixer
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
        Me.ScheduleTypeListBox = New System.Windows.Forms.ListBox()
        Me.ParameterListBox = New System.Windows.Forms.ListBox()
        Me.SetParametersButton = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.ElecConnectorCheckBox = New System.Windows.Forms.CheckBox()
        Me.PurgeCheckBox = New System.Windows.Forms.CheckBox()
        Me.FamilyNameBox = New System.Windows.Forms.TextBox()
        Me.ReplaceParameterCheckBox = New System.Windows.Forms.CheckBox()
        Me.SelectFolderButton = New System.Windows.Forms.Button()
        Me.ExportParamsButton = New System.Windows.Forms.Button()
        Me.SPFilePathBox = New System.Windows.Forms.TextBox()
        Me.ParamsFromFileButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ScheduleTypeListBox
        '
        Me.ScheduleTypeListBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ScheduleTypeListBox.FormattingEnabled = True
        Me.ScheduleTypeListBox.HorizontalScrollbar = True
        Me.ScheduleTypeListBox.Location = New System.Drawing.Point(31, 69)
        Me.ScheduleTypeListBox.Name = "ScheduleTypeListBox"
        Me.ScheduleTypeListBox.Size = New System.Drawing.Size(254, 329)
        Me.ScheduleTypeListBox.Sorted = True
        Me.ScheduleTypeListBox.TabIndex = 0
        '
        'ParameterListBox
        '
        Me.ParameterListBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ParameterListBox.ForeColor = System.Drawing.Color.Black
        Me.ParameterListBox.FormattingEnabled = True
        Me.ParameterListBox.Location = New System.Drawing.Point(325, 69)
        Me.ParameterListBox.Name = "ParameterListBox"
        Me.ParameterListBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ParameterListBox.Size = New System.Drawing.Size(287, 303)
        Me.ParameterListBox.Sorted = True
        Me.ParameterListBox.TabIndex = 1
        '
        'SetParametersButton
        '
        Me.SetParametersButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.SetParametersButton.Location = New System.Drawing.Point(176, 478)
        Me.SetParametersButton.Name = "SetParametersButton"
        Me.SetParametersButton.Size = New System.Drawing.Size(183, 23)
        Me.SetParametersButton.TabIndex = 2
        Me.SetParametersButton.Text = "Set Family Parameters"
        Me.SetParametersButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(28, 53)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(79, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Schedule Type"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(322, 53)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(108, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Schedule Parameters"
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.CancelButton.Location = New System.Drawing.Point(377, 478)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(91, 23)
        Me.CancelButton.TabIndex = 5
        Me.CancelButton.Text = "Cancel Process"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(189, 5)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(266, 20)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Select Schedule Type for Family"
        '
        'Label4
        '
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(173, 436)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(295, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "To add schedule types or parameters, edit the Excel file here:"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(173, 453)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(159, 13)
        Me.LinkLabel1.TabIndex = 8
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Click to open network location..."
        '
        'ElecConnectorCheckBox
        '
        Me.ElecConnectorCheckBox.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ElecConnectorCheckBox.AutoSize = True
        Me.ElecConnectorCheckBox.Checked = True
        Me.ElecConnectorCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ElecConnectorCheckBox.Location = New System.Drawing.Point(251, 414)
        Me.ElecConnectorCheckBox.Name = "ElecConnectorCheckBox"
        Me.ElecConnectorCheckBox.Size = New System.Drawing.Size(133, 17)
        Me.ElecConnectorCheckBox.TabIndex = 9
        Me.ElecConnectorCheckBox.TabStop = False
        Me.ElecConnectorCheckBox.Text = "Set up Elec Connector"
        Me.ElecConnectorCheckBox.UseVisualStyleBackColor = True
        '
        'PurgeCheckBox
        '
        Me.PurgeCheckBox.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.PurgeCheckBox.AutoSize = True
        Me.PurgeCheckBox.Location = New System.Drawing.Point(92, 414)
        Me.PurgeCheckBox.Name = "PurgeCheckBox"
        Me.PurgeCheckBox.Size = New System.Drawing.Size(149, 17)
        Me.PurgeCheckBox.TabIndex = 10
        Me.PurgeCheckBox.TabStop = False
        Me.PurgeCheckBox.Text = "Purge Existing Parameters"
        Me.PurgeCheckBox.UseVisualStyleBackColor = True
        '
        'FamilyNameBox
        '
        Me.FamilyNameBox.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.FamilyNameBox.Enabled = False
        Me.FamilyNameBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FamilyNameBox.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.FamilyNameBox.Location = New System.Drawing.Point(191, 27)
        Me.FamilyNameBox.Name = "FamilyNameBox"
        Me.FamilyNameBox.Size = New System.Drawing.Size(262, 20)
        Me.FamilyNameBox.TabIndex = 12
        Me.FamilyNameBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ReplaceParameterCheckBox
        '
        Me.ReplaceParameterCheckBox.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ReplaceParameterCheckBox.AutoSize = True
        Me.ReplaceParameterCheckBox.Location = New System.Drawing.Point(391, 414)
        Me.ReplaceParameterCheckBox.Name = "ReplaceParameterCheckBox"
        Me.ReplaceParameterCheckBox.Size = New System.Drawing.Size(169, 17)
        Me.ReplaceParameterCheckBox.TabIndex = 13
        Me.ReplaceParameterCheckBox.TabStop = False
        Me.ReplaceParameterCheckBox.Text = "Replace Matching Parameters"
        Me.ReplaceParameterCheckBox.UseVisualStyleBackColor = True
        '
        'SelectFolderButton
        '
        Me.SelectFolderButton.Location = New System.Drawing.Point(92, 25)
        Me.SelectFolderButton.Name = "SelectFolderButton"
        Me.SelectFolderButton.Size = New System.Drawing.Size(75, 23)
        Me.SelectFolderButton.TabIndex = 14
        Me.SelectFolderButton.Text = "Select folder"
        Me.SelectFolderButton.UseVisualStyleBackColor = True
        Me.SelectFolderButton.Visible = False
        '
        'ExportParamsButton
        '
        Me.ExportParamsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExportParamsButton.Location = New System.Drawing.Point(473, 24)
        Me.ExportParamsButton.Name = "ExportParamsButton"
        Me.ExportParamsButton.Size = New System.Drawing.Size(135, 23)
        Me.ExportParamsButton.TabIndex = 16
        Me.ExportParamsButton.Text = "Extract Existing Params"
        Me.ExportParamsButton.UseVisualStyleBackColor = True
        '
        'SPFilePathBox
        '
        Me.SPFilePathBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SPFilePathBox.Enabled = False
        Me.SPFilePathBox.Location = New System.Drawing.Point(420, 378)
        Me.SPFilePathBox.Name = "SPFilePathBox"
        Me.SPFilePathBox.Size = New System.Drawing.Size(192, 20)
        Me.SPFilePathBox.TabIndex = 19
        Me.SPFilePathBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ParamsFromFileButton
        '
        Me.ParamsFromFileButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ParamsFromFileButton.Location = New System.Drawing.Point(325, 378)
        Me.ParamsFromFileButton.Name = "ParamsFromFileButton"
        Me.ParamsFromFileButton.Size = New System.Drawing.Size(89, 23)
        Me.ParamsFromFileButton.TabIndex = 18
        Me.ParamsFromFileButton.Text = "From SP File:"
        Me.ParamsFromFileButton.UseVisualStyleBackColor = True
        '
        'FamilyParamFixer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(652, 515)
        Me.ControlBox = False
        Me.Controls.Add(Me.SPFilePathBox)
        Me.Controls.Add(Me.ParamsFromFileButton)
        Me.Controls.Add(Me.ExportParamsButton)
        Me.Controls.Add(Me.SelectFolderButton)
        Me.Controls.Add(Me.ReplaceParameterCheckBox)
        Me.Controls.Add(Me.FamilyNameBox)
        Me.Controls.Add(Me.PurgeCheckBox)
        Me.Controls.Add(Me.ElecConnectorCheckBox)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.SetParametersButton)
        Me.Controls.Add(Me.ParameterListBox)
        Me.Controls.Add(Me.ScheduleTypeListBox)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Name = "FamilyParamFixer"
        Me.Text = "Family Parameter Scheduler"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ScheduleTypeListBox As System.Windows.Forms.ListBox
    Friend WithEvents ParameterListBox As System.Windows.Forms.ListBox
    Friend WithEvents SetParametersButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents ElecConnectorCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents PurgeCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents FamilyNameBox As System.Windows.Forms.TextBox
    Friend WithEvents ReplaceParameterCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SelectFolderButton As System.Windows.Forms.Button
    Friend WithEvents ExportParamsButton As System.Windows.Forms.Button
    Friend WithEvents SPFilePathBox As System.Windows.Forms.TextBox
    Friend WithEvents ParamsFromFileButton As System.Windows.Forms.Button
End Class
