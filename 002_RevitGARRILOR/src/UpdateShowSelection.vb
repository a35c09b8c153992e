' Forwards a Revit command to ShowSelection in the add-ins assembly. Once GetInquiry allows it,
' the local and network assembly paths go to GetFileUpdates, then the assembly is loaded and the
' class's Execute invoked by reflection. Revit's message is passed in and copied back out, so text
' the loaded code sets can reach Revit.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes

<Transaction(TransactionMode.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
<Regeneration(RegenerationOption.Manual)> _
Public Class UpdateShowSelection
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim lic As Integer = FileRoutines.GetInquiry()

        If lic = 3 Then Exit Function


        '-----------------------------------------------------------
        Dim myType As String = "Revit.GARRILOR.ShowSelection"
        Dim arguments(2) As Object

        Dim file As String = GetType(UpdateShowSelection).Assembly.Location.Replace("2014Bridge.dll", "2014AddIns.dll")
        Dim cr As New CommonRoutines
        Dim netPath As String = cr.GetNetworkPathForDll("2014AddIns.dll")
        Call FileRoutines.GetFileUpdates(file, netPath)

        Dim assembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(file)

        Dim myObject As Object = assembly.CreateInstance(myType)
        arguments(0) = revit
        ' Revit's own message goes in the second slot, so the loaded Execute must accept a string
        ' there.
        arguments(1) = message
        arguments(2) = elements

        Execute = myObject.GetType.InvokeMember("Execute", _
                System.Reflection.BindingFlags.InvokeMethod, _
                Nothing, myObject, arguments)
        ' InvokeMember stores ByRef parameter values back into the array, so reading the second
        ' slot afterward carries a message set by ShowSelection back to Revit.
        message = CType(arguments(1), String)

    End Function

End Class
