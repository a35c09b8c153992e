Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.Attributes
''' <summary>
''' Zooms and pans the active view to the current selection through ShowElements, or shows a prompt
''' when nothing is selected. The document is never changed.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual), _
Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual), _
Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
Public Class ShowSelection
    Implements Autodesk.Revit.UI.IExternalCommand
    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim uiapp As UIApplication = revit.Application
        Dim doc As Document = uiapp.ActiveUIDocument.Document
        Dim uidoc As UIDocument = uiapp.ActiveUIDocument

        Dim elementSet As ElementSet = uidoc.Selection.Elements
        If elementSet.Size > 0 Then
            ' The whole set is passed at once, so the view frames all the selected elements
            ' together.
            uidoc.ShowElements(elementSet)
        Else
            MsgBox("No elements selected.", vbOKOnly, "Select Elements")
        End If
        Return Result.Succeeded
    End Function
End Class
