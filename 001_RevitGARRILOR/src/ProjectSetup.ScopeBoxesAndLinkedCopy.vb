Imports System.Security.Permissions
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Autodesk.Revit.UI.Selection
Imports System.IO
Imports System.Linq

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When more than one cell is selected, each change that dirties the current cell copies its
    ''' pending EditedFormattedValue into every selected editable cell and then commits. For
    ''' example, with three cells selected in a checkbox column, ticking one sets all three to True.
    ''' </summary>
    Private Sub ViewsToCreateDataGrid_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewsToCreateDataGrid.CurrentCellDirtyStateChanged
        Dim val, valrow, valcol As String
        Try
            selected = ViewsToCreateDataGrid.SelectedCells

            ' With one cell or none selected, the grid's ordinary single-cell editing applies
            ' unchanged.
            If selected.Count > 1 Then
                Dim curDataGrid As DataGridView = CType(sender, DataGridView)
                Dim changedCell As DataGridViewCell = curDataGrid.CurrentCell
                ' Row index -1 is the column header row, which holds no editable value.
                If changedCell.RowIndex >= 0 Then
                    ' Only a pending value that differs from the committed Value counts as an
                    ' edit. If the two match, val stays Nothing and no cells are changed.
                    If Not curDataGrid.Rows(changedCell.RowIndex).Cells(changedCell.ColumnIndex).EditedFormattedValue Is Nothing _
                    And curDataGrid.Rows(changedCell.RowIndex).Cells(changedCell.ColumnIndex).EditedFormattedValue <> curDataGrid.Rows(changedCell.RowIndex).Cells(changedCell.ColumnIndex).Value Then
                        val = curDataGrid.Rows(changedCell.RowIndex).Cells(changedCell.ColumnIndex).EditedFormattedValue
                    End If
                    If Not val Is Nothing Then
                        For cellNumber As Integer = 0 To selected.Count - 1
                            ' A failure on one cell, such as a value its column cannot hold, is
                            ' caught here so the remaining selected cells still receive the value.
                            Try
                                ' Read-only cells in the selection keep their value, so a
                                ' selection that spans locked and unlocked columns changes only
                                ' the unlocked ones.
                                If Not curDataGrid.Rows(selected.Item(cellNumber).RowIndex).Cells(selected.Item(cellNumber).ColumnIndex).ReadOnly Then
                                    curDataGrid.Rows(selected.Item(cellNumber).RowIndex).Cells(selected.Item(cellNumber).ColumnIndex).Value = val
                                End If

                            Catch ex As Exception
                                valrow = ""
                            End Try
                        Next

                        ' Committing pushes the current cell's pending edit into its Value, so it
                        ' matches what the loop wrote into the other selected cells.
                        ViewsToCreateDataGrid.CommitEdit(DataGridViewDataErrorContexts.Commit)
                    End If
                End If
            End If
        Catch ex As Exception
            valcol = ""
        End Try
    End Sub

    ''' <summary>
    ''' Turns off the grid's default data-error exception. A value a column cannot accept is dropped
    ''' instead of raised, which matters because the bulk copy above can write one column's value
    ''' into a column of another type.
    ''' </summary>
    Private Sub ViewsToCreateDataGrid_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles ViewsToCreateDataGrid.DataError
        e.ThrowException = False
    End Sub

    ''' <summary>
    ''' Clicking a row header ends any edit in progress and returns focus to the grid, so the
    ''' pending value is committed before the row selection changes.
    ''' </summary>
    Private Sub ViewsToCreateDataGrid_RowHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles ViewsToCreateDataGrid.RowHeaderMouseClick
        ViewsToCreateDataGrid.EndEdit()
        ViewsToCreateDataGrid.Focus()
    End Sub

    Private Sub AllScopeBoxesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AllScopeBoxesButton.Click
        ' Checks every scope box listed from the link; an empty list leaves nothing to do.
        For i As Integer = 0 To ScopeBoxesInLinkCheckedListBox.Items.Count - 1
            ScopeBoxesInLinkCheckedListBox.SetItemCheckState(i, CheckState.Checked)
        Next
    End Sub

    Private Sub NoneScopeBoxesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoneScopeBoxesButton.Click
        ' Clears every check in the linked scope box list without removing any items.
        For i As Integer = 0 To ScopeBoxesInLinkCheckedListBox.Items.Count - 1
            ScopeBoxesInLinkCheckedListBox.SetItemCheckState(i, CheckState.Unchecked)
        Next
    End Sub

    ''' <summary>
    ''' Copies only the checked scope boxes whose names are not already used by a scope box in
    ''' MyDoc, matched by exact name. For example, checking A and B when A already exists copies
    ''' only B. If every checked name exists, nothing is copied and the lists are not refreshed.
    ''' </summary>
    Private Sub CopyScopeBoxesButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyScopeBoxesButton.Click

        Dim scopeBoxesToCopyList As New List(Of String)

        For Each scopeBoxCandidate As String In ScopeBoxesInLinkCheckedListBox.CheckedItems
            Dim scopeBoxCandidate1 = scopeBoxCandidate
            Dim foundevoilation As Boolean = False
            ' The scope box collection is fetched again for each candidate, so the work grows with
            ' checked items times existing scope boxes.
            For Each scopeBoxInDocument As Element In ReturnElementCollectionFromCategory(BuiltInCategory.OST_VolumeOfInterest, MyDoc)
                If scopeBoxInDocument.Name = scopeBoxCandidate1 Then
                    foundevoilation = True
                    Exit For
                End If
            Next
            If foundevoilation = False Then
                scopeBoxesToCopyList.Add(scopeBoxCandidate1)
            End If
        Next


        If scopeBoxesToCopyList.Count > 0 Then
            CopyScopeBoxesFromListOfNames(scopeBoxesToCopyList)
            RefreshCurrentScopeBoxesLists()
        End If

    End Sub

    ''' <summary>
    ''' Renames scope boxes from the grid rows, where column 0 holds the current name and column 1
    ''' the new one. A row with either cell empty or unset is skipped. All renames share one
    ''' transaction, which is committed once before the lists are refreshed.
    ''' </summary>
    Private Sub RenameScopeBoxesButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RenameScopeBoxesButton.Click

        Dim trans As New Transaction(MyDoc, "Rename Scope Boxes")
        trans.Start()

        Try
        For Each row As DataGridViewRow In Me.ScopeBoxDataGrid.Rows

            If Not row.Cells(1).Value Is Nothing And Not row.Cells(0).Value Is Nothing Then
                If row.Cells(1).Value <> "" And row.Cells(0).Value <> "" Then
                    Dim scopeBoxName As String = row.Cells(0).Value.ToString
                    Dim newScopeBoxName As String = row.Cells(1).Value.ToString
                    ' Only the first scope box whose name matches is renamed, even if several
                    ' share that name.
                    For Each scopeBox As Element In ReturnElementCollectionFromCategory(BuiltInCategory.OST_VolumeOfInterest, MyDoc)
                        If scopeBox.Name = scopeBoxName Then

                            ' The name is written through the VOLUME_OF_INTEREST_NAME parameter
                            ' rather than by setting the element's Name.
                            Dim scopeBoxNameParameter As Parameter = scopeBox.Parameter(BuiltInParameter.VOLUME_OF_INTEREST_NAME)
                            scopeBoxNameParameter.Set(newScopeBoxName)
                            Exit For
                        End If
                    Next

                End If
            End If
        Next

        trans.Commit()
        Catch ex As Exception
            If trans.GetStatus() = TransactionStatus.Started Then
                trans.RollBack()
            End If
            MsgBox("Unable to Rename Scope Boxes")
        Finally
            trans.Dispose()
        End Try

        RefreshCurrentScopeBoxesLists()

    End Sub

    Private Sub CreateNewScopeBoxButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CreateNewScopeBoxButton.Click


        ' Scope boxes can be drawn only in floor, ceiling or area plans, so any other active view
        ' stops here with a message.
        If MyDoc.ActiveView.ViewType <> ViewType.FloorPlan And MyDoc.ActiveView.ViewType <> ViewType.CeilingPlan And MyDoc.ActiveView.ViewType <> ViewType.AreaPlan Then
            MsgBox("Please set your active view to be a plan view in order to create a scope box.", vbOKOnly, "Active View is not a Plan View")
            Exit Sub
        End If

        StatusCommandVariable = "PickScopeBox"
        ' The form closes first. PostCommand queues the scope box command to run after control
        ' returns to Revit, where the user draws the box.
        Me.Close()
        MyApp.PostCommand(RevitCommandId.LookupPostableCommandId(PostableCommand.ScopeBox))

    End Sub

    ''' <summary>
    ''' Copies each checked kind of item from the linked model picked in the combo box into MyDoc
    ''' inside one transaction. The kinds are handled independently: a failure in one shows a
    ''' message and the rest still run. The linked document is looked up by name again for each
    ''' kind.
    ''' </summary>
    Private Sub BatchCopyFromLinkedButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BatchCopyFromLinkedButton.Click

        If LinkedModelComboBox.Text = "" Then
            MsgBox("Select a linked model.", vbOKOnly, "No Linked Model Selected")
            Exit Sub
        End If

        Dim trans As New Transaction(MyDoc, "Copy From Link")
        trans.Start()

        Dim newDefaultIDs As ICollection(Of ElementId)


        ' Checked items are matched by their exact text, so the list entries must read exactly
        ' "Title Blocks In Use", "Project Information", "Match Lines" and "True North".
        If LinkedItemsCheckedListBox.CheckedItems.Contains("Title Blocks In Use") Then

            Dim linkedDoc As Document = GetDocumentFromDocumentName(LinkedModelComboBox.Text)
            Dim titleBlockInstancesCollection As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_TitleBlocks, linkedDoc)

            Dim titleBlockIDsToCopy As New List(Of ElementId)
            Dim newTitleBlockIDs As ICollection(Of ElementId)

            ' Only the types used by placed title block instances are collected, each once. For
            ' example, five sheets that use two title block types give two ids.
            For Each titleBlockInstance In titleBlockInstancesCollection
                Dim titleBlockfamilyInstance As FamilyInstance = TryCast(titleBlockInstance, FamilyInstance)
                If Not titleBlockfamilyInstance Is Nothing Then
                    If Not titleBlockIDsToCopy.Contains(titleBlockfamilyInstance.Symbol.Id) Then
                        titleBlockIDsToCopy.Add(titleBlockfamilyInstance.Symbol.Id)
                    End If
                End If
            Next

            Try
                If titleBlockIDsToCopy.Count > 0 Then
                    ' A Nothing transform copies the types at their own coordinates, using default
                    ' paste options.
                    newTitleBlockIDs = ElementTransformUtils.CopyElements(linkedDoc, titleBlockIDsToCopy, MyDoc, Nothing, New CopyPasteOptions)
                End If
            Catch ex As Exception
                MsgBox("Unable to Copy Title Blocks from Linked Model")
            End Try

        End If

        If LinkedItemsCheckedListBox.CheckedItems.Contains("Project Information") Then

            Dim linkedDoc As Document = GetDocumentFromDocumentName(LinkedModelComboBox.Text)
            Dim projectInfoCollection As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_ProjectInformation, linkedDoc)

            Dim projectInfoIDsToCopy As New List(Of ElementId)
            Dim newProjectInfoIDs As ICollection(Of ElementId)

            ' Every project information element in the linked model is copied, with no filtering.
            For Each projectInfoInstance In projectInfoCollection
                projectInfoIDsToCopy.Add(projectInfoInstance.Id)
            Next

            Try
                newProjectInfoIDs = ElementTransformUtils.CopyElements(linkedDoc, projectInfoIDsToCopy, MyDoc, Nothing, New CopyPasteOptions)
            Catch ex As Exception
                MsgBox("Unable to Copy Project Information from Linked Model")
            End Try

        End If

        If LinkedItemsCheckedListBox.CheckedItems.Contains("Match Lines") Then

            Dim linkedDoc As Document = GetDocumentFromDocumentName(LinkedModelComboBox.Text)
            Dim matchLineCollection As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_MatchLine, linkedDoc)

            Dim vector As XYZ
            vector = New XYZ(0, 0, 0)

            ' GET the original base point of the linked model, so that the match lines can be put in the same location as the original
            Dim collector = New FilteredElementCollector(MyDoc)
            ' Finds the link instance in MyDoc that belongs to the linked document. Its total
            ' transform supplies the offset used to move the copied match lines.
            Dim linkBaseelementList = collector.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkInstance)).ToElements()
            Dim linkbaseTransform As Transform
            For Each element As element In linkBaseelementList
                Try
                    Dim elm As RevitLinkInstance = TryCast(element, RevitLinkInstance)
                    If Not elm Is Nothing Then
                        ' The match is by prefix, so the first instance whose name begins with the
                        ' linked title wins. Links whose titles share a prefix resolve to
                        ' whichever one the collector returns first.
                        If elm.Name.StartsWith(linkedDoc.Title) Then
                            linkbaseTransform = elm.GetTotalTransform
                            Exit For
                        End If
                    End If
                Catch ex As Exception
                End Try
            Next

            Dim matchLineIDsToCopy As New List(Of ElementId)

            For Each matchLineInstance In matchLineCollection
                matchLineIDsToCopy.Add(matchLineInstance.Id)
            Next

            Try
                If matchLineIDsToCopy.Count > 0 Then
                    ' Copied ids are kept in newDefaultIDs, which only this branch assigns, for
                    ' the move step that follows.
                    newDefaultIDs = ElementTransformUtils.CopyElements(linkedDoc, matchLineIDsToCopy, MyDoc, Nothing, New CopyPasteOptions)
                End If
            Catch ex As Exception
                MsgBox("Unable to Copy Match Lines from Linked Model")
            End Try

            Try
                If Not newDefaultIDs Is Nothing Then
                    For Each elementidtocopy In newDefaultIDs
                        MoveAtoB(MyDoc, MyDoc.GetElement(elementidtocopy), New XYZ(0, 0, 0), linkbaseTransform.Origin)
                    Next
                End If
            Catch ex As Exception
                Dim debugtest As String = ""
                MsgBox("Unable to Move Match Lines to the Linked Model Location")
            End Try


        End If

        If LinkedItemsCheckedListBox.CheckedItems.Contains("True North") Then


            Dim linkedDoc As Document = GetDocumentFromDocumentName(LinkedModelComboBox.Text)
            ' The angle comes from the BASEPOINT_ANGLETON_PARAM of the project base point, which
            ' Revit stores in radians.
            Dim trueNorthCollection As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_ProjectBasepoint, linkedDoc)

            Dim trueNorthIDsToChange As New List(Of ElementId)

            Try
                Dim trueNorthVal As Double = 0

                ' Only the first base point found in the link is read. If the link has none,
                ' trueNorthVal stays 0 and that zero is still written below.
                For Each trueNorthCollectionInstance In trueNorthCollection
                    Dim trueNorthNeedle As Parameter
                    Dim targetElem As Element = linkedDoc.GetElement(trueNorthCollectionInstance.Id)
                    trueNorthNeedle = targetElem.Parameter(BuiltInParameter.BASEPOINT_ANGLETON_PARAM)
                    trueNorthVal = trueNorthNeedle.AsDouble
                    Exit For
                Next

                trueNorthCollection = ReturnElementCollectionFromCategory(BuiltInCategory.OST_ProjectBasepoint, MyDoc)
                ' The angle goes onto the first project base point in MyDoc, inside the same
                ' transaction as the other copies.
                For Each trueNorthCollectionInstance In trueNorthCollection
                    Dim trueNorthNeedle As Parameter
                    Dim targetElemORIGINAL As Element = MyDoc.GetElement(trueNorthCollectionInstance.Id)
                    trueNorthNeedle = targetElemORIGINAL.Parameter(BuiltInParameter.BASEPOINT_ANGLETON_PARAM)
                    trueNorthNeedle.[Set](trueNorthVal)
                    Exit For
                Next


            Catch ex As Exception
                MsgBox("Unable to Copy Project True North from Linked Model")
            End Try


        End If


        ' One commit covers every kind, so the kinds that copied successfully are kept even when
        ' another kind failed.
        trans.Commit()
        MsgBox("Done copying elements.", vbOKOnly, "Element Copy")

    End Sub

    ''' <summary>
    ''' Creates spaces in one of three modes chosen by the radio buttons, optionally deleting all
    ''' existing spaces first. Everything happens inside one transaction.
    ''' </summary>
    Private Sub CreateSpacesButton_Click(sender As Object, e As EventArgs) Handles CreateSpacesButton.Click

        ' Existing spaces are collected before the transaction starts, so the purge removes every
        ' space present when the button was clicked.
        Dim allExistingSpaces As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_MEPSpaces, MyDoc)
        Dim trans As New Transaction(MyDoc, "Space Create")

        trans.Start()
        ProgressLabel.Text = ""
        ProgressLabel.Visible = True
        SpaceProgressBar.Value = 0
        SpaceProgressBar.Visible = True

        'Purge All Previous Spaces
        If PurgeExistingSpacesCheckBox.Checked = True Then
            For Each previousSpace In allExistingSpaces
                ' The purge runs before any mode is chosen, so it still happens even when the mode
                ' below creates nothing.
                MyDoc.Delete(previousSpace.Id)
            Next
        End If

        If CopyLinkedSpacesRadio.Checked Then

            RunSpaceCopy()

        ElseIf CopyLinkedRoomsRadio.Checked Or CopyCurrentModelRoomsRadioButton.Checked Then

            RunRoomCopy()

        ElseIf SpacesAutoCreateRadioButton.Checked Then

            Dim Creator As Autodesk.Revit.Creation.Document = MyApp.ActiveUIDocument.Document.Create


            ' The new spaces' phase comes from the active view's VIEW_PHASE. Without it, no spaces
            ' are created and a message is shown, but any purge above is still committed.
            Dim phaseCreateParam As Parameter = MyDoc.ActiveView.Parameter(BuiltInParameter.VIEW_PHASE)

            If Not phaseCreateParam Is Nothing Then

                Dim phaseCreater As Phase = CType(MyDoc.GetElement(phaseCreateParam.AsElementId), Phase)
                Dim levelInstancesCollection2 As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Levels, MyDoc)

                Dim phasemapLookup(0) As LevelMap
                Dim phaseCounter As Integer = 0
                Dim spacecreateView As Autodesk.Revit.DB.View = MyDoc.ActiveView

                If Not levelInstancesCollection2 Is Nothing Then
                    ' The bar's maximum is the level count, and each level that succeeds adds one
                    ' step. For example, four levels give four steps.
                    SpaceProgressBar.Maximum = levelInstancesCollection2.Count
                End If

                For Each levelInst2 In levelInstancesCollection2
                    ' A level whose space creation throws is skipped without advancing the bar, so
                    ' the bar can stop short of full.
                    Dim levelOBJ As Level = TryCast(levelInst2, Level)

                    Try
                        ' Creates a space in every enclosed region on the level for the chosen
                        ' phase, using the active view.
                        Creator.NewSpaces2(levelOBJ, phaseCreater, spacecreateView)
                        SpaceProgressBar.Value += 1
                        ProgressLabel.Text = "Processing Spaces for Each Level"
                        SpaceProgressBar.Refresh()
                        ProgressLabel.Refresh()
                        ' DoEvents lets the form repaint the bar and label between levels while
                        ' the transaction is still open.
                        System.Windows.Forms.Application.DoEvents()
                    Catch ex As Exception

                    End Try

                Next

            Else
                MsgBox("Please open a view first that is set to the Phase on which to create all the new spaces", vbOKOnly, "Open a View with a Phase Setting.")

            End If

        End If

        ' Purge and creation are committed together, and then the progress controls are hidden
        ' again.
        trans.Commit()
        ProgressLabel.Text = ""
        ProgressLabel.Visible = False
        SpaceProgressBar.Visible = False
        MsgBox("Done creating spaces.  Verify spaces in a space schedule.  If spaces were not created, verify the linked model is 'Room Bounding' and that a space tag exists in the project.", vbOKOnly, "Space Creation")

    End Sub
End Class
