Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes

<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class OtherToolTemplate
    Implements IExternalCommand
    ''' <summary>
    ''' Starts a transaction named "OtherTool2" and commits it straight away with nothing in
    ''' between. The command therefore changes no model data and always reports Succeeded. Any model
    ''' edits added here must sit between Start and Commit.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, _
      ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' Use the Revit application and document variables.
        Dim ThisApp As UIApplication = revit.Application
        Dim ThisDoc As Document = ThisApp.ActiveUIDocument.Document
        Dim tx As Transaction = New Transaction(ThisDoc, "OtherTool2")
        tx.Start()

        tx.Commit()

        Return Result.Succeeded
    End Function
End Class
