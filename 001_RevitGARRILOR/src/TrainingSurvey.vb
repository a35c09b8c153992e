' Revit external command that opens a training survey Access database directly from the network
' folder named in the ini setting. Execute fails with a message when the file cannot be found.
' Otherwise it sets the per-user Access VBAWarnings value for Office 12.0, launches the database
' through the shell, waits briefly and brings the survey window forward with FindWindowByTitle.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports System.IO 'the underlying C# system does have statics but it has to be specified


<Journaling(JournalingMode.NoCommandData)> _
<Regeneration(RegenerationOption.Manual)> _
<Transaction(TransactionMode.Manual)> _
Public Class TrainingSurvey
    Implements Autodesk.Revit.UI.IExternalCommand

    Public Declare Function SetForegroundWindow _
        Lib "user32" ( _
        ByVal hWnd As Long) _
    As Long

    Private Declare Function ShowWindow Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal nCmdShow As Integer) As Boolean

    ''' <summary>
    ''' An alias of the same user32 function declared with an IntPtr handle; this is the one Execute
    ''' calls.
    ''' </summary>
    Private Declare Function SetForegroundWindowPtr Lib "user32" Alias "SetForegroundWindow" (ByVal hWnd As IntPtr) As Boolean


    Public Function Execute( _
           ByVal revit As ExternalCommandData, _
           ByRef message As String, _
           ByVal elements As ElementSet) _
       As Result Implements IExternalCommand.Execute

        ' The ini folder value is concatenated without adding a separator, so it must already end
        ' in one.
        Dim strNetworkPath As String = GetValueFromIni("DatabasesNetworkPath") & "RevitTrainingSurvey.accde"

        Dim objGeneral As New GeneralTools

        objGeneral.ClearAccessWarnings()

        ' A missing file sets the Revit message and returns Result.Failed, so the code below runs
        ' only after the network file has been seen.
        If Dir(strNetworkPath) <> "" Then

        Else
            MsgBox("Unable to connect to network survey.")
            message = "Unable to connect to network survey."
            Return Result.Failed
        End If
        If Dir(strNetworkPath) <> "" Then

            ''Open the network DB'
            Dim Filename As String
            Dim objWindows As IntPtr

            Filename = strNetworkPath

            Dim key As Microsoft.Win32.RegistryKey
            ' Only the Office 12.0 key is written here, created if absent, with VBAWarnings set to
            ' 1.
            key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\12.0\Access\Security", True)
            If key Is Nothing Then
                key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Microsoft\Office\12.0\Access\Security")
            End If
            If key IsNot Nothing Then
                key.SetValue("VBAWarnings", 1)
                key.Close()
            End If

            Dim pInfo As System.Diagnostics.ProcessStartInfo = New System.Diagnostics.ProcessStartInfo()
            pInfo.UseShellExecute = True
            pInfo.FileName = Filename
            ' The network file is opened in place through its file association; no local copy is
            ' made.
            System.Diagnostics.Process.Start(pInfo)

            System.Threading.Thread.Sleep(500)
            ' After the 500 ms pause, the first process whose main window title starts with the
            ' survey title is brought to the front; if none has appeared yet, the handle passed is
            ' IntPtr.Zero.
            objWindows = FindWindowByTitle("Revit Training Survey")
            SetForegroundWindowPtr(objWindows)
        Else
            MsgBox("Could not connect to the Training Survey.  Contact Alex Morgan for more information.")

        End If

    End Function 'Execute
    ''' <summary>
    ''' Scans all processes in enumeration order and returns the first match; nothing follows the
    ''' loop, so no match yields IntPtr.Zero.
    ''' </summary>
    Public Function FindWindowByTitle(ByVal Title As String) As IntPtr
        For Each p As Process In System.Diagnostics.Process.GetProcesses
            If p.MainWindowTitle.StartsWith(Title) Then
                Return p.MainWindowHandle
            End If
        Next
    End Function

End Class 'TrainingSurvey
