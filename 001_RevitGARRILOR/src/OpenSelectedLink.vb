Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports System.Diagnostics
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class OpenSelectedLink
    Implements IExternalCommand

    ''' <summary>
    ''' Requires exactly one selected element. It searches all external file references in the
    ''' document for the first one whose user-visible absolute path contains that element's category
    ''' name. It then opens the matching file with the program Windows associates with it.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim ThisApp As UIApplication = revit.Application
        Dim ThisUIDoc As UIDocument = ThisApp.ActiveUIDocument
        Dim ThisDoc As Document = ThisApp.ActiveUIDocument.Document
        Dim ThisSet As ElementSet = ThisUIDoc.Selection.Elements
        Dim Elem As Element
        Dim strLinkPath As String

        If ThisSet.IsEmpty() Then
            MsgBox("Select a linked AutoCAD element first to open it for editing in AutoCAD.", MsgBoxStyle.OkOnly, "Open CAD Link")
            Exit Function
        End If
        If ThisSet.Size > 1 Then
            MsgBox("More than one element selected.  Please select only one element.", MsgBoxStyle.OkOnly, "Open Link")
            Exit Function
        End If

        For Each Elem In ThisSet
            ' The references are listed again for each selected element, and because of the
            ' single-selection check above this loop runs once.
            Dim referenceTypes As ICollection(Of ElementId) = ExternalFileUtils.GetAllExternalFileReferences(ThisDoc)
            For Each referenceType As ElementId In referenceTypes
                Dim theCreatedImportInstance As Element
                theCreatedImportInstance = ThisDoc.GetElement(referenceType)
                Dim strRefPath As String
                Dim extFileRef As ExternalFileReference = ExternalFileUtils.GetExternalFileReference(ThisDoc, referenceType)
                Dim extPath As ModelPath
                Dim referType As ExternalFileReferenceType = extFileRef.ExternalFileReferenceType
                extPath = extFileRef.GetAbsolutePath()
                strRefPath = ModelPathUtils.ConvertModelPathToUserVisiblePath(extPath)
                ' The match is text only: an element whose category is "Site.dwg" matches the
                ' reference path "C:\Links\Site.dwg". The first match wins, so two references
                ' containing the same name resolve to whichever is listed first.
                If (InStr(strRefPath, Elem.Category.Name) > 0) Then
                    strLinkPath = strRefPath
                    Exit For
                End If
            Next

            ' strLinkPath is still Nothing only when no reference path contained the category
            ' name.
            If strLinkPath Is Nothing Then
                MsgBox("Could not find link associated with selected element.", MsgBoxStyle.OkOnly, "Open Link")
                Exit Function
            End If

            ' Dir returns "" when nothing exists at the resolved path, so a missing file produces
            ' a message instead of a launch attempt.
            If Dir(strLinkPath) <> "" Then
                Dim myProcessStartInfo As New ProcessStartInfo()
                ' With UseShellExecute, Windows picks the application from the file's association,
                ' so no executable path is needed.
                myProcessStartInfo.UseShellExecute = True
                myProcessStartInfo.FileName = strLinkPath
                Process.Start(myProcessStartInfo)
            Else
                MsgBox("Could not find linked path: " & ControlChars.NewLine & strLinkPath, MsgBoxStyle.OkOnly, "Open Link")
            End If
        Next

        Return Result.Succeeded


    End Function


End Class
