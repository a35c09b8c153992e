Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports System
Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes every grid cell whose text is red back to the view whose element id is in column 0 of
    ''' its row. Each written value is then read back from the model into the cell, so the grid
    ''' shows what the model really took. All writes share one transaction, which is committed at
    ''' the end even if an exception stops the loop early, so any changes made before the failure
    ''' are kept.
    ''' </summary>
    Private Sub ManageViewsApplyChangesButton_Click(sender As System.Object, e As System.EventArgs) Handles ManageViewsApplyChangesButton.Click
        Dim CurView As View
        Dim CurElementName As String
        Dim t As Transaction
        ' The transaction stays open through the whole loop and is also passed into every helper
        ' write.
        t = New Transaction(MyDoc, "Set View Parameter Values")
        t.Start()
        Dim ViewElementCollector As ICollection(Of Element)
        Dim ElemClassFilter As ElementClassFilter
        Dim CatagoryFilter As ElementCategoryFilter
        Dim MyFilter As LogicalAndFilter
        Dim ElementCollector As FilteredElementCollector

        Try
            Dim MyGeneralTools As New GeneralTools
            'Set up the progress bar
            ElementCollector = New FilteredElementCollector(MyDoc)
            ' Sheets are found by category, and the inverted class filter drops element types, so
            ' only sheet instances are left. This list is collected once and searched for every
            ' location cell instead of being collected again.
            CatagoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_Sheets)
            ElemClassFilter = New ElementClassFilter(GetType(ElementType), True)
            MyFilter = New LogicalAndFilter(CatagoryFilter, ElemClassFilter)
            ViewElementCollector = ElementCollector.WherePasses(MyFilter).ToElements

            ProgressBottomLabel.Text = "Applying changes.."
            ' One step per grid row. The step is taken before a row can be skipped, so the bar
            ' always ends at or below its maximum.
            ProgressBarBottom.Maximum = ManageViewsDataGridView.Rows.Count
            ProgressBarBottom.Value = 0
            ProgressBottomLabel.Visible = True
            ProgressBarBottom.Visible = True
            ProgressBottomLabel.Refresh()
            'Go through each item in the data grid view.
            For Each row As System.Windows.Forms.DataGridViewRow In ManageViewsDataGridView.Rows
                ' Column 0 holds the view's element id as text, and the integer conversion further
                ' down depends on that.
                ProgressBarBottom.Value = ProgressBarBottom.Value + 1
                ProgressBarBottom.Refresh()
                'Get the ID of the current view item
                'First get the Element Name
                If row.Cells(0).Value IsNot Nothing Then
                    CurElementName = row.Cells(0).Value.ToString
                Else
                    CurElementName = Nothing
                End If
                ' A row with no id is skipped.
                If CurElementName Is Nothing Then
                    Continue For
                End If
                ' An empty id text stops the processing of this row and all rows after it.
                If CurElementName = "" Then
                    Exit For
                End If

                Dim ElemID As Integer
                Dim NewVal As String
                NewVal = ""
                Dim ElemIDObj As ElementId
                'Cycle through each cell in the row
                For Each cell As System.Windows.Forms.DataGridViewCell In row.Cells
                    'Is this cell something that was modified?
                    If cell.Style.ForeColor = System.Drawing.Color.Red Then
                        ' Only red cells are written; a missing value is treated as empty text.
                        NewVal = CType(cell.Value, String)
                        If NewVal Is Nothing Then
                            NewVal = ""
                        End If
                        ' The id is converted again for every edited cell in the row. If the text
                        ' is not an integer the conversion throws, and the outer catch ends the
                        ' whole run.
                        ElemID = CInt(CurElementName)
                        ElemIDObj = New ElementId(ElemID)
                        CurView = MyDoc.GetElement(ElemIDObj)
                        ' An id that does not resolve to a view leaves the cell red and unwritten.
                        If CurView IsNot Nothing Then
                            ' Any failure inside this block is swallowed and the cell keeps its
                            ' red color. A later apply will try it again.
                            Try
                                'Set the data
                                Select Case cell.ColumnIndex
                                    ' Written directly through the built-in parameter. The
                                    ' read-back then shows whatever name the model stored.
                                    Case 1 'View Name
                                        CurView.Parameter(CType(-1005112, BuiltInParameter)).Set(NewVal)
                                        DoneInitializing = False
                                        cell.Value = CurView.Parameter(CType(-1005112, BuiltInParameter)).AsString
                                        DoneInitializing = True

                                    ' Written through the helper by the parameter's localized
                                    ' label, not by its built-in id. The read-back still uses the
                                    ' built-in id.
                                    Case 2 'Indicate 
                                        MyGeneralTools.WriteElementParameters(CurView, "Both", True, LabelUtils.GetLabelFor(CType(-1006601, BuiltInParameter)), NewVal, t, MyDoc)
                                        DoneInitializing = False
                                        cell.Value = CurView.Parameter(CType(-1006601, BuiltInParameter)).AsString
                                        DoneInitializing = True

                                    Case 3 'Scale Number
                                        ' Empty text is written as "-1", not as an empty value.
                                        ' The cell is refreshed only if the view has the
                                        ' parameter, and it is read as the display string.
                                        If NewVal = "" Then
                                            MyGeneralTools.WriteElementParameters(CurView, "Both", True, LabelUtils.GetLabelFor(CType(-1012202, BuiltInParameter)), "-1", t, MyDoc)
                                        Else
                                            MyGeneralTools.WriteElementParameters(CurView, "Both", True, LabelUtils.GetLabelFor(CType(-1012202, BuiltInParameter)), NewVal, t, MyDoc)
                                        End If
                                        DoneInitializing = False
                                        If CurView.Parameter(CType(-1012202, BuiltInParameter)) IsNot Nothing Then
                                            cell.Value = CurView.Parameter(CType(-1012202, BuiltInParameter)).AsValueString
                                        End If
                                        DoneInitializing = True
                                    Case 4 'Detail Number

                                        'Set the value according to the project's unit system.
                                        If MyDoc.DisplayUnitSystem = DisplayUnit.IMPERIAL Then
                                            ' The project's display unit system picks which of two
                                            ' integer parameters gets the value, and the cell is
                                            ' then refreshed from a third parameter. Non-numeric
                                            ' text such as "A3" makes the integer conversion
                                            ' throw, so the cell stays red and nothing is written.
                                            Call CurView.Parameter(CType(-1005151, BuiltInParameter)).Set(CInt(NewVal))
                                        Else
                                            Call CurView.Parameter(CType(-1005152, BuiltInParameter)).Set(CInt(NewVal))
                                        End If

                                        DoneInitializing = False

                                        cell.Value = CurView.Parameter(CType(-1005150, BuiltInParameter)).AsInteger.ToString
                                        DoneInitializing = True
                                    ' Columns 5 and 6 write nothing. Their red color is still
                                    ' cleared below, so edits made there are dropped without
                                    ' notice.
                                    Case 5 'Show on this sheet (YES or No)
                                        'Not available to change (Future??)
                                    Case 6 'On Sheet (YES or No)
                                        'Not available to change (Future??)
                                    Case 7 'Direction.
                                        ' Written by label through the helper and read back as the
                                        ' display string, so the cell shows the model's own
                                        ' wording.
                                        MyGeneralTools.WriteElementParameters(CurView, "Both", True, LabelUtils.GetLabelFor(CType(-1012102, BuiltInParameter)), NewVal, t, MyDoc)
                                        DoneInitializing = False
                                        cell.Value = CurView.Parameter(CType(-1012102, BuiltInParameter)).AsValueString
                                        DoneInitializing = True
                                    ' Same pattern as column 7: the helper writes by label and the
                                    ' cell is refreshed with the display string.
                                    Case 8 'Detail Level
                                        MyGeneralTools.WriteElementParameters(CurView, "Both", True, LabelUtils.GetLabelFor(CType(-1012103, BuiltInParameter)), NewVal, t, MyDoc)
                                        DoneInitializing = False
                                        cell.Value = CurView.Parameter(CType(-1012103, BuiltInParameter)).AsValueString
                                        DoneInitializing = True

                                    ' Moves the view's viewport on its sheet horizontally. The
                                    ' sheet number comes from column 2 of the same row, and the
                                    ' viewport is found on that sheet by comparing each viewport's
                                    ' name parameter with the view's name.
                                    Case 9 'Location.x 
                                        'First get the viewport
                                        Dim vp As Viewport = Nothing
                                        Dim CurSheetNumber As String = ""
                                        If row.Cells(2).Value IsNot Nothing Then
                                            CurSheetNumber = row.Cells(2).Value.ToString
                                        End If
                                        Dim SheetWasModified As String = ""
                                        Dim OldValue As String = ""
                                        Dim ViewplacedShtName As String = ""
                                        Dim CurSheet As ViewSheet
                                        ' No lookup is made when the row has no sheet number,
                                        ' shows "---", or the typed value contains "computed" in
                                        ' any letter case. In those cases the viewport is not
                                        ' found, nothing is written, and the cell is cleared of
                                        ' red anyway.
                                        If CurSheetNumber <> "" And CurSheetNumber <> "---" And Not NewVal.ToLower.Contains("computed") Then
                                            CurSheet = Nothing
                                            ' The first sheet whose number matches exactly is
                                            ' used.
                                            For Each Elem As Element In ViewElementCollector
                                                'Get a sheet
                                                Dim vs As ViewSheet = TryCast(Elem, ViewSheet)
                                                If vs.SheetNumber = CurSheetNumber Then
                                                    CurSheet = vs
                                                    Exit For
                                                End If
                                            Next
                                            If CurSheet IsNot Nothing Then
                                                ViewplacedShtName = CurSheet.Name
                                                Dim MyViewPorts As ICollection(Of ElementId)
                                                MyViewPorts = CurSheet.GetAllViewports 'Get all the viewports based on sheet number.
                                                ' Only viewports on the matching sheet are searched,
                                                ' and the first one whose name parameter equals the
                                                ' view's name is taken.
                                                For Each Eid As ElementId In MyViewPorts
                                                    'Get Each viewport item.
                                                    Dim CurVP As Viewport = CType(MyDoc.GetElement(Eid), Viewport)
                                                    Dim CurPar As Parameter
                                                    CurPar = CurVP.Parameter(CType(-1005112, BuiltInParameter))
                                                    If CurPar IsNot Nothing Then
                                                        If CurPar.AsString = CurView.ViewName Then
                                                            vp = CurVP
                                                            Exit For
                                                        End If
                                                    End If
                                                Next
                                            End If
                                        End If
                                        'Did I get a viewport based on sheet number?
                                        If vp IsNot Nothing Then
                                            'Set the position.
                                            Dim PointLoc As XYZ
                                            ' At most two passes. The first writes only x. If the
                                            ' position read back does not match, a second pass is
                                            ' made and the loop always ends after it.
                                            Dim RevisitCount As Boolean = False
                                            Do
                                                ' On the second pass, if this row's y cell is also
                                                ' red, its value is written before x is written
                                                ' again. The y cell stays red, so column 10 writes
                                                ' it once more later in the same row.
                                                If RevisitCount And row.Cells(10).Style.ForeColor = System.Drawing.Color.Red Then
                                                    'Very first make sure that -y parameter is set
                                                    Dim NewYVal As String
                                                    NewYVal = CType(row.Cells(10).Value, String)
                                                    If NewYVal Is Nothing Then
                                                        NewYVal = ""
                                                    End If
                                                    MyGeneralTools.WriteElementParameters(vp, "Instance", True, "location.y", NewYVal, t, MyDoc)
                                                End If
                                                ' The helper writes the location by name on the
                                                ' viewport instance.
                                                MyGeneralTools.WriteElementParameters(vp, "Instance", True, "location.x", NewVal, t, MyDoc)
                                                DoneInitializing = False
                                                If CurSheet IsNot Nothing Then
                                                    ' The viewport's actual position is read back from
                                                    ' the sheet after the write.
                                                    PointLoc = MyGeneralTools.GetViewPositionOnSheet(vp, CurSheet, True, MyDoc)
                                                End If
                                                ' The cell gets the position converted into project
                                                ' units and rounded to 10 places, not the typed
                                                ' text.
                                                Dim MyDouble2 As Double = Math.Round(ConvertFeetToProjectUnits(PointLoc.X), 10)
                                                OldValue = MyDouble2.ToString
                                                ' Success test: the read-back X and the typed value
                                                ' are both rounded to 5 decimals and compared.
                                                ' Example: typed "1.234567" and X 1.2345671 both
                                                ' give 1.23457, so the loop ends after the first
                                                ' pass. Text that is not numeric makes CDbl throw,
                                                ' and the cell stays red.
                                                If Math.Round(PointLoc.X, 5) = Math.Round(CDbl(NewVal), 5) OrElse RevisitCount Then 'If it worked (or this was the second try) we are done
                                                    Exit Do
                                                Else 'otherwise we want to try one more time.
                                                    RevisitCount = True
                                                End If
                                            Loop
                                            ' The displayed value is the one from the last pass,
                                            ' whether or not it matched.
                                            cell.Value = OldValue
                                            DoneInitializing = True

                                        End If


                                    ' Mirror of column 9 for the vertical position. It uses the
                                    ' same sheet and viewport lookup and the same skip rules for
                                    ' "---", empty or "computed".
                                    Case 10 'Location.y
                                        'First get the viewport
                                        Dim vp As Viewport = Nothing
                                        Dim CurSheetNumber As String = ""
                                        If row.Cells(2).Value IsNot Nothing Then
                                            CurSheetNumber = row.Cells(2).Value.ToString
                                        End If
                                        Dim SheetWasModified As String = ""
                                        Dim OldValue As String = ""
                                        Dim ViewplacedShtName As String = ""
                                        Dim CurSheet As ViewSheet
                                        If CurSheetNumber <> "" And CurSheetNumber <> "---" And Not NewVal.ToLower.Contains("computed") Then
                                            CurSheet = Nothing
                                            For Each Elem As Element In ViewElementCollector
                                                'Get a sheet
                                                Dim vs As ViewSheet = TryCast(Elem, ViewSheet)
                                                If vs.SheetNumber = CurSheetNumber Then
                                                    CurSheet = vs
                                                    Exit For
                                                End If
                                            Next
                                            If CurSheet IsNot Nothing Then
                                                ViewplacedShtName = CurSheet.Name
                                                Dim MyViewPorts As ICollection(Of ElementId)
                                                MyViewPorts = CurSheet.GetAllViewports 'Get all the viewports based on sheet number.
                                                For Each Eid As ElementId In MyViewPorts
                                                    'Get Each viewport item.
                                                    Dim CurVP As Viewport = CType(MyDoc.GetElement(Eid), Viewport)
                                                    Dim CurPar As Parameter
                                                    CurPar = CurVP.Parameter(CType(-1005112, BuiltInParameter))
                                                    If CurPar IsNot Nothing Then
                                                        If CurPar.AsString = CurView.ViewName Then
                                                            vp = CurVP
                                                            Exit For
                                                        End If
                                                    End If
                                                Next
                                            End If
                                        End If
                                        'Did I get a viewport based on sheet number?
                                        If vp IsNot Nothing Then
                                            'Set the position.
                                            Dim PointLoc As XYZ
                                            ' Here both passes write only y. There is no x write
                                            ' on the retry.
                                            Dim RevisitCount As Boolean = False
                                            Do
                                                ' The second pass repeats exactly the same write
                                                ' before the position is read again.
                                                MyGeneralTools.WriteElementParameters(vp, "Instance", True, "location.y", NewVal, t, MyDoc)
                                                DoneInitializing = False
                                                If CurSheet IsNot Nothing Then
                                                    PointLoc = MyGeneralTools.GetViewPositionOnSheet(vp, CurSheet, True, MyDoc)
                                                End If
                                                Dim MyDouble2 As Double = Math.Round(ConvertFeetToProjectUnits(PointLoc.Y), 10)

                                                OldValue = MyDouble2.ToString
                                                ' Same 5-decimal comparison against Y. The cell gets
                                                ' the converted value rounded to 10 places.
                                                If Math.Round(PointLoc.Y, 5) = Math.Round(CDbl(NewVal), 5) OrElse RevisitCount Then 'If it worked (or this was the second try) we are done
                                                    Exit Do
                                                Else 'otherwise we want to try one more time.
                                                    RevisitCount = True
                                                End If
                                            Loop
                                            cell.Value = OldValue
                                            DoneInitializing = True

                                        End If

                                    ' Unlike column 8, this goes straight through Parameter.Set
                                    ' with the raw text instead of the helper, and reads back as a
                                    ' plain string.
                                    Case 11 'Detail Level

                                        CurView.Parameter(CType(-1005114, BuiltInParameter)).Set(NewVal)
                                        DoneInitializing = False
                                        cell.Value = CurView.Parameter(CType(-1005114, BuiltInParameter)).AsString
                                        DoneInitializing = True

                                End Select
                                ' This runs only when the case above finished without throwing.
                                ' Resetting the color marks the cell as applied, so the next apply
                                ' skips it.
                                cell.Style.ForeColor = Nothing
                            Catch ex As Exception
                                ' Failures for a single cell are ignored so the other cells and
                                ' rows still get written.
                                Dim MyStr As String = ""
                            End Try
                        End If
                    End If
                Next
            Next
        Catch ex As Exception
            ' An error outside the per-cell block ends the row loop, but the cleanup and the
            ' commit below still run.
            Dim MyStr As String = ""

        End Try
        ' The progress controls are reset and hidden after every run, whether it succeeded or
        ' failed.
        ProgressBottomLabel.Text = "Idle..."
        ProgressBarBottom.Value = 0
        ProgressBottomLabel.Visible = False
        ProgressBarBottom.Visible = False
        ' The highlight on both buttons is cleared because the grid's edits are now treated as
        ' applied, including any cells still red.
        HaveAppliedChanges = True
        ManageViewsDiscardButton.BackColor = Nothing
        ManageViewsApplyChangesButton.BackColor = Nothing
        ' Commits every change made during the run. The confirmation message appears even if some
        ' cells failed.
        t.Commit()
        MsgBox("Done setting parameters.",, "Modify Views")



    End Sub

    ''' <summary>
    ''' Shows or hides the linked-views panel and moves the views-to-create group so the two fit
    ''' side by side. Its width follows the form: with a form 1200 wide it becomes 484 while the
    ''' panel is shown and 915 while it is hidden.
    ''' </summary>
    Private Sub SeeLinkedViewsCheckBox_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles SeeLinkedViewsCheckBox.CheckedChanged
        If DoneInitializing Then
            GroupBoxLinkedViews.Visible = SeeLinkedViewsCheckBox.Checked
            If SeeLinkedViewsCheckBox.Checked = True Then
                Try
                    ' When the linked-views panel is shown, the group moves right to sit beside it
                    ' and is narrowed by the larger margin.
                    GroupBoxViewsToCreate.Top = 240
                    GroupBoxViewsToCreate.Left = 451
                    GroupBoxViewsToCreate.Width = Me.Width - 716
                Catch ex As Exception
                    Dim MyString As String
                    MyString = ""
                End Try
            Else
                Try
                    GroupBoxViewsToCreate.Top = 240
                    GroupBoxViewsToCreate.Left = 20
                    ' When the panel is hidden, the group moves back to the left edge and takes
                    ' the freed width.
                    GroupBoxViewsToCreate.Width = Me.Width - 285
                Catch ex As Exception
                    Dim MyString As String
                    MyString = ""
                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' Makes the linked-sheets panel match the check box, but only after initialization is
    ''' finished.
    ''' </summary>
    Private Sub ShowLinkedSheetsCheckBox_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles ShowLinkedSheetsCheckBox.CheckedChanged
        If DoneInitializing Then
            LinkedSheetsGroupBox.Visible = ShowLinkedSheetsCheckBox.Checked
        End If
    End Sub

    ''' <summary>
    ''' Acts only when this button becomes checked. Unchecking it does nothing here, so the controls
    ''' it turns on are turned off by the handler of the other button in the pair.
    ''' </summary>
    Private Sub BuildSheetListRadioButton_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles BuildSheetListRadioButton.CheckedChanged
        If DoneInitializing Then
            If BuildSheetListRadioButton.Checked Then
                ' Checked is known to be True at this point, so each of these lines shows or
                ' enables its control.
                SheetsPerProjectGroupBox.Visible = BuildSheetListRadioButton.Checked
                SelectedTemplateTextBox.Enabled = BuildSheetListRadioButton.Checked
                BaseTemplateLabel.Enabled = BuildSheetListRadioButton.Checked
                ResetButton.Enabled = BuildSheetListRadioButton.Checked
                BrowseButton.Enabled = BuildSheetListRadioButton.Checked
                ' Picking a built sheet list also selects the linked-sheet-list option.
                LinkSheetListRadioButton.Checked = True

            End If
        End If


    End Sub

    ''' <summary>
    ''' Counterpart of the build option: it hides the sheets-per-project panel, disables the
    ''' template picker and its buttons, and selects manual sheet entry.
    ''' </summary>
    Private Sub InputSheetListRadioButton_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles InputSheetListRadioButton.CheckedChanged
        If DoneInitializing Then
            If InputSheetListRadioButton.Checked Then
                SheetsPerProjectGroupBox.Visible = False
                SelectedTemplateTextBox.Enabled = False
                BaseTemplateLabel.Enabled = False
                ResetButton.Enabled = False
                BrowseButton.Enabled = False
                ManualInputSheetsRadioButton.Checked = True

            End If
        End If
    End Sub

    ''' <summary>
    ''' When creating dependents from a link is chosen, the parent picker, the dependent-names grid
    ''' and the link naming note are shown, and the scope-box controls are hidden.
    ''' </summary>
    Private Sub CreateDependentsFromLinkRadioButton_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CreateDependentsFromLinkRadioButton.CheckedChanged
        If DoneInitializing Then
            If CreateDependentsFromLinkRadioButton.Checked Then
                LinkedDependentsGroupBox.Visible = True
                SelectParentLabel.Visible = True
                DependentNamesDataGridView.Visible = True
                DepLinkNamingLabel.Visible = True
                SelectScopeBoxLabel.Visible = False
                ProjectScopeBoxesCheckedListBox.Visible = False
                DepScopeNamingLabel.Visible = False
            End If
        End If


    End Sub

    ''' <summary>
    ''' The reverse swap: the scope-box list and its labels are shown, and the link-based dependent
    ''' controls are hidden.
    ''' </summary>
    Private Sub CreateDependentsFromScopeRadioButton_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CreateDependentsFromScopeRadioButton.CheckedChanged
        If DoneInitializing Then
            If CreateDependentsFromScopeRadioButton.Checked Then
                LinkedDependentsGroupBox.Visible = False
                SelectParentLabel.Visible = False
                DependentNamesDataGridView.Visible = False
                DepLinkNamingLabel.Visible = False
                SelectScopeBoxLabel.Visible = True
                ProjectScopeBoxesCheckedListBox.Visible = True
                DepScopeNamingLabel.Visible = True

            End If
        End If


    End Sub
End Class
