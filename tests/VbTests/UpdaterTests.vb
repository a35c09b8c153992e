Imports System.IO
Imports System.Net
Imports System.Threading
Imports RFToolsWebUpdater
Imports Xunit

Public Class UpdaterTests
    ''' <summary>
    ''' Holds 100000 bytes (indexes 0 to 99999), which matches the 100000L size and progress the
    ''' tests expect.
    ''' </summary>
    Shared ReadOnly Data(99999) As Byte
    Shared ReadOnly Url As String

    Shared Sub New()
        ' Binding to port 0 lets the OS choose a free port, and the listener is stopped at once so
        ' its number can be reused as the HttpListener prefix.
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start() : Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port : probe.Stop()
        Url = "http://127.0.0.1:" & port & "/"
        Dim listener As New HttpListener()
        listener.Prefixes.Add(Url)
        listener.Start()
        ' The endless loop serves every request: "/file.bin" gets all of Data with an exact
        ' Content-Length, any other path gets 404, and the empty Catch keeps one failed response
        ' from ending the loop.
        Dim t As New Thread(Sub()
                                Do
                                    Dim c = listener.GetContext()
                                    Try
                                        If c.Request.Url.AbsolutePath = "/file.bin" Then
                                            c.Response.ContentLength64 = Data.Length
                                            c.Response.OutputStream.Write(Data, 0, Data.Length)
                                        Else
                                            c.Response.StatusCode = 404
                                        End If
                                        c.Response.Close()
                                    Catch
                                    End Try
                                Loop
                            End Sub)
        ' As a background thread, the never-ending loop does not keep the test process alive.
        t.IsBackground = True
        t.Start()
        ' Seed 1 makes the content the same on every run; the fill completes before any test can
        ' request it, because a shared constructor finishes before the class is used.
        Call New Random(1).NextBytes(Data)
    End Sub

    ''' <summary>
    ''' VB lambdas cannot touch ByRef parameters, so the handlers write to the locals s, p and r,
    ''' which are copied out only after the download call returns.
    ''' </summary>
    Private Shared Function Run(name As String, stopEarly As Boolean, ByRef size As Long, ByRef progress As Long, ByRef result As String) As String
        Dim target = Path.GetTempFileName()
        Dim d As New WebFileDownloader(), s As Long, p As Long, r As String = ""
        AddHandler d.FileDownloadSizeObtained, Sub(n) s = n
        AddHandler d.AmountDownloadedChanged, Sub(n)
                                                  p = n
                                                  ' With stopEarly, the first progress event cancels
                                                  ' the transfer, so the FileDownloadStopped handler
                                                  ' sets the result.
                                                  If stopEarly Then d.StopDownload()
                                              End Sub
        AddHandler d.FileDownloadComplete, Sub() r = "complete"
        AddHandler d.FileDownloadFailed, Sub(ex) r = "failed " & ex.Message
        AddHandler d.FileDownloadStopped, Sub() r = "stopped"
        d.DownloadFileWithProgress(Url & name, target)
        size = s : progress = p : result = r
        Return target
    End Function

    <Fact>
    Public Sub DownloadReportsSizeProgressAndComplete()
        Dim size, progress As Long, result As String = ""
        Dim target = Run("file.bin", False, size, progress, result)
        Assert.Equal("complete", result)
        Assert.Equal(100000L, size)
        Assert.Equal(100000L, progress)
        Assert.Equal(Data, File.ReadAllBytes(target))
        ' The plain DownloadFile call must also report True when it overwrites a target that
        ' already exists.
        Assert.True(New WebFileDownloader().DownloadFile(Url & "file.bin", target))
    End Sub

    <Fact>
    Public Sub MissingFileFails()
        Dim size, progress As Long, result As String = ""
        Run("missing.bin", False, size, progress, result)
        Assert.StartsWith("failed", result)
        Assert.Contains("404", result)
    End Sub

    <Fact>
    Public Sub StopDownloadStops()
        Dim size, progress As Long, result As String = ""
        Dim target = Run("file.bin", True, size, progress, result)
        Assert.Equal("stopped", result)
        Assert.True(progress < 100000L)
        ' A stopped download must leave no target file behind.
        Assert.False(File.Exists(target))
    End Sub

    'FileRoutines (006) is a Friend module: reach it by reflection.
    Private Shared Function Ini(name As String, ParamArray args() As Object) As Object
        ' Nothing is passed as the target because module members are Shared; the result comes back
        ' as Object.
        Return GetType(WebFileDownloader).Assembly.GetType("RFToolsWebUpdater.FileRoutines").GetMethod(name).Invoke(Nothing, args)
    End Function

    <Fact>
    Public Sub IniRules()
        Dim iniPath = Path.GetTempFileName()
        File.WriteAllLines(iniPath, {"[2014AddIns]=1.0.2.14", "[2014Bridge]=1.0.2.06"})
        ' A key that is absent from the file reads back as "".
        Assert.Equal("", Ini("GetValueFromUpdateIni", "2014Ribbon", iniPath))
        Assert.True(Ini("WriteValueToIni", iniPath, "2014Bridge", "1.0.2.07"))
        Assert.True(Ini("WriteValueToIni", iniPath, "2014Ribbon", "1.0.2.03"))
        ' The existing key is replaced in place, while the new key is appended at the end.
        Assert.Equal({"[2014AddIns]=1.0.2.14", "[2014Bridge]=1.0.2.07", "[2014Ribbon]=1.0.2.03"}, File.ReadAllLines(iniPath))
        Assert.Equal("1.0.2.07", Ini("GetValueFromUpdateIni", "2014Bridge", iniPath))
        ' Writing to a file that does not exist returns False and must not create it.
        Assert.False(Ini("WriteValueToIni", iniPath & ".none", "2014Bridge", "1"))
        Assert.False(File.Exists(iniPath & ".none"))
    End Sub
End Class
