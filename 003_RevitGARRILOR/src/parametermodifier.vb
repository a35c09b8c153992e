Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes

''' <summary>
''' The Parameter Transformer command the bridge (Updateparametermodifier) hands on to: shows
''' ParameterXfmrForm modally, inside the command's API context.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.UsingCommandData)> _
Public Class parametermodifier
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim XfmrForm As New ParameterXfmrForm(revit)
        XfmrForm.ShowDialog()
        Return Result.Succeeded
    End Function
End Class
