Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Attributes
Imports Autodesk.Revit.Attributes
Imports System
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Electrical

''' <summary>
''' Manual transaction mode leaves any model changes to the dialog; this command itself starts no
''' transaction.
''' </summary>
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual), Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual), Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> Public Class CreateViewsAndSheets
    Implements Autodesk.Revit.UI.IExternalCommand
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long


    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim ExternalApplication As UIApplication = revit.Application
        Dim doctest As Document = ExternalApplication.ActiveUIDocument.Document

        ' The project-setup dialog opens only when the incoming message equals a fixed code or the
        ' user's domain name contains a fixed text; otherwise a notice is shown and nothing else
        ' happens.
        If message = "DLRUD" Or Environment.UserDomainName.ToUpper.Contains("GARNETRA") Then
            Dim project = New ProjectSetup(revit)
            ' ShowDialog is modal, so Execute does not return until the dialog is closed.
            project.ShowDialog()
            project.Dispose()
        Else
            MsgBox("Unable to load components.  Verify that you have the latest version, or contact support@toolmaker.example for more information.", MsgBoxStyle.OkOnly, "Missing Components")
        End If
        ' Succeeded is returned on both paths, including when the dialog was never shown.
        Return Result.Succeeded
    End Function


End Class
