''' <summary>
''' Adds no behavior; all of its controls are laid out in InitializeComponent.
''' </summary>
Public Class FileDownloadProgressForm

End Class
