Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.ApplicationServices
Imports System

Imports Autodesk.Revit.DB.Electrical

''' <summary>
''' Dialog that lists the distinct circuits of the current selection and acts on one of them. The
''' constructor fills CircuitsList and CircuitsListBox together, so list entry i always pairs with
''' CircuitsList(i), and the merge handler relies on that pairing. The panel button only records
''' "PickPanel" in StatusCommand and closes, leaving that work to whoever opened the dialog.
''' </summary>
Public Class SelectedCircuits

    ''' <summary>
    ''' Kept from the constructor so that the merge handler can reach the active document and its
    ''' selection later.
    ''' </summary>
    Dim RevitData As ExternalCommandData

    ''' <summary>
    ''' Circuit element ids as decimal strings, stored in the same order as the list box entries, so
    ''' CircuitsListBox.SelectedIndex indexes straight into it. Slots past the last filled one stay
    ''' Nothing.
    ''' </summary>
    Dim CircuitsList(0 To 100) As String

    ''' <summary>
    ''' Stays "" unless the panel button sets it to "PickPanel" before the form closes.
    ''' </summary>
    Private StatusCommandVariable As String

    Public Property StatusCommand() As String
        Get
            Return StatusCommandVariable
        End Get
        Set(ByVal NewValue As String)
            StatusCommandVariable = NewValue
        End Set
    End Property

    ''' <summary>
    ''' Works in two passes. The first transaction removes the selection from every circuit except
    ''' the chosen one and breaks wire links to each instance. The second transaction adds the
    ''' remaining electrical instances to the chosen circuit.
    ''' </summary>
    Private Sub CktMergeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CktMergeButton.Click
        ' The constructor preselects the first entry, so this happens only when no circuits were
        ' found.
        If CircuitsListBox.SelectedIndex = -1 Then
            MsgBox("Select a circuit to merge to.")
            Return
        End If

        Dim RevApp As UIApplication = RevitData.Application
        Dim RevDoc As Document = RevApp.ActiveUIDocument.Document
        Dim uidoc As UIDocument = RevApp.ActiveUIDocument
        Dim selElements As Autodesk.Revit.DB.ElementSet = uidoc.Selection.Elements

        ' Used by both passes to look up the chosen id in CircuitsList.
        Dim index As Integer = CircuitsListBox.SelectedIndex

        ' The removal pass gets its own commit, so the add pass starts from circuits that no
        ' longer hold the moved elements.
        Using newtran As New Transaction(RevDoc, "Merge Circuits")
        newtran.Start()

        Dim elem As Element

        For Each elem In selElements


            If TypeOf elem Is FamilyInstance Then

                Dim fi As FamilyInstance = TryCast(elem, FamilyInstance)

                Dim mepmodel As MEPModel = fi.MEPModel
                If mepmodel Is Nothing Then Continue For

                Dim esysset As ElectricalSystemSet = mepmodel.ElectricalSystems

                If esysset Is Nothing Then
                    Continue For
                End If

                Dim ElecSystem As ElectricalSystem

                For Each ElecSystem In esysset

                    Dim testcktnumber As Integer = ElecSystem.Id.IntegerValue


                    ' Ids are compared as text; an id of 501 becomes "501" and is matched against
                    ' CircuitsList(index).
                    If testcktnumber.ToString <> CircuitsList(index) Then

                        Try

                            ' Only elem leaves this circuit: the other selected elements need not
                            ' be on it.
                            Dim one As New ElementSet
                            one.Insert(elem)
                            ElecSystem.RemoveFromCircuit(one)

                            ' Every wire in the document is collected again for each circuit being
                            ' left.
                            Dim fec As New FilteredElementCollector(RevDoc)
                            Dim ecf As New ElementCategoryFilter(BuiltInCategory.OST_Wire)
                            Dim eleset As ICollection(Of Element) = fec.WherePasses(ecf).ToElements

                            Dim w As Wire
                            Dim found As Boolean

                            For Each obj As Element In eleset

                                ' Non-wire elements give Nothing and are skipped.
                                w = TryCast(obj, Wire)
                                found = False

                                If Not w Is Nothing Then

                                    Dim cm As ConnectorManager = w.ConnectorManager
                                    Dim cs As ConnectorSet = Nothing

                                    If Not cm Is Nothing Then
                                        ' If reading the connectors throws, cs stays Nothing and
                                        ' the wire is skipped.
                                        Try
                                            cs = cm.Connectors
                                        Catch
                                        End Try
                                    End If

                                    If Not cs Is Nothing Then

                                        For Each wc As Connector In cs

                                            If wc.IsConnected Then

                                                Dim allrefs As ConnectorSet = wc.AllRefs

                                                For Each ref As Connector In allrefs

                                                    If ref.IsConnected Then
                                                        ' Looks for a wire end joined to a connector owned
                                                        ' by this instance. Only the first such link is
                                                        ' broken, and the found flag then ends the scan of
                                                        ' this wire, so each wire loses at most one
                                                        ' connection.
                                                        If ref.Owner.Id = elem.Id Then
                                                            found = True
                                                            wc.DisconnectFrom(ref)
                                                            Exit For
                                                        End If
                                                    End If

                                                Next

                                                If found Then
                                                    Exit For
                                                End If

                                            End If

                                        Next

                                    End If

                                End If

                            Next

                        Catch
                            ' Any failure while removing or unwiring for this circuit is reported,
                            ' and the loop moves on to the next circuit. Changes made earlier in
                            ' the transaction are kept.
                            MsgBox("Error removing stuff")
                        End Try

                    End If

                Next


            End If

        Next

        newtran.Commit()

        newtran.Start()

        ' Holds the connector test result for the instance being filtered.
        Dim avcbad As Boolean
        ' Set on the first match, so the chosen circuit is processed once even if several selected
        ' instances belong to it.
        Dim merged As Boolean = False

        For Each elem In selElements

            If TypeOf elem Is FamilyInstance Then

                Dim fi As FamilyInstance = TryCast(elem, FamilyInstance)

                Dim mepmodel As MEPModel = fi.MEPModel
                If mepmodel Is Nothing Then Continue For

                Dim esysset As ElectricalSystemSet = mepmodel.ElectricalSystems

                If esysset Is Nothing Then
                    Continue For
                End If

                Dim ElecSystem As ElectricalSystem

                For Each ElecSystem In esysset

                    Dim testcktnumber As Integer = ElecSystem.Id.IntegerValue

                    ' The chosen circuit is reached only through a selected instance still on it.
                    ' If it was listed only because the circuit element itself was selected,
                    ' nothing matches and nothing is added.
                    If testcktnumber.ToString = CircuitsList(index) Then

                        merged = True

                        ' Holds a copy of selElements, so the erasures below leave selElements
                        ' and its enumeration untouched.
                        Dim CurrentSelElements As New ElementSet()
                        For Each selElem As Element In selElements
                            CurrentSelElements.Insert(selElem)
                        Next

                        ' Filters the set down to what can be added. Instances already on the
                        ' circuit go, as do instances with no electrical connector, while elements
                        ' that are not instances stay. For example, {A on the circuit, B with an
                        ' electrical connector, C without} leaves {B}.
                        For Each element As Element In selElements

                            If TypeOf element Is FamilyInstance Then
                                If ElecSystem.Elements.Contains(element) Then
                                    CurrentSelElements.Erase(element)
                                Else
                                    Dim elementfi As FamilyInstance = TryCast(element, FamilyInstance)

                                    avcbad = HasElectricalConnector(elementfi)

                                    If Not avcbad Then
                                        CurrentSelElements.Erase(element)
                                    End If

                                End If

                            End If

                        Next

                        ' Because merged is already True, leaving here also ends the outer loop.
                        If CurrentSelElements.IsEmpty Then
                            MsgBox("No electrical elements to add.")
                            Exit For
                        End If

                        Dim addworked As Boolean = False

                        Try
                            ' A False result and an exception are reported differently, but both
                            ' then leave the circuit loop.
                            addworked = ElecSystem.AddToCircuit(CurrentSelElements)

                            If Not addworked Then
                                MsgBox("Tried unsuccessfully to add elements.  You may have selected a light fixture connected to a switch system.  This is a known limitation in the Revit API.  Also, connector poles must be compatible")
                            Else
                                MsgBox("Successfully added elements!")
                            End If
                        Catch
                            MsgBox("Could not add all elements to circuit.  Verify connector voltage and poles match.")
                        End Try

                        Exit For

                    End If

                Next

                If merged Then
                    Exit For
                End If
            End If

        Next

        ' Committed even when nothing was added, so the removals from the first pass stand either
        ' way.
        newtran.Commit()
        End Using

        ' StatusCommand is left "", which marks that a merge was attempted rather than a panel
        ' pick.
        Me.Close()

    End Sub


    ''' <summary>
    ''' Returns True as soon as one connector is in the electrical domain. It returns False when the
    ''' instance has no MEPModel, and an exception while enumerating returns whatever had been found
    ''' before it.
    ''' </summary>
    Private Shared Function HasElectricalConnector(ByVal fi As FamilyInstance) As Boolean
        Dim hec As Boolean = False

        Dim mique As MEPModel = fi.MEPModel
        If mique Is Nothing Then

            Return hec
        End If
        Dim mycon As ConnectorManager = mique.ConnectorManager

        Try
            For Each myc As Connector In mycon.Connectors
                If myc.Domain = Domain.DomainElectrical Then
                    hec = True
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
        Return hec
    End Function

    ''' <summary>
    ''' Applies the same electrical-domain test to unused connectors only. It returns False when
    ''' there is no MEPModel, when reading UnusedConnectors throws, or when that set is Nothing or
    ''' empty.
    ''' </summary>
    Private Shared Function VerifyUnusedConnectors(ByVal fi As FamilyInstance) As Boolean
        Dim hec As Boolean = False
        Dim mique As MEPModel = fi.MEPModel
        If mique Is Nothing Then
            Return hec
        End If
        Dim mycon As ConnectorManager = mique.ConnectorManager
        Dim conset As ConnectorSet

        Try
            conset = mycon.UnusedConnectors
        Catch ex As Exception
            Return hec
        End Try
        If conset Is Nothing OrElse conset.IsEmpty Then
            Return hec
        End If
        For Each myc As Connector In conset
            If myc.Domain = Domain.DomainElectrical Then

                hec = True
                Exit For
            End If
        Next
        Return hec
    End Function

    ''' <summary>
    ''' The command data is stored before the selection is read from it to fill the list.
    ''' </summary>
    Public Sub New(ByVal revit As ExternalCommandData)

        RevitData = revit

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        StatusCommand = ""

        ' Counts the distinct circuits collected so far, which is also the next free slot in
        ' CircuitsList.
        Dim index As Integer

        ' Add any initialization after the InitializeComponent() call.

        ' Load Revit stuff
        Dim RevApp As UIApplication = RevitData.Application
        Dim uidoc As UIDocument = RevApp.ActiveUIDocument
        index = 0

        Dim test As String = ""

        Dim E As Element

        Dim selElements As Autodesk.Revit.DB.ElementSet = uidoc.Selection.Elements

        Dim eraseElements As New ElementSet()

        For Each E In selElements

            If TypeOf E Is FamilyInstance Then

                Dim fi As FamilyInstance = TryCast(E, FamilyInstance)

                Dim mepmodel As MEPModel = fi.MEPModel

                If mepmodel Is Nothing Then
                    Continue For
                End If

                Dim esysset As ElectricalSystemSet = mepmodel.ElectricalSystems

                If esysset Is Nothing Then
                    Continue For
                End If

                Dim ElecSystem As ElectricalSystem

                For Each ElecSystem In esysset

                    Dim found As Boolean = False

                    ' The range includes slot index, which is still Nothing and so never equals an
                    ' id string. For example, fixtures F1 and F2 on circuit 501 and F3 on 502 give
                    ' CircuitsList {"501","502"}, two list entries and an index of 2.
                    If index > CircuitsList.GetUpperBound(0) Then
                        ReDim Preserve CircuitsList(index)
                    End If
                    For Item = 0 To index
                        If CircuitsList(Item) = ElecSystem.Id.IntegerValue.ToString Then
                            found = True
                            Exit For
                        End If
                    Next

                    If found = False Then
                        CircuitsList(index) = ElecSystem.Id.IntegerValue.ToString
                        index = index + 1
                        ' Shown as panel name, a hyphen and the circuit number, so panel LP1
                        ' circuit 3 reads "LP1-3".
                        CircuitsListBox.Items.Add(ElecSystem.PanelName + "-" + ElecSystem.CircuitNumber)
                    End If


                Next
            ElseIf E.Category.Id.IntegerValue = BuiltInCategory.OST_ElectricalCircuit Then
                ' A selected circuit element is listed the same way as the circuits of selected
                ' instances, and the same duplicate check applies.
                Dim elecSys As ElectricalSystem = TryCast(E, ElectricalSystem)

                Dim found As Boolean = False

                If index > CircuitsList.GetUpperBound(0) Then
                    ReDim Preserve CircuitsList(index)
                End If
                For Item = 0 To index
                    If CircuitsList(Item) = elecSys.Id.IntegerValue.ToString Then
                        found = True
                        Exit For
                    End If
                Next

                If found = False Then
                    CircuitsList(index) = elecSys.Id.IntegerValue.ToString
                    index = index + 1
                    CircuitsListBox.Items.Add(elecSys.PanelName + "-" + elecSys.CircuitNumber)
                End If
            Else
                ' Elements that are neither instances nor circuits are erased from the set read
                ' from the selection.
                eraseElements.Insert(E)
            End If
        Next

        For Each E In eraseElements
            selElements.Erase(E)
        Next

        ' Preselecting the first entry lets Merge work without a click.
        If CircuitsListBox.Items.Count > 0 Then
            CircuitsListBox.SelectedIndex = 0
        End If

    End Sub

    ''' <summary>
    ''' Writes the field directly, which has the same effect as the property setter.
    ''' </summary>
    Private Sub SelectPanelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectPanelButton.Click
        StatusCommandVariable = "PickPanel"
        Me.Close()

        Me.Close()

    End Sub
End Class
