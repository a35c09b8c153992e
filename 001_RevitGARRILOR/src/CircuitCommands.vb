' Two ribbon commands that work on the current Revit selection. RemoveFromCkt takes each selected
' family instance out of every electrical circuit it belongs to, all in one transaction. MergeCkts
' first shows the SelectedCircuits window, which does its own work. Only when that window ends
' with the status "PickPanel" does the command ask the user to pick a panel element. It then moves
' every circuit reached through the selection onto that panel in a second transaction.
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
        ' The selection is read from the active document, not from the elements argument. With
        ' nothing usable selected, an empty transaction is still started and committed.
        Dim doc As Document = revit.Application.ActiveUIDocument.Document
        Dim t As New Transaction(doc, "Remove From Circuit")
        t.Start()
        For Each elem As Element In revit.Application.ActiveUIDocument.Selection.Elements
            Dim fi As FamilyInstance = TryCast(elem, FamilyInstance)
            ' Skips anything that is not a family instance, or that has no MEP model or circuit
            ' collection. Walls, annotations and similar elements fall through without an error.
            If fi Is Nothing OrElse fi.MEPModel Is Nothing OrElse fi.MEPModel.ElectricalSystems Is Nothing Then Continue For
            ' RemoveFromCircuit takes a set, so each instance goes in a one-element set. A device
            ' on two circuits is then removed from each of them in turn.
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
''' Ribbon "Merge/Move Circuits": opens the SelectedCircuits window, which merges the selection into a chosen circuit;
''' after its "Select New Panel for all", every circuit of the selection moves to the picked panel.
''' </summary>
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class MergeCkts
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, _
      ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim ReturnForm1 As New SelectedCircuits(revit)
        ReturnForm1.ShowDialog()
        ' Any other status, such as the window simply being closed, ends the command as Succeeded
        ' without picking or changing anything.
        If ReturnForm1.StatusCommand = "PickPanel" Then
            Dim uidoc As UIDocument = revit.Application.ActiveUIDocument
            Dim pickref As Reference
            Try
                ' Pressing Esc during the pick raises OperationCanceledException, which returns
                ' Cancelled before any transaction starts.
                pickref = uidoc.Selection.PickObject(Selection.ObjectType.Element, "Select New Panel")
            Catch ex As Autodesk.Revit.Exceptions.OperationCanceledException
                Return Result.Cancelled
            End Try
            Dim circuits As New List(Of ElectricalSystem)
            For Each elem As Element In uidoc.Selection.Elements
                Dim fi As FamilyInstance = TryCast(elem, FamilyInstance)
                ' A selected circuit is taken as it is. A selected device brings every circuit it
                ' sits on. A circuit selected both ways is listed twice and just gets the same
                ' panel twice.
                If TypeOf elem Is ElectricalSystem Then
                    circuits.Add(elem)
                ElseIf fi IsNot Nothing AndAlso fi.MEPModel IsNot Nothing AndAlso fi.MEPModel.ElectricalSystems IsNot Nothing Then
                    circuits.AddRange(fi.MEPModel.ElectricalSystems)
                End If
            Next
            Dim t As New Transaction(uidoc.Document, "Move Circuits")
            t.Start()
            ' Every circuit gets the element behind the one picked reference as its new panel, and
            ' all of them commit together under "Move Circuits".
            For Each ElecSystem As ElectricalSystem In circuits
                ElecSystem.SelectPanel(uidoc.Document.GetElement(pickref.ElementId))
            Next
            t.Commit()
        End If
        Return Result.Succeeded
    End Function
End Class
