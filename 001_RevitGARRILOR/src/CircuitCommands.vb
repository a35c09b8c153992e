Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.UI

''' <summary>
''' Ribbon "Remove From Circuit": removes the selected elements from their electrical circuits in one transaction.
''' </summary>
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class RemoveFromCkt
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, _
      ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim doc As Document = revit.Application.ActiveUIDocument.Document
        Dim t As New Transaction(doc, "Remove From Circuit")
        t.Start()
        For Each elem As Element In revit.Application.ActiveUIDocument.Selection.Elements
            Dim fi As FamilyInstance = TryCast(elem, FamilyInstance)
            If fi Is Nothing OrElse fi.MEPModel Is Nothing OrElse fi.MEPModel.ElectricalSystems Is Nothing Then Continue For
            Dim one As New ElementSet
            one.Insert(elem)
            For Each ElecSystem As ElectricalSystem In fi.MEPModel.ElectricalSystems
                ElecSystem.RemoveFromCircuit(one)
            Next
        Next
        t.Commit()
        Return Result.Succeeded
    End Function
End Class

''' <summary>
''' Ribbon "Merge/Move Circuits": opens the SelectedCircuits window, which merges the selection into a chosen circuit.
''' </summary>
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class MergeCkts
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, _
      ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim ReturnForm1 As New SelectedCircuits(revit)
        ReturnForm1.ShowDialog()
        Return Result.Succeeded
    End Function
End Class
