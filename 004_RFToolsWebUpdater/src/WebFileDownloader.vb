' The downloader that MainWindow uses: a real System.Net download with progress events.
' It names no WPF type, so it also runs under Mono (tests).
Imports System.IO
Imports System.Net

Public Class WebFileDownloader

    Public Event FileDownloadSizeObtained(ByVal iFileSize As Long)
    Public Event AmountDownloadedChanged(ByVal iNewProgress As Long)
    Public Event FileDownloadComplete()
    Public Event FileDownloadFailed(ByVal ex As Exception)
    Public Event FileDownloadStopped()

    Private StopRequested As Boolean

    'Downloads without events; errors go to the caller. False when stopped.
    Public Function DownloadFile(ByVal url As String, ByVal localPath As String) As Boolean
        Return Download(url, localPath, False)
    End Function

    'Downloads raising the events; errors go to FileDownloadFailed.
    Public Sub DownloadFileWithProgress(ByVal url As String, ByVal localPath As String)
        Try
            If Download(url, localPath, True) Then
                RaiseEvent FileDownloadComplete()
            Else
                RaiseEvent FileDownloadStopped()
            End If
        Catch ex As Exception
            RaiseEvent FileDownloadFailed(ex)
        End Try
    End Sub

    'Stops the running download (and any later one of this downloader).
    Public Sub StopDownload()
        StopRequested = True
    End Sub

    Public Shared Function FormatFileSize(ByVal size As Long) As String
        If size < 1024 Then Return size & " bytes"
        If size < 1048576 Then Return (size / 1024).ToString("0.0") & " KB"
        Return (size / 1048576).ToString("0.0") & " MB"
    End Function

    Private Function Download(ByVal url As String, ByVal localPath As String, ByVal progress As Boolean) As Boolean
        Using response As WebResponse = WebRequest.Create(url).GetResponse(), source As Stream = response.GetResponseStream()
            If progress Then RaiseEvent FileDownloadSizeObtained(response.ContentLength)
            Dim buffer(8191) As Byte, done As Long = 0, n As Integer
            Using target As New FileStream(localPath, FileMode.Create)
                Do Until StopRequested
                    n = source.Read(buffer, 0, buffer.Length)
                    If n = 0 Then Return True
                    target.Write(buffer, 0, n)
                    done += n
                    If progress Then RaiseEvent AmountDownloadedChanged(done)
                Loop
            End Using
        End Using
        File.Delete(localPath) 'stopped: leave no partial file
        Return False
    End Function

End Class
