' Ribbon entry points that hand each command on to a class in 2014AddIns.dll. Each Update class's
' Execute passes one fixed class name to HandOn. HandOn runs the licence inquiry, gives
' FileRoutines.GetFileUpdates the local dll path and the network copy named by the office ini,
' then loads the dll, creates the named class and calls its Execute by reflection with the same
' arguments. The message the called command writes is copied back for Revit. UpdateLicenseInfo is
' the one class that skips HandOn and only shows the licence form.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes

''' <summary>
''' The ribbon's bridge classes missing from these sources, each a sibling of HWMainUD.vb's: licence
''' check, then Execute of Revit.GARRILOR.X in 2014AddIns.dll beside the bridge (HandOn holds that
''' pattern once). UpdateLicenseInfo opens the licence form itself.
''' </summary>
Module BridgeHandOn
    Function HandOn(ByVal cname As String, ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result
        Dim updtType As Integer = FileRoutines.GetInquiry()
        ' An inquiry result of 3 stops here, before anything is loaded. Nothing becomes the Result
        ' enum's zero value, which the bridge tests see reported as Succeeded after the licence
        ' form closes.
        If updtType = 3 Then Return Nothing
        ' The AddIns dll must sit beside the bridge under that exact name. If the bridge file is
        ' not named 2014Bridge.dll, Replace changes nothing and the bridge's own path is used.
        Dim myPath As String = GetType(CommonRoutines).Assembly.Location.Replace("2014Bridge.dll", "2014AddIns.dll")
        Dim cr As New CommonRoutines
        ' This must come before LoadFrom, because once the assembly is loaded its file stays in
        ' use by the process. The network path is "" when the ini names no folder.
        FileRoutines.GetFileUpdates(myPath, cr.GetNetworkPathForDll("2014AddIns.dll"))
        ' CreateInstance looks up the full type name and returns Nothing when no such class
        ' exists, so the GetType call on the next line then throws.
        Dim obj = System.Reflection.Assembly.LoadFrom(myPath).CreateInstance(cname)
        Dim args As Object() = {revit, message, elements}
        ' InvokeMember writes the ByRef message back into args, and any exception from the command
        ' arrives wrapped in a TargetInvocationException.
        HandOn = obj.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, obj, args)
        ' Without this copy, a failure message set by the called command would not reach Revit.
        message = CStr(args(1))
    End Function
End Module

''' <summary>
''' The attributes on every Update class declare manual transactions, so the bridge opens none and
''' the called command manages its own. Each class name passed to HandOn must match a public
''' IExternalCommand in 2014AddIns.dll.
''' </summary>
<Transaction(TransactionMode.Manual), Journaling(JournalingMode.NoCommandData), Regeneration(RegenerationOption.Manual)> _
Public Class UpdateReferenceDB
    Implements IExternalCommand
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Return HandOn("Revit.GARRILOR.ReferenceDB", revit, message, elements)
    End Function
End Class

<Transaction(TransactionMode.Manual), Journaling(JournalingMode.NoCommandData), Regeneration(RegenerationOption.Manual)> _
Public Class UpdateEditKeynotes
    Implements IExternalCommand
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Return HandOn("Revit.GARRILOR.EditKeynotes", revit, message, elements)
    End Function
End Class

<Transaction(TransactionMode.Manual), Journaling(JournalingMode.NoCommandData), Regeneration(RegenerationOption.Manual)> _
Public Class UpdateRefreshKeynoteDB
    Implements IExternalCommand
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Return HandOn("Revit.GARRILOR.RefreshKeynoteDB", revit, message, elements)
    End Function
End Class

<Transaction(TransactionMode.Manual), Journaling(JournalingMode.NoCommandData), Regeneration(RegenerationOption.Manual)> _
Public Class UpdateOpenProjectFolder
    Implements IExternalCommand
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Return HandOn("Revit.GARRILOR.OpenProjectFolder", revit, message, elements)
    End Function
End Class

<Transaction(TransactionMode.Manual), Journaling(JournalingMode.NoCommandData), Regeneration(RegenerationOption.Manual)> _
Public Class UpdateRaytraceCopyWindows
    Implements IExternalCommand
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Return HandOn("Revit.GARRILOR.RaytraceCopyWindows", revit, message, elements)
    End Function
End Class

<Transaction(TransactionMode.Manual), Journaling(JournalingMode.NoCommandData), Regeneration(RegenerationOption.Manual)> _
Public Class UpdateSpaceAndZoneTools
    Implements IExternalCommand
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Return HandOn("Revit.GARRILOR.SpaceAndZoneTools", revit, message, elements)
    End Function
End Class

<Transaction(TransactionMode.Manual), Journaling(JournalingMode.NoCommandData), Regeneration(RegenerationOption.Manual)> _
Public Class UpdateRemoveFromCkt
    Implements IExternalCommand
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Return HandOn("Revit.GARRILOR.RemoveFromCkt", revit, message, elements)
    End Function
End Class

<Transaction(TransactionMode.Manual), Journaling(JournalingMode.NoCommandData), Regeneration(RegenerationOption.Manual)> _
Public Class UpdateMergeCkts
    Implements IExternalCommand
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Return HandOn("Revit.GARRILOR.MergeCkts", revit, message, elements)
    End Function
End Class

<Transaction(TransactionMode.Manual), Journaling(JournalingMode.NoCommandData), Regeneration(RegenerationOption.Manual)> _
Public Class UpdateLicenseInfo
    Implements IExternalCommand
    ''' <summary>
    ''' There is no inquiry, update or load here, and the result is Succeeded however the dialog is
    ''' closed.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim licenseForm As New LicenseInfoForm()
        licenseForm.ShowDialog()
        Return Result.Succeeded
    End Function
End Class
