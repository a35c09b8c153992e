<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectOpenDocument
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SelectOpenDocument))
        Me.DocumentListBox = New System.Windows.Forms.ListBox()
        Me.SelectDocButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.WindowLabel = New System.Windows.Forms.Label()
        Me.WindowComboBox = New System.Windows.Forms.ComboBox()
        Me.WindowCheckBox = New System.Windows.Forms.CheckBox()
        Me.PanelCheckBox = New System.Windows.Forms.CheckBox()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.SuspendLayout()
        '
        'DocumentListBox
        '
        Me.DocumentListBox.FormattingEnabled = True
        Me.DocumentListBox.Location = New System.Drawing.Point(34, 73)
        Me.DocumentListBox.Name = "DocumentListBox"
        Me.DocumentListBox.Size = New System.Drawing.Size(294, 147)
        Me.DocumentListBox.TabIndex = 0
        '
        'SelectDocButton
        '
        Me.SelectDocButton.Location = New System.Drawing.Point(86, 271)
        Me.SelectDocButton.Name = "SelectDocButton"
        Me.SelectDocButton.Size = New System.Drawing.Size(73, 23)
        Me.SelectDocButton.TabIndex = 1
        Me.SelectDocButton.Text = "OK"
        Me.SelectDocButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(186, 271)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(73, 23)
        Me.CancelButton.TabIndex = 2
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(18, 57)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(230, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Select model or linked file with geometry to use."
        '
        'WindowLabel
        '
        Me.WindowLabel.AutoSize = True
        Me.WindowLabel.Location = New System.Drawing.Point(36, 36)
        Me.WindowLabel.Name = "WindowLabel"
        Me.WindowLabel.Size = New System.Drawing.Size(114, 13)
        Me.WindowLabel.TabIndex = 5
        Me.WindowLabel.Text = "Window Type To Use:"
        Me.WindowLabel.Visible = False
        '
        'WindowComboBox
        '
        Me.WindowComboBox.DropDownWidth = 300
        Me.WindowComboBox.FormattingEnabled = True
        Me.WindowComboBox.Location = New System.Drawing.Point(151, 32)
        Me.WindowComboBox.Name = "WindowComboBox"
        Me.WindowComboBox.Size = New System.Drawing.Size(177, 21)
        Me.WindowComboBox.TabIndex = 6
        Me.WindowComboBox.Visible = False
        '
        'WindowCheckBox
        '
        Me.WindowCheckBox.AutoSize = True
        Me.WindowCheckBox.Checked = True
        Me.WindowCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.WindowCheckBox.Location = New System.Drawing.Point(34, 9)
        Me.WindowCheckBox.Name = "WindowCheckBox"
        Me.WindowCheckBox.Size = New System.Drawing.Size(97, 17)
        Me.WindowCheckBox.TabIndex = 7
        Me.WindowCheckBox.Text = "Copy Windows"
        Me.WindowCheckBox.UseVisualStyleBackColor = True
        Me.WindowCheckBox.Visible = False
        '
        'PanelCheckBox
        '
        Me.PanelCheckBox.AutoSize = True
        Me.PanelCheckBox.Location = New System.Drawing.Point(183, 9)
        Me.PanelCheckBox.Name = "PanelCheckBox"
        Me.PanelCheckBox.Size = New System.Drawing.Size(145, 17)
        Me.PanelCheckBox.TabIndex = 8
        Me.PanelCheckBox.Text = "Copy Curtain Wall Panels"
        Me.PanelCheckBox.UseVisualStyleBackColor = True
        Me.PanelCheckBox.Visible = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(34, 227)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(294, 16)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar1.TabIndex = 9
        Me.ProgressBar1.Visible = False
        '
        'SelectOpenDocument
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(368, 317)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.PanelCheckBox)
        Me.Controls.Add(Me.WindowCheckBox)
        Me.Controls.Add(Me.WindowComboBox)
        Me.Controls.Add(Me.WindowLabel)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.SelectDocButton)
        Me.Controls.Add(Me.DocumentListBox)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "SelectOpenDocument"
        Me.Text = "Ray Cast Move"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DocumentListBox As System.Windows.Forms.ListBox
    Friend WithEvents SelectDocButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents WindowLabel As System.Windows.Forms.Label
    Friend WithEvents WindowComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents WindowCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents PanelCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
End Class
