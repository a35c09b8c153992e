' Form to run Modeless messages
Public Class ModelessMessage
    Private SecondsToRun As Integer
    Private SecondsElapsed As Integer

    ''' <summary>
    ''' The opacity passed here replaces the designer's 0.5, and DesiredDisplaySeconds sets how many
    ''' one-second ticks the window lasts.
    ''' </summary>
    Sub New(ByVal TextToDisplay As String, ByVal TitleToDisplay As String, ByVal OpacityValue As Double, ByVal DesiredDisplaySeconds As Integer)
        InitializeComponent()
        Me.Opacity = OpacityValue
        Me.Text = TitleToDisplay
        Me.TextBox1.Text = TextToDisplay
        SecondsToRun = DesiredDisplaySeconds
        SecondsElapsed = 0

    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub

    Private Sub ModelessMessage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Timer1.Start()
    End Sub

    ''' <summary>
    ''' Timer1 ticks every 1000 ms from Load and the test is strictly greater, so 3 seconds closes
    ''' the form on the fourth tick, and 0 closes it on the first.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        SecondsElapsed += 1
        If SecondsElapsed > SecondsToRun Then
            Me.Close()
        End If
    End Sub
End Class
