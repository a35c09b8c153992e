Public Class SPTemplateSave
    ''' <summary>
    ''' The constructor replaces this empty list with the caller's list. That same instance both
    ''' fills the combo and drives the overwrite check.
    ''' </summary>
    Private CurrentTemplateList As IList(Of String) = New List(Of String)
    Private SelectedTemplateName As String
    Public Property SelectedName As String
        Get
            Return SelectedTemplateName
        End Get
        Set(value As String)

        End Set
    End Property
    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The list must be stored before Load runs, because Load enumerates it; a Nothing list fails
    ''' there.
    ''' </summary>
    Public Sub New(ByVal ReceivedTemplateList As IList(Of String))

        CurrentTemplateList = ReceivedTemplateList
        Me.InitializeComponent()

    End Sub

    Private Sub SPTemplateSave_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Show()

        For Each item In CurrentTemplateList
            TemplateComboBox.Items.Add(item)
        Next

        TemplateComboBox.Focus()
    End Sub

    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        ' Contains uses the list's own equality, which for a List(Of String) is an exact,
        ' case-sensitive match. Text not in the list, including an empty string, is accepted
        ' without asking.
        If CurrentTemplateList.Contains(TemplateComboBox.Text) Then
            Dim result As DialogResult = MessageBox.Show("Template name already exists.  Would you like to overwrite?", _
                                                         "Confirm Overwrite", MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                                                         MessageBoxDefaultButton.Button1)
            ' Answering No leaves the dialog open and SelectedName unchanged, so another name can
            ' be entered.
            If result = Windows.Forms.DialogResult.Yes Then
                SelectedTemplateName = TemplateComboBox.Text
                Me.Close()
            End If
        Else
            SelectedTemplateName = TemplateComboBox.Text
            Me.Close()
        End If
    End Sub
End Class
