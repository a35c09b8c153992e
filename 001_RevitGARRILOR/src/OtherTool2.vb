Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Attributes
Imports Autodesk.Revit.Attributes
Imports System
Imports Autodesk.Revit.DB.Mechanical
''' <summary>
''' OtherTool2 only forwards the call, and any transactions belong to CreateRevisionSheetList.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual), Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData), Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> Public Class OtherTool2
    Implements Autodesk.Revit.UI.IExternalCommand

    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim revsheetmod As New CreateRevisionSheetList()

        ' Passes the same command data, message and element set straight through, so the inner
        ' command sees exactly what Revit sent.
        Dim revsheetmodresult = revsheetmod.Execute(revit, message, elements)
        ' The inner Result is returned, so a failure or cancellation of the revision-sheet command
        ' reaches Revit.
        Return revsheetmodresult
    End Function
End Class
