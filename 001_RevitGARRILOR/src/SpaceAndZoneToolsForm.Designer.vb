<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SpaceAndZoneToolsForm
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
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SpaceAndZoneToolsForm))
        Me.CreateSpacesButton = New System.Windows.Forms.Button()
        Me.SpaceGroupBox = New System.Windows.Forms.GroupBox()
        Me.PurgeSpacesCheckBox = New System.Windows.Forms.CheckBox()
        Me.CopyArchitectRoomsRadio = New System.Windows.Forms.RadioButton()
        Me.SpacesAutoCreateRadioButton = New System.Windows.Forms.RadioButton()
        Me.ZoneGroupBox = New System.Windows.Forms.GroupBox()
        Me.UpdateZoneNamesButton = New System.Windows.Forms.Button()
        Me.DeleteDefaultZoneButton = New System.Windows.Forms.Button()
        Me.PurgeZonesCheckBox = New System.Windows.Forms.CheckBox()
        Me.CreateZonePerSpaceButton = New System.Windows.Forms.Button()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.LevelName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LevelID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LevelMapLabel = New System.Windows.Forms.Label()
        Me.WorksetLabel = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SetSpaceNumbers = New System.Windows.Forms.Button()
        Me.GenerateLevelIDsButton = New System.Windows.Forms.Button()
        Me.GenerateLevelsCheckBox = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SpaceGroupBox.SuspendLayout()
        Me.ZoneGroupBox.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'CreateSpacesButton
        '
        Me.CreateSpacesButton.Location = New System.Drawing.Point(151, 78)
        Me.CreateSpacesButton.Name = "CreateSpacesButton"
        Me.CreateSpacesButton.Size = New System.Drawing.Size(105, 24)
        Me.CreateSpacesButton.TabIndex = 0
        Me.CreateSpacesButton.Text = "Create Spaces"
        Me.CreateSpacesButton.UseVisualStyleBackColor = True
        '
        'SpaceGroupBox
        '
        Me.SpaceGroupBox.Controls.Add(Me.PurgeSpacesCheckBox)
        Me.SpaceGroupBox.Controls.Add(Me.CopyArchitectRoomsRadio)
        Me.SpaceGroupBox.Controls.Add(Me.CreateSpacesButton)
        Me.SpaceGroupBox.Controls.Add(Me.SpacesAutoCreateRadioButton)
        Me.SpaceGroupBox.Location = New System.Drawing.Point(41, 24)
        Me.SpaceGroupBox.Name = "SpaceGroupBox"
        Me.SpaceGroupBox.Size = New System.Drawing.Size(299, 119)
        Me.SpaceGroupBox.TabIndex = 1
        Me.SpaceGroupBox.TabStop = False
        Me.SpaceGroupBox.Text = "Space Creation"
        '
        'PurgeSpacesCheckBox
        '
        Me.PurgeSpacesCheckBox.AutoSize = True
        Me.PurgeSpacesCheckBox.Checked = True
        Me.PurgeSpacesCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.PurgeSpacesCheckBox.Location = New System.Drawing.Point(13, 83)
        Me.PurgeSpacesCheckBox.Name = "PurgeSpacesCheckBox"
        Me.PurgeSpacesCheckBox.Size = New System.Drawing.Size(132, 17)
        Me.PurgeSpacesCheckBox.TabIndex = 2
        Me.PurgeSpacesCheckBox.Text = "Purge Existing Spaces"
        Me.PurgeSpacesCheckBox.UseVisualStyleBackColor = True
        '
        'CopyArchitectRoomsRadio
        '
        Me.CopyArchitectRoomsRadio.AutoSize = True
        Me.CopyArchitectRoomsRadio.Checked = True
        Me.CopyArchitectRoomsRadio.Location = New System.Drawing.Point(27, 48)
        Me.CopyArchitectRoomsRadio.Name = "CopyArchitectRoomsRadio"
        Me.CopyArchitectRoomsRadio.Size = New System.Drawing.Size(193, 17)
        Me.CopyArchitectRoomsRadio.TabIndex = 1
        Me.CopyArchitectRoomsRadio.TabStop = True
        Me.CopyArchitectRoomsRadio.Text = "One Space/Linked Room or Space"
        Me.CopyArchitectRoomsRadio.UseVisualStyleBackColor = True
        '
        'SpacesAutoCreateRadioButton
        '
        Me.SpacesAutoCreateRadioButton.AutoSize = True
        Me.SpacesAutoCreateRadioButton.Location = New System.Drawing.Point(27, 25)
        Me.SpacesAutoCreateRadioButton.Name = "SpacesAutoCreateRadioButton"
        Me.SpacesAutoCreateRadioButton.Size = New System.Drawing.Size(144, 17)
        Me.SpacesAutoCreateRadioButton.TabIndex = 0
        Me.SpacesAutoCreateRadioButton.Text = "Auto Create for All Levels"
        Me.SpacesAutoCreateRadioButton.UseVisualStyleBackColor = True
        '
        'ZoneGroupBox
        '
        Me.ZoneGroupBox.Controls.Add(Me.UpdateZoneNamesButton)
        Me.ZoneGroupBox.Controls.Add(Me.DeleteDefaultZoneButton)
        Me.ZoneGroupBox.Controls.Add(Me.PurgeZonesCheckBox)
        Me.ZoneGroupBox.Controls.Add(Me.CreateZonePerSpaceButton)
        Me.ZoneGroupBox.Location = New System.Drawing.Point(346, 24)
        Me.ZoneGroupBox.Name = "ZoneGroupBox"
        Me.ZoneGroupBox.Size = New System.Drawing.Size(299, 438)
        Me.ZoneGroupBox.TabIndex = 2
        Me.ZoneGroupBox.TabStop = False
        Me.ZoneGroupBox.Text = "Energy Modelers: Zones"
        '
        'UpdateZoneNamesButton
        '
        Me.UpdateZoneNamesButton.Location = New System.Drawing.Point(13, 71)
        Me.UpdateZoneNamesButton.Name = "UpdateZoneNamesButton"
        Me.UpdateZoneNamesButton.Size = New System.Drawing.Size(273, 23)
        Me.UpdateZoneNamesButton.TabIndex = 8
        Me.UpdateZoneNamesButton.Text = "Update Zone Names to Match Space Number"
        Me.UpdateZoneNamesButton.UseVisualStyleBackColor = True
        '
        'DeleteDefaultZoneButton
        '
        Me.DeleteDefaultZoneButton.Location = New System.Drawing.Point(167, 100)
        Me.DeleteDefaultZoneButton.Name = "DeleteDefaultZoneButton"
        Me.DeleteDefaultZoneButton.Size = New System.Drawing.Size(119, 23)
        Me.DeleteDefaultZoneButton.TabIndex = 8
        Me.DeleteDefaultZoneButton.Text = "Delete Default Zone"
        Me.DeleteDefaultZoneButton.UseVisualStyleBackColor = True
        '
        'PurgeZonesCheckBox
        '
        Me.PurgeZonesCheckBox.AutoSize = True
        Me.PurgeZonesCheckBox.Checked = True
        Me.PurgeZonesCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.PurgeZonesCheckBox.Location = New System.Drawing.Point(13, 19)
        Me.PurgeZonesCheckBox.Name = "PurgeZonesCheckBox"
        Me.PurgeZonesCheckBox.Size = New System.Drawing.Size(126, 17)
        Me.PurgeZonesCheckBox.TabIndex = 1
        Me.PurgeZonesCheckBox.Text = "Purge Existing Zones"
        Me.PurgeZonesCheckBox.UseVisualStyleBackColor = True
        '
        'CreateZonePerSpaceButton
        '
        Me.CreateZonePerSpaceButton.Location = New System.Drawing.Point(13, 41)
        Me.CreateZonePerSpaceButton.Name = "CreateZonePerSpaceButton"
        Me.CreateZonePerSpaceButton.Size = New System.Drawing.Size(273, 24)
        Me.CreateZonePerSpaceButton.TabIndex = 0
        Me.CreateZonePerSpaceButton.Text = "Create One Zone/Space Copying Space Number"
        Me.CreateZonePerSpaceButton.UseVisualStyleBackColor = True
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.LevelName, Me.LevelID})
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridView1.DefaultCellStyle = DataGridViewCellStyle4
        Me.DataGridView1.Location = New System.Drawing.Point(45, 97)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.Size = New System.Drawing.Size(194, 171)
        Me.DataGridView1.TabIndex = 3
        Me.DataGridView1.Visible = False
        '
        'LevelName
        '
        Me.LevelName.HeaderText = "Level Name"
        Me.LevelName.Name = "LevelName"
        Me.LevelName.ReadOnly = True
        '
        'LevelID
        '
        Me.LevelID.HeaderText = "Level ID"
        Me.LevelID.Name = "LevelID"
        Me.LevelID.Width = 70
        '
        'LevelMapLabel
        '
        Me.LevelMapLabel.AutoSize = True
        Me.LevelMapLabel.Location = New System.Drawing.Point(39, 81)
        Me.LevelMapLabel.Name = "LevelMapLabel"
        Me.LevelMapLabel.Size = New System.Drawing.Size(106, 13)
        Me.LevelMapLabel.TabIndex = 4
        Me.LevelMapLabel.Text = "Level Name Mapper:"
        Me.LevelMapLabel.Visible = False
        '
        'WorksetLabel
        '
        Me.WorksetLabel.AutoSize = True
        Me.WorksetLabel.ForeColor = System.Drawing.Color.Red
        Me.WorksetLabel.Location = New System.Drawing.Point(202, 465)
        Me.WorksetLabel.Name = "WorksetLabel"
        Me.WorksetLabel.Size = New System.Drawing.Size(240, 13)
        Me.WorksetLabel.TabIndex = 3
        Me.WorksetLabel.Text = "Note: Elements will be created on active workset."
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(38, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(112, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "PROJECT SETUP:"
        '
        'SetSpaceNumbers
        '
        Me.SetSpaceNumbers.Location = New System.Drawing.Point(13, 19)
        Me.SetSpaceNumbers.Name = "SetSpaceNumbers"
        Me.SetSpaceNumbers.Size = New System.Drawing.Size(273, 23)
        Me.SetSpaceNumbers.TabIndex = 9
        Me.SetSpaceNumbers.Text = "Set Space Numbers from Energy Parameters"
        Me.SetSpaceNumbers.UseVisualStyleBackColor = True
        '
        'GenerateLevelIDsButton
        '
        Me.GenerateLevelIDsButton.Location = New System.Drawing.Point(57, 274)
        Me.GenerateLevelIDsButton.Name = "GenerateLevelIDsButton"
        Me.GenerateLevelIDsButton.Size = New System.Drawing.Size(229, 23)
        Me.GenerateLevelIDsButton.TabIndex = 9
        Me.GenerateLevelIDsButton.Text = "Set Space 'Energy Level ID' Parameters"
        Me.GenerateLevelIDsButton.UseVisualStyleBackColor = True
        Me.GenerateLevelIDsButton.Visible = False
        '
        'GenerateLevelsCheckBox
        '
        Me.GenerateLevelsCheckBox.AutoSize = True
        Me.GenerateLevelsCheckBox.Location = New System.Drawing.Point(13, 61)
        Me.GenerateLevelsCheckBox.Name = "GenerateLevelsCheckBox"
        Me.GenerateLevelsCheckBox.Size = New System.Drawing.Size(174, 17)
        Me.GenerateLevelsCheckBox.TabIndex = 10
        Me.GenerateLevelsCheckBox.Text = "Generate Level ID's for Spaces"
        Me.GenerateLevelsCheckBox.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.DataGridView1)
        Me.GroupBox1.Controls.Add(Me.GenerateLevelIDsButton)
        Me.GroupBox1.Controls.Add(Me.GenerateLevelsCheckBox)
        Me.GroupBox1.Controls.Add(Me.LevelMapLabel)
        Me.GroupBox1.Controls.Add(Me.SetSpaceNumbers)
        Me.GroupBox1.Location = New System.Drawing.Point(41, 155)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(299, 307)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Energy Modelers: Space Energy Parameters"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(135, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(151, 13)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "(Creates Parameters if Missing)"
        '
        'SpaceAndZoneToolsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(679, 486)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.WorksetLabel)
        Me.Controls.Add(Me.ZoneGroupBox)
        Me.Controls.Add(Me.SpaceGroupBox)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(695, 524)
        Me.Name = "SpaceAndZoneToolsForm"
        Me.Text = "Space and Zone Tools"
        Me.SpaceGroupBox.ResumeLayout(False)
        Me.SpaceGroupBox.PerformLayout()
        Me.ZoneGroupBox.ResumeLayout(False)
        Me.ZoneGroupBox.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CreateSpacesButton As System.Windows.Forms.Button
    Friend WithEvents SpaceGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents CopyArchitectRoomsRadio As System.Windows.Forms.RadioButton
    Friend WithEvents SpacesAutoCreateRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents PurgeSpacesCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ZoneGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents PurgeZonesCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents CreateZonePerSpaceButton As System.Windows.Forms.Button
    Friend WithEvents LevelMapLabel As System.Windows.Forms.Label
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents WorksetLabel As System.Windows.Forms.Label
    Friend WithEvents LevelName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LevelID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DeleteDefaultZoneButton As System.Windows.Forms.Button
    Friend WithEvents SetSpaceNumbers As System.Windows.Forms.Button
    Friend WithEvents GenerateLevelIDsButton As System.Windows.Forms.Button
    Friend WithEvents GenerateLevelsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents UpdateZoneNamesButton As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
