Imports System.IO

Module FileRoutines
    Private Const Yearnum = 14
    'VersionYear used for ini file entries because tools are version specific
    Private Const VersionYear = 2014


    'Copy/paste in updates.ini AFTER UPDATING IT Text bel ow the line to be copied is to be pasted as subsequent lines 
    '<updates.ini>
    '[2014ParameterXfmr]=1.0.2.15
    '[2014AddIns]=1.0.2.14
    '[2014Bridge]=1.0.2.06
    '[2014FormGraph]=1.0.2.0
    '[2014Ribbon]=1.0.2.02

    Sub CreateNewUpdateIni()
        'this routine writes values to the wrapper's update.ini file 
        'Values to be added are hardwired below

        'Open updates.ini file.  Add new lines
        'create folder
        Dim FolderPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim FullFolderPath = FolderPath & "\RFTools Files\Updates\"
        My.Computer.FileSystem.CreateDirectory(FullFolderPath)
        ' With VersionYear 2014 this gives Updates2014.ini.
        Dim INIFilePath = FullFolderPath & "Updates" & VersionYear & ".ini" 'file full path
        ' FileMode.Create empties an existing file, so each call replaces every entry with the
        ' list below.
        Dim INIFileStream As New FileStream(INIFilePath, _
                                             FileMode.Create, _
                                             FileAccess.Write)
        Dim INIStreamWriter As New StreamWriter(INIFileStream)

        'Write  INI Entries

        'UPDATE AS NEEDED
        'version history
        '14 - 1.0.2.15 - first installer - node selector/tag assist
        '14 - 1.0.2.13 - added internal load validation on start.
        '14 - 1.0.2.11 - context sensitive menu - furnishing grid - was not activating under right conditions.
        '14 - 1.0.2.9 - tag assist - added freeze, added press n to keep id tag, added 
        '14 - 1.0.2.3 - Ini comparison operator was wrong.  Changed to ActualVersion = FileVersio...
        '14 - 1.0.2.2 - node selector - was using default values

        INIStreamWriter.WriteLine("[" & VersionYear & "ParameterXfmr]=1.0.2.15")
        INIStreamWriter.WriteLine("[" & VersionYear & "AddIns]=1.0.2.14")
        INIStreamWriter.WriteLine("[" & VersionYear & "Bridge]=1.0.2.06")
        INIStreamWriter.WriteLine("[" & VersionYear & "FormGraph]=1.0.2.0")
        INIStreamWriter.WriteLine("[" & VersionYear & "Ribbon]=1.0.2.02")

        ' Closing also flushes the writer and releases the file; skipping it can leave lines
        ' unwritten.
        INIStreamWriter.Close()

    End Sub


    ''' <summary>
    ''' Returns an empty string when the file is missing or no line holds the name.
    ''' </summary>
    Public Function GetValueFromUpdateIni(ByVal ParameterName As String, _
                                    ByVal INIPathToRead As String) As String
        'Parameter name is like ParameterXfmrVersion; value would be "1.0.1.9" 
        'value returned is the value for ParameterName as a string

        'init current value string
        Dim currentvalue As String = ""

        ' open ini file
        If Dir(INIPathToRead) <> "" Then
            'add lines to list
            Dim INIFileLines As New List(Of String)
            Dim INIFileLinesAsArray As Array = System.IO.File.ReadAllLines(INIPathToRead)
            INIFileLines.AddRange(INIFileLinesAsArray)
            Array.Clear(INIFileLinesAsArray, 0, INIFileLinesAsArray.Length)

            'look for line with parameter name
            For lineindex = 0 To (INIFileLines.Count - 1) Step 1
                ' InStr gives the match position, zero when absent, so any nonzero value counts as
                ' found. The first matching line wins.
                If InStr(INIFileLines(lineindex), "[" & ParameterName & "]=") Then
                    'return value from there
                    currentvalue = Mid(INIFileLines(lineindex), Len(ParameterName) + 4)
                    Exit For
                End If
            Next

        End If

        Return currentvalue
    End Function

    ''' <summary>
    ''' Any failure to open the file exclusively reports True. A missing file reports False.
    ''' </summary>
    Public Function FileInUse(ByVal sFile As String) As Boolean
        If System.IO.File.Exists(sFile) Then
            Try
                Dim FileNum As Short = FreeFile()
                ' LockReadWrite asks for sole access, so this open fails while another process
                ' holds the file.
                FileOpen(FileNum, sFile, OpenMode.Binary, OpenAccess.ReadWrite, OpenShare.LockReadWrite, CType(-1, Integer))
                'int needs conversion to integer per vs2012
                FileClose(FileNum)
            Catch
                Return True
            End Try
        End If
        Return False
    End Function


    ''' <summary>
    ''' Returns False and creates nothing when the file is missing. Otherwise the first matching
    ''' line is replaced, or the entry is appended at the end.
    ''' </summary>
    Public Function WriteValueToIni(ByVal IniFilePath As String, ByVal ParameterName As String, ByVal ValueToWrite As String) As Boolean

        Dim locationOfLineToChange As Integer
        If Dir(IniFilePath) <> "" Then
            'add lines to list
            Dim INIFileLines As New List(Of String)
            Dim INIFileLinesAsArray As Array = System.IO.File.ReadAllLines(IniFilePath)
            INIFileLines.AddRange(INIFileLinesAsArray)
            Array.Clear(INIFileLinesAsArray, 0, INIFileLinesAsArray.Length)

            'look for line with parameter name
            locationOfLineToChange = -1 'initialize
            Dim blanklineindex As Integer = 0
            For lineindex = 0 To (INIFileLines.Count - 1) Step 1
                If InStr(INIFileLines(lineindex), "[" & ParameterName & "]=") Then
                    'return value from there
                    locationOfLineToChange = lineindex
                    Exit For
                End If
            Next

            'if line was found, just change the value.  if not found, add it.
            If locationOfLineToChange = -1 Then
                'line not found, add it
                INIFileLines.Insert(INIFileLines.Count, "[" & ParameterName & "]=" & ValueToWrite)
            Else
                'line found, put it in there
                INIFileLines.Item(locationOfLineToChange) = "[" & ParameterName & "]=" & ValueToWrite
            End If

            'after changes are complete, write the file
            INIFileLinesAsArray = INIFileLines.ToArray
            Dim INIFileLinesAsIEnum As IEnumerable(Of String) = TryCast(INIFileLinesAsArray, IEnumerable(Of String))
            ' The whole file is rewritten from the list.
            System.IO.File.WriteAllLines(IniFilePath, INIFileLinesAsIEnum)
            Return True
        Else
            Return False
        End If

    End Function
End Module
