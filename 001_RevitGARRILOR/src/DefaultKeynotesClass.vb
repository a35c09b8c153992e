#Region "Imports"
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports System.Collections.Generic
#End Region
''' <summary>
''' Revit command that resolves this project's keynote file, seeds it when it is missing, stores its
''' path in a shared settings file and then launches the updater program. With Manual transaction
''' mode, Revit opens no transaction around the command.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
Public Class RefreshKeynoteDB
    Implements Autodesk.Revit.UI.IExternalCommand
    Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long
    ''' <summary>
    ''' The keynote file name is built from the project's path: the central model's path when the
    ''' file is workshared, otherwise the local file's own path. The name is the folder plus
    ''' "Revit_Keynotes_" plus the file name without its extension.
    ''' </summary>
    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute

        Dim exeFilePath As String
        Dim iniFile As String
        Dim ThisRevitPath As String

        Dim Revit2011 As UIApplication
        Dim DOC As Document


        Dim shareDocPath As String
        Dim docPath As String
        Dim i As Integer
        Dim PathStartPos As Integer
        Dim keynoteFile As String
        Dim ProjectPath As String
        Dim ProjectName As String
        Dim LenString As Integer
        Dim JunkVar As Integer


        Revit2011 = revit.Application

        ' Everything below acts on the active document only.
        DOC = Revit2011.ActiveUIDocument.Document
        'I use the application post command to reset the view to 3D
        Revit2011.PostCommand(RevitCommandId.LookupPostableCommandId(PostableCommand.Default3DView))

        'if this is a central file, get the central file info, otherwise get the local path from this file
        shareDocPath = Nothing
        docPath = Nothing

        ' For a workshared file the central path wins, so every local copy on every machine
        ' resolves to the same folder and the same keynote file.
        If DOC.GetWorksharingCentralModelPath IsNot Nothing Then
            'Converts from a ModelPath to a user-visible path
            shareDocPath = ModelPathUtils.ConvertModelPathToUserVisiblePath(DOC.GetWorksharingCentralModelPath)
        End If
        docPath = DOC.PathName

        ' In VB, comparing a string with Nothing treats Nothing as an empty string, so an empty
        ' central path also falls through to the local path.
        If shareDocPath <> Nothing Then
            ThisRevitPath = shareDocPath
        Else
            ThisRevitPath = docPath
        End If

        ' Find position of rightmost backslash in path

        For i = 1 To Len(ThisRevitPath)
            ' Extract current character from path
            If Mid$(ThisRevitPath, i, 1) = "\" Or Mid$(ThisRevitPath, i, 1) = "/" Then
                ' The loop keeps overwriting the position, so when it ends PathStartPos holds the
                ' 1-based index of the last separator. Both slash kinds count, so UNC and
                ' forward-slash paths split alike.
                PathStartPos = i
            End If
        Next i

        ' Extract project path and name
        ProjectPath = ""
        ProjectName = ""
        ' When no separator is found, for example an unsaved document with no path, both parts
        ' stay empty and the keynote name becomes a bare relative file name.
        If PathStartPos > 0 Then
            ProjectPath = Mid$(ThisRevitPath, 1, PathStartPos)
            ProjectName = Mid$(ThisRevitPath, PathStartPos + 1, Len(ThisRevitPath))
            LenString = Len(ProjectName)
            ' The last four characters, a dot and a three-letter extension, are dropped. For
            ' example, "P:\Jobs\Tower.rvt" gives PathStartPos 8, ProjectPath "P:\Jobs\",
            ' ProjectName "Tower" and keynoteFile "P:\Jobs\Revit_Keynotes_Tower.txt".
            ProjectName = Left(ProjectName, LenString - 4)
        End If
        keynoteFile = ProjectPath & "Revit_Keynotes_" & ProjectName & ".txt"

        Try
            ' An existing keynote file is never touched; only a missing one is created.
            If File.Exists(keynoteFile) = False Then
                Dim generalKeynotefile As String
                generalKeynotefile = "\\fileserver.example\Revit\Tools\Keynoting\Default_Revit_Keynotes.txt"
                ' The shared default on the network is preferred. When it can't be reached, the
                ' text embedded in the add-in's resources is written out as UTF-16.
                If File.Exists(generalKeynotefile) Then
                    System.IO.File.Copy(generalKeynotefile, keynoteFile, True)
                Else
                    System.IO.File.WriteAllText(keynoteFile, My.Resources.Default_Revit_Keynotes(), System.Text.Encoding.Unicode)
                End If
            End If
        Catch ex As Exception
            ' A failure here only shows a message box. The command goes on to record the path and
            ' launch the updater anyway.
            MsgBox("Unable to create default keynotes file.  Error: " & ex.Message, MsgBoxStyle.OkOnly, _
                   "File Create Error")
        End Try
        iniFile = "C:\Revit\Common\KeynotePath.ini"

        ' FileMode.Create truncates any existing settings file, so after each run it holds exactly
        ' one line: the current keynote path.
        Dim fs As FileStream = New FileStream(iniFile, FileMode.Create, FileAccess.Write)
        Dim sw As New StreamWriter(fs, System.Text.Encoding.Unicode)

        sw.WriteLine(keynoteFile)
        sw.Close()

        exeFilePath = "C:\Revit\Common\UpdateKeynoteDB.exe"
        ' Style 3 opens the updater maximized with focus. Shell starts it and returns at once, so
        ' the command reports success without waiting for the update to finish.
        JunkVar = Shell(exeFilePath, 3)
        Return Result.Succeeded
    End Function

End Class

''' <summary>
''' Deriving from MarshalByRefObject lets instances be called through a proxy from another
''' application domain.
''' </summary>
Public Class CallOutsideDLL
    Inherits System.MarshalByRefObject
    Public Sub DoSomething()
        MsgBox("doing something here55")
    End Sub
End Class
''' <summary>
''' Revit command that opens the project's folder in Windows Explorer. It resolves the folder the
''' same way as the keynote commands: the central model's path first, then the local path.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
Public Class OpenProjectFolder
    Implements Autodesk.Revit.UI.IExternalCommand
    Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long
    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute

        Dim ThisRevitPath As String

        Dim Revit2011 As UIApplication
        Dim DOC As Document


        Dim shareDocPath As String
        Dim docPath As String
        Dim i As Integer
        Dim PathStartPos As Integer

        Dim ProjectPath As String
        Dim ProjectName As String


        Revit2011 = revit.Application

        DOC = Revit2011.ActiveUIDocument.Document

        'if this is a central file, get the central file info, otherwise get the local path from this file
        shareDocPath = Nothing
        docPath = Nothing

        If DOC.GetWorksharingCentralModelPath IsNot Nothing Then
            'Converts from a ModelPath to a user-visible path
            shareDocPath = ModelPathUtils.ConvertModelPathToUserVisiblePath(DOC.GetWorksharingCentralModelPath)
        End If
        docPath = DOC.PathName

        ' An empty central path counts as Nothing here too, so the local path is used.
        If shareDocPath <> Nothing Then
            ThisRevitPath = shareDocPath
        Else
            ThisRevitPath = docPath
        End If

        ' Find position of rightmost backslash in path
        For i = 1 To Len(ThisRevitPath)
            ' Extract current character from path
            If Mid$(ThisRevitPath, i, 1) = "\" Or Mid$(ThisRevitPath, i, 1) = "/" Then
                PathStartPos = i
            End If
        Next i

        ' Extract project path and name
        ProjectPath = ""
        ProjectName = ""
        ' Unlike the keynote commands, the extension is not trimmed here, because only the folder
        ' is used below.
        If PathStartPos > 0 Then
            ProjectPath = Mid$(ThisRevitPath, 1, PathStartPos)
            ProjectName = Mid$(ThisRevitPath, PathStartPos + 1, Len(ThisRevitPath))
        End If

        ' The folder is wrapped in quotes so that a path with spaces reaches Explorer as one
        ' argument. Style 1 shows the window normally with focus.
        Shell("C:\WINDOWS\explorer.exe """ & ProjectPath & """", 1)
        Return Result.Succeeded
    End Function
End Class

''' <summary>
''' Revit command that resolves and seeds the keynote file like RefreshKeynoteDB. It then points the
''' external Keynote Manager at that file by rewriting the LastUsed entry in the manager's own
''' settings file, and launches the manager.
''' </summary>
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
Public Class EditKeynotes
    Implements Autodesk.Revit.UI.IExternalCommand
    Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long
    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute

        Dim iniFile As String
        Dim ThisRevitPath As String

        Dim Revit2011 As UIApplication
        Dim DOC As Document


        Dim shareDocPath As String
        Dim docPath As String
        Dim i As Integer
        Dim PathStartPos As Integer
        Dim keynoteFile As String
        Dim ProjectPath As String
        Dim ProjectName As String
        Dim LenString As Integer
        Dim TempString As String
        Dim JunkVar As Integer
        ' Any error in resolving paths, reading or writing the settings file, or launching the
        ' manager ends in one message box showing the exception text.
        Try

            Revit2011 = revit.Application

            DOC = Revit2011.ActiveUIDocument.Document

            'if this is a central file, get the central file info, otherwise get the local path from this file
            shareDocPath = Nothing
            docPath = Nothing

            If DOC.GetWorksharingCentralModelPath IsNot Nothing Then
                'Converts from a ModelPath to a user-visible path
                shareDocPath = ModelPathUtils.ConvertModelPathToUserVisiblePath(DOC.GetWorksharingCentralModelPath)
            End If

            docPath = DOC.PathName

            If shareDocPath <> Nothing Then
                ThisRevitPath = shareDocPath
            Else
                ThisRevitPath = docPath
            End If

            ' Find position of rightmost backslash in path

            For i = 1 To Len(ThisRevitPath)
                ' Extract current character from path
                If Mid$(ThisRevitPath, i, 1) = "\" Or Mid$(ThisRevitPath, i, 1) = "/" Then
                    PathStartPos = i
                End If
            Next i

            ' Extract project path and name
            ProjectPath = ""
            ProjectName = ""
            If PathStartPos > 0 Then
                ProjectPath = Mid$(ThisRevitPath, 1, PathStartPos)
                ProjectName = Mid$(ThisRevitPath, PathStartPos + 1, Len(ThisRevitPath))
                LenString = Len(ProjectName)
                ProjectName = Left(ProjectName, LenString - 4)
            End If
            ' The naming matches RefreshKeynoteDB exactly, so both commands read and write the
            ' same keynote file for a given project.
            keynoteFile = ProjectPath & "Revit_Keynotes_" & ProjectName & ".txt"

            Try
                If File.Exists(keynoteFile) = False Then
                    Dim generalKeynotefile As String
                    generalKeynotefile = "\\fileserver.example\Revit\Tools\Keynoting\Default_Revit_Keynotes.txt"
                    If File.Exists(generalKeynotefile) Then
                        System.IO.File.Copy(generalKeynotefile, keynoteFile, True)
                    Else
                        System.IO.File.WriteAllText(keynoteFile, My.Resources.Default_Revit_Keynotes(), System.Text.Encoding.Unicode)
                    End If
                End If
            Catch ex As Exception
                MsgBox("Unable to create default keynotes file.  Error: " & ex.Message, MsgBoxStyle.OkOnly, _
                       "File Create Error")
            End Try

            ' The manager's settings live under the current user's roaming application data
            ' folder, so the entry is rewritten per user.
            TempString = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
            iniFile = TempString & "\Keynote Manager\Keynote Manager.ini"

            ' Dir returns an empty string when the file does not exist. The settings file being
            ' present therefore shows the manager has already been set up on this machine for this
            ' user.
            If Dir(iniFile) <> "" Then
                'file found
                Dim textLines As List(Of String) = New List(Of String)
                Dim textArray As String()
                Dim lineCount As Integer

                textArray = File.ReadAllLines(iniFile)
                textLines.AddRange(textArray)
                ' The lines were already copied into textLines, so clearing the array loses
                ' nothing.
                Array.Clear(textArray, 0, textArray.Length)

                For lineCount = 0 To textLines.Count - 1
                    ' Only the first line beginning with "LastUsed" is replaced. If there is no
                    ' such line, the file is rewritten with its lines unchanged and no entry is
                    ' added.
                    If Left(textLines(lineCount), 8) = "LastUsed" Then
                        'change this line
                        textLines(lineCount) = "LastUsed=" & keynoteFile
                        Exit For
                    End If
                Next
                textArray = textLines.ToArray
                ' A String() always implements IEnumerable(Of String), so the cast succeeds. It
                ' selects the WriteAllLines overload that takes an encoding, and the file is
                ' rewritten as UTF-16 whatever its earlier encoding was.
                Dim source As IEnumerable(Of String) = TryCast(textArray, IEnumerable(Of String))
                System.IO.File.WriteAllLines(iniFile, source, Encoding.Unicode)
            Else
                ' In this branch the keynote path is not recorded anywhere the manager reads, yet
                ' the manager is still launched below.
                MsgBox("Keynote Manager is running for the first time on this computer.  When the Keynote manager is done installing, close it and re-run from Revit." & vbCrLf & vbCrLf & "Leave the box that says 'I'm and Fabrikam employee' unchecked and agree to the terms to finish the install.  Contact Alex Sample if this message appears more than one time.")
                'No file found
            End If
            Dim keyManager As String
            keyManager = "C:\Revit\Common\Keynote Manager.exe"
            ' The manager starts in a normal window with focus, and the command returns without
            ' waiting for it to close.
            JunkVar = Shell(keyManager, 1)

            Return Result.Succeeded

        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
            Return Result.Failed
        End Try
    End Function

End Class
