Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Attributes
Imports Autodesk.Revit.Attributes
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Electrical
''' <summary>
''' Runs as a Revit external command with manual transactions and manual regeneration, so every
''' model change must happen inside a transaction that this command starts itself.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual), Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual), Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> Public Class CircuitTagForSchedule
    Implements Autodesk.Revit.UI.IExternalCommand
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long

    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim ExternalApplication As UIApplication = revit.Application
        Dim doctest As Document = ExternalApplication.ActiveUIDocument.Document
        Dim elems As ICollection(Of Element)
        Dim collector As New FilteredElementCollector(doctest)
        ' Collects every element in the electrical circuit category, including non-power systems,
        ' which are filtered out later inside the loop.
        elems = collector.OfCategory(BuiltInCategory.OST_ElectricalCircuit).ToElements
        Dim elem As Element
        ' The transaction is started before the user is asked anything, so every exit path must
        ' either roll it back or commit it.
        Dim t As Transaction = New Transaction(doctest, "Set Circuit FeederTag")
        t.Start()

        ' Numbers circuits whose circuit number reads "<unnamed>", counting 1, 2, 3 across the
        ' whole run rather than per panel.
        Dim counter As Integer = 1

        ' Yes rewrites every feeder tag, No writes only tags that are still empty, and Cancel
        ' changes nothing; Yes is the default button.
        Dim dialogone As System.Windows.Forms.DialogResult = System.Windows.Forms.MessageBox.Show("Update ALL circuit feeder tags?" & vbCrLf & vbCrLf & " Press 'No' to update only unassigned feeder tags", "Assign Circuit Feeder Tags", System.Windows.Forms.MessageBoxButtons.YesNoCancel, System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxDefaultButton.Button1)

        If dialogone = System.Windows.Forms.DialogResult.Cancel Then
            t.RollBack()
        Else
            Try
            For Each elem In elems

                Dim ee As Autodesk.Revit.DB.Electrical.ElectricalSystem = TryCast(elem, Autodesk.Revit.DB.Electrical.ElectricalSystem)
                ' The system type is compared by its enum name, so only power circuits are tagged
                ' and every other system type is skipped.
                If ee.SystemType.ToString = "PowerCircuit" Then
                    Dim cktId As String = ""
                    Dim parLoadCurrentPhaseA As String = ""
                    Dim parLoadCurrentPhaseB As String = ""
                    Dim parLoadCurrentPhaseC As String = ""
                    Dim parLoadCurrentApparent As String = ""
                    Dim parPanelName As String = "Not found"
                    Dim parCircuitNumber As String = "Not found"
                    Dim parVoltage As String = "Not found"
                    Dim parRating As String = ""
                    Dim parLoadClass As String = "Not found"

                    Dim parPolesNumber As String = ""
                    Dim parLoadClassifications As String = ""
                    Dim parLength As String = ""
                    Dim parVoltageDrop As String = ""
                    Dim parBaseEquipment As String = ""
                    Dim parWireSizeString As String = ""
                    Dim parRunsNumber As String = ""
                    Dim parHotConductorsNumber As String = ""
                    Dim parNeutralConductorsNumber As String = ""
                    Dim parGroundConductorsNumber As String = ""
                    Dim parWireType As String = ""


                    parPanelName = ee.PanelName
                    ' A circuit with no supplying panel is reported under the name "Utility".
                    If parPanelName = vbNullString Then
                        parPanelName = "Utility"
                    End If
                    parCircuitNumber = ee.CircuitNumber
                    If parCircuitNumber = "<unnamed>" Then
                        parCircuitNumber = counter
                        counter = counter + 1
                    End If
                    ' Values are divided by the fixed factor 10.76391 and rounded to whole
                    ' numbers; for example, a raw voltage of 2583.34 becomes 240.
                    parVoltage = Math.Round(Val(ee.Voltage) / 10.76391, 0)
                    parRating = ee.Rating
                    parPolesNumber = ee.PolesNumber
                    parLoadClass = ee.LoadName
                    parLoadCurrentApparent = Math.Round(Val(ee.ApparentLoad) / 10.76391, 0)
                    parLoadCurrentPhaseA = Math.Round(Val(ee.ApparentLoadPhaseA) / 10.76391, 0)
                    parLoadCurrentPhaseB = Math.Round(Val(ee.ApparentLoadPhaseB) / 10.76391, 0)
                    parLoadCurrentPhaseC = Math.Round(Val(ee.ApparentLoadPhaseC) / 10.76391, 0)
                    parLoadClassifications = ee.LoadClassifications.ToString

                    ' Length, voltage drop and base equipment are read together; if any read
                    ' throws, for instance when a circuit has no base equipment and .Id is reached
                    ' on Nothing, all three fall back to empty strings instead of aborting the
                    ' command.
                    Try

                        parLength = ee.Length
                        parVoltageDrop = Val(ee.VoltageDrop) / 10.76391

                        parBaseEquipment = ee.BaseEquipment.Id.IntegerValue.ToString
                    Catch ex As Exception
                        parLength = ""
                        parVoltageDrop = ""
                        parBaseEquipment = ""

                    End Try

                    parWireSizeString = ee.WireSizeString


                    parRunsNumber = ee.RunsNumber

                    parHotConductorsNumber = ee.HotConductorsNumber
                    parNeutralConductorsNumber = ee.NeutralConductorsNumber
                    parGroundConductorsNumber = ee.GroundConductorsNumber
                    parWireType = ee.WireType.ToString

                    cktId = ee.Id.IntegerValue.ToString
                    ' The conductor count adds hot and neutral conductors only; ground conductors
                    ' are left out.
                    Dim iNumConductors As Integer = Val(parHotConductorsNumber) + parNeutralConductorsNumber

                    ' Walks all parameters of the circuit and matches by definition name, so the
                    ' FeederTag parameter is found without knowing its id, and circuits lacking it
                    ' are left untouched.
                    Dim itor As ParameterSetIterator = elem.Parameters.GetEnumerator
                    While itor.MoveNext()
                        Dim p As Parameter = itor.Current()
                        Select Case p.Definition.Name

                            Case "FeederTag"
                                ' The tag joins rating and conductor count with a dot: a rating of
                                ' 20 with 2 hot and 1 neutral conductors gives "20.3".
                                Dim CircuitFeederTag As String = parRating & "." & iNumConductors
                                If dialogone = System.Windows.Forms.DialogResult.Yes Then
                                    p.Set(CircuitFeederTag)
                                Else
                                    ' When No was chosen, an unset string parameter compares equal
                                    ' to "" in VB, so both null and empty tags are filled while
                                    ' any existing text is kept.
                                    If p.AsString = "" Then
                                        p.Set(CircuitFeederTag)
                                    End If
                                End If
                        End Select

                    End While

                End If
            Next
            ' Committing once after the loop makes all tag changes a single undoable step.
            t.Commit()
            MsgBox("Done setting circuit feeder tags.")
            Catch
                If t.GetStatus() = TransactionStatus.Started Then
                    t.RollBack()
                End If
                t.Dispose()
                Throw
            End Try
        End If
        ' Succeeded is returned even after Cancel, so Revit reports no failure in either case.
        Return Result.Succeeded
    End Function
End Class
