Imports System
Imports System.DateTime
Imports System.Collections.Generic


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DuplicateViewOptions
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.DuplicateRadioButton = New System.Windows.Forms.RadioButton()
        Me.DupWithDetailingRadioButton = New System.Windows.Forms.RadioButton()
        Me.DupAsDependentRadioButton = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.PrefixTextBox = New System.Windows.Forms.TextBox()
        Me.SuffixTextBox = New System.Windows.Forms.TextBox()
        Me.FindTextBox = New System.Windows.Forms.TextBox()
        Me.ReplaceWithTextBox = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.DuplicateButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.DupAsDependentRadioButton)
        Me.GroupBox1.Controls.Add(Me.DupWithDetailingRadioButton)
        Me.GroupBox1.Controls.Add(Me.DuplicateRadioButton)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(477, 53)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Duplication Type"
        '
        'DuplicateRadioButton
        '
        Me.DuplicateRadioButton.AutoSize = True
        Me.DuplicateRadioButton.Checked = True
        Me.DuplicateRadioButton.Location = New System.Drawing.Point(25, 19)
        Me.DuplicateRadioButton.Name = "DuplicateRadioButton"
        Me.DuplicateRadioButton.Size = New System.Drawing.Size(70, 17)
        Me.DuplicateRadioButton.TabIndex = 0
        Me.DuplicateRadioButton.TabStop = True
        Me.DuplicateRadioButton.Text = "Duplicate"
        Me.DuplicateRadioButton.UseVisualStyleBackColor = True
        '
        'DupWithDetailingRadioButton
        '
        Me.DupWithDetailingRadioButton.AutoSize = True
        Me.DupWithDetailingRadioButton.Location = New System.Drawing.Point(138, 19)
        Me.DupWithDetailingRadioButton.Name = "DupWithDetailingRadioButton"
        Me.DupWithDetailingRadioButton.Size = New System.Drawing.Size(136, 17)
        Me.DupWithDetailingRadioButton.TabIndex = 1
        Me.DupWithDetailingRadioButton.Text = "Duplicate with Detailing"
        Me.DupWithDetailingRadioButton.UseVisualStyleBackColor = True
        '
        'DupAsDependentRadioButton
        '
        Me.DupAsDependentRadioButton.AutoSize = True
        Me.DupAsDependentRadioButton.Location = New System.Drawing.Point(312, 19)
        Me.DupAsDependentRadioButton.Name = "DupAsDependentRadioButton"
        Me.DupAsDependentRadioButton.Size = New System.Drawing.Size(149, 17)
        Me.DupAsDependentRadioButton.TabIndex = 2
        Me.DupAsDependentRadioButton.Text = "Duplicate as a Dependent"
        Me.DupAsDependentRadioButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(21, 34)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Add Prefix:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(248, 34)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(58, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Add Suffix:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(49, 31)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(30, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Find:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(234, 31)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 13)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Replace with:"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ReplaceWithTextBox)
        Me.GroupBox2.Controls.Add(Me.FindTextBox)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 71)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(477, 66)
        Me.GroupBox2.TabIndex = 5
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Find and Replace in Duplicate View Name"
        '
        'PrefixTextBox
        '
        Me.PrefixTextBox.Location = New System.Drawing.Point(85, 31)
        Me.PrefixTextBox.Name = "PrefixTextBox"
        Me.PrefixTextBox.Size = New System.Drawing.Size(100, 20)
        Me.PrefixTextBox.TabIndex = 5
        '
        'SuffixTextBox
        '
        Me.SuffixTextBox.Location = New System.Drawing.Point(312, 31)
        Me.SuffixTextBox.Name = "SuffixTextBox"
        Me.SuffixTextBox.Size = New System.Drawing.Size(100, 20)
        Me.SuffixTextBox.TabIndex = 6
        '
        'FindTextBox
        '
        Me.FindTextBox.Location = New System.Drawing.Point(85, 28)
        Me.FindTextBox.Name = "FindTextBox"
        Me.FindTextBox.Size = New System.Drawing.Size(100, 20)
        Me.FindTextBox.TabIndex = 6
        '
        'ReplaceWithTextBox
        '
        Me.ReplaceWithTextBox.Location = New System.Drawing.Point(312, 28)
        Me.ReplaceWithTextBox.Name = "ReplaceWithTextBox"
        Me.ReplaceWithTextBox.Size = New System.Drawing.Size(100, 20)
        Me.ReplaceWithTextBox.TabIndex = 7
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.PrefixTextBox)
        Me.GroupBox3.Controls.Add(Me.SuffixTextBox)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 143)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(477, 70)
        Me.GroupBox3.TabIndex = 7
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Add Text to Duplicate View Name"
        '
        'DuplicateButton
        '
        Me.DuplicateButton.Location = New System.Drawing.Point(238, 233)
        Me.DuplicateButton.Name = "DuplicateButton"
        Me.DuplicateButton.Size = New System.Drawing.Size(186, 23)
        Me.DuplicateButton.TabIndex = 8
        Me.DuplicateButton.Text = "Duplicate"
        Me.DuplicateButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(97, 233)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 9
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'DuplicateViewOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(499, 272)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.DuplicateButton)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "DuplicateViewOptions"
        Me.Text = "Duplicate Selected Views"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents DupAsDependentRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents DupWithDetailingRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents DuplicateRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ReplaceWithTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FindTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PrefixTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SuffixTextBox As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents DuplicateButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton As System.Windows.Forms.Button
End Class
