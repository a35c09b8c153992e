Imports System.IO
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB

<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.UsingCommandData)> _
Public Class FamilyParamScheduler2
    ''' <summary>
    ''' Reads the first line of a local settings file as the standards folder path and hands it to a
    ''' modal FamilyParamFixer dialog. The rest of the settings file is not read.
    ''' </summary>
    Public Function Execute(ByVal revitApp As Autodesk.Revit.UI.UIApplication) As Autodesk.Revit.UI.Result

        '====================================================================
        'So the little corporate standards settings file 
        'doesn't have to reside on the network, so it can be
        'updated without affecting all users
        Dim sConfigFilePath As String = "C:\Revit\Common\FamilyPath.ini"

        ' FileMode.Open requires the settings file to exist already. If it is missing, this
        ' constructor throws.
        Dim fsReadFromFile As New FileStream(sConfigFilePath, FileMode.Open, FileAccess.Read)
        Dim sr As New StreamReader(fsReadFromFile)
        Dim sNetworkPath As String
        ' ReadLine returns Nothing when the file is empty, so the path given to the form can be
        ' Nothing.
        sNetworkPath = sr.ReadLine
        ' Closing the StreamReader also closes the FileStream beneath it.
        sr.Close()

        'Open our famliy scheduler form
        'and pass the path where the standards reside
        Dim ff As New FamilyParamFixer(revitApp, sNetworkPath)
        ' ShowDialog blocks until the form closes, so Execute does not return while the scheduler
        ' is open.
        ff.ShowDialog()

    End Function
End Class

<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.UsingCommandData)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
Public Class FamilyLoadForm
    Implements Autodesk.Revit.UI.IExternalCommand
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long
    ''' <summary>
    ''' Reads the families folder setting and replaces certain known older folder locations with one
    ''' current folder. It then opens that folder in Windows Explorer if it exists. Result.Succeeded
    ''' is always returned, even when the folder cannot be found.
    ''' </summary>
    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Const SHOW_NORMAL As Short = 1
        Dim sNetworkFamiliesPath As String
        sNetworkFamiliesPath = GetValueFromIni("FamiliesNetworkPath1")
        ' Only these three exact strings are redirected to the single consolidated folder. Any
        ' other value, including one with different case or no trailing backslash, passes through
        ' unchanged.
        If sNetworkFamiliesPath = "\\files-a.example\Revit\2011\Families\" Or sNetworkFamiliesPath = "\\files-a.example\Revit\2012\Families\" Or sNetworkFamiliesPath = "\\files-b.example\Revit\2013\Families\" Then
            sNetworkFamiliesPath = "\\files-b.example\Revit\Families\"
        End If

        Try
            ' DirectoryInfo throws for an empty or malformed path. The Catch below turns that into
            ' the same message as a missing folder.
            Dim di As New IO.DirectoryInfo(sNetworkFamiliesPath)
            If di.Exists Then
                ' Shell starts Explorer with Wait set to False, so the command returns at once.
                Shell("C:\WINDOWS\explorer.exe " & Chr(34) & sNetworkFamiliesPath & Chr(34), SHOW_NORMAL, False)
            Else
                MsgBox("Cannot locate family folder on network drive.")
            End If
        Catch ex As Exception
            MsgBox("Cannot locate family folder on network drive.")
        End Try

        Return Result.Succeeded

    End Function
End Class

<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.UsingCommandData)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
Public Class AHUWizard
    Implements Autodesk.Revit.UI.IExternalCommand
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long

    ''' <summary>
    ''' Finds a companion assembly next to this one and creates its wizard form through reflection.
    ''' The command data is passed to the form's constructor, and the form is shown without
    ''' blocking.
    ''' </summary>
    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute

        Dim dllPath As String
        dllPath = GetType(AHUWizard).Assembly.Location
        ' The companion path is made by replacing part of this assembly's file name. If this
        ' assembly's file name lacks that text, the path stays unchanged.
        dllPath = dllPath.Replace("2014AddIns.dll", "2014AHUCreator.dll")
        Dim assm = System.Reflection.Assembly.LoadFrom(dllPath)
        Dim typ As String = "Revit.GARRILOR.frmAHU"
        Dim params = New Object() {revit}
        ' With ignoreCase set to True, CreateInstance picks a constructor whose parameters match
        ' params, that is, one taking the ExternalCommandData.
        Dim frmInstance = assm.CreateInstance(typ, True, System.Reflection.BindingFlags.InvokeMethod, Nothing, params, Nothing, Nothing)
        ' Show is a late-bound call and returns immediately, so the form stays open after Execute
        ' has returned.
        frmInstance.show()
        Return Result.Succeeded

    End Function
End Class

<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.UsingCommandData)> _
Public Class SpaceAndZoneTools
    Implements Autodesk.Revit.UI.IExternalCommand
    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        ' Any exception raised while the dialog runs is caught and its message shown.
        ' Result.Succeeded is still returned.
        Dim frm As SpaceAndZoneToolsForm = New SpaceAndZoneToolsForm(revit)
        Try
            frm.ShowDialog()
        Catch ex As Exception
            MsgBox("Load Cancelled. " & ex.Message)
        End Try

        Return Result.Succeeded
    End Function

End Class
