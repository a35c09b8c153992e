' Sixteen Revit external commands each act as a thin launcher for one tool class held in a
' separate add-in assembly. When Revit runs one, it first asks FileRoutines.GetInquiry for a code,
' and all but one launcher stop at once when that code is 3. Otherwise it derives the sibling
' assembly's path from its own location and passes that path, with a network path from
' CommonRoutines, to FileRoutines.GetFileUpdates before loading the file. It then creates the
' named class and calls its Execute through reflection with Revit's own three arguments, returning
' that Result to Revit. The classes share no state, and every run repeats the whole sequence from
' the inquiry onward.
Option Explicit On
Option Strict On

Imports System

Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes


''' <summary>
''' Launcher for Revit.GARRILOR.FreeMove. With the manual transaction mode, Revit opens no
''' transaction around this command, so any model change has to be made inside transactions started
''' by the loaded class.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
<Regeneration(RegenerationOption.Manual)> _
Public Class UpdateFreeMove
    Implements IExternalCommand

    Public Function Execute( _
     ByVal revit As ExternalCommandData, _
     ByRef message As String, _
     ByVal elements As ElementSet _
      ) As Result Implements IExternalCommand.Execute
        ' The code returned here decides whether the tool runs at all; only the value 3 is tested,
        ' and every other value falls through to the update and launch steps.
        Dim updtType As Integer = FileRoutines.GetInquiry()
        ' Return Nothing in a function typed as the Result enum yields the enum's zero default
        ' value, so Revit receives that value and the loaded tool never runs.
        If updtType = 3 Then Return Nothing
        ' Namespace-qualified type name looked up in the loaded assembly; it must match the class
        ' name there exactly, or CreateInstance below finds nothing.
        Dim cname As String = "Revit.GARRILOR.FreeMove"
        ' Only the file name in this assembly's own location changes, so "...\2014Bridge.dll"
        ' becomes "...\2014AddIns.dll" in the same folder; the launched code is expected to sit
        ' beside this one.
        Dim myPath As String = GetType(UpdateFreeMove).Assembly.Location.Replace("2014Bridge.dll", "2014AddIns.dll")
        Dim cr As New CommonRoutines
        ' Network location for the same file name; it is paired with the local path in the update
        ' step.
        Dim networkPath As String = cr.GetNetworkPathForDll("2014AddIns.dll")
        ' Runs before LoadFrom so that whatever this step does to the file at myPath is already in
        ' place when the assembly is loaded into Revit's process.
        FileRoutines.GetFileUpdates(myPath, networkPath)
        Dim assmb As System.Reflection.Assembly
        Dim myResult As Result
        'next load from myPath
        assmb = System.Reflection.Assembly.LoadFrom(myPath)
        ' CreateInstance returns Nothing when the assembly has no type of that name, and
        ' obj.GetType in the InvokeMember line then throws a NullReferenceException; the type also
        ' needs a parameterless constructor.
        Dim obj = assmb.CreateInstance(cname)
        ' Three slots in the order of IExternalCommand.Execute's parameters, because InvokeMember
        ' binds arguments by position.
        Dim myParams(2) As Object
        myParams(0) = revit
        myParams(1) = message
        myParams(2) = elements
        ' Calls the loaded class's Execute. Because its message parameter is ByRef, InvokeMember
        ' writes the callee's final value back into myParams(1). The boxed return value is unboxed
        ' to Result.
        myResult = CType(obj.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, obj, myParams), Result)
        ' Copies that written-back text into this command's own ByRef message, which Revit
        ' displays when the returned result reports a failure.
        message = CStr(myParams(1))
        Return myResult
    End Function

End Class

''' <summary>
''' Launcher for Revit.GARRILOR.CircuitTagForSchedule, following the same steps as the FreeMove
''' launcher. NoCommandData journaling keeps Revit from writing this command's data into its
''' journal.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
<Regeneration(RegenerationOption.Manual)> _
Public Class UpdateCircuitTagForSchedule
    Implements IExternalCommand

    Public Function Execute( _
     ByVal revit As ExternalCommandData, _
     ByRef message As String, _
     ByVal elements As ElementSet _
      ) As Result Implements IExternalCommand.Execute
        ' GetInquiry is called afresh on every launch; nothing from an earlier run is cached.
        Dim updtType As Integer = FileRoutines.GetInquiry()
        If updtType = 3 Then Return Nothing
        Dim cname As String = "Revit.GARRILOR.CircuitTagForSchedule"
        ' The location comes from this class's own type, and every class in this file lives in the
        ' same assembly.
        Dim myPath As String = GetType(UpdateCircuitTagForSchedule).Assembly.Location.Replace("2014Bridge.dll", "2014AddIns.dll")
        Dim cr As New CommonRoutines
        Dim networkPath As String = cr.GetNetworkPathForDll("2014AddIns.dll")
        FileRoutines.GetFileUpdates(myPath, networkPath)
        Dim assmb As System.Reflection.Assembly
        Dim myResult As Result
        'next load from myPath
        assmb = System.Reflection.Assembly.LoadFrom(myPath)
        Dim obj = assmb.CreateInstance(cname)
        Dim myParams(2) As Object
        myParams(0) = revit
        myParams(1) = message
        myParams(2) = elements
        ' The array still carries any message text the callee wrote back, but it is not read here.
        myResult = CType(obj.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, obj, myParams), Result)
        ' Only the Result goes back to Revit; message keeps the value it had on entry.
        Return myResult
    End Function

End Class

''' <summary>
''' Launcher for Revit.GARRILOR.RaytraceMoveToClosestWall; like the FreeMove launcher, it returns
''' the callee's message to Revit.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
<Regeneration(RegenerationOption.Manual)> _
Public Class UpdateRaytraceMoveToClosestWall
    Implements IExternalCommand

    Public Function Execute( _
     ByVal revit As ExternalCommandData, _
     ByRef message As String, _
     ByVal elements As ElementSet _
      ) As Result Implements IExternalCommand.Execute
        Dim updtType As Integer = FileRoutines.GetInquiry()
        If updtType = 3 Then Return Nothing
        Dim cname As String = "Revit.GARRILOR.RaytraceMoveToClosestWall"
        Dim myPath As String = GetType(UpdateRaytraceMoveToClosestWall).Assembly.Location.Replace("2014Bridge.dll", "2014AddIns.dll")
        Dim cr As New CommonRoutines
        Dim networkPath As String = cr.GetNetworkPathForDll("2014AddIns.dll")
        ' The update step runs before every launch, not only the first, so each run checks the
        ' file again.
        FileRoutines.GetFileUpdates(myPath, networkPath)
        Dim assmb As System.Reflection.Assembly
        Dim myResult As Result
        'next load from myPath
        assmb = System.Reflection.Assembly.LoadFrom(myPath)
        ' If the earlier LoadFrom could not find or read the file at myPath, it throws before this
        ' line, so no instance is created.
        Dim obj = assmb.CreateInstance(cname)
        Dim myParams(2) As Object
        myParams(0) = revit
        myParams(1) = message
        myParams(2) = elements
        ' Exceptions thrown inside the loaded Execute reach this command wrapped in a
        ' TargetInvocationException, with the original as its inner exception.
        myResult = CType(obj.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, obj, myParams), Result)
        ' Passes the callee's written-back message on to Revit.
        message = CStr(myParams(1))
        Return myResult
    End Function

End Class

''' <summary>
''' Launcher for Revit.GARRILOR.RaytraceElementCreatorSub, with the same steps and message copy-back
''' as the FreeMove launcher.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
<Regeneration(RegenerationOption.Manual)> _
Public Class UpdateRaytraceElementCreatorSub
    Implements IExternalCommand

    Public Function Execute( _
     ByVal revit As ExternalCommandData, _
     ByRef message As String, _
     ByVal elements As ElementSet _
      ) As Result Implements IExternalCommand.Execute
        Dim updtType As Integer = FileRoutines.GetInquiry()
        If updtType = 3 Then Return Nothing
        ' The tool class that this launcher resolves inside the shared add-in assembly.
        Dim cname As String = "Revit.GARRILOR.RaytraceElementCreatorSub"
        Dim myPath As String = GetType(UpdateRaytraceElementCreatorSub).Assembly.Location.Replace("2014Bridge.dll", "2014AddIns.dll")
        Dim cr As New CommonRoutines
        Dim networkPath As String = cr.GetNetworkPathForDll("2014AddIns.dll")
        FileRoutines.GetFileUpdates(myPath, networkPath)
        Dim assmb As System.Reflection.Assembly
        Dim myResult As Result
        'next load from myPath
        assmb = System.Reflection.Assembly.LoadFrom(myPath)
        Dim obj = assmb.CreateInstance(cname)
        Dim myParams(2) As Object
        myParams(0) = revit
        myParams(1) = message
        myParams(2) = elements
        myResult = CType(obj.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, obj, myParams), Result)
        ' The written-back message in myParams(1) becomes Revit's message for this command.
        message = CStr(myParams(1))
        Return myResult
    End Function

End Class

''' <summary>
''' Launcher for Revit.GARRILOR.OpenSelectedLink; it returns only the Result.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
<Regeneration(RegenerationOption.Manual)> _
Public Class UpdateOpenSelectedLink
    Implements IExternalCommand

    Public Function Execute( _
     ByVal revit As ExternalCommandData, _
     ByRef message As String, _
     ByVal elements As ElementSet _
      ) As Result Implements IExternalCommand.Execute
        Dim updtType As Integer = FileRoutines.GetInquiry()
        If updtType = 3 Then Return Nothing
        ' Target class name; it must match a class in the loaded add-in assembly exactly.
        Dim cname As String = "Revit.GARRILOR.OpenSelectedLink"
        Dim myPath As String = GetType(UpdateOpenSelectedLink).Assembly.Location.Replace("2014Bridge.dll", "2014AddIns.dll")
        Dim cr As New CommonRoutines
        Dim networkPath As String = cr.GetNetworkPathForDll("2014AddIns.dll")
        FileRoutines.GetFileUpdates(myPath, networkPath)
        Dim assmb As System.Reflection.Assembly
        Dim myResult As Result
        'next load from myPath
        assmb = System.Reflection.Assembly.LoadFrom(myPath)
        Dim obj = assmb.CreateInstance(cname)
        Dim myParams(2) As Object
        myParams(0) = revit
        myParams(1) = message
        myParams(2) = elements
        ' Whatever message the loaded class writes back stays in the local array.
        myResult = CType(obj.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, obj, myParams), Result)
        Return myResult
    End Function

End Class

''' <summary>
''' Launcher for Revit.GARRILOR.OtherTool2; it returns only the Result.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
<Regeneration(RegenerationOption.Manual)> _
Public Class UpdateOtherTool2
    Implements IExternalCommand

    Public Function Execute( _
     ByVal revit As ExternalCommandData, _
     ByRef message As String, _
     ByVal elements As ElementSet _
      ) As Result Implements IExternalCommand.Execute
        Dim updtType As Integer = FileRoutines.GetInquiry()
        If updtType = 3 Then Return Nothing
        Dim cname As String = "Revit.GARRILOR.OtherTool2"
        ' Other launchers also take their location from this class's type.
        Dim myPath As String = GetType(UpdateOtherTool2).Assembly.Location.Replace("2014Bridge.dll", "2014AddIns.dll")
        Dim cr As New CommonRoutines
        Dim networkPath As String = cr.GetNetworkPathForDll("2014AddIns.dll")
        FileRoutines.GetFileUpdates(myPath, networkPath)
        Dim assmb As System.Reflection.Assembly
        Dim myResult As Result
        'next load from myPath
        assmb = System.Reflection.Assembly.LoadFrom(myPath)
        Dim obj = assmb.CreateInstance(cname)
        Dim myParams(2) As Object
        myParams(0) = revit
        myParams(1) = message
        myParams(2) = elements
        myResult = CType(obj.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, obj, myParams), Result)
        Return myResult
    End Function

End Class

''' <summary>
''' Launcher for Revit.GARRILOR.SetRevitIniValues; it returns only the Result and leaves message
''' unchanged.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
<Regeneration(RegenerationOption.Manual)> _
Public Class UpdateSetRevitIniValues
    Implements IExternalCommand

    Public Function Execute( _
     ByVal revit As ExternalCommandData, _
     ByRef message As String, _
     ByVal elements As ElementSet _
      ) As Result Implements IExternalCommand.Execute
        Dim updtType As Integer = FileRoutines.GetInquiry()
        If updtType = 3 Then Return Nothing
        ' Type name resolved in the same add-in assembly as every other launcher here.
        Dim cname As String = "Revit.GARRILOR.SetRevitIniValues"
        Dim myPath As String = GetType(UpdateSetRevitIniValues).Assembly.Location.Replace("2014Bridge.dll", "2014AddIns.dll")
        Dim cr As New CommonRoutines
        Dim networkPath As String = cr.GetNetworkPathForDll("2014AddIns.dll")
        FileRoutines.GetFileUpdates(myPath, networkPath)
        Dim assmb As System.Reflection.Assembly
        Dim myResult As Result
        'next load from myPath
        assmb = System.Reflection.Assembly.LoadFrom(myPath)
        Dim obj = assmb.CreateInstance(cname)
        Dim myParams(2) As Object
        myParams(0) = revit
        myParams(1) = message
        myParams(2) = elements
        myResult = CType(obj.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, obj, myParams), Result)
        Return myResult
    End Function

End Class

''' <summary>
''' Launcher for Revit.GARRILOR.CreateViewsAndSheets. It differs from most launchers in the message
''' it passes in.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
<Regeneration(RegenerationOption.Manual)> _
Public Class UpdateCreateViewsAndSheets
    Implements IExternalCommand

    Public Function Execute( _
     ByVal revit As ExternalCommandData, _
     ByRef message As String, _
     ByVal elements As ElementSet _
      ) As Result Implements IExternalCommand.Execute
        Dim updtType As Integer = FileRoutines.GetInquiry()
        If updtType = 3 Then Return Nothing
        Dim cname As String = "Revit.GARRILOR.CreateViewsAndSheets"
        ' The location is taken from UpdateOtherTool2's type; since both classes live in this same
        ' assembly, the resulting path is identical.
        Dim myPath As String = GetType(UpdateOtherTool2).Assembly.Location.Replace("2014Bridge.dll", "2014AddIns.dll")
        Dim cr As New CommonRoutines
        Dim networkPath As String = cr.GetNetworkPathForDll("2014AddIns.dll")
        FileRoutines.GetFileUpdates(myPath, networkPath)
        Dim assmb As System.Reflection.Assembly
        Dim myResult As Result
        'next load from myPath
        assmb = System.Reflection.Assembly.LoadFrom(myPath)
        Dim obj = assmb.CreateInstance(cname)
        Dim myParams(2) As Object
        myParams(0) = revit
        ' A fixed text replaces the caller's message as the second argument, so the loaded Execute
        ' always receives that same value, whatever message Revit supplied.
        myParams(1) = "DLRUD"
        myParams(2) = elements
        myResult = CType(obj.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, obj, myParams), Result)
        ' Any message written back by the callee stays in the array; Revit sees only the Result.
        Return myResult
    End Function

End Class

''' <summary>
''' Launcher for Revit.GARRILOR.DXL. Like the views-and-sheets launcher, it passes a fixed message
''' text.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
<Regeneration(RegenerationOption.Manual)> _
Public Class UpdateDXL
    Implements IExternalCommand

    Public Function Execute( _
     ByVal revit As ExternalCommandData, _
     ByRef message As String, _
     ByVal elements As ElementSet _
      ) As Result Implements IExternalCommand.Execute
        Dim updtType As Integer = FileRoutines.GetInquiry()
        If updtType = 3 Then Return Nothing
        Dim cname As String = "Revit.GARRILOR.DXL"
        ' Its path comes from its own type, which yields the same location as any class in this
        ' assembly.
        Dim myPath As String = GetType(UpdateDXL).Assembly.Location.Replace("2014Bridge.dll", "2014AddIns.dll")
        Dim cr As New CommonRoutines
        Dim networkPath As String = cr.GetNetworkPathForDll("2014AddIns.dll")
        FileRoutines.GetFileUpdates(myPath, networkPath)
        Dim assmb As System.Reflection.Assembly
        Dim myResult As Result
        'next load from myPath
        assmb = System.Reflection.Assembly.LoadFrom(myPath)
        Dim obj = assmb.CreateInstance(cname)
        Dim myParams(2) As Object
        myParams(0) = revit
        ' The same fixed text as in the CreateViewsAndSheets launcher, in place of the caller's
        ' message.
        myParams(1) = "DLRUD"
        myParams(2) = elements
        myResult = CType(obj.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, obj, myParams), Result)
        Return myResult
    End Function

End Class

''' <summary>
''' Launcher for Revit.GARRILOR.PLinker. Unlike every other launcher here, it never stops early on
''' inquiry code 3; it always updates, loads and runs its tool.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
<Regeneration(RegenerationOption.Manual)> _
Public Class UpdatePLinker
    Implements IExternalCommand

    Public Function Execute( _
     ByVal revit As ExternalCommandData, _
     ByRef message As String, _
     ByVal elements As ElementSet _
      ) As Result Implements IExternalCommand.Execute
        ' The code is kept rather than tested here; it only selects the message text passed below.
        Dim updtType As Integer = FileRoutines.GetInquiry()
        Dim cname As String = "Revit.GARRILOR.PLinker"
        Dim myPath As String = GetType(UpdatePLinker).Assembly.Location.Replace("2014Bridge.dll", "2014AddIns.dll")
        Dim cr As New CommonRoutines
        Dim networkPath As String = cr.GetNetworkPathForDll("2014AddIns.dll")
        ' Because there is no early return, the update step runs on every launch of this command,
        ' including code 3.
        FileRoutines.GetFileUpdates(myPath, networkPath)
        Dim assmb As System.Reflection.Assembly
        Dim myResult As Result
        'next load from myPath
        assmb = System.Reflection.Assembly.LoadFrom(myPath)
        Dim obj = assmb.CreateInstance(cname)
        Dim myParams(2) As Object
        myParams(0) = revit
        ' Code 3 sends "UpdateOnly" and any other code sends "RFProjects", so the loaded
        ' PLinker.Execute runs in both cases and gets the choice through its message argument.
        If updtType = 3 Then
            myParams(1) = "UpdateOnly"
        Else
            myParams(1) = "RFProjects"
        End If
        myParams(2) = elements
        myResult = CType(obj.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, obj, myParams), Result)
        ' Only the Result returns to Revit; the caller's message is neither passed in nor changed.
        Return myResult
    End Function

End Class

''' <summary>
''' Launcher for Revit.GARRILOR.RaytraceMoveDown, with the FreeMove launcher's steps including the
''' message copy-back.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
<Regeneration(RegenerationOption.Manual)> _
Public Class UpdateRaytraceMoveDown
    Implements IExternalCommand

    Public Function Execute( _
     ByVal revit As ExternalCommandData, _
     ByRef message As String, _
     ByVal elements As ElementSet _
      ) As Result Implements IExternalCommand.Execute
        Dim updtType As Integer = FileRoutines.GetInquiry()
        If updtType = 3 Then Return Nothing
        ' Resolved in the shared add-in assembly like every other tool class.
        Dim cname As String = "Revit.GARRILOR.RaytraceMoveDown"
        Dim myPath As String = GetType(UpdateRaytraceMoveDown).Assembly.Location.Replace("2014Bridge.dll", "2014AddIns.dll")
        Dim cr As New CommonRoutines
        Dim networkPath As String = cr.GetNetworkPathForDll("2014AddIns.dll")
        FileRoutines.GetFileUpdates(myPath, networkPath)
        Dim assmb As System.Reflection.Assembly
        Dim myResult As Result
        'next load from myPath
        assmb = System.Reflection.Assembly.LoadFrom(myPath)
        Dim obj = assmb.CreateInstance(cname)
        Dim myParams(2) As Object
        myParams(0) = revit
        myParams(1) = message
        myParams(2) = elements
        myResult = CType(obj.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, obj, myParams), Result)
        ' The callee's final message becomes the message Revit reports for this command.
        message = CStr(myParams(1))
        Return myResult
    End Function

End Class

''' <summary>
''' Launcher for Revit.GARRILOR.RaytraceMoveUp, matching the RaytraceMoveDown launcher except for
''' the class it creates.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
<Regeneration(RegenerationOption.Manual)> _
Public Class UpdateRaytraceMoveUp
    Implements IExternalCommand

    Public Function Execute( _
     ByVal revit As ExternalCommandData, _
     ByRef message As String, _
     ByVal elements As ElementSet _
      ) As Result Implements IExternalCommand.Execute
        Dim updtType As Integer = FileRoutines.GetInquiry()
        If updtType = 3 Then Return Nothing
        ' Tool class created for this command.
        Dim cname As String = "Revit.GARRILOR.RaytraceMoveUp"
        Dim myPath As String = GetType(UpdateRaytraceMoveUp).Assembly.Location.Replace("2014Bridge.dll", "2014AddIns.dll")
        Dim cr As New CommonRoutines
        Dim networkPath As String = cr.GetNetworkPathForDll("2014AddIns.dll")
        FileRoutines.GetFileUpdates(myPath, networkPath)
        Dim assmb As System.Reflection.Assembly
        Dim myResult As Result
        'next load from myPath
        assmb = System.Reflection.Assembly.LoadFrom(myPath)
        Dim obj = assmb.CreateInstance(cname)
        Dim myParams(2) As Object
        myParams(0) = revit
        myParams(1) = message
        myParams(2) = elements
        myResult = CType(obj.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, obj, myParams), Result)
        ' The message copy-back matches the other Raytrace launchers.
        message = CStr(myParams(1))
        Return myResult
    End Function

End Class

''' <summary>
''' Launcher for Revit.GARRILOR.CADLineWeightFile; it returns only the Result.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
<Regeneration(RegenerationOption.Manual)> _
Public Class UpdateCADLineWeightFile
    Implements IExternalCommand

    Public Function Execute( _
     ByVal revit As ExternalCommandData, _
     ByRef message As String, _
     ByVal elements As ElementSet _
      ) As Result Implements IExternalCommand.Execute
        Dim updtType As Integer = FileRoutines.GetInquiry()
        If updtType = 3 Then Return Nothing
        Dim cname As String = "Revit.GARRILOR.CADLineWeightFile"
        ' UpdateOtherTool2's type is again used for the location, which gives the same path as
        ' this class's own type would.
        Dim myPath As String = GetType(UpdateOtherTool2).Assembly.Location.Replace("2014Bridge.dll", "2014AddIns.dll")
        Dim cr As New CommonRoutines
        Dim networkPath As String = cr.GetNetworkPathForDll("2014AddIns.dll")
        FileRoutines.GetFileUpdates(myPath, networkPath)
        Dim assmb As System.Reflection.Assembly
        Dim myResult As Result
        'next load from myPath
        assmb = System.Reflection.Assembly.LoadFrom(myPath)
        Dim obj = assmb.CreateInstance(cname)
        Dim myParams(2) As Object
        myParams(0) = revit
        myParams(1) = message
        myParams(2) = elements
        myResult = CType(obj.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, obj, myParams), Result)
        ' message is returned to Revit as it was on entry.
        Return myResult
    End Function

End Class

''' <summary>
''' Launcher for Revit.GARRILOR.ElecFixtureCktTagger; it returns only the Result.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
<Regeneration(RegenerationOption.Manual)> _
Public Class UpdateElecFixtureCktTagger
    Implements IExternalCommand

    Public Function Execute( _
     ByVal revit As ExternalCommandData, _
     ByRef message As String, _
     ByVal elements As ElementSet _
      ) As Result Implements IExternalCommand.Execute
        Dim updtType As Integer = FileRoutines.GetInquiry()
        If updtType = 3 Then Return Nothing
        Dim cname As String = "Revit.GARRILOR.ElecFixtureCktTagger"
        ' UpdateOtherTool2's type provides the location, which is the same assembly path as this
        ' class's own.
        Dim myPath As String = GetType(UpdateOtherTool2).Assembly.Location.Replace("2014Bridge.dll", "2014AddIns.dll")
        Dim cr As New CommonRoutines
        Dim networkPath As String = cr.GetNetworkPathForDll("2014AddIns.dll")
        FileRoutines.GetFileUpdates(myPath, networkPath)
        Dim assmb As System.Reflection.Assembly
        Dim myResult As Result
        'next load from myPath
        assmb = System.Reflection.Assembly.LoadFrom(myPath)
        Dim obj = assmb.CreateInstance(cname)
        Dim myParams(2) As Object
        myParams(0) = revit
        myParams(1) = message
        myParams(2) = elements
        myResult = CType(obj.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, obj, myParams), Result)
        ' The callee's message stays in the array, so Revit receives only the Result.
        Return myResult
    End Function

End Class

''' <summary>
''' Launcher for Revit.GARRILOR.HomeRunCreator; it returns only the Result.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
<Regeneration(RegenerationOption.Manual)> _
Public Class UpdateHomeRunCreator
    Implements IExternalCommand

    Public Function Execute( _
     ByVal revit As ExternalCommandData, _
     ByRef message As String, _
     ByVal elements As ElementSet _
      ) As Result Implements IExternalCommand.Execute
        Dim updtType As Integer = FileRoutines.GetInquiry()
        If updtType = 3 Then Return Nothing
        ' The type name must exist in the loaded assembly, or the instance comes back as Nothing.
        Dim cname As String = "Revit.GARRILOR.HomeRunCreator"
        Dim myPath As String = GetType(UpdateHomeRunCreator).Assembly.Location.Replace("2014Bridge.dll", "2014AddIns.dll")
        Dim cr As New CommonRoutines
        Dim networkPath As String = cr.GetNetworkPathForDll("2014AddIns.dll")
        FileRoutines.GetFileUpdates(myPath, networkPath)
        Dim assmb As System.Reflection.Assembly
        Dim myResult As Result
        'next load from myPath
        assmb = System.Reflection.Assembly.LoadFrom(myPath)
        Dim obj = assmb.CreateInstance(cname)
        Dim myParams(2) As Object
        myParams(0) = revit
        myParams(1) = message
        myParams(2) = elements
        myResult = CType(obj.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, obj, myParams), Result)
        ' message keeps its entry value for Revit.
        Return myResult
    End Function

End Class

''' <summary>
''' Launcher for Revit.GARRILOR.TrainingSurvey. It copies the callee's message back, as the FreeMove
''' launcher does.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
<Regeneration(RegenerationOption.Manual)> _
Public Class UpdateTrainingSurvey
    Implements IExternalCommand

    Public Function Execute( _
     ByVal revit As ExternalCommandData, _
     ByRef message As String, _
     ByVal elements As ElementSet _
      ) As Result Implements IExternalCommand.Execute
        Dim updtType As Integer = FileRoutines.GetInquiry()
        If updtType = 3 Then Return Nothing
        ' Tool class resolved in the add-in assembly.
        Dim cname As String = "Revit.GARRILOR.TrainingSurvey"
        Dim myPath As String = GetType(UpdateTrainingSurvey).Assembly.Location.Replace("2014Bridge.dll", "2014AddIns.dll")
        Dim cr As New CommonRoutines
        Dim networkPath As String = cr.GetNetworkPathForDll("2014AddIns.dll")
        FileRoutines.GetFileUpdates(myPath, networkPath)
        Dim assmb As System.Reflection.Assembly
        Dim myResult As Result
        'next load from myPath
        assmb = System.Reflection.Assembly.LoadFrom(myPath)
        Dim obj = assmb.CreateInstance(cname)
        Dim myParams(2) As Object
        myParams(0) = revit
        myParams(1) = message
        myParams(2) = elements
        myResult = CType(obj.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, obj, myParams), Result)
        ' Hands the callee's written-back message to Revit before returning its Result.
        message = CStr(myParams(1))
        Return myResult
    End Function

End Class
