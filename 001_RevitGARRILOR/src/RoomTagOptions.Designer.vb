<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RoomTagOptions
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
        Me.RoomTagTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TagHostRoomsRadioButton = New System.Windows.Forms.RadioButton()
        Me.TagLinkedRoomsRadioButton = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.PurgeExistingRadioButton = New System.Windows.Forms.RadioButton()
        Me.TagAllNotTaggedRadioButton = New System.Windows.Forms.RadioButton()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'RoomTagTypeComboBox
        '
        Me.RoomTagTypeComboBox.FormattingEnabled = True
        Me.RoomTagTypeComboBox.Location = New System.Drawing.Point(101, 17)
        Me.RoomTagTypeComboBox.Name = "RoomTagTypeComboBox"
        Me.RoomTagTypeComboBox.Size = New System.Drawing.Size(344, 21)
        Me.RoomTagTypeComboBox.Sorted = True
        Me.RoomTagTypeComboBox.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(31, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Tag Type"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TagHostRoomsRadioButton)
        Me.GroupBox1.Controls.Add(Me.TagLinkedRoomsRadioButton)
        Me.GroupBox1.Location = New System.Drawing.Point(34, 44)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(411, 47)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Rooms Source"
        '
        'TagHostRoomsRadioButton
        '
        Me.TagHostRoomsRadioButton.AutoSize = True
        Me.TagHostRoomsRadioButton.Location = New System.Drawing.Point(217, 19)
        Me.TagHostRoomsRadioButton.Name = "TagHostRoomsRadioButton"
        Me.TagHostRoomsRadioButton.Size = New System.Drawing.Size(137, 17)
        Me.TagHostRoomsRadioButton.TabIndex = 1
        Me.TagHostRoomsRadioButton.Text = "Tag Host Model Rooms"
        Me.TagHostRoomsRadioButton.UseVisualStyleBackColor = True
        '
        'TagLinkedRoomsRadioButton
        '
        Me.TagLinkedRoomsRadioButton.AutoSize = True
        Me.TagLinkedRoomsRadioButton.Checked = True
        Me.TagLinkedRoomsRadioButton.Location = New System.Drawing.Point(32, 19)
        Me.TagLinkedRoomsRadioButton.Name = "TagLinkedRoomsRadioButton"
        Me.TagLinkedRoomsRadioButton.Size = New System.Drawing.Size(147, 17)
        Me.TagLinkedRoomsRadioButton.TabIndex = 0
        Me.TagLinkedRoomsRadioButton.TabStop = True
        Me.TagLinkedRoomsRadioButton.Text = "Tag Linked Model Rooms"
        Me.TagLinkedRoomsRadioButton.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.PurgeExistingRadioButton)
        Me.GroupBox2.Controls.Add(Me.TagAllNotTaggedRadioButton)
        Me.GroupBox2.Location = New System.Drawing.Point(34, 107)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(411, 47)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Existing Tags"
        '
        'PurgeExistingRadioButton
        '
        Me.PurgeExistingRadioButton.AutoSize = True
        Me.PurgeExistingRadioButton.Checked = True
        Me.PurgeExistingRadioButton.Location = New System.Drawing.Point(32, 19)
        Me.PurgeExistingRadioButton.Name = "PurgeExistingRadioButton"
        Me.PurgeExistingRadioButton.Size = New System.Drawing.Size(119, 17)
        Me.PurgeExistingRadioButton.TabIndex = 1
        Me.PurgeExistingRadioButton.TabStop = True
        Me.PurgeExistingRadioButton.Text = "Purge Existing Tags"
        Me.PurgeExistingRadioButton.UseVisualStyleBackColor = True
        '
        'TagAllNotTaggedRadioButton
        '
        Me.TagAllNotTaggedRadioButton.AutoSize = True
        Me.TagAllNotTaggedRadioButton.Enabled = False
        Me.TagAllNotTaggedRadioButton.Location = New System.Drawing.Point(217, 19)
        Me.TagAllNotTaggedRadioButton.Name = "TagAllNotTaggedRadioButton"
        Me.TagAllNotTaggedRadioButton.Size = New System.Drawing.Size(118, 17)
        Me.TagAllNotTaggedRadioButton.TabIndex = 0
        Me.TagAllNotTaggedRadioButton.Text = "Tag All Not Tagged"
        Me.TagAllNotTaggedRadioButton.UseVisualStyleBackColor = True
        '
        'OKButton
        '
        Me.OKButton.Location = New System.Drawing.Point(259, 180)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(75, 23)
        Me.OKButton.TabIndex = 4
        Me.OKButton.Text = "OK"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(128, 180)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 5
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'RoomTagOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(472, 227)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.RoomTagTypeComboBox)
        Me.Name = "RoomTagOptions"
        Me.Text = "Room Tag Options"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RoomTagTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TagHostRoomsRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents TagLinkedRoomsRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents PurgeExistingRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents TagAllNotTaggedRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton As System.Windows.Forms.Button
End Class
