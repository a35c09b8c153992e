Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

' The category picker that PSched2.ApplyParameters.vb (AddToProjectButton) calls: the document's categories with
' check boxes; OK hands the checked ones back in SelectedCategories.
Public Class CategorySelector
    Inherits System.Windows.Forms.Form

    Friend WithEvents CategoriesCheckedListBox As New CheckedListBox With {.Dock = DockStyle.Fill, .Sorted = True}
    Friend WithEvents OKButton As New Button With {.Text = "OK", .Dock = DockStyle.Bottom}
    Private MyCategories As New Dictionary(Of String, Category)
    Public SelectedCategories As IList(Of Category) = New List(Of Category)

    Public Sub New(ByVal revit As ExternalCommandData, ByVal title As String)
        Text = "Select Categories: " & title
        Size = New System.Drawing.Size(320, 480)
        For Each cat As Category In revit.Application.ActiveUIDocument.Document.Settings.Categories
            MyCategories(cat.Name) = cat
            CategoriesCheckedListBox.Items.Add(cat.Name)
        Next
        Controls.Add(CategoriesCheckedListBox)
        Controls.Add(OKButton)
    End Sub

    ' A highlighted category is checked too, so a category picked from the list counts.
    Private Sub CategoriesCheckedListBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CategoriesCheckedListBox.SelectedIndexChanged
        If CategoriesCheckedListBox.SelectedIndex >= 0 Then CategoriesCheckedListBox.SetItemChecked(CategoriesCheckedListBox.SelectedIndex, True)
    End Sub

    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        For Each name As String In CategoriesCheckedListBox.CheckedItems
            SelectedCategories.Add(MyCategories(name))
        Next
        Close()
    End Sub
End Class
