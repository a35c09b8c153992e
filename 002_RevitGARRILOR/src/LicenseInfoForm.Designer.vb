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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LicenseInfoForm))
        Me.IsRegisteredLabel = New System.Windows.Forms.Label
        Me.CloseButton = New System.Windows.Forms.Button
        Me.NotRegisteredLabel = New System.Windows.Forms.Label
        Me.PurchaseButton = New System.Windows.Forms.Button
        Me.RequestCodeButton = New System.Windows.Forms.Button
        Me.ActivateRegistrationButton = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.RegCodeLabel = New System.Windows.Forms.Label
        Me.RegCodeEntry = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.RequestNetworkKeyButton = New System.Windows.Forms.Button
        Me.RequestCodeBox = New System.Windows.Forms.TextBox
        Me.RequestCodeLabel = New System.Windows.Forms.Label
        Me.RequestLinkLabel = New System.Windows.Forms.LinkLabel
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.SiteKeyLinkLabel = New System.Windows.Forms.LinkLabel
        Me.SuspendLayout()
        '
        'IsRegisteredLabel
        '
        Me.IsRegisteredLabel.AutoSize = True
        Me.IsRegisteredLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IsRegisteredLabel.Location = New System.Drawing.Point(209, 38)
        Me.IsRegisteredLabel.Name = "IsRegisteredLabel"
        Me.IsRegisteredLabel.Size = New System.Drawing.Size(217, 20)
        Me.IsRegisteredLabel.TabIndex = 0
        Me.IsRegisteredLabel.Text = "This product is registered."
        Me.IsRegisteredLabel.Visible = False
        '
        'CloseButton
        '
        Me.CloseButton.Location = New System.Drawing.Point(549, 300)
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
        Me.NotRegisteredLabel.Location = New System.Drawing.Point(157, 18)
        Me.NotRegisteredLabel.Name = "NotRegisteredLabel"
        Me.NotRegisteredLabel.Size = New System.Drawing.Size(330, 20)
        Me.NotRegisteredLabel.TabIndex = 2
        Me.NotRegisteredLabel.Text = "This software is not currently registered."
        '
        'PurchaseButton
        '
        Me.PurchaseButton.Location = New System.Drawing.Point(445, 63)
        Me.PurchaseButton.Name = "PurchaseButton"
        Me.PurchaseButton.Size = New System.Drawing.Size(179, 23)
        Me.PurchaseButton.TabIndex = 3
        Me.PurchaseButton.Text = "Purchase License"
        Me.PurchaseButton.UseVisualStyleBackColor = True
        '
        'RequestCodeButton
        '
        Me.RequestCodeButton.Location = New System.Drawing.Point(445, 109)
        Me.RequestCodeButton.Name = "RequestCodeButton"
        Me.RequestCodeButton.Size = New System.Drawing.Size(179, 23)
        Me.RequestCodeButton.TabIndex = 4
        Me.RequestCodeButton.Text = "Request User Registration Key"
        Me.RequestCodeButton.UseVisualStyleBackColor = True
        '
        'ActivateRegistrationButton
        '
        Me.ActivateRegistrationButton.Location = New System.Drawing.Point(445, 262)
        Me.ActivateRegistrationButton.Name = "ActivateRegistrationButton"
        Me.ActivateRegistrationButton.Size = New System.Drawing.Size(179, 23)
        Me.ActivateRegistrationButton.TabIndex = 5
        Me.ActivateRegistrationButton.Text = "Activate Registration"
        Me.ActivateRegistrationButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(61, 73)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(253, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Licenses may be purchased on the product website."
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(61, 114)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(365, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "After purchasing a license, click the button to request your registration code."
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(61, 129)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(322, 13)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Please include your PayPal e-mail address or receipt number in the "
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(62, 143)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(367, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "registration e-mail if different than the e-mail address used for communication."
        '
        'RegCodeLabel
        '
        Me.RegCodeLabel.AutoSize = True
        Me.RegCodeLabel.Location = New System.Drawing.Point(35, 239)
        Me.RegCodeLabel.Name = "RegCodeLabel"
        Me.RegCodeLabel.Size = New System.Drawing.Size(190, 13)
        Me.RegCodeLabel.TabIndex = 11
        Me.RegCodeLabel.Text = "Enter Received Registration Key Here:"
        '
        'RegCodeEntry
        '
        Me.RegCodeEntry.Location = New System.Drawing.Point(231, 236)
        Me.RegCodeEntry.Name = "RegCodeEntry"
        Me.RegCodeEntry.Size = New System.Drawing.Size(393, 20)
        Me.RegCodeEntry.TabIndex = 12
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(162, 313)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(146, 13)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "Documentation and Updates:"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(311, 313)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(135, 13)
        Me.LinkLabel1.TabIndex = 14
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "www.toolsvendor.example"
        '
        'RequestNetworkKeyButton
        '
        Me.RequestNetworkKeyButton.Location = New System.Drawing.Point(445, 138)
        Me.RequestNetworkKeyButton.Name = "RequestNetworkKeyButton"
        Me.RequestNetworkKeyButton.Size = New System.Drawing.Size(179, 23)
        Me.RequestNetworkKeyButton.TabIndex = 15
        Me.RequestNetworkKeyButton.Text = "Request Site License Key"
        Me.RequestNetworkKeyButton.UseVisualStyleBackColor = True
        '
        'RequestCodeBox
        '
        Me.RequestCodeBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RequestCodeBox.Location = New System.Drawing.Point(231, 171)
        Me.RequestCodeBox.Name = "RequestCodeBox"
        Me.RequestCodeBox.Size = New System.Drawing.Size(393, 20)
        Me.RequestCodeBox.TabIndex = 16
        Me.RequestCodeBox.Visible = False
        '
        'RequestCodeLabel
        '
        Me.RequestCodeLabel.AutoSize = True
        Me.RequestCodeLabel.Location = New System.Drawing.Point(62, 173)
        Me.RequestCodeLabel.Name = "RequestCodeLabel"
        Me.RequestCodeLabel.Size = New System.Drawing.Size(153, 13)
        Me.RequestCodeLabel.TabIndex = 17
        Me.RequestCodeLabel.Text = "Your Activation Request Code:"
        Me.RequestCodeLabel.Visible = False
        '
        'RequestLinkLabel
        '
        Me.RequestLinkLabel.AutoSize = True
        Me.RequestLinkLabel.Location = New System.Drawing.Point(229, 194)
        Me.RequestLinkLabel.Name = "RequestLinkLabel"
        Me.RequestLinkLabel.Size = New System.Drawing.Size(311, 13)
        Me.RequestLinkLabel.TabIndex = 18
        Me.RequestLinkLabel.TabStop = True
        Me.RequestLinkLabel.Text = "E-mail activation request code to support@toolsvendor.example"
        Me.RequestLinkLabel.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(22, 55)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(206, 16)
        Me.Label5.TabIndex = 19
        Me.Label5.Text = "Need to purchase a license?"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(22, 96)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(197, 16)
        Me.Label7.TabIndex = 20
        Me.Label7.Text = "Need to activate a license?"
        '
        'SiteKeyLinkLabel
        '
        Me.SiteKeyLinkLabel.AutoSize = True
        Me.SiteKeyLinkLabel.Location = New System.Drawing.Point(229, 259)
        Me.SiteKeyLinkLabel.Name = "SiteKeyLinkLabel"
        Me.SiteKeyLinkLabel.Size = New System.Drawing.Size(127, 13)
        Me.SiteKeyLinkLabel.TabIndex = 21
        Me.SiteKeyLinkLabel.TabStop = True
        Me.SiteKeyLinkLabel.Text = "Set a site key for all users"
        '
        'LicenseInfoForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(649, 335)
        Me.Controls.Add(Me.SiteKeyLinkLabel)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.RequestLinkLabel)
        Me.Controls.Add(Me.RequestCodeLabel)
        Me.Controls.Add(Me.RequestCodeBox)
        Me.Controls.Add(Me.RequestNetworkKeyButton)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.RegCodeEntry)
        Me.Controls.Add(Me.RegCodeLabel)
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
    Friend WithEvents IsRegisteredLabel As System.Windows.Forms.Label
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents NotRegisteredLabel As System.Windows.Forms.Label
    Friend WithEvents PurchaseButton As System.Windows.Forms.Button
    Friend WithEvents RequestCodeButton As System.Windows.Forms.Button
    Friend WithEvents ActivateRegistrationButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents RegCodeLabel As System.Windows.Forms.Label
    Friend WithEvents RegCodeEntry As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents RequestNetworkKeyButton As System.Windows.Forms.Button
    Friend WithEvents RequestCodeBox As System.Windows.Forms.TextBox
    Friend WithEvents RequestCodeLabel As System.Windows.Forms.Label
    Friend WithEvents RequestLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents SiteKeyLinkLabel As System.Windows.Forms.LinkLabel
End Class
