Imports Autodesk.Revit.DB

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Writes each pending grid edit back to its sheet inside one transaction. A cell counts as
    ''' pending only when its text is red. After a successful write, the cell shows the value
    ''' Revit actually stored and its color is cleared. The transaction is committed even if a
    ''' step fails, so writes made before the failure are kept.
    ''' </summary>
    Private Sub ManageSheetsApplyChangesButton_Click(sender As Object, e As EventArgs) Handles ManageSheetsApplyChangesButton.Click

        Dim currvalue As String

        ' Start a new transaction
        Dim t As Transaction = New Transaction(MyDoc, "Set Sheet Parameter Values")
        t.Start()

        Dim SelectionChanged As Boolean
        SelectionChanged = False

        Try

            ProgressBottomLabel.Text = "Applying changes.."
            ' The bar takes one step per grid row, so it reaches its maximum exactly when the
            ' last row has been processed.
            ProgressBarBottom.Maximum = ManageSheetsDataGridView.Rows.Count
            ProgressBarBottom.Value = 0
            ProgressBottomLabel.Visible = True
            ProgressBarBottom.Visible = True
            ' Forcing a repaint lets the label appear, because the loop below keeps the UI
            ' thread busy until it finishes.
            ProgressBottomLabel.Refresh()

            ' Loop through rows
            For Each r As DataGridViewRow In ManageSheetsDataGridView.Rows

                ProgressBarBottom.Value = ProgressBarBottom.Value + 1
                ProgressBarBottom.Refresh()

                ' Get the Element ID
                currvalue = Nothing
                If Not r.Cells(0).Value Is Nothing Then
                    currvalue = r.Cells(0).Value.ToString
                End If
                If Not currvalue Is Nothing Then
                    ' An empty ID ends the whole pass. The GoTo leaves both loops, so later
                    ' rows are not processed, but the cleanup and the commit still run.
                    If currvalue = "" Then
                        GoTo FinishedChangingValues
                    End If

                    Dim NewParameterValue As String = ""

                    ' Loop through cells - assumes first cell contains sheet ID
                    For Each selected_cell As DataGridViewCell In r.Cells
                        ' Only cells whose text is red are treated as changed. All other cells
                        ' in the row are skipped, including the ID cell unless it is red too.
                        If selected_cell.Style.ForeColor = System.Drawing.Color.Red Then

                            ' Get New value of the parameter
                            NewParameterValue = CStr(selected_cell.Value)
                            ' A cleared cell yields Nothing, which becomes an empty string so
                            ' the setters below always receive text.
                            If NewParameterValue Is Nothing Then
                                NewParameterValue = ""
                            End If

                            ' Get the element
                            Dim ElId As ElementId = New ElementId(CInt(currvalue))
                            ' The column 0 text is parsed as an integer ID, so "123456"
                            ' becomes ElementId 123456. Text that is not a number throws to
                            ' the outer Catch, which stops all remaining rows.
                            Dim ThisSheet As ViewSheet = CType(MyDoc.GetElement(ElId), ViewSheet)

                            ' See if we found an element
                            If Not ThisSheet Is Nothing Then
                                Try

                                    ' Column 1 is the sheet number, column 2 the sheet name
                                    ' and column 4 the placeholder flag. A red cell in any
                                    ' other column matches no case, so only its color is
                                    ' cleared.
                                    Select Case selected_cell.ColumnIndex

                                        Case 1
                                            ' Sheet Number

                                            ' Set parameters for this element
                                            ' NOTE: This is because setting changes this
                                            ' cell which triggers reevalution
                                            ThisSheet.SheetNumber = NewParameterValue
                                            DoneInitializing = False
                                            ' Reading the property back shows what Revit kept
                                            ' rather than what was typed, so the grid mirrors
                                            ' the model.
                                            selected_cell.Value = ThisSheet.SheetNumber
                                            DoneInitializing = True

                                        Case 2
                                            ' Sheet Name

                                            ' Set parameters for this element
                                            ' NOTE: This is because setting changes this
                                            ' cell which triggers reevalution
                                            ThisSheet.Name = NewParameterValue
                                            DoneInitializing = False
                                            selected_cell.Value = ThisSheet.Name
                                            DoneInitializing = True

                                        Case 4
                                            ' Placeholder Designated on Sheet?

                                            ' Set parameters for this element
                                            ' NOTE: This is because setting changes this
                                            ' cell which triggers reevalution
                                            If NewParameterValue = "True" Then
                                                ' Text equal to "True" sets the flag to 1. Any other
                                                ' text, such as "Yes" or an empty cell, stores 0,
                                                ' and the cell is then rewritten as "False".
                                                ThisSheet.Parameter(BuiltInParameter.SHEET_SCHEDULED).Set(1)
                                            Else
                                                ThisSheet.Parameter(BuiltInParameter.SHEET_SCHEDULED).Set(0)
                                            End If
                                            DoneInitializing = False
                                            ' The cell is rebuilt from the stored integer: 1
                                            ' gives "True" and anything else gives "False".
                                            ' After the write the cell therefore always holds
                                            ' one of those two strings.
                                            If ThisSheet.Parameter(BuiltInParameter.SHEET_SCHEDULED).AsInteger = 1 Then
                                                selected_cell.Value = "True"
                                            Else
                                                selected_cell.Value = "False"
                                            End If
                                            DoneInitializing = True


                                    End Select

                                    ' Reset color
                                    selected_cell.Style.ForeColor = Nothing

                                Catch ex As Exception
                                    ' Reaching this Catch skips the color reset above. A cell
                                    ' whose write Revit rejected stays red and is tried again
                                    ' on the next Apply, while the other cells continue.
                                    Dim test As String = ""
                                End Try

                            End If

                        End If  ' Cell is changed color
                    Next
                End If
            Next  ' Row

        Catch ex As Exception
            ' A failure at this level abandons the remaining rows but still falls through to
            ' the cleanup and the commit.
            Dim test As String = ""
        End Try

FinishedChangingValues:

        ' This cleanup runs on every path, including the early GoTo exit.
        ProgressBottomLabel.Text = "Idle..."
        ProgressBarBottom.Value = 0
        ProgressBottomLabel.Visible = False
        ProgressBarBottom.Visible = False


        ' Set button color to normal
        ManageSheetsDiscardButton.BackColor = Nothing
        ' Both sheet buttons go back to their default color once the pass ends, whether or not
        ' every red cell was written.
        ManageSheetsApplyChangesButton.BackColor = Nothing

        ' Complete transaction
        t.Commit()

        ' Reset sheet variables
        If SelectionChanged Then
            RefreshCurrentSheetsLists()
        End If

        MsgBox("Done setting parameters.", , "Modify Views")

    End Sub

    ''' <summary>
    ''' Replaces text in the sheet-name column (column 2) of every row that has a selected cell.
    ''' It changes only the grid; nothing reaches the model until Apply Changes is clicked.
    ''' </summary>
    Private Sub ManageSheetsReplaceButton_Click(sender As Object, e As EventArgs) Handles ManageSheetsReplaceButton.Click

        ' See if there is at least one item selected
        If ManageSheetsDataGridView.SelectedCells.Count > 0 Then

            ' Selecting several cells in the same row still visits that row once.
            Dim DoneRows As New List(Of Integer)
            For Each Cell As DataGridViewCell In ManageSheetsDataGridView.SelectedCells
                If DoneRows.Contains(Cell.RowIndex) Then Continue For
                DoneRows.Add(Cell.RowIndex)
                Dim newval As String = ""

                ' Get Current Value
                newval = CStr(ManageSheetsDataGridView.Rows(Cell.RowIndex).Cells(2).EditedFormattedValue)

                ' If Find String is populated, then replace
                If Not ManageSheetsFindTextBox.Text = "" Then
                    ' EditedFormattedValue includes an edit still open in the cell. Replace
                    ' starts at character 1, replaces every occurrence (-1) and ignores case,
                    ' so finding "floor" and replacing with "Level" turns "FLOOR Plan - Floor
                    ' 2" into "Level Plan - Level 2". An empty Find box leaves every name
                    ' unchanged.
                    ManageSheetsDataGridView.Rows(Cell.RowIndex).Cells(2).Value = Replace(newval, ManageSheetsFindTextBox.Text, ManageSheetsReplaceTextBox.Text, 1, -1, CompareMethod.Text)
                End If
            Next

        Else
            MsgBox("Select multiple sheets above first by click-and-drag, CTRL key, or SHIFT key.", , "No Sheets Selected")
            Exit Sub
        End If

        ' Fewer than two selected cells brings up a warning that the replace may have covered
        ' only one row.
        If ManageSheetsDataGridView.SelectedCells.Count < 2 Then
            MsgBox("Select additional rows above to include them in Find/Replace." &
                   vbCrLf & vbCrLf &
                   "Done replacing values on SELECTED rows.  Review changes above and click 'Apply Changes' to apply them to the model.", vbOKOnly, "Done Replacing Values - VERIFY SHEET SELECTION")
        Else
            MsgBox("Done replacing values on selected rows.  Review changes above and click 'Apply Changes' to apply them to the model.", vbOKOnly, "Done Replacing Values")
        End If

    End Sub

    ''' <summary>
    ''' Deletes the sheets of all rows that have a selected cell, after the user confirms. Only
    ''' Yes proceeds; No and Cancel do nothing.
    ''' </summary>
    Private Sub ManageSheetsDeleteButton_Click(sender As Object, e As EventArgs) Handles ManageSheetsDeleteButton.Click

        Dim result As DialogResult = MessageBox.Show("Are you sure you want to delete all selected sheets?  This will also reset any changes not yet applied.", "Confirm Delete", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

        ' Start transaction
        If result = System.Windows.Forms.DialogResult.Yes Then
            Dim t As Transaction = New Transaction(MyDoc, "Delete Elements")
            t.Start()

            Dim ErrorCount As Integer = 0

            Try

                ' Array to dedupe ElementIDs
                Dim oSheetIDs As New List(Of ElementId)

                ' Get selected sheets
                For Each cell As DataGridViewCell In ManageSheetsDataGridView.SelectedCells
                    Dim currvalue As String

                    currvalue = ""

                    ' Get Current Value
                    currvalue = CStr(ManageSheetsDataGridView.Rows(cell.RowIndex).Cells(0).EditedFormattedValue)


                    ' Rows with an empty ID are skipped without ending the loop. Non-numeric
                    ' text makes CInt throw into the outer Catch before any sheet is deleted.
                    If currvalue = "" Then
                        Continue For
                    Else
                        Dim valueID As New ElementId(CInt(currvalue))
                        ' Selecting several cells in one row yields the same ID several times.
                        ' ElementId compares by value, so three selected cells in one row give
                        ' a single delete.
                        If Not oSheetIDs.Contains(valueID) Then
                            oSheetIDs.Add(valueID)
                        End If
                    End If
                Next

                ' Loop through list
                For Each item As ElementId In oSheetIDs
                    ' Each delete has its own Try, so one failure is counted in ErrorCount and
                    ' the remaining sheets are still deleted.
                    Try
                        MyDoc.Delete(item)
                    Catch ex As Exception
                        ErrorCount = ErrorCount + 1
                    End Try
                Next

            Catch ex As Exception

                ' Sheets deleted before this failure are still committed below, and the grid
                ' is refreshed either way.
                MsgBox("Unable to complete delete command: " & ex.Message)

            End Try

            ' Complete transaction
            t.Commit()

            ' Refresh sheets
            RefreshCurrentSheetsLists()

            If ErrorCount > 0 Then
                MsgBox("Completed delete. " & ErrorCount & " sheet(s) could not be deleted.", , "Delete Elements")
            Else
                MsgBox("Completed delete.", , "Delete Elements")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Converts the placeholder sheets of all rows that have a selected cell into real sheets.
    ''' Every conversion uses the same title block type: the first one the collector returns.
    ''' </summary>
    Private Sub ManageSheetsConvertPlaceholderButton_Click(sender As Object, e As EventArgs) Handles ManageSheetsConvertPlaceholderButton.Click

        ' Start transaction
        Dim t As Transaction = New Transaction(MyDoc, "Delete Elements")
        t.Start()

        Dim ErrorCount As Integer = 0

        Try

            ' Array to dedupe ElementIDs
            Dim oSheetIDs As New List(Of ElementId)

            ' Get selected sheets
            For Each cell As DataGridViewCell In ManageSheetsDataGridView.SelectedCells
                Dim currvalue As String

                currvalue = ""

                ' Get Current Value
                currvalue = CStr(ManageSheetsDataGridView.Rows(cell.RowIndex).Cells(0).EditedFormattedValue)


                ' Empty IDs are skipped and duplicate IDs from several cells in one row are
                ' dropped, as in the delete handler.
                If currvalue = "" Then
                    Continue For
                Else
                    Dim valueID As New ElementId(CInt(currvalue))
                    If Not oSheetIDs.Contains(valueID) Then
                        oSheetIDs.Add(valueID)
                    End If
                End If
            Next

            ' Find any Title Block Family symbol and get the ID

            Dim fec1 As New FilteredElementCollector(MyDoc)
            ' Combining the category filter with the FamilySymbol class filter keeps only
            ' title block types and leaves out title blocks already placed on sheets.
            Dim elementCategoryFilter2 As ElementFilter _
                = New ElementCategoryFilter(BuiltInCategory.OST_TitleBlocks)
            Dim elementClassFilter2 As ElementFilter _
                = New ElementClassFilter(GetType(FamilySymbol))

            Dim logicalAndFilter2 As LogicalAndFilter _
                = New LogicalAndFilter(elementCategoryFilter2,
                                       elementClassFilter2)

            Dim collector2 As System.Collections.Generic.ICollection(Of Element) _
             = fec1.WherePasses(logicalAndFilter2).ToElements()

            Dim TempElementID As ElementId
            ' The loop exits on its first item, so which title block is used depends on the
            ' collector's order.
            For Each item As FamilySymbol In collector2
                TempElementID = item.Id
                Exit For
            Next

            ' Loop through list
            For Each item As ElementId In oSheetIDs
                Try
                    Dim el As Element
                    el = MyDoc.GetElement(item)
                    Dim vs As ViewSheet
                    ' TryCast leaves vs as Nothing when the ID belongs to something other than
                    ' a sheet, so that ID is skipped without error.
                    vs = TryCast(el, ViewSheet)
                    If vs IsNot Nothing Then
                        ' Each conversion has its own Try, so a failing sheet is counted in
                        ' ErrorCount and the rest are still converted.
                        vs.ConvertToRealSheet(TempElementID)
                    End If
                Catch ex As Exception
                    ErrorCount = ErrorCount + 1
                End Try
            Next

        Catch ex As Exception

            MsgBox("Unable to complete conversion command: " & ex.Message)

        End Try

        ' Commit changes
        t.Commit()

        ' Refresh sheets
        RefreshCurrentSheetsLists()

        If ErrorCount > 0 Then
            MsgBox("Completed conversion. " & ErrorCount & " sheet(s) could not be converted.", , "Convert Placeholder Sheets")
        Else
            MsgBox("Completed conversion.", , "Convert Placeholder Sheets")
        End If

    End Sub

    ''' <summary>
    ''' For each selected view already placed on a sheet, deletes its viewport and places the
    ''' view again, centered on the same point, so the viewport is rebuilt from scratch in the
    ''' same spot.
    ''' </summary>
    Private Sub ResetViewportButton_Click(sender As Object, e As EventArgs) Handles ResetViewportButton.Click

        ' Start a new transaction
        Dim t As Transaction = New Transaction(MyDoc, "Reset Viewport Title Position")
        t.Start()

        ' *** RESET VIEWPORTS ***

        Dim GeneralTool As New GeneralTools

        ' The sheets are collected once, before the loop, and reused to look up a sheet by
        ' number for every view.
        Dim fec As New FilteredElementCollector(MyDoc)

        Dim categoryfilter As New ElementCategoryFilter(BuiltInCategory.OST_Sheets)

        ' The True argument inverts the class filter, so element types are excluded and only
        ' sheet instances remain.
        Dim elementTypeFilter As New ElementClassFilter(GetType(ElementType), True)

        Dim logicalAndFilter As LogicalAndFilter _
            = New LogicalAndFilter(categoryfilter, elementTypeFilter)

        'Get sheet collector for filter
        Dim col As System.Collections.Generic.ICollection(Of Element) _
         = fec.WherePasses(logicalAndFilter).ToElements()

        Try


            'Get selected view IDs in the datagrid
            'Loop through all selected views

            Dim oViewIDs As New List(Of ElementId)

            ' Get selected views
            For Each cell As DataGridViewCell In ManageViewsDataGridView.SelectedCells
                Dim currvalue As String

                currvalue = ""

                ' Get Current Value
                currvalue = CStr(ManageViewsDataGridView.Rows(cell.RowIndex).Cells(0).EditedFormattedValue)


                ' Empty IDs are skipped and duplicate IDs from several cells in one row are
                ' dropped before any view is touched.
                If currvalue = "" Then
                    Continue For
                Else
                    Dim valueID As New ElementId(CInt(currvalue))
                    If Not oViewIDs.Contains(valueID) Then
                        oViewIDs.Add(valueID)
                    End If
                End If
            Next

            ProgressBottomLabel.Text = "Applying changes.."
            ' The bar counts distinct views, not selected cells.
            ProgressBarBottom.Maximum = oViewIDs.Count
            ProgressBarBottom.Value = 0
            ProgressBottomLabel.Visible = True
            ProgressBarBottom.Visible = True
            ProgressBottomLabel.Refresh()

            For Each singleviewid As ElementId In oViewIDs

                ProgressBarBottom.Value = ProgressBarBottom.Value + 1
                ProgressBarBottom.Refresh()

                'Get view element from ID
                Dim mView As View = CType(MyDoc.GetElement(singleviewid), View)
                If mView IsNot Nothing Then

                    Try

                        ' Declare viewport variable
                        Dim thisviewport As Viewport = Nothing

                        ' Sheet the view is placed on
                        Dim thissheet As ViewSheet

                        ' Determine if the view has a drawing sheet placeholder name on it
                        ' Get value currently on sheet
                        Dim SheetNumberView As String = ""
                        ' VIEWPORT_SHEET_NUMBER gives the number of the sheet the view is on.
                        ' If the parameter is missing, the string stays empty and the view is
                        ' left alone.
                        Dim thisparameter As Parameter = mView.Parameter(BuiltInParameter.VIEWPORT_SHEET_NUMBER)
                        If Not thisparameter Is Nothing Then
                            SheetNumberView = thisparameter.AsString
                        End If

                        ' Current sheet view name
                        Dim CurrentSheetViewName As String = ""

                        ' Current viewport name
                        Dim CurrentViewportName As String = ""

                        ' Current sheet name
                        Dim CurrentSheetName As String = ""

                        ' Get ViewSheet if it exists
                        If Not SheetNumberView = "" And Not SheetNumberView = "---" Then

                            ' A local declared inside a loop without an initializer keeps its
                            ' value between iterations in VB, so clearing it here stops a
                            ' sheet found for an earlier view from being reused. Views whose
                            ' sheet number is empty or "---" never reach this point.
                            thissheet = Nothing

                            ' Find sheet matching sheet number
                            For Each elev In col
                                ' Sheets are matched on their sheet-number text, and the first
                                ' sheet with an equal number is used.
                                Dim vs As ViewSheet = TryCast(elev, ViewSheet)
                                If vs.SheetNumber = SheetNumberView Then
                                    ' We found a match, so set thissheet
                                    thissheet = vs
                                    Exit For
                                End If
                            Next

                            ' Verify that we found a sheet
                            If Not thissheet Is Nothing Then

                                ' Get current sheet name
                                CurrentSheetName = thissheet.Name

                                ' Delete viewport if it exists so that a new one can be put in the right spot
                                Dim ViewPortIDs As System.Collections.Generic.ICollection(Of ElementId) _
                                = thissheet.GetAllViewports()

                                ' Find viewport on sheet matching the view name
                                For Each vpelid As ElementId In ViewPortIDs
                                    Dim vp As Viewport = CType(MyDoc.GetElement(vpelid), Viewport)
                                    Dim VPParameter As Parameter = vp.Parameter(BuiltInParameter.VIEW_NAME)
                                    If Not VPParameter Is Nothing Then
                                        ' The viewport is matched by comparing its VIEW_NAME
                                        ' parameter with the view's name; the first match
                                        ' wins.
                                        If VPParameter.AsString = mView.ViewName Then
                                            thisviewport = vp
                                            Exit For
                                        End If
                                    End If
                                Next

                            End If


                        End If

                        ' If we found an existing viewport for the view, then delete it
                        ' and place the view again at the same location
                        If Not thisviewport Is Nothing Then

                            ' Get existing viewport data
                            Dim ExistingLocation As XYZ = (thisviewport.GetBoxOutline().MaximumPoint + thisviewport.GetBoxOutline().MinimumPoint) / 2.0

                            ' Delete viewport
                            MyDoc.Delete(thisviewport.Id)

                            ' Add view to sheet
                            Dim newvp As Viewport
                            Dim locU, locV As Double
                            Dim sheetOutline As BoundingBoxUV = thissheet.Outline
                            locU = sheetOutline.Min.U
                            locV = sheetOutline.Min.V
                            ' Viewport.Create takes the point as the center of the new
                            ' viewport, so the midpoint of the old box outline puts it back
                            ' where it was. For example, min (0.1, 0.2, 0) and max (0.5, 0.6,
                            ' 0) give (0.3, 0.4, 0). The old viewport is deleted first because
                            ' a view can sit in only one viewport.
                            newvp = Viewport.Create(MyDoc, thissheet.Id, mView.Id, ExistingLocation)

                        End If


                    Catch ex As Exception
                        ' A failure here skips only this view; the loop moves on to the next
                        ' one.
                        Dim test As String = ""
                    End Try

                End If

            Next

        Catch ex As Exception
            ' A failure outside the per-view Try ends the loop, but the cleanup and the commit
            ' below still run.
            Dim test As String = ""
        End Try

        ProgressBottomLabel.Text = "Idle..."
        ProgressBarBottom.Value = 0
        ProgressBottomLabel.Visible = False
        ProgressBarBottom.Visible = False

        ' Set button color to normal
        ManageViewsDiscardButton.BackColor = Nothing
        ' The view buttons go back to their default color after the reset, just as the sheet
        ' buttons do after Apply.
        ManageViewsApplyChangesButton.BackColor = Nothing

        ' Commit changes
        t.Commit()

        MsgBox("Done resetting selected viewports.  Verify viewport title positions on sheets.", vbOKOnly, "Reset Viewport Title Position")

    End Sub

    ''' <summary>
    ''' Lists every view template in the document and lets the user pick one or more of them.
    ''' Each picked template is then applied, by name, to every view from a row that has a
    ''' selected cell. Nothing is changed if the dialog is cancelled.
    ''' </summary>
    Private Sub ManageViewsApplyTemplateButton_Click(sender As Object, e As EventArgs) Handles ManageViewsApplyTemplateButton.Click

        ' The list is rebuilt on every click, so templates added since the last click appear
        ' in the dialog.
        CurrentListOfViewTemplates.Clear()

        Dim fec1 As New FilteredElementCollector(MyDoc)
        Dim elementCategoryFilter2 As ElementFilter _
            = New ElementCategoryFilter(BuiltInCategory.OST_Views)

        Dim collector2 As System.Collections.Generic.ICollection(Of Element) _
         = fec1.WherePasses(elementCategoryFilter2).ToElements()

        For Each item As Element In collector2
            ' Only View elements flagged as templates are listed. The list holds names, so two
            ' templates with the same name show up twice and are passed on only by that name.
            If TypeOf item Is View Then
                Dim vw1 As View = TryCast(item, View)
                If vw1.IsTemplate Then
                    CurrentListOfViewTemplates.Add(vw1.Name)
                End If
            End If
        Next

        ' Get selection from user
        Dim viewtemplateselector As New ViewTemplateSelectorForm
        viewtemplateselector.ViewTemplateListBox.Items.Clear()
        viewtemplateselector.ViewTemplateListBox.Items.AddRange(CurrentListOfViewTemplates.ToArray())

        viewtemplateselector.ShowDialog()

        ' The dialog blocks until it closes. A transaction is opened only when the dialog
        ' reports StatusCancel as False.
        If viewtemplateselector.StatusCancel = False Then

            ' Start a new transaction
            Dim t As Transaction = New Transaction(MyDoc, "Apply View Template Properties")
            t.Start()

            Dim ErrorCount As Integer = 0

            Try

                ' Array to dedupe ElementIDs
                Dim oViewIDs As New List(Of ElementId)

                ' Get selected views
                For Each cell As DataGridViewCell In ManageViewsDataGridView.SelectedCells
                    Dim currvalue As String

                    currvalue = ""

                    ' Get Current Value
                    currvalue = CStr(ManageViewsDataGridView.Rows(cell.RowIndex).Cells(0).EditedFormattedValue)


                    If currvalue = "" Then
                        Continue For
                    Else
                        ' Empty IDs are skipped and duplicate IDs from several cells in one
                        ' row are dropped, so each view is processed once.
                        Dim valueID As New ElementId(CInt(currvalue))
                        If Not oViewIDs.Contains(valueID) Then
                            oViewIDs.Add(valueID)
                        End If
                    End If
                Next

                ProgressBottomLabel.Text = "Applying changes.."
                ProgressBarBottom.Maximum = oViewIDs.Count
                ProgressBarBottom.Value = 0
                ProgressBottomLabel.Visible = True
                ProgressBarBottom.Visible = True
                ProgressBottomLabel.Refresh()

                ' Loop through list
                For Each singleviewid As ElementId In oViewIDs

                    ProgressBarBottom.Value = ProgressBarBottom.Value + 1
                    ProgressBarBottom.Refresh()

                    'Get view element from ID
                    Dim mView As View = CType(MyDoc.GetElement(singleviewid), View)
                    If mView IsNot Nothing Then

                        Try

                            ' Each selected template name is passed in the order the list box
                            ' returns them, so a single view can receive several templates in
                            ' one pass.
                            For Each template As String In viewtemplateselector.ViewTemplateListBox.SelectedItems

                                ApplyViewTemplateToView(mView, template, False)

                            Next

                        Catch ex As Exception
                            ' A failure here skips this view's remaining templates, and the
                            ' loop continues with the next view.
                            Dim test As String = ""
                            ErrorCount = ErrorCount + 1
                        End Try

                    End If

                Next

            Catch ex As Exception

                ' Templates applied before this failure are still committed, and the view
                ' lists are still refreshed.
                MsgBox("Unable to complete command: " & ex.Message)

            End Try

            ProgressBottomLabel.Text = "Idle..."
            ProgressBarBottom.Value = 0
            ProgressBottomLabel.Visible = False
            ProgressBarBottom.Visible = False

            ' Complete transaction
            t.Commit()

            ' Reset view variables
            RefreshProjectViewsLists(ManageViewportLocationsCheckBox.Checked)

            ' Views whose templates failed are counted above and reported here.
            If ErrorCount > 0 Then
                MsgBox("Completed applying view template properties. " & ErrorCount & " view(s) could not be updated.", , "View Templates Complete")
            Else
                MsgBox("Completed applying view template properties.", , "View Templates Complete")
            End If
        End If
        viewtemplateselector.Dispose()

    End Sub

End Class
