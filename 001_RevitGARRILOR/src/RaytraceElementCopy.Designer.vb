<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RaytraceElementCopy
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RaytraceElementCopy))
        Me.DocumentListBox = New System.Windows.Forms.ListBox()
        Me.SelectDocButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.WindowLabel = New System.Windows.Forms.Label()
        Me.WindowComboBox = New System.Windows.Forms.ComboBox()
        Me.WindowCheckBox = New System.Windows.Forms.CheckBox()
        Me.PanelCheckBox = New System.Windows.Forms.CheckBox()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ToleranceTextBox = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CurtainPanelListBox = New System.Windows.Forms.ListBox()
        Me.WindowTypeListBox = New System.Windows.Forms.ListBox()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'DocumentListBox
        '
        Me.DocumentListBox.FormattingEnabled = True
        Me.DocumentListBox.Location = New System.Drawing.Point(16, 33)
        Me.DocumentListBox.Name = "DocumentListBox"
        Me.DocumentListBox.Size = New System.Drawing.Size(428, 82)
        Me.DocumentListBox.TabIndex = 0
        '
        'SelectDocButton
        '
        Me.SelectDocButton.Location = New System.Drawing.Point(165, 416)
        Me.SelectDocButton.Name = "SelectDocButton"
        Me.SelectDocButton.Size = New System.Drawing.Size(73, 23)
        Me.SelectDocButton.TabIndex = 1
        Me.SelectDocButton.Text = "OK"
        Me.SelectDocButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(260, 416)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(73, 23)
        Me.CancelButton.TabIndex = 2
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(230, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Select model or linked file with geometry to use."
        '
        'WindowLabel
        '
        Me.WindowLabel.AutoSize = True
        Me.WindowLabel.Location = New System.Drawing.Point(25, 342)
        Me.WindowLabel.Name = "WindowLabel"
        Me.WindowLabel.Size = New System.Drawing.Size(139, 13)
        Me.WindowLabel.TabIndex = 5
        Me.WindowLabel.Text = "New Window Type To Use:"
        Me.WindowLabel.Visible = False
        '
        'WindowComboBox
        '
        Me.WindowComboBox.DropDownWidth = 300
        Me.WindowComboBox.FormattingEnabled = True
        Me.WindowComboBox.Location = New System.Drawing.Point(170, 339)
        Me.WindowComboBox.Name = "WindowComboBox"
        Me.WindowComboBox.Size = New System.Drawing.Size(315, 21)
        Me.WindowComboBox.TabIndex = 6
        Me.WindowComboBox.Visible = False
        '
        'WindowCheckBox
        '
        Me.WindowCheckBox.AutoSize = True
        Me.WindowCheckBox.Checked = True
        Me.WindowCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.WindowCheckBox.Location = New System.Drawing.Point(16, 121)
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
        Me.PanelCheckBox.Checked = True
        Me.PanelCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.PanelCheckBox.Location = New System.Drawing.Point(248, 121)
        Me.PanelCheckBox.Name = "PanelCheckBox"
        Me.PanelCheckBox.Size = New System.Drawing.Size(145, 17)
        Me.PanelCheckBox.TabIndex = 8
        Me.PanelCheckBox.Text = "Copy Curtain Wall Panels"
        Me.PanelCheckBox.UseVisualStyleBackColor = True
        Me.PanelCheckBox.Visible = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(24, 385)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(461, 16)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar1.TabIndex = 9
        Me.ProgressBar1.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.ToleranceTextBox)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.CurtainPanelListBox)
        Me.GroupBox1.Controls.Add(Me.WindowTypeListBox)
        Me.GroupBox1.Controls.Add(Me.DocumentListBox)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.PanelCheckBox)
        Me.GroupBox1.Controls.Add(Me.WindowCheckBox)
        Me.GroupBox1.Location = New System.Drawing.Point(27, 20)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(461, 313)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Source Elements"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(44, 292)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(128, 13)
        Me.Label4.TabIndex = 16
        Me.Label4.Text = "model if they do not copy."
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(13, 277)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(429, 13)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "Note: Not all curtain wall panels are compatible.  Try changing the panel type in" & _
            " the linked"
        '
        'ToleranceTextBox
        '
        Me.ToleranceTextBox.Location = New System.Drawing.Point(270, 249)
        Me.ToleranceTextBox.Name = "ToleranceTextBox"
        Me.ToleranceTextBox.Size = New System.Drawing.Size(100, 20)
        Me.ToleranceTextBox.TabIndex = 14
        Me.ToleranceTextBox.Text = "1"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 252)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(251, 13)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Allowable tolerance (ft. from linked wall to new wall):"
        '
        'CurtainPanelListBox
        '
        Me.CurtainPanelListBox.FormattingEnabled = True
        Me.CurtainPanelListBox.Location = New System.Drawing.Point(273, 144)
        Me.CurtainPanelListBox.Name = "CurtainPanelListBox"
        Me.CurtainPanelListBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.CurtainPanelListBox.Size = New System.Drawing.Size(171, 95)
        Me.CurtainPanelListBox.Sorted = True
        Me.CurtainPanelListBox.TabIndex = 10
        Me.CurtainPanelListBox.TabStop = False
        '
        'WindowTypeListBox
        '
        Me.WindowTypeListBox.FormattingEnabled = True
        Me.WindowTypeListBox.Location = New System.Drawing.Point(38, 144)
        Me.WindowTypeListBox.Name = "WindowTypeListBox"
        Me.WindowTypeListBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.WindowTypeListBox.Size = New System.Drawing.Size(173, 95)
        Me.WindowTypeListBox.Sorted = True
        Me.WindowTypeListBox.TabIndex = 9
        Me.WindowTypeListBox.TabStop = False
        '
        'RaytraceElementCopy
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(512, 451)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.WindowComboBox)
        Me.Controls.Add(Me.WindowLabel)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.SelectDocButton)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "RaytraceElementCopy"
        Me.Text = "Ray Cast Element Copy"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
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
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents CurtainPanelListBox As System.Windows.Forms.ListBox
    Friend WithEvents WindowTypeListBox As System.Windows.Forms.ListBox
    Friend WithEvents ToleranceTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
