Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports System
Imports System.Windows
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Electrical

<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class HomeRunCreator
    Implements IExternalCommand

    Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long

    ''' <summary>
    ''' Works in two passes inside one transaction. First it asks each circuit collected in the
    ''' active view to draw arc wiring. Then it deletes every wire in that view whose connectors are
    ''' all connected, so only wires with a free end remain as homeruns.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim app As UIApplication = revit.Application()
        Dim doc As Document = app.ActiveUIDocument.Document
        Using myT As New Transaction(doc, "Create Homeruns")

        Dim selectedUiDoc As UIDocument = revit.Application.ActiveUIDocument
        Dim CurrentView As View = selectedUiDoc.Document.ActiveView

        myT.Start()

        Dim myFilteredElementCollector As New FilteredElementCollector(doc, CurrentView.Id)

        Dim Filter As New ElementCategoryFilter(BuiltInCategory.OST_ElectricalCircuit)
        ' Elements of this second category are collected together with electrical circuits and go
        ' through the same ElectricalSystem cast below.
        Dim Filter2 As New ElementCategoryFilter(CType(-2008152, BuiltInCategory))
        Dim orFilter As New LogicalOrFilter(Filter, Filter2)
        Dim ELementsCol As ICollection(Of Element) = myFilteredElementCollector.WherePasses(orFilter).ToElements()
        Dim oneCircuitRowElem As Element
        Dim theCircuit As Autodesk.Revit.DB.Electrical.ElectricalSystem
        ' Create the wires from the circuits...

        For Each oneCircuitRowElem In ELementsCol
            theCircuit = TryCast(oneCircuitRowElem, Autodesk.Revit.DB.Electrical.ElectricalSystem)
            ' WiringType.Arc makes the new wires curved rather than chamfered, and they are drawn
            ' in the active view passed here.
            If theCircuit IsNot Nothing Then
                theCircuit.NewWires(CurrentView, WiringType.Arc)
            End If
        Next

        ' Now delete the wires that are connected on both ends, leaving the homeruns...

        Dim myFilteredElementCollectorWireType As New FilteredElementCollector(doc, CurrentView.Id)
        ' This collector runs after the new wires exist and gathers every wire in the active view.
        ' Wires that were there before the command ran are therefore subject to the same deletion
        ' rule.
        Dim FilterWireType As New ElementCategoryFilter(BuiltInCategory.OST_Wire)
        Dim ELementsColWireType As ICollection(Of Element) = myFilteredElementCollectorWireType.WherePasses(FilterWireType).ToElements()

        Dim RevitWire As Autodesk.Revit.DB.Electrical.Wire


        For Each oneCircuitRowElem In ELementsColWireType
            Dim RevitConnectorSet As ConnectorSet
            ' Get the wire.
            RevitWire = TryCast(oneCircuitRowElem, Autodesk.Revit.DB.Electrical.Wire)
            If RevitWire IsNot Nothing Then

                Dim RevitConnectorManager As ConnectorManager
                RevitConnectorManager = RevitWire.ConnectorManager
                RevitConnectorSet = Nothing
                If RevitConnectorManager IsNot Nothing Then
                    Try
                        RevitConnectorSet = RevitConnectorManager.Connectors()
                    Catch
                    End Try
                End If

                ' Jump out if the wire has no connectors.
                Dim goAheadAndDelete As Boolean = False
                ' A wire whose connectors could not be read is never deleted. A wire with an empty
                ' connector set is deleted, because the flag stays False.
                If RevitConnectorSet IsNot Nothing Then
                    For Each RevitConnector As Connector In RevitConnectorSet
                        If Not RevitConnector.IsConnected Then
                            ' goAheadAndDelete becomes True when any end is unconnected, and in
                            ' that case the wire is kept rather than deleted.
                            goAheadAndDelete = True
                            Exit For
                        End If
                    Next
                    If Not goAheadAndDelete Then
                        doc.Delete(oneCircuitRowElem)
                    End If


                End If

            End If

        Next

        ' Both passes share this one transaction, so they form a single "Create Homeruns" undo
        ' step.
        myT.Commit()
        End Using

        MsgBox("Done creating homeruns")


        Return Result.Succeeded
    End Function
End Class
