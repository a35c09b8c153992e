' The proxy window the "Proxy Settings" label opens: sets the proxy that the downloads use
' (WebRequest.DefaultWebProxy, used by WebFileDownloader) for this run of the updater.
Imports System.Net

Partial Public Class ProxySettings

    Private Sub OKButton_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles OKButton.Click
        If AddressBox.Text.Trim = "" Then
            WebRequest.DefaultWebProxy = Nothing
        Else
            Dim proxy As New WebProxy(AddressBox.Text.Trim, True)
            If UserBox.Text = "" Then
                proxy.UseDefaultCredentials = True
            Else
                proxy.Credentials = New NetworkCredential(UserBox.Text, PasswordBox.Password)
            End If
            WebRequest.DefaultWebProxy = proxy
        End If
        Me.Close()
    End Sub

End Class
