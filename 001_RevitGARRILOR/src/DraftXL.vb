Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Attributes
Imports Autodesk.Revit.Attributes
Imports System
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Electrical
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual), Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData), Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> Public Class DXL
    Implements Autodesk.Revit.UI.IExternalCommand
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long


    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        ' Uses the same gate as the project-setup command: a fixed message code or a fixed text in
        ' the user's domain name unlocks the dialog.
        If message = "DLRUD" Or Environment.UserDomainName.ToUpper.Contains("GARNETRA") Then
            ' The dialog receives the full command data, which carries the active application and
            ' document.
            Dim project = New DraftXL(revit)
            ' Modal display keeps the command open until the drafting dialog closes.
            project.ShowDialog()
        Else
            MsgBox("Unable to load components.  Verify that you have the latest version, or contact support@toolmaker.example for more information.", MsgBoxStyle.OkOnly, "Missing Components")
        End If
        ' Returns Succeeded whether or not the dialog was shown.
        Return Result.Succeeded
    End Function
End Class
