Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Exceptions
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports System.Reflection.Assembly
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class FamilyParamScheduler
    Implements IExternalCommand

    Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long

    ''' <summary>
    ''' Opens the PSched2 dialog only when the user's domain name, upper-cased, contains "GARNETRA"
    ''' or the incoming message text contains "RFProjects". Otherwise it shows an error box and
    ''' exits. Unlike the other commands, exceptions from this dialog are not caught, so they reach
    ''' Revit.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        If System.Environment.UserDomainName.ToUpper.Contains("GARNETRA") = False Then
            If message.Contains("RFProjects") = False Then
                MsgBox("Error: Currupt user credentials.", MsgBoxStyle.OkOnly, "ERROR CODE: ID-10-T")
                Exit Function
            End If
        End If

        Dim ReturnForm1 As PSched2
        ReturnForm1 = New PSched2(revit)
        ReturnForm1.ShowDialog()
        ReturnForm1.Dispose()

        Return Result.Succeeded

    End Function

End Class
