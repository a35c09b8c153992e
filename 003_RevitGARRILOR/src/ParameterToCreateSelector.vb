''' <summary>
''' Asks which of the given parameter names are to be created where missing: the chosen names are
''' NamesToCreate after OK; after Cancel it is Nothing.
''' </summary>
Public Class ParameterToCreateSelector
    Inherits System.Windows.Forms.Form

    Friend WithEvents NamesListBox As New ListBox With {.Dock = DockStyle.Fill, .SelectionMode = SelectionMode.MultiExtended}
    Friend WithEvents OKButton As New Button With {.Text = "OK", .Dock = DockStyle.Bottom}
    Friend WithEvents CancelButton_ As New Button With {.Text = "Cancel", .Dock = DockStyle.Bottom}

    Public Property NamesToCreate As String()

    Public Sub New(ByVal ParameterNames() As String)
        Text = "Create Missing Parameters"
        Controls.Add(NamesListBox)
        Controls.Add(OKButton)
        Controls.Add(CancelButton_)
        If ParameterNames IsNot Nothing Then
            For Each aName As String In ParameterNames
                If Not String.IsNullOrEmpty(aName) Then NamesListBox.Items.Add(aName)
            Next
        End If
    End Sub

    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        NamesToCreate = NamesListBox.SelectedItems.Cast(Of String).ToArray
        Close()
    End Sub

    Private Sub CancelButton__Click(sender As Object, e As EventArgs) Handles CancelButton_.Click
        NamesToCreate = Nothing
        Close()
    End Sub
End Class
