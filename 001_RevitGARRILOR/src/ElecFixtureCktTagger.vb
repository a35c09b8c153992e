Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Data.OleDb
Imports System.Object

<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class ElecFixtureCktTagger
    Implements IExternalCommand

    ''' <summary>
    ''' Opens the CircuitTagPlacer dialog for the current session, and the dialog does the work.
    ''' Exceptions raised while it is shown are swallowed, so the command reports Succeeded even if
    ''' the dialog fails.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, _
      ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim ReturnForm1 As CircuitTagPlacer
        ReturnForm1 = New CircuitTagPlacer(revit)

        Try
            ReturnForm1.ShowDialog()
        Catch ex As Exception

        Finally
            ReturnForm1.Dispose()
        End Try

        Return Autodesk.Revit.UI.Result.Succeeded
    End Function

End Class
