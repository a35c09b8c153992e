' Four Revit external commands act as launchers for add-in DLLs that sit beside this assembly.
' Each one builds the local path of a sibling DLL from this assembly's own location and gets a
' network path for it from CommonRoutines. It passes both paths to GetFileUpdates, then loads the
' local DLL by reflection and forwards Revit's Execute arguments to a named command class inside
' it. Three of the commands first call GetInquiry and launch only when it does not return 3. The
' commands share no state, and each one runs GetFileUpdates before loading the DLL.
Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI.Selection
<Transaction(TransactionMode.Manual), _
Journaling(JournalingMode.NoCommandData), _
Regeneration(RegenerationOption.Manual)> _
Public Class UpdateFamilyLoadForm
    Implements IExternalCommand

    ' Implementation of the command/method in IExternalCommand interface
    Public Function Execute( _
        ByVal revit As ExternalCommandData, _
        ByRef message As String, _
        ByVal elements As ElementSet) _
        As Result Implements IExternalCommand.Execute

        ' When GetInquiry returns 3 the If body is skipped, and the function returns the default
        ' value of Result without loading anything.
        Dim licensevar As Integer = GetInquiry()


        If licensevar <> 3 Then
            '' ****** This handles the Primary Call for the First Command Button in the GUI ******'

            Dim commandName As String = "Revit.GARRILOR.FamilyLoadForm"
            ' Replace works on the whole path string, so "...\2014Bridge.dll" becomes
            ' "...\2014AddIns.dll" in the same folder. If this assembly has any other file name,
            ' the path is left unchanged.
            Dim FamLoadDllPath As String = GetType(UpdateFamilyLoadForm).Assembly.Location.Replace("2014Bridge.dll", "2014AddIns.dll")

            Dim commonRoutinesObj As New CommonRoutines
            Dim networkDllPath As String = commonRoutinesObj.GetNetworkPathForDll("2014AddIns.dll")

            ' Dir returns an empty string when no file matches. The command then shows a message
            ' and exits with the default Result, before any update or load.
            If Dir(FamLoadDllPath) = "" Then
                MsgBox("This tool has not been completed yet and will be updated at a later time.")
                Exit Function
            End If
            GetFileUpdates(FamLoadDllPath, networkDllPath)

            Dim famLoadAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(FamLoadDllPath)
            ' CreateInstance returns Nothing when the assembly has no type with this full name,
            ' and the GetType call on the next line would then throw.
            Dim famLoadObj As Object = famLoadAssembly.CreateInstance(commandName)

            ' The array is kept in a variable so the value of message can be read back after the
            ' call. Its order must match the target's Execute signature: command data, message,
            ' element set.
            Dim famLoadArgs As Object() = New Object() {revit, message, elements}
            ' The call is late-bound, so a missing or differently shaped Execute only shows up at
            ' run time.
            Dim famLoadResult As Object = famLoadObj.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, famLoadObj, famLoadArgs)
            ' InvokeMember writes ByRef results back into the argument array, so slot 1 holds any
            ' message set by the loaded command, and this passes it on to Revit.
            message = CStr(famLoadArgs(1))
            ' The Object result is converted to Result by late binding, so the target must return
            ' a Result value.
            Return famLoadResult
        End If

    End Function

End Class

<Regeneration(RegenerationOption.Manual), _
Transaction(TransactionMode.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class UpdateAHUWizard
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim licensevar As Integer = GetInquiry()

        If licensevar <> 3 Then
            Dim commandName As String = "Revit.GARRILOR.AHUWizard"
            Dim AHUForm_path As String = GetType(UpdateAHUWizard).Assembly.Location.Replace("2014Bridge.dll", "2014AddIns.dll")
            Dim AHUCreate_path As String = GetType(UpdateAHUWizard).Assembly.Location.Replace("2014Bridge.dll", "2014AHUCreator.dll")
            ' Updateparametermodifier is declared in this same assembly, so this is the same
            ' location as the lines above.
            Dim Parammod_path As String = GetType(Updateparametermodifier).Assembly.Location.Replace("2014Bridge.dll", "2014FormGraph.dll")
            Dim commonRoutinesObj As New CommonRoutines
            Dim networkDllPath As String = commonRoutinesObj.GetNetworkPathForDll("2014AddIns.dll")
            Dim networkAHUDllPath As String = commonRoutinesObj.GetNetworkPathForDll("2014AHUCreator.dll")
            Dim networkFormGraphDllPath As String = commonRoutinesObj.GetNetworkPathForDll("2014FormGraph.dll")


            ' Only the AddIns DLL is checked. The AHUCreator and FormGraph paths go to
            ' GetFileUpdates without an existence check.
            If Dir(AHUForm_path) = "" Then
                MsgBox("Error loading.  Please Verify that the addin has been installed correctly.")
                Exit Function
            End If
            GetFileUpdates(AHUForm_path, networkDllPath)
            GetFileUpdates(AHUCreate_path, networkAHUDllPath)
            GetFileUpdates(Parammod_path, networkFormGraphDllPath)

            Dim AHUForm_Assembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(AHUForm_path)
            Dim AHUForm_Obj As Object = AHUForm_Assembly.CreateInstance(commandName)

            ' The argument array is built inline, so a message set by the target is not read back.
            Return AHUForm_Obj.GetType.InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, AHUForm_Obj, New Object() {revit, message, elements})
        End If

    End Function
End Class
<Transaction(TransactionMode.Manual), _
Regeneration(RegenerationOption.Manual), _
Journaling(JournalingMode.NoCommandData)> _
Public Class Updateparametermodifier
    Implements Autodesk.Revit.UI.IExternalCommand

    Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute

        Dim licensevar As Integer = GetInquiry()


        If licensevar <> 3 Then
            Dim commandName As String = "Revit.GARRILOR.parametermodifier"
            Dim ParameterModifierPath As String = GetType(Updateparametermodifier).Assembly.Location.Replace("2014Bridge.dll", "2014ParameterXfmr.dll")
            Dim FormGraphPath As String = GetType(Updateparametermodifier).Assembly.Location.Replace("2014Bridge.dll", "2014FormGraph.dll")


            Dim commonRoutinesObj As New CommonRoutines
            Dim networkDllPath As String = commonRoutinesObj.GetNetworkPathForDll("2014ParameterXfmr.dll")
            Dim networkFormGraphDllPath As String = commonRoutinesObj.GetNetworkPathForDll("2014FormGraph.dll")

            ' No existence check comes first, so a missing local DLL makes LoadFrom throw.
            GetFileUpdates(ParameterModifierPath, networkDllPath)
            GetFileUpdates(FormGraphPath, networkFormGraphDllPath)


            Dim ParameterModifierAssembly As System.Reflection.Assembly
            Dim ParameterModifierobj As Object

            ParameterModifierAssembly = System.Reflection.Assembly.LoadFrom(ParameterModifierPath)
            ParameterModifierobj = ParameterModifierAssembly.CreateInstance(commandName)

            Return ParameterModifierobj.GetType.InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, ParameterModifierobj, New Object() {revit, message, elements})
        End If
    End Function

End Class

<Regeneration(RegenerationOption.Manual), _
Transaction(TransactionMode.Manual), _
Journaling(JournalingMode.NoCommandData)> _
Public Class UpdateAshraeViewer
    Implements IExternalCommand

    Public Function Execute( _
        ByVal revit As ExternalCommandData, _
        ByRef message As String, _
        ByVal elements As ElementSet) _
        As Result Implements IExternalCommand.Execute
        ' This command does not call GetInquiry, so it runs whatever GetInquiry would return.
        Dim commandName As String = "ADNPlugin.Revit.RMEAshraeViewer.AshraeGraphicsCommand"
        Dim ashraeViewerPath As String = GetType(UpdateAshraeViewer).Assembly.Location.Replace("2014Bridge.dll", "ADNPlugin-RMEAshraeViewer.dll")
        Dim commonRoutinesObj As New CommonRoutines
        Dim networkDllPath As String = commonRoutinesObj.GetNetworkPathForDll("ADNPlugin-RMEAshraeViewer.dll")

        ' A missing local copy is first copied from the network path. FileCopy throws if the
        ' network file is not there.
        If System.IO.File.Exists(ashraeViewerPath) = False Then
            FileCopy(networkDllPath, ashraeViewerPath)
        End If
        ' When the file still does not exist, the If body is skipped and the default Result is
        ' returned.
        If System.IO.File.Exists(ashraeViewerPath) Then
            FileRoutines.GetFileUpdates(ashraeViewerPath, networkDllPath)

            Dim hBIMRMEWinFormsAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(ashraeViewerPath)
            Dim hBIMRMEWinFormsObj As Object = hBIMRMEWinFormsAssembly.CreateInstance(commandName)

            Return hBIMRMEWinFormsObj.GetType.InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, hBIMRMEWinFormsObj, New Object() {revit, message, elements})
        End If

    End Function

End Class
