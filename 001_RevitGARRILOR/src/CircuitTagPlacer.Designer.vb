<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CircuitTagPlacer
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CircuitTagPlacer))
        Me.VerticalOffset = New System.Windows.Forms.TextBox()
        Me.HorizontalOffset = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PlaceTagsButton = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.UntaggedOnlyCheckBox = New System.Windows.Forms.CheckBox()
        Me.FamilyTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'VerticalOffset
        '
        Me.VerticalOffset.Location = New System.Drawing.Point(173, 60)
        Me.VerticalOffset.Name = "VerticalOffset"
        Me.VerticalOffset.Size = New System.Drawing.Size(55, 20)
        Me.VerticalOffset.TabIndex = 0
        Me.VerticalOffset.Text = "2.1"
        '
        'HorizontalOffset
        '
        Me.HorizontalOffset.Location = New System.Drawing.Point(173, 85)
        Me.HorizontalOffset.Name = "HorizontalOffset"
        Me.HorizontalOffset.Size = New System.Drawing.Size(55, 20)
        Me.HorizontalOffset.TabIndex = 1
        Me.HorizontalOffset.Text = "0"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(67, 63)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Vertical Offset (ft)"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(67, 88)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Horizontal Offset (ft)"
        '
        'PlaceTagsButton
        '
        Me.PlaceTagsButton.Location = New System.Drawing.Point(128, 162)
        Me.PlaceTagsButton.Name = "PlaceTagsButton"
        Me.PlaceTagsButton.Size = New System.Drawing.Size(75, 23)
        Me.PlaceTagsButton.TabIndex = 4
        Me.PlaceTagsButton.Text = "Place Tags"
        Me.PlaceTagsButton.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(105, 115)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(125, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "(Note: Use decimal only.)"
        '
        'UntaggedOnlyCheckBox
        '
        Me.UntaggedOnlyCheckBox.AutoSize = True
        Me.UntaggedOnlyCheckBox.Location = New System.Drawing.Point(70, 137)
        Me.UntaggedOnlyCheckBox.Name = "UntaggedOnlyCheckBox"
        Me.UntaggedOnlyCheckBox.Size = New System.Drawing.Size(163, 17)
        Me.UntaggedOnlyCheckBox.TabIndex = 6
        Me.UntaggedOnlyCheckBox.Text = "Tag only untagged elements."
        Me.UntaggedOnlyCheckBox.UseVisualStyleBackColor = True
        '
        'FamilyTypeComboBox
        '
        Me.FamilyTypeComboBox.FormattingEnabled = True
        Me.FamilyTypeComboBox.Location = New System.Drawing.Point(93, 24)
        Me.FamilyTypeComboBox.Name = "FamilyTypeComboBox"
        Me.FamilyTypeComboBox.Size = New System.Drawing.Size(208, 21)
        Me.FamilyTypeComboBox.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(32, 27)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Tag Type"
        '
        'CircuitTagPlacer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(335, 206)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.FamilyTypeComboBox)
        Me.Controls.Add(Me.UntaggedOnlyCheckBox)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.PlaceTagsButton)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.HorizontalOffset)
        Me.Controls.Add(Me.VerticalOffset)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "CircuitTagPlacer"
        Me.Text = "Electrical Fixture Circuit Tagger"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents VerticalOffset As System.Windows.Forms.TextBox
    Friend WithEvents HorizontalOffset As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PlaceTagsButton As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents UntaggedOnlyCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents FamilyTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
End Class
