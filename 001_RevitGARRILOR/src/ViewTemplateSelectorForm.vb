''' <summary>
''' Dialog of ProjectSetup (Manage Views: lock to / apply view template): the caller fills
''' ViewTemplateListBox with the document's view template names; OK leaves the chosen ones selected
''' and StatusCancel False, any other close leaves StatusCancel True.
''' </summary>
Public Class ViewTemplateSelectorForm
    Inherits System.Windows.Forms.Form

    Public ViewTemplateListBox As New ListBox With {.Name = "ViewTemplateListBox", .Dock = DockStyle.Fill, .SelectionMode = SelectionMode.MultiExtended}
    Public OKButton As New Button With {.Name = "OKButton", .Text = "OK", .Dock = DockStyle.Bottom}
    Public Property StatusCancel As Boolean = True

    Public Sub New()
        Text = "Select View Template"
        Controls.Add(ViewTemplateListBox)
        Controls.Add(OKButton)
        AcceptButton = OKButton
        AddHandler OKButton.Click, Sub()
                                       StatusCancel = False
                                       Close()
                                   End Sub
    End Sub
End Class
