Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.Attributes
''' <summary>
''' Walks the selected elements and, for each wall, reports through message boxes whether each face
''' of its solid geometry is planar. Every element, wall or not, ends with a closing prompt. An
''' exception on one element is shown, and the loop then moves on to the next element. Nothing in
''' the document is changed.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual), _
Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual), _
Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
Public Class InspectSelection
    Implements Autodesk.Revit.UI.IExternalCommand
    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim uiapp As UIApplication = revit.Application
        Dim doc As Document = uiapp.ActiveUIDocument.Document
        Dim uidoc As UIDocument = uiapp.ActiveUIDocument

        Dim elementSet As ElementSet = uidoc.Selection.Elements
        ' An empty selection only gets a prompt, and the command still returns Succeeded.
        If elementSet.Size > 0 Then
            For Each e As Element In elementSet
                Try
                    Dim CheckWall As Wall = TryCast(e, Wall)
                    Dim CheckWallSweep As WallSweep = TryCast(e, WallSweep)
                    If Not CheckWall Is Nothing Then
                        Dim CompStructure As CompoundStructure = CheckWall.WallType.GetCompoundStructure
                        Dim CompStructLayers As IList(Of CompoundStructureLayer) = CompStructure.GetLayers
                        Dim width As Double
                        Dim layeredMaterialId As ElementId

                        For Each layer As CompoundStructureLayer In CompStructLayers

                            layeredMaterialId = layer.MaterialId
                            width = layer.Width
                        Next

                        ' References are computed with the geometry. Only Solid objects at the top
                        ' level of the geometry are inspected, so anything else the wall geometry
                        ' yields is skipped.
                        Dim opt As Options = doc.Application.Create.NewGeometryOptions
                        opt.ComputeReferences = True
                        Dim geoObject As GeometryElement = CheckWall.Geometry(opt)
                        For Each geoElem As GeometryObject In geoObject


                            Dim solidElem As Solid = TryCast(geoElem, Solid)
                            If solidElem Is Nothing Then
                                Continue For

                            End If
                            For Each objFace As Face In solidElem.Faces
                                ' Shows one message box per face, so even a simple wall brings up
                                ' a run of prompts, one for each of its faces.
                                If TypeOf (objFace) Is PlanarFace Then
                                    Dim objPlanarFace As PlanarFace = TryCast(objFace, PlanarFace)
                                    MsgBox("Found Planar Face")
                                Else
                                    MsgBox("Found non-Planar Face")
                                End If
                            Next
                        Next
                    End If
                    ' Reached for every selected element that did not throw, including those that
                    ' are not walls.
                    MsgBox("Now What?")
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try


            Next e
        Else
            MsgBox("No elements selected.", vbOKOnly, "Select Elements")
        End If

        Return Result.Succeeded
    End Function
End Class
