Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class RoomTagger
    Implements IExternalCommand

    ''' <summary>
    ''' Opens the SelectOpenDocument dialog in "RoomTag" mode, and the dialog does the work. Any
    ''' exception raised while it is shown is caught and its message returned, and the command
    ''' reports Failed.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, _
      ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim ReturnForm1 As SelectOpenDocument
        ReturnForm1 = New SelectOpenDocument(revit, "RoomTag")
        Try
            ReturnForm1.ShowDialog()
        Catch ex As Exception
            message = ex.Message
            Return Result.Failed
        Finally
            ReturnForm1.Dispose()
        End Try


        Return Result.Succeeded

    End Function

End Class
