Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Imports System.Windows.Markup
Imports System.Windows
Imports System.Windows.Controls
Imports Autodesk.Revit.DB.Architecture

Imports Autodesk.Revit.UI.Selection 'needed for filter to pick from linked model
Imports Autodesk.Revit.DB.Electrical 'needed for filter to Wires, Conduit, 

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Removes the dependent views of the parent plan views picked in the grid, all inside one
    ''' transaction, then refreshes the project view lists.
    ''' </summary>
    Private Sub RemoveDependentsButton_Click(sender As System.Object, e As System.EventArgs) Handles RemoveDependentsButton.Click
        ' Promotes any selected cell to a selected row, so picking a single cell is enough to
        ' choose its parent view.
        For Each mycell As System.Windows.Forms.DataGridViewCell In SelectParentViewsDataGridView.SelectedCells
            SelectParentViewsDataGridView.Rows(mycell.RowIndex).Selected = True
        Next
        If SelectParentViewsDataGridView.SelectedRows.Count = 0 Then
            MsgBox("Select Parent Views", MsgBoxStyle.OkOnly, "Select Parent Views")
            Exit Sub
        End If
        'Get list of views to delete:
        Dim collector2 As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Views, MyDoc)
        Dim DependentViewsIdsToDelete As New List(Of ElementId)
        DependentViewsIdsToDelete.Clear()
        Dim t As New Transaction(MyDoc, "Remove Dependent Views")
        t.Start()
        ' Only non-template floor, ceiling and area plans are matched, by comparing the view name
        ' with the first column of each selected row.
        For Each x As Element In collector2 'find the views matching parent view selected
            Dim v As View = TryCast(x, View)
            If v IsNot Nothing Then
                If v.ViewType = ViewType.FloorPlan Or v.ViewType = ViewType.CeilingPlan _
                    Or v.ViewType = ViewType.AreaPlan Then
                    If Not v.IsTemplate Then
                        For Each cell As System.Windows.Forms.DataGridViewRow In SelectParentViewsDataGridView.SelectedRows
                            If cell.Cells(0).Value.ToString = v.ViewName Then 'got the view

                                'get all the dependent views:
                                Try
                                    Dim DependentViewIds As ICollection(Of ElementId) = v.GetDependentViewIds
                                    'now we got the Ids of the dependent views,
                                    'so we are going to add them to our list for deletion:
                                    For Each ID As ElementId In DependentViewIds
                                        DependentViewsIdsToDelete.Add(ID)
                                    Next
                                Catch ex As Exception
                                    Dim error_ As String = "" 'error; no dependent views
                                End Try
                                ' Leaves the row loop once a name has matched, so each view's
                                ' dependents are added to the list only once.
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If
        Next

        ' Deletion happens only after the whole view scan has finished, so the views collection is
        ' not changed while it is being walked; if one delete fails, a message is shown and the
        ' remaining ids are still tried.
        For Each id As ElementId In DependentViewsIdsToDelete
            Try
                MyDoc.Delete(id)
            Catch ex As Exception
                MsgBox("Cannot delete the active view", MsgBoxStyle.OkOnly, "Cannot Delete View")
            End Try
        Next

        ' Commit comes before the refresh so the lists are rebuilt from the document after the
        ' deletions.
        t.Commit()
        RefreshProjectViewsLists(ManageViewportLocationsCheckBox.Checked)
        MsgBox("Finished Removing dependent views.", MsgBoxStyle.OkOnly, "Remove Dependent Views")
    End Sub

    ''' <summary>
    ''' Copies the named scope boxes from the linked model chosen in the combo box into the host
    ''' document, then shifts the copies by the link's placement.
    ''' </summary>
    Private Sub CopyScopeBoxesFromListOfNames(ByVal ListOfScopeBoxNames As List(Of String))
        'Lets go out to the link and attempt to do the ScopeBox coordinate move here:
        Dim myRevitLinkDoc As Document = GetDocumentFromDocumentName(LinkedModelComboBox.Text)
        Dim collectorLinkedScopeBoxes As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_VolumeOfInterest, myRevitLinkDoc)
        Dim MyPoint As New XYZ(0, 0, 0)
        'Decide what point to use:
        Dim myTransform As Transform

        Dim collector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
        Dim collectorLinks As IList(Of Element) = collector.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkInstance)).ToElements
        ' The first link instance whose name starts with the linked document's title supplies the
        ' transform; later instances of the same link are ignored.
        For Each l As Element In collectorLinks 'set the point on the link before it was moved
            Try
                Dim LinkedModelInstance As RevitLinkInstance = TryCast(l, RevitLinkInstance)
                If LinkedModelInstance IsNot Nothing Then
                    If LinkedModelInstance.Name.StartsWith(myRevitLinkDoc.Title) Then
                        myTransform = LinkedModelInstance.GetTotalTransform
                        Exit For
                    End If
                End If
            Catch ex As Exception
                'no code
            End Try
        Next

        If myTransform Is Nothing Then
            MsgBox("Unable to find the linked model instance for " & LinkedModelComboBox.Text)
            Exit Sub
        End If

        Dim t As New Transaction(MyDoc, "Scope Box Copy From Link")
        t.Start()

        'make a list of the elementIds we are going to copy from the linked model:
        Dim MyScopeBoxList_linked As New List(Of ElementId)

        ' Each name takes only the first linked scope box with that name, and names with no match
        ' are skipped.
        For Each CopySBName As String In ListOfScopeBoxNames 'only copy the scope boxes on the list given
            For Each ScopeBox As Element In collectorLinkedScopeBoxes
                If ScopeBox.Name = CopySBName Then
                    MyScopeBoxList_linked.Add(ScopeBox.Id)
                    Exit For
                End If
            Next
        Next

        Dim NewScopeBoxIds As ICollection(Of ElementId)
        Try
            ' A null transform copies the boxes at the linked model's own coordinates, so they
            ' still need moving to where the link sits in the host.
            NewScopeBoxIds = ElementTransformUtils.CopyElements(myRevitLinkDoc, MyScopeBoxList_linked, MyDoc, Nothing, New CopyPasteOptions)
        Catch ex As Exception
            MsgBox("Unable to Copy Scope Boxes from Linked Model")
            t.RollBack()
            Exit Sub
        End Try

        'Lets try to move the link scope boxes back now:
        Try
            ' Each copied box is first rotated about the vertical axis through (0, 0, 0) by the
            ' link's rotation, then moved by the transform's origin; for example an origin
            ' of (100, 50, 0) moves every copied box by (100, 50, 0).
            For Each sb As ElementId In NewScopeBoxIds
                ElementTransformUtils.RotateElement(MyDoc, sb, DB.Line.CreateBound(New XYZ(0, 0, 0), XYZ.BasisZ), Math.Atan2(myTransform.BasisX.Y, myTransform.BasisX.X))
                MoveAtoB(MyDoc, MyDoc.GetElement(sb), New XYZ(0, 0, 0), myTransform.Origin)
            Next
        Catch ex As Exception
            Dim myText As String = ""
        End Try

        t.Commit()
        RefreshCurrentScopeBoxesLists()
    End Sub

    ''' <summary>
    ''' Moves an element by the vector from myPoint1 to myPoint2 and does nothing when the two
    ''' points are almost equal.
    ''' </summary>
    Function MoveAtoB(myDoc As Document, currentElement As DB.Element, myPoint1 As XYZ, myPoint2 As XYZ) As Boolean
        'determine if the point is the same and return if it is:
        If myPoint1.IsAlmostEqualTo(myPoint2) Then Exit Function

        Dim MoveToType As ObjectSnapTypes = ObjectSnapTypes.Endpoints Or ObjectSnapTypes.Midpoints Or ObjectSnapTypes.Nearest Or ObjectSnapTypes.WorkPlaneGrid Or ObjectSnapTypes.Intersections Or ObjectSnapTypes.Centers
        Dim MyIndependentTag As IndependentTag = TryCast(currentElement, IndependentTag)
        Dim MyWire As Wire = TryCast(currentElement, Wire)
        Dim mySewingConduit As Conduit = TryCast(currentElement, Conduit)

        'start moving things:
        If MyIndependentTag Is Nothing And mySewingConduit Is Nothing Then 'tags can not be moved without leader lines
            ' The offset is myPoint2 minus myPoint1; for example, going from (0, 0, 0) to (10, 5,
            ' 0) moves the element by (10, 5, 0).
            Dim RevitAPIpoint As New XYZ(myPoint2.X - myPoint1.X, myPoint2.Y - myPoint1.Y, myPoint2.Z - myPoint1.Z)
            If MyWire Is Nothing Then
                ' Pinned elements are left where they are.
                If Not currentElement.Pinned Then
                    ElementTransformUtils.MoveElement(myDoc, currentElement.Id, RevitAPIpoint)
                End If
            Else 'wires are a special case
                ' Wires are moved through their location curve rather than ElementTransformUtils.
                Dim Locationcurve3 As LocationCurve = TryCast(currentElement.Location, LocationCurve)
                Locationcurve3.Move(RevitAPIpoint)
            End If
        End If
    End Function

    ''' <summary>
    ''' When a row is entered in the reference grid, lists the dependent views of the linked-model
    ''' plan named in its first column, each with its scope box name or, if it has none, its crop
    ''' region label.
    ''' </summary>
    Private Sub LinkedDependentViewsForReferenceDataGridView_CellEnter(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles LinkedDependentViewsForReferenceDataGridView.CellEnter
        If DoneInitializing = False Then Exit Sub
        Dim FilterText As String = LinkedDependentViewsForReferenceDataGridView.Rows(LinkedDependentViewsForReferenceDataGridView.CurrentCell.RowIndex).Cells(0).Value.ToString 'get filter
        If LinkedModelComboBox.Text = "" Then Exit Sub

        'use the selected link document:
        Dim MyDocLinked As Document = GetDocumentFromDocumentName(LinkedModelComboBox.Text)
        Dim collector2 As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Views, MyDocLinked)

        'disable the list grid update event:
        DoneInitializing = False 'prevent running the update content  routine
        DependentNamesDataGridView.Rows.Clear()
        DoneInitializing = True

        For Each x As Element In collector2 'find the views matching parent view selected
            Dim v As View = TryCast(x, View)
            If v IsNot Nothing Then
                If v.ViewType = ViewType.FloorPlan Or v.ViewType = ViewType.CeilingPlan _
                    Or v.ViewType = ViewType.AreaPlan Then
                    If Not v.IsTemplate Then
                        Try
                            ' Only the first non-template plan whose name matches is used, because
                            ' Exit Sub follows once its dependents are listed.
                            If v.Name = FilterText Then
                                Dim DependentViewIds As ICollection(Of ElementId) = v.GetDependentViewIds
                                Dim Additional_Text As String = ""
                                For Each ID As ElementId In DependentViewIds
                                    Dim myElement As Element = MyDocLinked.GetElement(ID)
                                    Dim v2 As View = TryCast(myElement, View)
                                    If v2 IsNot Nothing Then
                                        'get the scope box value and see if one is in use
                                        Dim myParam = v2.Parameter(BuiltInParameter.VIEWER_VOLUME_OF_INTEREST_CROP)
                                        'use the name of the ElementId of a particular parameter of the element:
                                        Dim MyElementId As ElementId = Nothing
                                        If myParam IsNot Nothing Then
                                            MyElementId = myParam.AsElementId
                                        End If
                                        'now look at the Id of the param to see if we are using a scope box:
                                        Dim MyScopeBox As Element = Nothing
                                        If MyElementId IsNot Nothing Then
                                            MyScopeBox = MyDocLinked.GetElement(MyElementId)
                                        End If
                                        'now we know if we have a scope box and if so what its name is:
                                        Dim ScopeBoxName As String = ""
                                        If MyScopeBox IsNot Nothing Then ScopeBoxName = MyScopeBox.Name
                                        If ScopeBoxName <> "" Then
                                            Additional_Text = "[Scope Box]:" & ScopeBoxName
                                        Else
                                            'fall back and provide the crop region data:
                                            Additional_Text = "[CropRegionOfLink]:" & myElement.Name
                                        End If
                                    End If
                                    ' Additional_Text is declared outside this loop, so a
                                    ' dependent that is not a View reuses the label from the one
                                    ' before it.
                                    DependentNamesDataGridView.Rows.Add(myElement.Name, Additional_Text)
                                Next
                                Exit Sub
                            End If
                        Catch ex As Exception
                            Dim myText As String = ""
                        End Try
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Loads the template spreadsheet and fills the template combo box and the view and sheet
    ''' lists, but only the first time, while the combo box is still empty.
    ''' </summary>
    Private Sub InitializeSheetAndViewTemplateGridsIfNotSet()
        If SelectedTemplateTextBox.Text <> "" Then Exit Sub
        'get the most recent file in the list:
        Dim myTemplateFiles As List(Of String) = GetRecentTemplatesListFromIni()
        ' Requires at least one entry in the recent templates list; the first entry is the most
        ' recent.
        MyFilePath = myTemplateFiles(0)
        'check and see if the file exists, if not write the current Excel template rom resources:
        If System.IO.File.Exists(MyFilePath) Then
        Else
            Try
                ' A missing spreadsheet is created from the embedded resource before it is read.
                System.IO.File.WriteAllBytes(MyFilePath, My.Resources.View_And_Sheet_Creator_Data)
            Catch ex As Exception
                Dim myException As Exception = ex
                ' Locked files are told apart from other write failures by matching the exception
                ' message text.
                If myException.Message.Contains("cannot access") Then
                    MsgBox("Excel File is in use: '" & MyFilePath & "'." & vbCrLf & vbCrLf & "Please close the current Excel file before overwriting it.", MsgBoxStyle.OkOnly, "File In Use")
                Else
                    MsgBox("Failed to create new Excel File: " & MyFilePath & " from template." & vbCrLf & "Error: " & myException.ToString)
                End If
            End Try
        End If

        ' Kept False while the arrays load and the combo box is filled, so change events fired by
        ' these steps are ignored.
        DoneInitializing = False

        'Set the mapping table used for properly stepping indexes over key arrays:
        SetupLevelMapper()
        SetTemplateArraysFromExcel(MyFilePath)

        'Set the template list with the most recent at the top:
        DoneInitializing = False
        SelectedTemplateTextBox.Items.Clear()
        For Each x As String In myTemplateFiles
            SelectedTemplateTextBox.Items.Add(x)
        Next
        ' Setting the text here also makes later calls return at the first check, so the template
        ' is loaded only once.
        SelectedTemplateTextBox.Text = MyFilePath 'couple of locations this is set: (here)
        DoneInitializing = True

        ' Runs after the flag is set back to True, once the template arrays and the combo box are
        ' filled.
        RefreshViewListFromModifiedTemplate()
        RefreshSheetListFromModifiedTemplate()
    End Sub
End Class
