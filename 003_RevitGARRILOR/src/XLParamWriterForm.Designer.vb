<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class XLParamWriterForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(XLParamWriterForm))
        Me.OpenXLFileButton = New System.Windows.Forms.Button()
        Me.WriteParamFromXLButton = New System.Windows.Forms.Button()
        Me.ExportToExcelButton = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.EditExistingButton = New System.Windows.Forms.Button()
        Me.MoveUpButton = New System.Windows.Forms.Button()
        Me.MoveDownButton = New System.Windows.Forms.Button()
        Me.RemoveFromListButton = New System.Windows.Forms.Button()
        Me.AddToListButton = New System.Windows.Forms.Button()
        Me.ListBoxParamsToExport = New System.Windows.Forms.ListBox()
        Me.ListBoxParams = New System.Windows.Forms.ListBox()
        Me.ListBoxSchedules = New System.Windows.Forms.ListBox()
        Me.RadioButtonSelectedParams = New System.Windows.Forms.RadioButton()
        Me.RadioButtonScheduledParams = New System.Windows.Forms.RadioButton()
        Me.RadioButtonExistingTemplate = New System.Windows.Forms.RadioButton()
        Me.RadioButtonNewTemplate = New System.Windows.Forms.RadioButton()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.ExportHiddenCheckBox = New System.Windows.Forms.CheckBox()
        Me.SelectionFilterLabel = New System.Windows.Forms.Label()
        Me.ExportLabel = New System.Windows.Forms.Label()
        Me.ImportLabel = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OpenXLFileButton
        '
        Me.OpenXLFileButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OpenXLFileButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OpenXLFileButton.Location = New System.Drawing.Point(598, 370)
        Me.OpenXLFileButton.Name = "OpenXLFileButton"
        Me.OpenXLFileButton.Size = New System.Drawing.Size(276, 64)
        Me.OpenXLFileButton.TabIndex = 0
        Me.OpenXLFileButton.Text = "SETUP template column names"
        Me.OpenXLFileButton.UseVisualStyleBackColor = True
        Me.OpenXLFileButton.Visible = False
        '
        'WriteParamFromXLButton
        '
        Me.WriteParamFromXLButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WriteParamFromXLButton.BackgroundImage = CType(resources.GetObject("WriteParamFromXLButton.BackgroundImage"), System.Drawing.Image)
        Me.WriteParamFromXLButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.WriteParamFromXLButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WriteParamFromXLButton.Location = New System.Drawing.Point(576, 130)
        Me.WriteParamFromXLButton.Name = "WriteParamFromXLButton"
        Me.WriteParamFromXLButton.Size = New System.Drawing.Size(276, 78)
        Me.WriteParamFromXLButton.TabIndex = 1
        Me.WriteParamFromXLButton.UseVisualStyleBackColor = True
        '
        'ExportToExcelButton
        '
        Me.ExportToExcelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExportToExcelButton.BackgroundImage = CType(resources.GetObject("ExportToExcelButton.BackgroundImage"), System.Drawing.Image)
        Me.ExportToExcelButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.ExportToExcelButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExportToExcelButton.Location = New System.Drawing.Point(576, 21)
        Me.ExportToExcelButton.Name = "ExportToExcelButton"
        Me.ExportToExcelButton.Size = New System.Drawing.Size(276, 78)
        Me.ExportToExcelButton.TabIndex = 2
        Me.ExportToExcelButton.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(20, 440)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(855, 18)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar1.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 36.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Label1.Location = New System.Drawing.Point(643, 365)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(51, 55)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "1"
        Me.Label1.Visible = False
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Label2.Location = New System.Drawing.Point(534, 385)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(36, 37)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "2"
        Me.Label2.Visible = False
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Label3.Location = New System.Drawing.Point(534, 384)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(36, 37)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "3"
        Me.Label3.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.EditExistingButton)
        Me.GroupBox1.Controls.Add(Me.MoveUpButton)
        Me.GroupBox1.Controls.Add(Me.MoveDownButton)
        Me.GroupBox1.Controls.Add(Me.RemoveFromListButton)
        Me.GroupBox1.Controls.Add(Me.AddToListButton)
        Me.GroupBox1.Controls.Add(Me.ListBoxParamsToExport)
        Me.GroupBox1.Controls.Add(Me.ListBoxParams)
        Me.GroupBox1.Controls.Add(Me.ListBoxSchedules)
        Me.GroupBox1.Controls.Add(Me.RadioButtonSelectedParams)
        Me.GroupBox1.Controls.Add(Me.RadioButtonScheduledParams)
        Me.GroupBox1.Controls.Add(Me.RadioButtonExistingTemplate)
        Me.GroupBox1.Location = New System.Drawing.Point(15, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(423, 410)
        Me.GroupBox1.TabIndex = 11
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Parameters to Export"
        '
        'EditExistingButton
        '
        Me.EditExistingButton.Location = New System.Drawing.Point(133, 71)
        Me.EditExistingButton.Name = "EditExistingButton"
        Me.EditExistingButton.Size = New System.Drawing.Size(43, 23)
        Me.EditExistingButton.TabIndex = 11
        Me.EditExistingButton.TabStop = False
        Me.EditExistingButton.Text = "Edit"
        Me.EditExistingButton.UseVisualStyleBackColor = True
        '
        'MoveUpButton
        '
        Me.MoveUpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MoveUpButton.Location = New System.Drawing.Point(232, 381)
        Me.MoveUpButton.Name = "MoveUpButton"
        Me.MoveUpButton.Size = New System.Drawing.Size(75, 23)
        Me.MoveUpButton.TabIndex = 10
        Me.MoveUpButton.TabStop = False
        Me.MoveUpButton.Text = "Move Up"
        Me.MoveUpButton.UseVisualStyleBackColor = True
        '
        'MoveDownButton
        '
        Me.MoveDownButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MoveDownButton.Location = New System.Drawing.Point(314, 381)
        Me.MoveDownButton.Name = "MoveDownButton"
        Me.MoveDownButton.Size = New System.Drawing.Size(75, 23)
        Me.MoveDownButton.TabIndex = 9
        Me.MoveDownButton.TabStop = False
        Me.MoveDownButton.Text = "Move Down"
        Me.MoveDownButton.UseVisualStyleBackColor = True
        '
        'RemoveFromListButton
        '
        Me.RemoveFromListButton.Location = New System.Drawing.Point(189, 208)
        Me.RemoveFromListButton.Name = "RemoveFromListButton"
        Me.RemoveFromListButton.Size = New System.Drawing.Size(33, 23)
        Me.RemoveFromListButton.TabIndex = 8
        Me.RemoveFromListButton.TabStop = False
        Me.RemoveFromListButton.Text = "<<"
        Me.RemoveFromListButton.UseVisualStyleBackColor = True
        '
        'AddToListButton
        '
        Me.AddToListButton.Location = New System.Drawing.Point(189, 181)
        Me.AddToListButton.Name = "AddToListButton"
        Me.AddToListButton.Size = New System.Drawing.Size(33, 23)
        Me.AddToListButton.TabIndex = 7
        Me.AddToListButton.TabStop = False
        Me.AddToListButton.Text = ">>"
        Me.AddToListButton.UseVisualStyleBackColor = True
        '
        'ListBoxParamsToExport
        '
        Me.ListBoxParamsToExport.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListBoxParamsToExport.FormattingEnabled = True
        Me.ListBoxParamsToExport.Location = New System.Drawing.Point(232, 101)
        Me.ListBoxParamsToExport.Name = "ListBoxParamsToExport"
        Me.ListBoxParamsToExport.Size = New System.Drawing.Size(157, 277)
        Me.ListBoxParamsToExport.TabIndex = 6
        Me.ListBoxParamsToExport.TabStop = False
        Me.ListBoxParamsToExport.Visible = False
        '
        'ListBoxParams
        '
        Me.ListBoxParams.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ListBoxParams.FormattingEnabled = True
        Me.ListBoxParams.Location = New System.Drawing.Point(19, 101)
        Me.ListBoxParams.Name = "ListBoxParams"
        Me.ListBoxParams.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ListBoxParams.Size = New System.Drawing.Size(157, 277)
        Me.ListBoxParams.Sorted = True
        Me.ListBoxParams.TabIndex = 5
        Me.ListBoxParams.TabStop = False
        Me.ListBoxParams.Visible = False
        '
        'ListBoxSchedules
        '
        Me.ListBoxSchedules.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ListBoxSchedules.FormattingEnabled = True
        Me.ListBoxSchedules.Location = New System.Drawing.Point(20, 101)
        Me.ListBoxSchedules.Name = "ListBoxSchedules"
        Me.ListBoxSchedules.Size = New System.Drawing.Size(157, 277)
        Me.ListBoxSchedules.Sorted = True
        Me.ListBoxSchedules.TabIndex = 4
        Me.ListBoxSchedules.TabStop = False
        Me.ListBoxSchedules.Visible = False
        '
        'RadioButtonSelectedParams
        '
        Me.RadioButtonSelectedParams.AutoSize = True
        Me.RadioButtonSelectedParams.Checked = True
        Me.RadioButtonSelectedParams.Location = New System.Drawing.Point(20, 27)
        Me.RadioButtonSelectedParams.Name = "RadioButtonSelectedParams"
        Me.RadioButtonSelectedParams.Size = New System.Drawing.Size(123, 17)
        Me.RadioButtonSelectedParams.TabIndex = 3
        Me.RadioButtonSelectedParams.TabStop = True
        Me.RadioButtonSelectedParams.Text = "Selected Parameters"
        Me.RadioButtonSelectedParams.UseVisualStyleBackColor = True
        '
        'RadioButtonScheduledParams
        '
        Me.RadioButtonScheduledParams.AutoSize = True
        Me.RadioButtonScheduledParams.Location = New System.Drawing.Point(19, 51)
        Me.RadioButtonScheduledParams.Name = "RadioButtonScheduledParams"
        Me.RadioButtonScheduledParams.Size = New System.Drawing.Size(124, 17)
        Me.RadioButtonScheduledParams.TabIndex = 2
        Me.RadioButtonScheduledParams.Text = "From Revit Schedule"
        Me.RadioButtonScheduledParams.UseVisualStyleBackColor = True
        '
        'RadioButtonExistingTemplate
        '
        Me.RadioButtonExistingTemplate.AutoSize = True
        Me.RadioButtonExistingTemplate.Location = New System.Drawing.Point(19, 74)
        Me.RadioButtonExistingTemplate.Name = "RadioButtonExistingTemplate"
        Me.RadioButtonExistingTemplate.Size = New System.Drawing.Size(108, 17)
        Me.RadioButtonExistingTemplate.TabIndex = 1
        Me.RadioButtonExistingTemplate.Text = "Existing Template"
        Me.RadioButtonExistingTemplate.UseVisualStyleBackColor = True
        '
        'RadioButtonNewTemplate
        '
        Me.RadioButtonNewTemplate.AutoSize = True
        Me.RadioButtonNewTemplate.Location = New System.Drawing.Point(781, 417)
        Me.RadioButtonNewTemplate.Name = "RadioButtonNewTemplate"
        Me.RadioButtonNewTemplate.Size = New System.Drawing.Size(94, 17)
        Me.RadioButtonNewTemplate.TabIndex = 0
        Me.RadioButtonNewTemplate.Text = "New Template"
        Me.RadioButtonNewTemplate.UseVisualStyleBackColor = True
        Me.RadioButtonNewTemplate.Visible = False
        '
        'PictureBox4
        '
        Me.PictureBox4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox4.Image = CType(resources.GetObject("PictureBox4.Image"), System.Drawing.Image)
        Me.PictureBox4.Location = New System.Drawing.Point(576, 370)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(118, 69)
        Me.PictureBox4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox4.TabIndex = 12
        Me.PictureBox4.TabStop = False
        Me.PictureBox4.Visible = False
        '
        'PictureBox5
        '
        Me.PictureBox5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox5.Image = CType(resources.GetObject("PictureBox5.Image"), System.Drawing.Image)
        Me.PictureBox5.Location = New System.Drawing.Point(723, 372)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(100, 50)
        Me.PictureBox5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox5.TabIndex = 13
        Me.PictureBox5.TabStop = False
        Me.PictureBox5.Visible = False
        '
        'PictureBox6
        '
        Me.PictureBox6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox6.Image = CType(resources.GetObject("PictureBox6.Image"), System.Drawing.Image)
        Me.PictureBox6.Location = New System.Drawing.Point(673, 384)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(100, 50)
        Me.PictureBox6.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox6.TabIndex = 14
        Me.PictureBox6.TabStop = False
        Me.PictureBox6.Visible = False
        '
        'ExportHiddenCheckBox
        '
        Me.ExportHiddenCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExportHiddenCheckBox.AutoSize = True
        Me.ExportHiddenCheckBox.Location = New System.Drawing.Point(673, 464)
        Me.ExportHiddenCheckBox.Name = "ExportHiddenCheckBox"
        Me.ExportHiddenCheckBox.Size = New System.Drawing.Size(201, 17)
        Me.ExportHiddenCheckBox.TabIndex = 29
        Me.ExportHiddenCheckBox.Text = "Export in Excel Hidden Mode (Faster)"
        Me.ExportHiddenCheckBox.UseVisualStyleBackColor = True
        Me.ExportHiddenCheckBox.Visible = False
        '
        'SelectionFilterLabel
        '
        Me.SelectionFilterLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SelectionFilterLabel.AutoSize = True
        Me.SelectionFilterLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SelectionFilterLabel.Location = New System.Drawing.Point(492, 222)
        Me.SelectionFilterLabel.Name = "SelectionFilterLabel"
        Me.SelectionFilterLabel.Size = New System.Drawing.Size(360, 16)
        Me.SelectionFilterLabel.TabIndex = 30
        Me.SelectionFilterLabel.Text = "(Import and export only affect elements in current filtered set)"
        '
        'ExportLabel
        '
        Me.ExportLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExportLabel.AutoSize = True
        Me.ExportLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExportLabel.Location = New System.Drawing.Point(452, 38)
        Me.ExportLabel.Name = "ExportLabel"
        Me.ExportLabel.Size = New System.Drawing.Size(118, 37)
        Me.ExportLabel.TabIndex = 31
        Me.ExportLabel.Text = "Export:"
        '
        'ImportLabel
        '
        Me.ImportLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ImportLabel.AutoSize = True
        Me.ImportLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ImportLabel.Location = New System.Drawing.Point(452, 147)
        Me.ImportLabel.Name = "ImportLabel"
        Me.ImportLabel.Size = New System.Drawing.Size(117, 37)
        Me.ImportLabel.TabIndex = 32
        Me.ImportLabel.Text = "Import:"
        '
        'XLParamWriterForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(886, 487)
        Me.Controls.Add(Me.SelectionFilterLabel)
        Me.Controls.Add(Me.ExportHiddenCheckBox)
        Me.Controls.Add(Me.RadioButtonNewTemplate)
        Me.Controls.Add(Me.ExportToExcelButton)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.WriteParamFromXLButton)
        Me.Controls.Add(Me.PictureBox6)
        Me.Controls.Add(Me.PictureBox5)
        Me.Controls.Add(Me.PictureBox4)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.OpenXLFileButton)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ImportLabel)
        Me.Controls.Add(Me.ExportLabel)
        Me.MinimumSize = New System.Drawing.Size(902, 525)
        Me.Name = "XLParamWriterForm"
        Me.Text = "XL Parameter Writer"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OpenXLFileButton As System.Windows.Forms.Button
    Friend WithEvents WriteParamFromXLButton As System.Windows.Forms.Button
    Friend WithEvents ExportToExcelButton As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ListBoxParams As System.Windows.Forms.ListBox
    Friend WithEvents ListBoxSchedules As System.Windows.Forms.ListBox
    Friend WithEvents RadioButtonSelectedParams As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonScheduledParams As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonExistingTemplate As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonNewTemplate As System.Windows.Forms.RadioButton
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents ExportHiddenCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ListBoxParamsToExport As System.Windows.Forms.ListBox
    Friend WithEvents AddToListButton As System.Windows.Forms.Button
    Friend WithEvents RemoveFromListButton As System.Windows.Forms.Button
    Friend WithEvents MoveUpButton As System.Windows.Forms.Button
    Friend WithEvents MoveDownButton As System.Windows.Forms.Button
    Friend WithEvents EditExistingButton As System.Windows.Forms.Button
    Friend WithEvents SelectionFilterLabel As System.Windows.Forms.Label
    Friend WithEvents ExportLabel As System.Windows.Forms.Label
    Friend WithEvents ImportLabel As System.Windows.Forms.Label
End Class
