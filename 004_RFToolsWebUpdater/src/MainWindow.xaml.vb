Imports System
Imports System.IO
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Windows.Shapes
Imports System.Windows.Media.Media3D
Imports Microsoft.Win32


Partial Public Class MainWindow

    Const VersionYear As String = "2014"

    Dim UserAppDataPath As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
    Dim AppDataPath As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)

    'Paths to installed files
    Dim PerUserAddinFolder As String = UserAppDataPath & "\Autodesk\Revit\Addins\2014\"
    Dim PerUserInstallFolder As String = UserAppDataPath & "\Autodesk\Revit\Addins\2014\LorvoVex2014.bundle\Contents\"
    Dim PerComputerInstallFolder As String = AppDataPath & "\Autodesk\ApplicationPlugins\LorvoVex2014.bundle\Contents\"

    Dim ProgMax As Integer
    Dim ProgCurrent As Integer
    Dim LabelMessage As String
    Dim ProgressMessage As String

    'Flag to disable / enable the cancel button
    Dim CancelDisable As Boolean
    Dim UpdateCancelled As Boolean

    'Flag to disable / enable the Force Update button
    Dim ShowForceUpdate As Boolean

    'Flag to perform a Force Update
    Dim PerformForceUpdate As Boolean

    'Flag to start a Force Update once the current run has completed
    Dim ForceUpdatePending As Boolean

    'Current Versions
    Dim CurrentVersion_2013ParameterXfmr As String
    Dim CurrentVersion_2013AddIns As String
    Dim CurrentVersion_2013Bridge As String
    Dim CurrentVersion_2013FormGraph As String
    Dim CurrentVersion_2013Ribbon As String

    'WebVersions
    Dim WebVersion_2013ParameterXfmr As String
    Dim WebVersion_2013AddIns As String
    Dim WebVersion_2013Bridge As String
    Dim WebVersion_2013FormGraph As String
    Dim WebVersion_2013Ribbon As String

    Dim QuietInstall As Boolean

    'This object scans the web for updates and downloads them
    Private WithEvents MyFileDownload As WebFileDownloader

    Public WithEvents BackgroundWorker As BackgroundWorker

    Public Sub New()

        ' This call is required by the InitializeComponent method.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ' This runs on startup

        RotateStory()

        'Check for quiet install
        Dim cmds() As String = System.Environment.GetCommandLineArgs()

        QuietInstall = False

        For Each cmd As String In cmds
            If cmd.ToLower.Contains("quiet") Then
                QuietInstall = True

                'Hide the UI
                Me.Hide()
            End If
        Next

        'Track when the user is performing a force update
        PerformForceUpdate = False

        'Start the background worker
        BackgroundWorker = New BackgroundWorker
        BackgroundWorker.RunWorkerAsync()

    End Sub

    Private Sub RotateStory()

        'Get a ref to the rotation used in both animations. 
        Dim ar As AxisAngleRotation3D = myAngleRotation

        'Loop thru the group and find the models visual3D
        'The first is the parent of the others so when the
        'animation rotates it, it rotates them all
        With MainViewport3D.Children

            Dim oVis As Object
            For Each oVis In MainViewport3D.Children
                If oVis.GetType Is GetType(System.Windows.Media.Media3D.ModelVisual3D) Then
                    Dim mv As ModelVisual3D = CType(oVis, ModelVisual3D)
                    'Rotate the model visual3Ds by setting the transform of each
                    'to a rotation about the y-axis.

                    ar.Axis = New Vector3D(0, 1, 0)

                    Dim rt3d As New RotateTransform3D
                    rt3d.Rotation = ar
                    mv.Transform = rt3d

                    Dim da As New DoubleAnimation()
                    da.From = ar.Angle + 360
                    da.To = ar.Angle
                    da.AutoReverse = False
                    da.RepeatBehavior = RepeatBehavior.Forever

                    da.Duration = New Duration(TimeSpan.FromSeconds(10))

                    Dim sb90 As New Storyboard()
                    sb90.Children.Add(da)

                    Storyboard.SetTargetName(da, "myAngleRotation")
                    Storyboard.SetTargetProperty(da, New PropertyPath(AxisAngleRotation3D.AngleProperty))

                    sb90.Begin(Me)

                End If
            Next

        End With

    End Sub

    Private Sub _Downloader_FileDownloadSizeObtained(ByVal iFileSize As Long) Handles MyFileDownload.FileDownloadSizeObtained

        ProgMax = Convert.ToInt32(iFileSize)

        ProgCurrent = 0

        Me.Dispatcher.BeginInvoke(New UpdateUIDelegate(AddressOf UpdateUI))

    End Sub

    Private Sub _Downloader_FileDownloadComplete() Handles MyFileDownload.FileDownloadComplete

        ProgCurrent = 0

        LabelMessage = "File Download Complete"
        ProgressMessage = ""
        CancelDisable = True

        Me.Dispatcher.BeginInvoke(New UpdateUIDelegate(AddressOf UpdateUI))

    End Sub

    Private Sub _Downloader_FileDownloadFailed(ByVal ex As Exception) Handles MyFileDownload.FileDownloadFailed

        If QuietInstall = False Then
            MsgBox("An error has occured during download: " & ex.Message)
        End If

    End Sub
    Private Sub _Downloader_AmountDownloadedChanged(ByVal iNewProgress As Long) Handles MyFileDownload.AmountDownloadedChanged

        ProgressMessage = WebFileDownloader.FormatFileSize(iNewProgress) & " of " & WebFileDownloader.FormatFileSize(ProgMax) & " downloaded"
        ProgCurrent = Convert.ToInt32(iNewProgress)
        Me.Dispatcher.BeginInvoke(New UpdateUIDelegate(AddressOf UpdateUI))

    End Sub

    Private Sub _Downloader_FileDownloadStopped() Handles MyFileDownload.FileDownloadStopped

        UpdateCancelled = True
        CancelDisable = True

        LabelMessage = "Update Cancelled"
        ProgCurrent = 0

        Me.Dispatcher.BeginInvoke(New UpdateUIDelegate(AddressOf UpdateUI))

    End Sub

    Private Sub BackgroundWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker.DoWork

        Dim UserFailedUpdate As Boolean
        Dim FilesNotWrittenTo As Boolean

        'Initialize values
        UpdateCancelled = False
        ShowForceUpdate = False
        ProgCurrent = 0
        ProgMax = 100
        ProgressMessage = "Waiting..."

        'Set the download path for the Updates Folder
        'This folder is checked for an Updates config file.  If no Updates file is found
        'then a new one is created, and the default files are retrieved and installed
        Dim UpdatesFolderPath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\RFTools Files\Updates\"
        My.Computer.FileSystem.CreateDirectory(UpdatesFolderPath)

        'Look in the Updates folder for Updates2014.ini.  If it exists then it will contain
        'the user-specific versioning info.  Otherwise, we assume that the default versioning info
        'is found later inside this file
        Dim LocalUpdateIniPath As String = UpdatesFolderPath & "Updates2014.ini"

        If File.Exists(LocalUpdateIniPath) = True Then
            'Read the current version numbers out of the Updates2014.ini file
            CurrentVersion_2013ParameterXfmr = FileRoutines.GetValueFromUpdateIni("2014ParameterXfmr", LocalUpdateIniPath)
            CurrentVersion_2013AddIns = FileRoutines.GetValueFromUpdateIni("2014AddIns", LocalUpdateIniPath)
            CurrentVersion_2013Bridge = FileRoutines.GetValueFromUpdateIni("2014Bridge", LocalUpdateIniPath)
            CurrentVersion_2013FormGraph = FileRoutines.GetValueFromUpdateIni("2014FormGraph", LocalUpdateIniPath)
            CurrentVersion_2013Ribbon = FileRoutines.GetValueFromUpdateIni("2014Ribbon", LocalUpdateIniPath)
        Else
            'Create a new Updates2014.ini file with default information
            Call FileRoutines.CreateNewUpdateIni()

            CurrentVersion_2013ParameterXfmr = "1.0.0"
            CurrentVersion_2013AddIns = "1.0.0"
            CurrentVersion_2013Bridge = "1.0.0"
            CurrentVersion_2013FormGraph = "1.0.0"
            CurrentVersion_2013Ribbon = "1.0.0"
        End If

        'See if Updates is working
        Dim UpdatesWorking As Boolean = False

        'Download the name of the newest file versions from our website
        Dim NewVersionsINIPath As String = UpdatesFolderPath & "WebUpdates2014.ini"
        Try
            'Create a New file downloader to get the updates .ini containing the new version numbers
            MyFileDownload = New WebFileDownloader()

            UpdatesWorking = MyFileDownload.DownloadFile("http://www.toolmaker.example/projects/files/WebUpdates2014.ini", NewVersionsINIPath)

        Catch ex As Exception
            If QuietInstall = False Then
                MsgBox("Error retrieving updates: " & ex.Message, vbOKOnly, "Unable To Connect To Web Updates")
            End If

        End Try

        'After trying to use the updates, we now read the new version information from the downloaded initialization file
        If File.Exists(NewVersionsINIPath) = True Then
            WebVersion_2013ParameterXfmr = FileRoutines.GetValueFromUpdateIni("2014ParameterXfmr", NewVersionsINIPath)
            WebVersion_2013AddIns = FileRoutines.GetValueFromUpdateIni("2014AddIns", NewVersionsINIPath)
            WebVersion_2013Bridge = FileRoutines.GetValueFromUpdateIni("2014Bridge", NewVersionsINIPath)
            WebVersion_2013FormGraph = FileRoutines.GetValueFromUpdateIni("2014FormGraph", NewVersionsINIPath)
            WebVersion_2013Ribbon = FileRoutines.GetValueFromUpdateIni("2014Ribbon", NewVersionsINIPath)
        Else
            WebVersion_2013ParameterXfmr = "1.0.0"
            WebVersion_2013AddIns = "1.0.0"
            WebVersion_2013Bridge = "1.0.0"
            WebVersion_2013FormGraph = "1.0.0"
            WebVersion_2013Ribbon = "1.0.0"
        End If

        'Now see what files need updating
        Dim iUpdatesCount As Integer

        Dim UpdateList() As String

        'Track if we need to use an alternative method
        'due to a failed update at default location
        Dim UseAltUpdateMethod As Boolean = False

UseAlternate:
        ReDim Preserve UpdateList(0)
        iUpdatesCount = 0

        If IsNewerVersion(WebVersion_2013ParameterXfmr, CurrentVersion_2013ParameterXfmr) Or PerformForceUpdate = True Or UseAltUpdateMethod = True Then
            ReDim Preserve UpdateList(iUpdatesCount)
            UpdateList(iUpdatesCount) = "2014ParameterXfmr.dll"
            iUpdatesCount += 1
        End If

        If IsNewerVersion(WebVersion_2013AddIns, CurrentVersion_2013AddIns) Or PerformForceUpdate = True Or UseAltUpdateMethod = True Then
            ReDim Preserve UpdateList(iUpdatesCount)
            UpdateList(iUpdatesCount) = "2014AddIns.dll"
            iUpdatesCount += 1
        End If

        If IsNewerVersion(WebVersion_2013Bridge, CurrentVersion_2013Bridge) Or PerformForceUpdate = True Or UseAltUpdateMethod = True Then
            ReDim Preserve UpdateList(iUpdatesCount)
            UpdateList(iUpdatesCount) = "2014Bridge.dll"
            iUpdatesCount += 1
        End If

        If IsNewerVersion(WebVersion_2013FormGraph, CurrentVersion_2013FormGraph) Or PerformForceUpdate = True Or UseAltUpdateMethod = True Then
            ReDim Preserve UpdateList(iUpdatesCount)
            UpdateList(iUpdatesCount) = "2014FormGraph.dll"
            iUpdatesCount += 1
        End If

        If IsNewerVersion(WebVersion_2013Ribbon, CurrentVersion_2013Ribbon) Or PerformForceUpdate = True Then
            ReDim Preserve UpdateList(iUpdatesCount)
            UpdateList(iUpdatesCount) = "2014Ribbon.dll"
            iUpdatesCount += 1
        End If

        'Reset error flag
        UserFailedUpdate = False

        If iUpdatesCount = 0 Then
            'No updates needed
            LabelMessage = "All Files Are Up To Date"
            ProgressMessage = "File versions: " & CurrentVersion_2013ParameterXfmr & ", " & CurrentVersion_2013AddIns & ", " & CurrentVersion_2013Bridge & ", " & CurrentVersion_2013FormGraph _
            & ", " & CurrentVersion_2013Ribbon
            CancelDisable = True
            ShowForceUpdate = True

            Me.Dispatcher.BeginInvoke(New UpdateUIDelegate(AddressOf UpdateUI))

        Else
            'First check installed folders
            Try

                Dim MyInstallInfo As String

                'See if this is the new Beta version
                Dim iInstalledVersion As String = VersionYear

                'Check for the add-in manifest in the AppData\Roaming add-in folder
                If File.Exists(PerUserAddinFolder & "LorvoVex2014.addin") = True Then
                    'Install is in Roaming
                    MyInstallInfo = PerUserInstallFolder
                Else
                    'Install is in AllUsers
                    MyInstallInfo = PerComputerInstallFolder
                End If

                'Now that we know the program folder, try to copy files
                'Copy the new version files into the destination folder

                'Check each file to see if we can write to the file
                'If not, then it is either open or write-protected, or the user
                'installed for only one user but the post-install wants to install
                'for the computer.

                'Write-protection by the computer itself should only occur in the AppData\Roaming folder
                'So we will check and try to correct that simpler than that in the ProgramData folder
                '(installs at the computer level should properly set admin rights)

                If UseAltUpdateMethod = False Then
                    If File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\RFTools Files\Updates\2014UpdatedLibraries\2014Bridge.dll") = True Or File.Exists("C:\RFTools\2014UpdatedLibraries\2014Bridge.dll") Then
                        UseAltUpdateMethod = True
                        GoTo UseAlternate
                    Else
                        'Try opening with exclusive lock
                        Try
                            File.Open(MyInstallInfo & "2014ParameterXfmr.dll", FileMode.Open, FileAccess.ReadWrite, FileShare.None).Close()
                        Catch ex As Exception
                            'Figure out which error we received.
                            'It could come back as permission denied or in use
                            'share.LockRead will not throw an error unless the file is already
                            'locked or permission denied.
                            'But the other fileExists() tests should take care of in-use files
                            If IsAccessDenied(ex) Then
                                'This file is write-protected.
                                'Check if the ParameterXfmr also had this error.
                                'If so, then we should attempt an alternative update method
                                'by copying the Updates2014.ini file to the per-user folder
                                'and adding a key that defines the folder path of the new file.
                                'Note this method only works if the new version is detected and so if you delete Updates2014.ini
                                'without deleting the other 2 lines in the folder, the updates will never see that you have
                                'updated.
                                UseAltUpdateMethod = True
                                GoTo UseAlternate
                            End If
                        End Try

                        'Now try the Addins file
                        'Try opening with exclusive lock
                        Try
                            File.Open(MyInstallInfo & "2014AddIns.dll", FileMode.Open, FileAccess.ReadWrite, FileShare.None).Close()
                        Catch ex As Exception
                            'Figure out which error we received.
                            'It could come back as permission denied or in use
                            'share.LockRead will not throw an error unless the file is already
                            'locked or permission denied.
                            'But the other fileExists() tests should take care of in-use files
                            If IsAccessDenied(ex) Then
                                'This file is write-protected.
                                'Check if the Addins also had this error
                                'If so, then we should attempt an alternative update method
                                'by copying the Updates2014.ini file to the per-user folder
                                'and adding a key that defines the folder path of the new file.
                                'Note this method only works if the new version is detected and so if you delete Updates2014.ini
                                'without deleting the other 2 lines in the folder, the updates will never see that you have
                                'updated.
                                UseAltUpdateMethod = True
                                GoTo UseAlternate
                            End If
                        End Try

                        'Now try the Bridge file
                        'Try opening with exclusive lock
                        Try
                            File.Open(MyInstallInfo & "2014Bridge.dll", FileMode.Open, FileAccess.ReadWrite, FileShare.None).Close()
                        Catch ex As Exception
                            'Figure out which error we received.
                            'It could come back as permission denied or in use
                            'share.LockRead will not throw an error unless the file is already
                            'locked or permission denied.
                            'But the other fileExists() tests should take care of in-use files
                            If IsAccessDenied(ex) Then
                                'This file is write-protected.
                                'Check if the Bridge also had this error
                                'If so, then we should attempt an alternative update method
                                'by copying the Updates2014.ini file to the per-user folder
                                'and adding a key that defines the folder path of the new file.
                                'Note this method only works if the new version is detected and so if you delete Updates2014.ini
                                'without deleting the other 2 lines in the folder, the updates will never see that you have
                                'updated.
                                UseAltUpdateMethod = True
                                GoTo UseAlternate
                            End If
                        End Try

                        'Now try the FormGraph file
                        Try
                            File.Open(MyInstallInfo & "2014FormGraph.dll", FileMode.Open, FileAccess.ReadWrite, FileShare.None).Close()
                        Catch ex As Exception
                            'Figure out which error we received.
                            'It could come back as permission denied or in use
                            'share.LockRead will not throw an error unless the file is already
                            'locked or permission denied.
                            'But the other fileExists() tests should take care of in-use files
                            If IsAccessDenied(ex) Then
                                'This file is write-protected.
                                'Check if the FormGraph also had this error
                                'If so, then we should attempt an alternative update method
                                'by copying the Updates2014.ini file to the per-user folder
                                'and adding a key that defines the folder path of the new file.
                                'Note this method only works if the new version is detected and so if you delete Updates2014.ini
                                'without deleting the other 2 lines in the folder, the updates will never see that you have
                                'updated.
                                UseAltUpdateMethod = True
                                GoTo UseAlternate
                            End If
                        End Try
                    End If
                End If

                'Create a New file downloader
                MyFileDownload = New WebFileDownloader()

                Dim iFileNum As Integer
                iFileNum = 1

                'Download each of the necessary file updates
                For Each sFile As String In UpdateList
                    'Get out of loop if user cancels
                    If UpdateCancelled = True Then
                        Exit For
                    End If

                    CancelDisable = False
                    LabelMessage = "Downloading file " & iFileNum & " of " & UpdateList.Length
                    Me.Dispatcher.BeginInvoke(New UpdateUIDelegate(AddressOf UpdateUI))

                    MyFileDownload.DownloadFileWithProgress("http://www.toolmaker.example/projects/files/" & sFile, UpdatesFolderPath & sFile)

                    iFileNum = iFileNum + 1

                Next

                'Get out of Sub if user canceled
                If UpdateCancelled = True Then
                    Exit Sub
                End If

                'Copy new file versions over old ones
                'First make sure the destination folder exists
                Try
                    My.Computer.FileSystem.CreateDirectory(MyInstallInfo)

                    If UseAltUpdateMethod = True Then
                        'Make sure the Updated Libraries folder exists
                        My.Computer.FileSystem.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\RFTools Files\Updates\2014UpdatedLibraries\")
                    End If

                Catch ex As Exception
                    Throw
                End Try

                iFileNum = 1
                For Each sFile As String In UpdateList
Retrylopp:
                    'Update UI
                    LabelMessage = "Updating File " & iFileNum & " of " & UpdateList.Length
                    Me.Dispatcher.BeginInvoke(New UpdateUIDelegate(AddressOf UpdateUI))

                    'Copy file to install folder
                    'Set default update path
                    Dim UpdatePath As String = MyInstallInfo & sFile

                    'For rare case in which ribbon file fails to update to Program Files,
                    'we should first make sure that the ribbon file is not already present
                    'in the RFTools Update folder
                    Dim UpdateToRFToolsUpdatesFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\RFTools Files\Updates\2014UpdatedLibraries\" & sFile

                    If (UseAltUpdateMethod = True Or File.Exists(UpdateToRFToolsUpdatesFolder) = True) AndAlso sFile.Contains("2014Ribbon") = False Then
                        'Set path to user Updates folder
                        'Note, Ribbon updates to user folder do not occur
                        UpdatePath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\RFTools Files\Updates\2014UpdatedLibraries\" & sFile
                    End If

                    If File.Exists(UpdatePath) = True Or UseAltUpdateMethod = True Then

                        'Check each file to see if we can write to the file
                        'If not, then it is either open or write-protected, or the user
                        'installed for only one user but the post-install wants to install
                        'for the computer.
                        'Write-protection by the computer itself should only occur in the AppData\Roaming folder
                        'So we will check and try to correct that simpler than that in the ProgramData folder

                        '(installs at the computer level should properly set admin rights)
                        '(Update: So far I have not seen this error come up)
                        FilesNotWrittenTo = False

                        Dim FreeHandle As Short
                        Try
                            FreeHandle = FreeFile()
                            FileOpen(FreeHandle, UpdatePath,
                            OpenMode.Binary, OpenAccess.ReadWrite, OpenShare.LockReadWrite)
                            FileClose(FreeHandle)
                        Catch ex As Exception

                            'Figure out which error we received.
                            'It could come back as permission denied or in use
                            'share.LockRead will not throw an error unless the file is already
                            'locked or permission denied.
                            'But the other fileExists() tests should take care of in-use files
                            If IsAccessDenied(ex) Then
                                'This file is write-protected.
                                'However we should not switch to alternate method if
                                'this is the Ribbon file and the user is using alt method
                                'already, because for now this setup doesn't seem to
                                'detect admin rights
                                If UseAltUpdateMethod = False And sFile.Contains("2014Ribbon") = False Then
                                    UseAltUpdateMethod = True
                                    GoTo UseAlternate
                                End If
                            ElseIf File.Exists(UpdatePath) Then
                                'If we don't write to the file, assume it is locked for this attempt
                                'So no go to alternate method, instead tell user to close Revit and wait
                                'Revit should be closed by the call that initiated the update
                                FilesNotWrittenTo = True

                            End If

                        End Try

                        If FilesNotWrittenTo = True Then
                            'This file is open and locked.  Wait for user to close Revit
                            'Give the user a notice if there is a way to update the label
                            'but wait for now, and see if there's an error message instead
                            LabelMessage = "Waiting for user to close Revit before continuing..."
                            Me.Dispatcher.BeginInvoke(New UpdateUIDelegate(AddressOf UpdateUI))
                            Threading.Thread.Sleep(3000)
                            GoTo Retrylopp
                        End If

                        Try

                            'copy the updated version from Updates folder to the Install Folder
                            File.Copy(UpdatesFolderPath & sFile, UpdatePath, True)

                            If sFile.Contains("2014ParameterXfmr") Then
                                Call FileRoutines.WriteValueToIni(LocalUpdateIniPath, "2014ParameterXfmr", WebVersion_2013ParameterXfmr)
                            ElseIf sFile.Contains("2014AddIns") Then
                                Call FileRoutines.WriteValueToIni(LocalUpdateIniPath, "2014AddIns", WebVersion_2013AddIns)
                            ElseIf sFile.Contains("2014Bridge") Then
                                Call FileRoutines.WriteValueToIni(LocalUpdateIniPath, "2014Bridge", WebVersion_2013Bridge)
                            ElseIf sFile.Contains("2014FormGraph") Then
                                Call FileRoutines.WriteValueToIni(LocalUpdateIniPath, "2014FormGraph", WebVersion_2013FormGraph)
                            ElseIf sFile.Contains("2014Ribbon") Then
                                Call FileRoutines.WriteValueToIni(LocalUpdateIniPath, "2014Ribbon", WebVersion_2013Ribbon)
                            End If

                        Catch ex As Exception

                            'Use alternate method and retry
                            If UseAltUpdateMethod = False Then

                                UseAltUpdateMethod = True
                                If QuietInstall = False Then
                                    MsgBox("Failed to update using the default method.  This could be caused by lack of admin privileges.  The updater will now attempt the update using an alternate method.", MsgBoxStyle.OkOnly, "Update Alternate Method")
                                End If
                                GoTo UseAlternate
                            End If

                            'In case of failure of writing the ribbon file,
                            'the user may need admin privileges to write the file
                            'So once this file has failed, do not prompt for it any longer
                            If sFile.Contains("2014Ribbon") Then
                                'Prevent duplicate error messages for failed Ribbon updates
                                If UserFailedUpdate = False Then
                                    If QuietInstall = False Then
                                        MsgBox("Tools have been updated, but the ribbon interface has not.  " & _
                                        "You may need administrator privileges to update this file." & vbNewLine & vbNewLine & _
                                        "You will not be asked to update this file until the next updated version.  " & _
                                        "You may also try re-installing the latest version of the application from www.toolmaker.example" & _
                                        vbNewLine & vbNewLine & ex.Message)
                                    End If
                                    'Up the version even though we failed to update
                                    'so that we don't try to update again until the next version
                                    Call FileRoutines.WriteValueToIni(LocalUpdateIniPath, "2014Ribbon", WebVersion_2013Ribbon)
                                Else
                                    'If ribbon fails a second time, show error and stop updating
                                    If QuietInstall = False Then
                                        MsgBox("There was an error updating the file " & sFile & ".  Try running the Update again or contact support@toolmaker.example if the problem persists.  " & _
                                        "You may also try re-installing the latest version of the applications from www.toolmaker.example" & vbNewLine & vbNewLine & ex.Message)
                                    End If

                                    UserFailedUpdate = True

                                End If
                            Else
                                'Update failed for another file.  This is not good.
                                'But it may be worth resetting the version numbers for the failed files so they update
                                'again on the next attempt.
                                If QuietInstall = False Then
                                    MsgBox("There was an error updating the file " & sFile & ".  Try running the Update again or contact support@toolmaker.example if the problem persists.  " & _
                                    "You may also try re-installing the latest version of the applications from www.toolmaker.example" & vbNewLine & vbNewLine & ex.Message)
                                End If

                                UserFailedUpdate = True
                            End If
                        End Try

                    Else
                        If QuietInstall = False Then
                            MsgBox("Unable to locate the install folder on this computer.  Verify that the tools are installed correctly or contact support@toolmaker.example if the problem persists.", MsgBoxStyle.OkOnly, "Install Files not Found")
                        End If
                        UserFailedUpdate = True
                    End If

                    iFileNum = iFileNum + 1

                Next

            Catch ex As Exception

                If QuietInstall = False Then
                    MsgBox("Error: " & ex.Message)
                End If
                UserFailedUpdate = True

            End Try

            'Report success / failure
            If UserFailedUpdate = True Then
                LabelMessage = "Update Completed With Errors"
            Else
                LabelMessage = "Finished Update"
            End If
            Me.Dispatcher.BeginInvoke(New UpdateUIDelegate(AddressOf UpdateUI))
        End If

        'Close UI if quiet install
        If QuietInstall = True Then
            Me.Dispatcher.BeginInvoke(New UpdateUIDelegate(AddressOf CloseUI))
        End If

    End Sub
    Private Delegate Sub CloseUIDelegate()
    Private Sub CloseUI()

        Me.Close()

    End Sub

    Private Delegate Sub UpdateUIDelegate()

    Private Sub UpdateUI()

        ProgBar.Value = ProgCurrent
        ProgBar.Maximum = ProgMax
        Label1.Content = LabelMessage
        Me.lblProgress.Content = ProgressMessage
        Me.CancelButton.IsEnabled = Not CancelDisable
        Me.ForceUpdateButton.IsEnabled = ShowForceUpdate

        If LabelMessage = "Update Completed With Errors" Then
            If QuietInstall = False Then
                MsgBox(LabelMessage, vbOKOnly, "RF Tools Updater")
            End If

            Me.Close()

        ElseIf LabelMessage = "Finished Update" Then

            If QuietInstall = False Then
                MsgBox(LabelMessage, vbOKOnly, "RF Tools Updater")
            End If

            Me.Close()

        End If

    End Sub

    Private Sub BackgroundWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker.RunWorkerCompleted

        If ForceUpdatePending = True Then
            ForceUpdatePending = False
            BackgroundWorker.RunWorkerAsync()
        End If

    End Sub

    Private Function IsNewerVersion(ByVal webVer As String, ByVal curVer As String) As Boolean
        Dim w As Version = Nothing
        Dim c As Version = Nothing
        If Version.TryParse(webVer, w) AndAlso Version.TryParse(curVer, c) Then
            Return w > c
        End If
        Return webVer > curVer
    End Function

    Private Function IsAccessDenied(ByVal ex As Exception) As Boolean
        Return TypeOf ex Is UnauthorizedAccessException OrElse TypeOf ex.InnerException Is UnauthorizedAccessException _
            OrElse ex.Message.ToLower.Contains("is denied.")
    End Function

    Private Sub CancelButton_Click_1(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles CancelButton.Click

        If MyFileDownload IsNot Nothing Then
            MyFileDownload.StopDownload()
        End If

    End Sub

    Private Sub LinkLabel_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles LinkLabel.MouseDown
        Try
            Process.Start("www.toolmaker.example")
        Catch ex As Exception
            MsgBox("Unable to open web page.  Please go to www.toolmaker.example", MsgBoxStyle.OkOnly, "Web error")

        End Try

    End Sub

    Private Sub ForceUpdateButton_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles ForceUpdateButton.Click
        'Start a new force update
        PerformForceUpdate = True
        If BackgroundWorker.IsBusy Then
            ForceUpdatePending = True
        Else
            BackgroundWorker.RunWorkerAsync()
        End If
    End Sub

    Private Sub ProxyLabel_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles ProxyLabel.MouseDown

        'Show any proxy settings the user may want to modify
        Dim ProxyUI As New ProxySettings
        ProxyUI.ShowDialog()

    End Sub
End Class
