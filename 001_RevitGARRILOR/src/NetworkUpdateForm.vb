''' <summary>
''' Adds no behavior; its progress bar and kB boxes come from InitializeComponent.
''' </summary>
Public Class NetworkUpdateForm

End Class
