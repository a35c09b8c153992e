<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LicenseInfoForm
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
    Friend WithEvents IsRegisteredLabel As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LicenseInfoForm))
        Me.IsRegisteredLabel = New System.Windows.Forms.Label()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.NotRegisteredLabel = New System.Windows.Forms.Label()
        Me.PurchaseButton = New System.Windows.Forms.Button()
        Me.RequestCodeButton = New System.Windows.Forms.Button()
        Me.ActivateRegistrationButton = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.RegCodeLabel = New System.Windows.Forms.Label()
        Me.RegCodeEntry = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'IsRegisteredLabel
        '
        Me.IsRegisteredLabel.AutoSize = True
        Me.IsRegisteredLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IsRegisteredLabel.Location = New System.Drawing.Point(138, 89)
        Me.IsRegisteredLabel.Name = "IsRegisteredLabel"
        Me.IsRegisteredLabel.Size = New System.Drawing.Size(217, 20)
        Me.IsRegisteredLabel.TabIndex = 0
        Me.IsRegisteredLabel.Text = "This product is registered."
        Me.IsRegisteredLabel.Visible = False
        '
        'CloseButton
        '
        Me.CloseButton.Location = New System.Drawing.Point(289, 194)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 1
        Me.CloseButton.Text = "Close"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'NotRegisteredLabel
        '
        Me.NotRegisteredLabel.AutoSize = True
        Me.NotRegisteredLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NotRegisteredLabel.Location = New System.Drawing.Point(92, 20)
        Me.NotRegisteredLabel.Name = "NotRegisteredLabel"
        Me.NotRegisteredLabel.Size = New System.Drawing.Size(330, 20)
        Me.NotRegisteredLabel.TabIndex = 2
        Me.NotRegisteredLabel.Text = "This software is not currently registered."
        '
        'PurchaseButton
        '
        Me.PurchaseButton.Location = New System.Drawing.Point(318, 63)
        Me.PurchaseButton.Name = "PurchaseButton"
        Me.PurchaseButton.Size = New System.Drawing.Size(178, 23)
        Me.PurchaseButton.TabIndex = 3
        Me.PurchaseButton.Text = "Purchase License"
        Me.PurchaseButton.UseVisualStyleBackColor = True
        '
        'RequestCodeButton
        '
        Me.RequestCodeButton.Location = New System.Drawing.Point(318, 113)
        Me.RequestCodeButton.Name = "RequestCodeButton"
        Me.RequestCodeButton.Size = New System.Drawing.Size(178, 23)
        Me.RequestCodeButton.TabIndex = 4
        Me.RequestCodeButton.Text = "Request Registration Number"
        Me.RequestCodeButton.UseVisualStyleBackColor = True
        '
        'ActivateRegistrationButton
        '
        Me.ActivateRegistrationButton.Location = New System.Drawing.Point(150, 194)
        Me.ActivateRegistrationButton.Name = "ActivateRegistrationButton"
        Me.ActivateRegistrationButton.Size = New System.Drawing.Size(133, 23)
        Me.ActivateRegistrationButton.TabIndex = 5
        Me.ActivateRegistrationButton.Text = "Activate Registration"
        Me.ActivateRegistrationButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(35, 68)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(253, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Licenses may be purchased on the product website."
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(35, 97)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(238, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "After purchasing a license, register your software."
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(35, 110)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(262, 13)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "If you used a different e-mail to purchase the software,"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(35, 123)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(265, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "please indicate the e-mail address or the paypal receipt"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(35, 136)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(131, 13)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "number during registration."
        '
        'RegCodeLabel
        '
        Me.RegCodeLabel.AutoSize = True
        Me.RegCodeLabel.Location = New System.Drawing.Point(35, 166)
        Me.RegCodeLabel.Name = "RegCodeLabel"
        Me.RegCodeLabel.Size = New System.Drawing.Size(160, 13)
        Me.RegCodeLabel.TabIndex = 11
        Me.RegCodeLabel.Text = "Enter Registration Number Here:"
        '
        'RegCodeEntry
        '
        Me.RegCodeEntry.Location = New System.Drawing.Point(199, 163)
        Me.RegCodeEntry.Name = "RegCodeEntry"
        Me.RegCodeEntry.Size = New System.Drawing.Size(297, 20)
        Me.RegCodeEntry.TabIndex = 12
        '
        'LicenseInfoForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(508, 232)
        Me.Controls.Add(Me.RegCodeEntry)
        Me.Controls.Add(Me.RegCodeLabel)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ActivateRegistrationButton)
        Me.Controls.Add(Me.RequestCodeButton)
        Me.Controls.Add(Me.PurchaseButton)
        Me.Controls.Add(Me.NotRegisteredLabel)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.IsRegisteredLabel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "LicenseInfoForm"
        Me.Text = "License Information"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents NotRegisteredLabel As System.Windows.Forms.Label
    Friend WithEvents PurchaseButton As System.Windows.Forms.Button
    Friend WithEvents RequestCodeButton As System.Windows.Forms.Button
    Friend WithEvents ActivateRegistrationButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents RegCodeLabel As System.Windows.Forms.Label
    Friend WithEvents RegCodeEntry As System.Windows.Forms.TextBox
End Class
