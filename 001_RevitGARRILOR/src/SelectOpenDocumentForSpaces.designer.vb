<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectOpenDocumentForSpaces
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SelectOpenDocumentForSpaces))
        Me.DocumentListBox = New System.Windows.Forms.ListBox
        Me.SelectDocButton = New System.Windows.Forms.Button
        Me.CancelButton = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.SpaceRadioButton = New System.Windows.Forms.RadioButton
        Me.RoomRadioButton = New System.Windows.Forms.RadioButton
        Me.SpaceProgressBar = New System.Windows.Forms.ProgressBar
        Me.ProgressLabel = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'DocumentListBox
        '
        Me.DocumentListBox.FormattingEnabled = True
        Me.DocumentListBox.Location = New System.Drawing.Point(34, 129)
        Me.DocumentListBox.Name = "DocumentListBox"
        Me.DocumentListBox.Size = New System.Drawing.Size(214, 147)
        Me.DocumentListBox.TabIndex = 0
        '
        'SelectDocButton
        '
        Me.SelectDocButton.Location = New System.Drawing.Point(51, 282)
        Me.SelectDocButton.Name = "SelectDocButton"
        Me.SelectDocButton.Size = New System.Drawing.Size(73, 23)
        Me.SelectDocButton.TabIndex = 1
        Me.SelectDocButton.Text = "OK"
        Me.SelectDocButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(151, 282)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(73, 23)
        Me.CancelButton.TabIndex = 2
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(18, 113)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(230, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Select model or linked file with geometry to use."
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CheckBox1)
        Me.GroupBox1.Controls.Add(Me.SpaceRadioButton)
        Me.GroupBox1.Controls.Add(Me.RoomRadioButton)
        Me.GroupBox1.Location = New System.Drawing.Point(27, 15)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(220, 87)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Element Type to Copy From"
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Checked = True
        Me.CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox1.Location = New System.Drawing.Point(12, 64)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(182, 17)
        Me.CheckBox1.TabIndex = 7
        Me.CheckBox1.Text = "Create Spaces Only If Don't Exist"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'SpaceRadioButton
        '
        Me.SpaceRadioButton.AutoSize = True
        Me.SpaceRadioButton.Location = New System.Drawing.Point(25, 45)
        Me.SpaceRadioButton.Name = "SpaceRadioButton"
        Me.SpaceRadioButton.Size = New System.Drawing.Size(61, 17)
        Me.SpaceRadioButton.TabIndex = 1
        Me.SpaceRadioButton.Text = "Spaces"
        Me.SpaceRadioButton.UseVisualStyleBackColor = True
        '
        'RoomRadioButton
        '
        Me.RoomRadioButton.AutoSize = True
        Me.RoomRadioButton.Checked = True
        Me.RoomRadioButton.Location = New System.Drawing.Point(25, 22)
        Me.RoomRadioButton.Name = "RoomRadioButton"
        Me.RoomRadioButton.Size = New System.Drawing.Size(58, 17)
        Me.RoomRadioButton.TabIndex = 0
        Me.RoomRadioButton.TabStop = True
        Me.RoomRadioButton.Text = "Rooms"
        Me.RoomRadioButton.UseVisualStyleBackColor = True
        '
        'SpaceProgressBar
        '
        Me.SpaceProgressBar.Location = New System.Drawing.Point(13, 325)
        Me.SpaceProgressBar.Name = "SpaceProgressBar"
        Me.SpaceProgressBar.Size = New System.Drawing.Size(259, 12)
        Me.SpaceProgressBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.SpaceProgressBar.TabIndex = 5
        '
        'ProgressLabel
        '
        Me.ProgressLabel.AutoSize = True
        Me.ProgressLabel.Location = New System.Drawing.Point(13, 308)
        Me.ProgressLabel.Name = "ProgressLabel"
        Me.ProgressLabel.Size = New System.Drawing.Size(10, 13)
        Me.ProgressLabel.TabIndex = 6
        Me.ProgressLabel.Text = "."
        '
        'SelectOpenDocumentForSpaces
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(284, 343)
        Me.Controls.Add(Me.ProgressLabel)
        Me.Controls.Add(Me.SpaceProgressBar)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.SelectDocButton)
        Me.Controls.Add(Me.DocumentListBox)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "SelectOpenDocumentForSpaces"
        Me.Text = "Room/Space Copy"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DocumentListBox As System.Windows.Forms.ListBox
    Friend WithEvents SelectDocButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents SpaceRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents RoomRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents SpaceProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgressLabel As System.Windows.Forms.Label
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
End Class
