' Calls FamilyParamScheduler2 in the add-ins assembly with a UIApplication. The class does not
' implement IExternalCommand, so Revit cannot run it as a command, and its Execute takes only the
' application. The same GetInquiry check, GetFileUpdates call and reflection load as the command
' classes come before the call.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes

<Transaction(TransactionMode.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
<Regeneration(RegenerationOption.Manual)> _
Public Class UpdateFamilyParamScheduler2

    ''' <summary>
    ''' Given only the UIApplication, it sends a one-element argument array, so the loaded Execute
    ''' must take a single parameter.
    ''' </summary>
    Public Function Execute(ByVal revitApp As UIApplication) As Result
        Dim lic As Integer = FileRoutines.GetInquiry()

        ' A GetInquiry value of 3 returns the default Result without loading anything.
        If lic = 3 Then Exit Function


        '-----------------------------------------------------------
        Dim myType As String = "Revit.GARRILOR.FamilyParamScheduler2"
        Dim arguments(0) As Object

        Dim file As String = GetType(UpdateFamilyParamScheduler2).Assembly.Location.Replace("2014Bridge.dll", "2014AddIns.dll")
        Dim cr As New CommonRoutines
        Dim netPath As String = cr.GetNetworkPathForDll("2014AddIns.dll")
        Call FileRoutines.GetFileUpdates(file, netPath)

        Dim assembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(file)

        Dim myObject As Object = assembly.CreateInstance(myType)
        arguments(0) = revitApp

        Execute = myObject.GetType.InvokeMember("Execute", _
                System.Reflection.BindingFlags.InvokeMethod, _
                Nothing, myObject, arguments)
    End Function

End Class
