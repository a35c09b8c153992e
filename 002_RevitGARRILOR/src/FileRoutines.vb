Imports System.IO
Imports System.Environment

Module FileRoutines


    Private Const Yearnum As Integer = 14

    Public Function GetInquiry() As Integer
        Dim licenseInt As Integer = Mac2.get_status(Yearnum, False)
        If licenseInt = 3 Then
            Dim licenseForm As LicenseInfoForm
            licenseForm = New LicenseInfoForm()
            licenseForm.ShowDialog()
        End If
        Return licenseInt
    End Function
    Public Function GetValueFromUpdateIni(ByVal ParameterName As String, ByVal INIPathToRead As String) As String
        '' Loops through all elements in the INI file and pulls one particular value
        Dim valueStr As String = ""
        Dim iniList As List(Of String) = New List(Of String)
        Dim iniArr() As String
        If Dir(INIPathToRead) <> "" Then
            iniArr = System.IO.File.ReadAllLines(INIPathToRead)
            iniList.AddRange(iniArr)
            Array.Clear(iniArr, 0, iniArr.Length)

            For iList As Integer = 0 To iniList.Count - 1
                If InStr(iniList(iList), "[" & ParameterName & "]=") Then
                    valueStr = Mid(iniList(iList), Len(ParameterName) + 4)
                    Exit For
                End If
            Next

        End If
        Return valueStr
    End Function
    Public Sub GetFileUpdates(ByVal UpdaterPath As String, ByVal NetworkDLLPath As String)
        '' This function updates all 2014Addins.dll, and 2014FormGraph.dll files, to point at the latest files.  A system is also put in place so that theres no problem when someone is currently running the file.

        ' If the machine is not connected to an office, skip
        If UserDomainName.ToUpper.Contains("GARNETRA") = False Then
            Exit Sub
        End If

        Dim CommonRoutinesClass As New CommonRoutines

        Dim IsNetworkInstall As String = CommonRoutinesClass.GetValueFromIni("IsConnectedToNetworkInstall")

        If IsNetworkInstall = "False" Then
            Exit Sub ' Do not try to sync up, just load the 2014Bridge.dll's
        End If

        ' Determine if file is in use already
        Dim FileLock As Boolean = FileInUse(UpdaterPath)

        If FileLock = True Then
            Exit Sub ' The addins file is in use currently, do not try to copy or compare.
        End If

        Dim UpdaterFileDate As Date = System.IO.File.GetLastWriteTime(UpdaterPath)

        If Dir(NetworkDLLPath) = "" Then
            Exit Sub
        End If
        Dim NetworkDllDate As Date
        Try
            NetworkDllDate = System.IO.File.GetLastWriteTime(NetworkDLLPath)
        Catch ex As Exception

        End Try
        Select Case Date.Compare(UpdaterFileDate, NetworkDllDate)
            Case -1
                ' The local file is older than the network file.
                FileCopy(NetworkDLLPath, UpdaterPath)
            Case 0
                ' The DateTimes are equal.

            Case 1
                ' The first DateTime instance occurs after the second.
        End Select


    End Sub
    Public Function FileInUse(ByVal sFile As String) As Boolean
        '' Does a check if there is a file lock on the AddIns.dll

        If System.IO.File.Exists(sFile) Then

            Try
                'Try to open the file for access to make sure that
                'it is not locked by another application or the OS.
                'If the file is in use, an error will occur.
                Dim FileNum As Short = FreeFile()
                FileOpen(FileNum, sFile, OpenMode.Binary, OpenAccess.ReadWrite, OpenShare.LockReadWrite)
                FileClose(FileNum)

            Catch
                'If the sFile is still open by another application 
                'or the OS an instance of the System.IO.IOException 
                'should be thrown.
                Return True
            End Try

        End If

        Return False
    End Function

End Module
