Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Attributes
Imports Autodesk.Revit.Attributes
Imports System
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.DB.Mechanical
''' <summary>
''' Alternates between the PLink dialog and interactive picking, handing picked ids back to the
''' dialog through its PickedElementsElementMap, PickedListOfElementsElementMap and StatusCommand
''' members.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual), Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData), Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> Public Class PLinker
    Implements Autodesk.Revit.UI.IExternalCommand
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long


    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim ExternalApplication As UIApplication = revit.Application
        Dim uidoc As UIDocument = ExternalApplication.ActiveUIDocument
        Dim doc As Document = ExternalApplication.ActiveUIDocument.Document

        Dim selectelements As ElementSet = uidoc.Selection.Elements

        ' One dialog instance is reused across the whole loop, so the mapping it holds persists
        ' between picks.
        Dim workingplink As New PLink(revit, message)

        ' Each pass shows the dialog modally, and its StatusCommand then decides the next step:
        ' text containing Pick starts a selection, and anything else ends the command.
        Do
            workingplink.ShowDialog()
            If workingplink.StatusCommand.Contains("Pick") Then
                ' The active selection is emptied before each pick prompt.
                uidoc.Selection.Elements.Clear()
                ' Multiple in the status selects a multi-pick whose results fill the destination
                ' side, and Link switches to picking inside linked models.
                If workingplink.StatusCommand.Contains("Multiple") Then
                    Dim pickref As New List(Of Reference)
                    Try
                        If workingplink.StatusCommand.Contains("Link") Then
                            pickref = uidoc.Selection.PickObjects(ObjectType.LinkedElement, "Select Elements")
                        Else
                            pickref = uidoc.Selection.PickObjects(ObjectType.Element, "Select Elements")
                        End If

                    Catch ex As Exception
                        ' Pressing Escape makes the pick call throw; the status is cleared and
                        ' Continue Do reshows the dialog instead of ending the command.
                        MsgBox("Selection has been cancelled." & vbCrLf & vbCrLf & ex.Message, vbOKOnly, "Element select")
                        workingplink.StatusCommand = ""
                        Continue Do
                    End Try

                    Dim getlist As New List(Of PLink.ElementMap)
                    ' Every picked element is written into this map taken from the dialog, so the
                    ' source fields it already holds carry over into each list entry.
                    Dim getinfo = workingplink.PickedElementsElementMap

                    For Each pickedref In pickref
                        Dim targetdocument As Document = doc
                        Dim getelementmain As Element
                        If workingplink.StatusCommand.Contains("Link") Then
                            'Latest update for revit 2014. The element is a link instance... got get the type name of the element in order to
                            'get the link document name.
                            Dim linkinstance As Element = doc.GetElement(pickedref.ElementId)
                            Dim getelementtypename As String = doc.GetElement(linkinstance.GetTypeId).Name
                            ' If no open document matches the type name, the host document is used
                            ' and LinkedElementId is looked up there.
                            targetdocument = GetDocumentFromDocumentName(getelementtypename, doc, ExternalApplication)
                            getelementmain = targetdocument.GetElement(pickedref.LinkedElementId)


                        Else
                            getelementmain = doc.GetElement(pickedref.ElementId)
                        End If

                        getinfo.DestinationUniqueID = getelementmain.UniqueId.ToString
                        getinfo.DestinationID = getelementmain.Id.ToString
                        ' Elements in the host model are labeled with the central model's file
                        ' name, so workshared local copies report the same name; linked elements
                        ' use their own file name.
                        If targetdocument.PathName = doc.PathName Then
                            getinfo.DestinationDocumentName = GetDocCentralName(doc)
                        Else
                            getinfo.DestinationDocumentName = IO.Path.GetFileName(targetdocument.PathName)
                        End If
                        getlist.Add(getinfo)
                    Next
                    workingplink.PickedListOfElementsElementMap = getlist
                    ' With more than one element picked, the dialog's single-element map shows a
                    ' marker text in place of one element's unique id.
                    If pickref.Count > 1 Then
                        getinfo.DestinationUniqueID = "<Multiple Elements Selected>"
                    End If
                    workingplink.PickedElementsElementMap = getinfo
                    ' The Done status still contains Pick, so the dialog must replace it before
                    ' the next pass or the pick prompt would repeat.
                    workingplink.StatusCommand = "DonePickMultiple"

                Else

                    ' Single pick: Element2 in the status fills the destination side of the map,
                    ' and any other status fills the source side.
                    Dim pickref As Reference = Nothing
                    Try
                        If workingplink.StatusCommand.Contains("Link") Then
                            pickref = uidoc.Selection.PickObject(ObjectType.LinkedElement, "Select Element")
                        Else
                            pickref = uidoc.Selection.PickObject(ObjectType.Element, "Select Element")
                        End If

                    Catch ex As Exception
                        MsgBox("Selection has been cancelled." & vbCrLf & vbCrLf & ex.Message, vbOKOnly, "Element select")
                        workingplink.StatusCommand = ""
                        Continue Do
                    End Try

                    Dim targetdocument As Document = doc
                    Dim getelementmain As Element
                    If workingplink.StatusCommand.Contains("Link") Then
                        Dim linkinstance As Element = doc.GetElement(pickref.ElementId)
                        Dim getelementtypename As String = doc.GetElement(linkinstance.GetTypeId).Name
                        targetdocument = GetDocumentFromDocumentName(getelementtypename, doc, ExternalApplication)
                        getelementmain = targetdocument.GetElement(pickref.LinkedElementId)

                    Else
                        getelementmain = doc.GetElement(pickref.ElementId)
                    End If
                    Dim getinfo = workingplink.PickedElementsElementMap
                    If workingplink.StatusCommand.Contains("Element2") Then
                        getinfo.DestinationUniqueID = getelementmain.UniqueId.ToString
                        getinfo.DestinationID = getelementmain.Id.ToString
                        If targetdocument.PathName = doc.PathName Then
                            getinfo.DestinationDocumentName = GetDocCentralName(doc)
                        Else
                            getinfo.DestinationDocumentName = IO.Path.GetFileName(targetdocument.PathName)
                        End If
                        ' The Done status records which side of the map was just filled.
                        workingplink.StatusCommand = "DonePickElement2"
                    Else
                        getinfo.SourceUniqueID = getelementmain.UniqueId.ToString
                        getinfo.SourceID = getelementmain.Id.ToString
                        If targetdocument.PathName = doc.PathName Then
                            getinfo.SourceDocumentName = GetDocCentralName(doc)
                        Else
                            getinfo.SourceDocumentName = IO.Path.GetFileName(targetdocument.PathName)
                        End If
                        workingplink.StatusCommand = "DonePickElement1"
                    End If
                    workingplink.PickedElementsElementMap = getinfo
                End If
            Else
                ' Any status without Pick after the dialog closes ends the loop; no transaction is
                ' opened, so nothing in the model is changed here.
                Exit Do
            End If
        Loop

        Return Result.Succeeded
    End Function


    ''' <summary>
    ''' Finds an open document whose file name equals DocName ignoring case; for example, DocName
    ''' "Arch.rvt" matches an open document saved as C:\Proj\ARCH.RVT, and a null name or no match
    ''' returns MyDoc, the host document.
    ''' </summary>
    Private Function GetDocumentFromDocumentName(ByVal DocName As String, ByVal MyDoc As Document, ByVal MyApp As UIApplication) As Document
        If DocName Is Nothing Then Return MyDoc
        Dim thedocs As DocumentSet = MyApp.Application.Documents
        For Each tdoc As Document In thedocs
            If IO.Path.GetFileName(tdoc.PathName).ToLower = DocName.ToLower Then
                Return tdoc
            End If
        Next
        Return MyDoc
    End Function


    ''' <summary>
    ''' Returns only the file name of the workshared central model, or of the document itself when
    ''' it has no central; for a central at C:\Proj\Model.rvt it returns Model.rvt.
    ''' </summary>
    Private Function GetDocCentralName(ByVal CurrentDoc As Document) As String
        Dim centralName As String
        If CurrentDoc.GetWorksharingCentralModelPath() IsNot Nothing Then
            centralName = ModelPathUtils.ConvertModelPathToUserVisiblePath(CurrentDoc.GetWorksharingCentralModelPath)
        End If
        ' A non-workshared document leaves centralName unset, and VB treats Nothing as equal to
        ' vbNullString, so the local path is used.
        If centralName = vbNullString Then
            centralName = CurrentDoc.PathName
        End If
        ' An unsaved document has an empty path, and that empty name is returned unchanged.
        If centralName <> vbNullString Then
            centralName = IO.Path.GetFileName(centralName)
        End If

        Return centralName
    End Function
End Class
