' Revit external command that opens a reference Access database from the user's local disk, first
' copying it from a network folder when the local database or its marker file is missing. Execute
' checks the two fixed local paths and refreshes them from the network folder read from the ini
' setting. It then writes a per-user Access security value for three Office versions, starts the
' database through the shell and brings its window to the front. FindWindowByTitle finds that
' window by scanning running processes for a matching main-window title.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports System.IO 'the underlying C# system does have statics but it has to be specified

<Transaction(TransactionMode.Manual)> _
    <Regeneration(RegenerationOption.Manual)> _
    <Journaling(JournalingMode.NoCommandData)> _
Public Class ReferenceDB
    Implements Autodesk.Revit.UI.IExternalCommand

    Public Declare Function SetForegroundWindow _
        Lib "user32" ( _
        ByVal hWnd As Long) _
    As Long
    
    Private Declare Function ShowWindow Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal nCmdShow As Integer) As Boolean


    Public Function Execute( _
           ByVal revit As ExternalCommandData, _
           ByRef message As String, _
           ByVal elements As ElementSet) _
       As Result Implements IExternalCommand.Execute

        ' szLauncher is a marker file created next to the local copy, while szOperations is the
        ' local database that is actually opened.
        Dim szLauncher As String
        Dim szOperations As String
        Dim szServerFSO As String

        Dim objFSO As FileStream
        Dim objStream As StreamWriter

        Dim objGeneral As New GeneralTools
        objGeneral.ClearAccessWarnings()

        szLauncher = "C:\Revit\Common\DBUpdate2.dat"
        szOperations = "C:\Revit\Common\RevitReferenceDB.accde"
        szServerFSO = ""

        ' Dir returns an empty string for a missing path, so nothing is refreshed only when both
        ' the database and the marker already exist locally; otherwise the network copy is tried.
        If Dir(szOperations) <> "" And Dir(szLauncher) <> "" Then

        Else

            ' The ini folder value is joined straight onto the file name, so it must already end
            ' with a backslash for the result to name a file inside that folder.
            szServerFSO = GetValueFromIni("DatabasesNetworkPath") & "RevitReferenceDB.accde"


            If Dir(szServerFSO) <> "" Then
                ' The copy happens only when the network file is found; if it is not, the open
                ' step below still works as long as an older local database exists.
                FileCopy(szServerFSO, szOperations)
                If Dir(szLauncher) = "" Then
                    Dim file As String = szLauncher
                    ' The marker is written only if it is still missing, and holds the single line
                    ' RevitRefDB in UTF-16 encoding.
                    objFSO = New FileStream(file, FileMode.Create, FileAccess.Write) 'file is the string filename

                    objStream = New StreamWriter(objFSO, System.Text.Encoding.Unicode)
                    objStream.WriteLine("RevitRefDB")
                    objStream.Close()
                End If
            End If
        End If

        ' Reached whether or not a copy happened; the database is opened only if it now exists at
        ' the local path.
        If Dir(szOperations) <> "" Then
            ''Start the opening of the accdb
            Dim Filename As String
            Dim objWindows As IntPtr

            Filename = szOperations
            Dim key As Microsoft.Win32.RegistryKey

            ' The same VBAWarnings value of 1 is written under the current user's Access Security
            ' key for Office 12.0, 14.0 and 15.0, and each key is created when OpenSubKey returns
            ' Nothing for it.
            key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\12.0\Access\Security", True)
            If key Is Nothing Then
                key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Microsoft\Office\12.0\Access\Security")
            End If
            If key IsNot Nothing Then
                key.SetValue("VBAWarnings", 1)
                key.Close()
            End If
            key = Nothing
            key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\14.0\Access\Security", True)
            If key Is Nothing Then
                key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Microsoft\Office\14.0\Access\Security")
            End If
            If key IsNot Nothing Then
                key.SetValue("VBAWarnings", 1)
                key.Close()
            End If
            key = Nothing
            key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\15.0\Access\Security", True)
            If key Is Nothing Then
                key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Microsoft\Office\15.0\Access\Security")
            End If
            If key IsNot Nothing Then
                key.SetValue("VBAWarnings", 1)
                key.Close()
            End If

            Dim pInfo As System.Diagnostics.ProcessStartInfo = New System.Diagnostics.ProcessStartInfo()
            ' UseShellExecute makes Windows open the .accde file through its file association
            ' rather than trying to run it as an executable.
            pInfo.UseShellExecute = True
            pInfo.FileName = Filename

            System.Diagnostics.Process.Start(pInfo)
            ' A fixed half-second wait gives Access time to create its window; if the title has
            ' not appeared by then, the lookup finds no window to bring forward.
            System.Threading.Thread.Sleep(500)
            objWindows = FindWindowByTitle("RevitReferenceDB")
            SetForegroundWindow(objWindows)

        Else
            MsgBox("Could not find the reference database on your computer or the network drive.  Contact Alex Morgan for more information.")
        End If

    End Function 'Execute
    ''' <summary>
    ''' Returns the main window handle of the first running process whose title begins with Title,
    ''' compared case-sensitively; when no process matches, the loop ends without a Return and
    ''' IntPtr.Zero comes back.
    ''' </summary>
    Public Function FindWindowByTitle(ByVal Title As String) As IntPtr
        For Each p As Process In System.Diagnostics.Process.GetProcesses
            If p.MainWindowTitle.StartsWith(Title) Then
                Return p.MainWindowHandle
            End If
        Next
    End Function


End Class 'ReferenceDB
