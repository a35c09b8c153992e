Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.Math

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

#Region "Global Variables"
#End Region

#Region "Refresh Functions"
    ''' <summary>
    ''' Fills the three linked-model grids from the document named in LinkedModelComboBox. When
    ''' ComputeViewportLocations is False, it skips the sheet search and writes a placeholder for X
    ''' and Y.
    ''' </summary>
    Private Sub RefreshLinkedViewsLists(ByVal ComputeViewportLocations As Boolean)
        ' Does nothing until DoneInitializing is True or when no linked model is chosen.
        If Not DoneInitializing Then Exit Sub
        If LinkedModelComboBox.Text = "" Then Exit Sub

        ' Turns the combo text, a central name added by RefreshLinkedDocumentLists, back into a
        ' document.
        Dim myLinkedDoc As Document = GetDocumentFromDocumentName(LinkedModelComboBox.Text)
        Dim myTools As New GeneralTools
        Dim myCollector As New FilteredElementCollector(myLinkedDoc)
        ' Sheet-category elements that are not types: the inverted ElementType class filter drops
        ' type elements, so only ViewSheet instances remain. This list is built once and reused
        ' for every view.
        Dim myFilterOutSheetTypes As New ElementCategoryFilter(BuiltInCategory.OST_Sheets)
        Dim myTypeOnlyFilter As New ElementClassFilter(GetType(ElementType), True)
        Dim myCompoundFilter As New LogicalAndFilter(myFilterOutSheetTypes, myTypeOnlyFilter)
        Dim myViewportCol As ICollection(Of Element) = myCollector.WherePasses(myCompoundFilter).ToElements
        Dim myViewCol As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Views, myLinkedDoc)

        ' Clearing is bracketed by the flag, so code that checks DoneInitializing sees the grids
        ' as not ready while rows are removed.
        DoneInitializing = False
        LinkedDependentViewsForReferenceDataGridView.Rows.Clear()
        LinkedViewPlansForCreateTabDataGridView.Rows.Clear()
        LinkedViewportsDataGridView.Rows.Clear()
        DoneInitializing = True

        For Each myViewElem As Element In myViewCol
            Dim myView As View = TryCast(myViewElem, View)

            If myView IsNot Nothing Then
                ' Templates are never listed.
                If myView.IsTemplate Then Continue For

                ' Any exception for one view abandons only that view's remaining rows; the loop
                ' goes on to the next view.
                Try
                    'Gather View Info
                    Dim myViewName As String = myView.ViewName
                    ' The value shown as the level in the linked grids comes from the view's scope
                    ' box (volume of interest) parameter, resolved to the element's name; it stays
                    ' blank if no element is found.
                    Dim myViewLevelParam As Parameter = myView.Parameter(BuiltInParameter.VIEWER_VOLUME_OF_INTEREST_CROP)
                    Dim myViewLevelElemId As ElementId = Nothing
                    If myViewLevelParam IsNot Nothing Then myViewLevelElemId = myViewLevelParam.AsElementId
                    Dim myViewLevel As Element = Nothing
                    If myViewLevelElemId IsNot Nothing Then myViewLevel = myLinkedDoc.GetElement(myViewLevelElemId)
                    Dim myLevel As String = ""
                    If myViewLevel IsNot Nothing Then myLevel = myViewLevel.Name
                    ' The integer scale is converted implicitly to text, for example 100 becomes
                    ' "100".
                    Dim myScale As String = myView.Scale
                    Dim mySheetNum As String = ""
                    Dim mySheetNumParam As Parameter = myView.Parameter(BuiltInParameter.VIEWPORT_SHEET_NUMBER)
                    If mySheetNumParam IsNot Nothing Then mySheetNum = mySheetNumParam.AsString
                    Dim myViewportX As String = ""
                    Dim myViewportY As String = ""
                    Dim myViewportScopeBoxID As String = ""
                    ' Views with a sheet number of "" or "---" are not on a sheet and get no
                    ' viewport row. These are the same two values the sheet column offers first.
                    If mySheetNum <> "" And mySheetNum <> "---" Then
                        Dim mySheethViewport As ViewSheet = Nothing
                        If ComputeViewportLocations Then
                            For Each myViewportSheetElem As Element In myViewportCol
                                Dim myViewportSheet As ViewSheet = TryCast(myViewportSheetElem, ViewSheet)
                                ' The first sheet whose number matches is used.
                                If myViewportSheet.SheetNumber = mySheetNum Then
                                    mySheethViewport = myViewportSheet
                                    Exit For
                                End If
                            Next
                            If mySheethViewport IsNot Nothing Then
                                ' The second viewport column receives the sheet's name.
                                myViewportScopeBoxID = mySheethViewport.Name
                                Dim myViewportIdsCol As ICollection(Of ElementId) = mySheethViewport.GetAllViewports
                                For Each myViewportElemID As ElementId In myViewportIdsCol

                                    ' Viewports are matched to the view by the view-name string,
                                    ' not by element id. The first match supplies the position.
                                    Dim myViewport As Viewport = myLinkedDoc.GetElement(myViewportElemID)
                                    Dim myViewportViewParam As Parameter = myViewport.Parameter(BuiltInParameter.VIEWPORT_VIEW_NAME)
                                    If myViewportViewParam IsNot Nothing Then
                                        If myViewportViewParam.AsString = myViewName Then
                                            Dim myViewportEntry As XYZ = myTools.GetViewPositionOnSheet(myViewport, mySheethViewport, True, myLinkedDoc)
                                            ' The position is treated as feet and shown in the
                                            ' host project's units. For example, X = 1.5 ft in a
                                            ' millimetre project gives 457.2.
                                            myViewportX = ConvertFeetToProjectUnits(myViewportEntry.X).ToString
                                            myViewportY = ConvertFeetToProjectUnits(myViewportEntry.Y).ToString
                                            Exit For
                                        End If
                                    End If

                                Next
                            End If
                        Else
                            ' Placeholder used when the costly sheet and viewport search is
                            ' skipped.
                            myViewportX = "<not computed>"
                            myViewportY = "<not computed>"
                        End If
                        ' A row is added for every placed view even when no matching viewport was
                        ' found; in that case X and Y stay blank.
                        LinkedViewportsDataGridView.Rows.Add(mySheetNum, myViewportScopeBoxID, myViewName, myViewportX, myViewportY)
                    End If

                    'Add Dependent Views for Reference
                    If myView.ViewType = ViewType.FloorPlan Or myView.ViewType = ViewType.CeilingPlan Or myView.ViewType = ViewType.AreaPlan Then
                        ' The dependency text read here is the value later tested for "Dependent
                        ' on" to shade rows.
                        Dim myParentViewNameParam As Parameter = myView.Parameter(BuiltInParameter.VIEW_DEPENDENCY)
                        Dim myParentViewName As String = ""
                        If myParentViewNameParam IsNot Nothing Then myParentViewName = myParentViewNameParam.AsString
                        'Add Dependent Views for Reference
                        LinkedDependentViewsForReferenceDataGridView.Rows.Add(myViewName, myLevel, myScale, myParentViewName)

                        'View Plans for Create Tab
                        LinkedViewPlansForCreateTabDataGridView.Rows.Add(myViewName, myLevel, myScale, myParentViewName)
                    End If

                Catch myException As Exception
                    ' Leaves the row state as it was for this view.
                    Dim myText As String = ""

                End Try

            End If
        Next

        'Format Dependent Views for Reference
        LinkedDependentViewsForReferenceDataGridView.Sort(LinkedDependentViewsForReferenceDataGridView.Columns.Item(0), System.ComponentModel.ListSortDirection.Ascending)
        ' Runs after sorting, so shading follows rows by their final position. The test is
        ' case-sensitive, unlike the "dependent on" test in the project refresh.
        For Each myRow As DataGridViewRow In LinkedDependentViewsForReferenceDataGridView.Rows
            If myRow.Cells.Item(3).Value IsNot Nothing Then
                If myRow.Cells.Item(3).Value.ToString.Contains("Dependent on") Then
                    myRow.Cells.Item(0).Style.BackColor = System.Drawing.Color.LightGray
                    myRow.Cells.Item(1).Style.BackColor = System.Drawing.Color.LightGray
                    myRow.Cells.Item(2).Style.BackColor = System.Drawing.Color.LightGray
                    myRow.Cells.Item(3).Style.BackColor = System.Drawing.Color.LightGray
                End If
            End If
        Next
        ' Repaints the grid so the new cell colours appear.
        LinkedDependentViewsForReferenceDataGridView.Refresh()

        'Format View Plans for Create Tab
        LinkedViewPlansForCreateTabDataGridView.Sort(LinkedViewPlansForCreateTabDataGridView.Columns.Item(0), System.ComponentModel.ListSortDirection.Ascending)
        ' Same shading rule as the dependent-views grid, applied to the create-tab copy of the
        ' plan rows.
        For Each myRow As DataGridViewRow In LinkedViewPlansForCreateTabDataGridView.Rows
            If myRow.Cells.Item(3).Value IsNot Nothing Then
                If myRow.Cells.Item(3).Value.ToString.Contains("Dependent on") Then
                    myRow.Cells.Item(0).Style.BackColor = System.Drawing.Color.LightGray
                    myRow.Cells.Item(1).Style.BackColor = System.Drawing.Color.LightGray
                    myRow.Cells.Item(2).Style.BackColor = System.Drawing.Color.LightGray
                    myRow.Cells.Item(3).Style.BackColor = System.Drawing.Color.LightGray
                End If
            End If
        Next
        ' Repaints the create-tab grid after shading.
        LinkedViewPlansForCreateTabDataGridView.Refresh()

        'Format Viewport Data Grid View
        LinkedViewportsDataGridView.Sort(LinkedViewportsDataGridView.Columns.Item(0), System.ComponentModel.ListSortDirection.Ascending)
        ' Viewport rows are sorted by sheet number text, so "A10" comes before "A2".
        LinkedViewportsDataGridView.Refresh()

    End Sub


    ''' <summary>
    ''' Rebuilds the select and manage grids from the host document. It refills the combo column
    ''' items, gathers each view's settings into AllViewsToManage, filters them into the manage
    ''' grid, and restores the earlier selection by view name.
    ''' </summary>
    Private Sub RefreshProjectViewsLists(ByVal ComputeViewportLocations As Boolean)

        ' A fresh reload counts as no changes applied.
        HaveAppliedChanges = False

        ' Names of the rows selected before the reload; a row with several selected cells adds its
        ' name more than once, which does not affect the Contains test later.
        Dim myCurrentSelection As New List(Of String)
        AllViewsToManage.Clear()

        For Each myCurrentCell As DataGridViewCell In SelectParentViewsDataGridView.SelectedCells
            ' Column 0 of the select grid holds the view name, and the selection is restored by
            ' that name.
            myCurrentSelection.Add(SelectParentViewsDataGridView.Rows(myCurrentCell.RowIndex).Cells.Item(0).Value.ToString)
        Next

        Dim myViewCol As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Views, MyDoc)

        ' Guards the clears the same way as in the linked refresh.
        DoneInitializing = False
        SelectParentViewsDataGridView.Rows.Clear()
        ManageViewsDataGridView.Rows.Clear()

        ' Color.Empty returns both buttons to their default colour.
        ManageViewsDiscardButton.BackColor = System.Drawing.Color.Empty
        ManageViewsApplyChangesButton.BackColor = System.Drawing.Color.Empty

        'Data for column comboBoxes
        Dim myTools As New GeneralTools
        ' Columns are found by name; if a column is missing or is not a combo column, TryCast
        ' yields Nothing and its items are left alone.
        Dim myScopeBoxGridCol As DataGridViewComboBoxColumn = TryCast(ManageViewsDataGridView.Columns.Item("ManageViewsGridScopeBox"), DataGridViewComboBoxColumn)
        If myScopeBoxGridCol IsNot Nothing Then
            myScopeBoxGridCol.Items.Clear()
            ' A combo cell only shows values present in its Items, so the blank entry lets views
            ' without a scope box display.
            myScopeBoxGridCol.Items.Add("")
            For Each myScopeBox As String In CurrentListOfScopeBoxes
                myScopeBoxGridCol.Items.Add(myScopeBox)
            Next
        End If
        Dim myPhaseGridCol As DataGridViewComboBoxColumn = TryCast(ManageViewsDataGridView.Columns.Item("ManageViewsGridPhase"), DataGridViewComboBoxColumn)
        If myPhaseGridCol IsNot Nothing Then
            myPhaseGridCol.Items.Clear()
            myPhaseGridCol.Items.Add("")
            ' Phase names come from the phases category of the host document.
            Dim myPhaseCol As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Phases, MyDoc)
            For Each myPhase As Element In myPhaseCol
                myPhaseGridCol.Items.Add(myPhase.Name)
            Next
        End If
        Dim myPhaseFilterGridCol As DataGridViewComboBoxColumn = TryCast(ManageViewsDataGridView.Columns.Item("ManageViewsGridPhaseFilter"), DataGridViewComboBoxColumn)
        If myPhaseFilterGridCol IsNot Nothing Then
            myPhaseFilterGridCol.Items.Clear()
            myPhaseFilterGridCol.Items.Add("")
            Dim myCollector As New FilteredElementCollector(MyDoc)
            ' With inverted set to False, this filter keeps PhaseFilter elements.
            Dim myFilterOutPhaseFilters As New ElementClassFilter(GetType(PhaseFilter), False)
            Dim myCol As ICollection(Of Element) = myCollector.WherePasses(myFilterOutPhaseFilters).ToElements
            For Each myCollectorElem As Element In myCol
                myPhaseFilterGridCol.Items.Add(myCollectorElem.Name)
            Next
        End If

        Dim mySheetNumGridCol As DataGridViewComboBoxColumn = TryCast(ManageViewsDataGridView.Columns.Item("ManageViewsGridSheetNum"), DataGridViewComboBoxColumn)
        If mySheetNumGridCol IsNot Nothing Then
            mySheetNumGridCol.Items.Clear()
            mySheetNumGridCol.Items.Add("")
            ' "---" is a second non-sheet value, matching the values skipped by the viewport
            ' lookup.
            mySheetNumGridCol.Items.Add("---")
            Dim myCollector As New FilteredElementCollector(MyDoc)
            ' Despite the variable name, this filter keeps ViewSheet elements.
            Dim myFilterOutPhaseFilters As New ElementClassFilter(GetType(ViewSheet), False)
            Dim myCol As ICollection(Of Element) = myCollector.WherePasses(myFilterOutPhaseFilters).ToElements
            For Each myCollectorElem As Element In myCol
                Dim myViewSheet As ViewSheet = TryCast(myCollectorElem, ViewSheet)
                If myViewSheet IsNot Nothing Then
                    mySheetNumGridCol.Items.Add(myViewSheet.SheetNumber)
                End If
            Next
        End If

        For Each myViewElem As Element In myViewCol
            Dim myView As View = TryCast(myViewElem, View)

            If myView IsNot Nothing Then
                ' Templates are excluded from both grids and from AllViewsToManage.
                If myView.IsTemplate Then Continue For

                ' A failure anywhere for one view drops that view from every list and moves on to
                ' the next.
                Try
                    'Gather View Info
                    Dim myViewName As String = myView.ViewName
                    Dim myViewScale As String = myView.Scale
                    Dim myLevel As String = ""

                    ' A failure reading GenLevel leaves the level blank but keeps the view.
                    Try
                        If myView.GenLevel IsNot Nothing Then
                            myLevel = myView.GenLevel.Name
                        End If

                    Catch myException As Exception
                        Dim myText As String = ""

                    End Try

                    Dim mySheetNum As String = ""
                    Dim mySheetNumParam As Parameter = myView.Parameter(BuiltInParameter.VIEWPORT_SHEET_NUMBER)
                    If mySheetNumParam IsNot Nothing Then mySheetNum = mySheetNumParam.AsString


                    Dim myScopeBox As String = ""
                    ' The scope box is read from the volume-of-interest parameter and resolved to
                    ' the element's name; an id that resolves to no element leaves the name blank.
                    Dim myScopeBoxIDParam As Parameter = myView.Parameter(BuiltInParameter.VIEWER_VOLUME_OF_INTEREST_CROP)
                    Dim myScopeBoxID As ElementId = Nothing
                    If myScopeBoxIDParam IsNot Nothing Then myScopeBoxID = myScopeBoxIDParam.AsElementId
                    Dim myScopeBoxElem As Element = Nothing
                    If myScopeBoxID IsNot Nothing Then myScopeBoxElem = MyDoc.GetElement(myScopeBoxID)
                    If myScopeBoxElem IsNot Nothing Then myScopeBox = myScopeBoxElem.Name

                    Dim myViewType As String = ""
                    myViewType = myView.ViewType.ToString

                    Dim myPhase As String = ""
                    ' Phase and phase filter are resolved the same way: parameter, then element
                    ' id, then element name.
                    Dim myPhaseParam As Parameter = myView.Parameter(BuiltInParameter.VIEW_PHASE)
                    Dim myPhaseId As ElementId = Nothing
                    If myPhaseParam IsNot Nothing Then myPhaseId = myPhaseParam.AsElementId
                    Dim myPhaseElem As Element = Nothing
                    If myPhaseId IsNot Nothing Then myPhaseElem = MyDoc.GetElement(myPhaseId)
                    If myPhaseElem IsNot Nothing Then myPhase = myPhaseElem.Name

                    Dim myPhaseFilter As String = ""
                    Dim myPhaseFilterParam As Parameter = myView.Parameter(BuiltInParameter.VIEW_PHASE_FILTER)
                    Dim myPhaseFilterId As ElementId = Nothing
                    If myPhaseFilterParam IsNot Nothing Then myPhaseFilterId = myPhaseFilterParam.AsElementId
                    Dim myPhaseFilterElem As Element = Nothing
                    If myPhaseFilterId IsNot Nothing Then myPhaseFilterElem = MyDoc.GetElement(myPhaseFilterId)
                    If myPhaseFilterElem IsNot Nothing Then myPhaseFilter = myPhaseFilterElem.Name

                    Dim myViewportX As String = ""
                    Dim myViewportY As String = ""
                    ' Views that are not placed, with sheet number "" or "---", keep blank X and
                    ' Y.
                    If mySheetNum <> "" And mySheetNum <> "---" Then
                        Dim mySheetViewport As ViewSheet = Nothing
                        If ComputeViewportLocations Then
                            ' The sheet collection is built again for each placed view, and the
                            ' first sheet whose number matches is used.
                            Dim myCollector As New FilteredElementCollector(MyDoc)
                            Dim myFilterOutViewportTypes As New ElementCategoryFilter(BuiltInCategory.OST_Sheets)
                            Dim myTypeOnlyFilter As New ElementClassFilter(GetType(ElementType), True)
                            Dim myCompoundFilter As New LogicalAndFilter(myFilterOutViewportTypes, myTypeOnlyFilter)
                            Dim myCol As ICollection(Of Element) = myCollector.WherePasses(myCompoundFilter).ToElements

                            For Each myCollectorElem As Element In myCol
                                Dim myViewSheet As ViewSheet = TryCast(myCollectorElem, ViewSheet)
                                If myViewSheet.SheetNumber = mySheetNum Then
                                    mySheetViewport = myViewSheet
                                    Exit For
                                End If
                            Next

                            If mySheetViewport IsNot Nothing Then
                                Dim myViewportIdsCol As ICollection(Of ElementId) = mySheetViewport.GetAllViewports
                                For Each myViewportElemID As ElementId In myViewportIdsCol
                                    Dim myViewport As Viewport = MyDoc.GetElement(myViewportElemID)
                                    Dim myViewportViewParam As Parameter = myViewport.Parameter(BuiltInParameter.VIEWPORT_VIEW_NAME)

                                    If myViewportViewParam IsNot Nothing Then
                                        Dim myViewportView As String = myViewportViewParam.AsString
                                        ' The viewport is matched to the view by name. X and Y are
                                        ' converted from feet to project units, so 2 ft in an
                                        ' inches project becomes 24.
                                        If myViewportView = myViewName Then
                                            Dim myViewportEntry As XYZ = myTools.GetViewPositionOnSheet(myViewport, mySheetViewport, True, MyDoc)
                                            myViewportX = ConvertFeetToProjectUnits(myViewportEntry.X).ToString
                                            myViewportY = ConvertFeetToProjectUnits(myViewportEntry.Y).ToString
                                            Exit For
                                        End If
                                    End If

                                Next
                            End If
                        Else
                            ' Placeholder used when positions are not computed.
                            myViewportX = "<not computed>"
                            myViewportY = "<not computed>"
                        End If

                    End If
                    Dim myTitle As String = ""
                    ' The title-on-sheet value is read from the view description parameter.
                    Dim myTitleParam As Parameter = myView.Parameter(BuiltInParameter.VIEW_DESCRIPTION)
                    If myTitleParam IsNot Nothing Then myTitle = myTitleParam.AsString


                    'Add View to Manager List For All Views
                    Dim myViewInfo As New ViewInfoToManage
                    ' The id is stored as text, and it fills the first column of the manage grid.
                    myViewInfo.ID = myView.Id.ToString
                    myViewInfo.Name = myViewName
                    myViewInfo.SheetNum = mySheetNum
                    myViewInfo.ScopeBox = myScopeBox
                    myViewInfo.Scale = myViewScale
                    myViewInfo.Level = myLevel
                    myViewInfo.ViewType = myViewType
                    myViewInfo.Phase = myPhase
                    myViewInfo.PhaseFilter = myPhaseFilter
                    myViewInfo.X = myViewportX
                    myViewInfo.Y = myViewportY
                    myViewInfo.Title = myTitle
                    ' Every non-template view is cached here, whether or not it passes the current
                    ' search.
                    AllViewsToManage.Add(myViewInfo)


                    ' Only floor, ceiling and area plans can appear as parent views.
                    If myView.ViewType = ViewType.FloorPlan Or myView.ViewType = ViewType.CeilingPlan Or myView.ViewType = ViewType.AreaPlan Then
                        ' Stored as the text "True" or "False" for the grid cell. A failure in
                        ' GetDependentViewIds leaves it at "False".
                        Dim myHasDependentViewsBool As String = "False"
                        Try
                            Dim myDependentViewIdCol As ICollection(Of ElementId) = myView.GetDependentViewIds
                            If myDependentViewIdCol IsNot Nothing Then
                                If myDependentViewIdCol.Count > 0 Then
                                    myHasDependentViewsBool = "True"
                                End If
                            End If

                        Catch myException As Exception
                            Dim myText As String = ""

                        End Try
                        ' The dependency text decides whether the plan is itself a dependent view.
                        Dim myParentViewNameParam As Parameter = myView.Parameter(BuiltInParameter.VIEW_DEPENDENCY)
                        Dim myParentViewName As String = ""
                        If myParentViewNameParam IsNot Nothing Then myParentViewName = myParentViewNameParam.AsString

                        'Add Dependent Views
                        If myParentViewName.ToLower.Contains("dependent on") = False Then
                            ' Only plans whose dependency text lacks "dependent on"
                            ' (case-insensitive) are listed. The last column holds the view's
                            ' ElementId object itself, not text.
                            SelectParentViewsDataGridView.Rows.Add(myViewName, myViewScale, myLevel, myHasDependentViewsBool, myView.Id)
                        End If

                    End If

                Catch myException As Exception
                    Dim myText As String = ""

                End Try
            End If

        Next

        'Add Views into Data Grid
        For Each myViewInfoToManage As ViewInfoToManage In AllViewsToManage
            ' Searching "level" matches "Level 1 Plan"; an empty search box lets every view
            ' through.
            If myViewInfoToManage.Name.ToLower.Contains(ManageViewsSearchTextBox.Text.ToLower) Or ManageViewsSearchTextBox.Text = "" Then
                ' The argument order must match the grid's column order: ID, name, sheet, scope
                ' box, scale, level, type, phase, phase filter, X, Y, title.
                ManageViewsDataGridView.Rows.Add(myViewInfoToManage.ID, myViewInfoToManage.Name, myViewInfoToManage.SheetNum, myViewInfoToManage.ScopeBox, myViewInfoToManage.Scale, myViewInfoToManage.Level, myViewInfoToManage.ViewType, myViewInfoToManage.Phase, myViewInfoToManage.PhaseFilter, myViewInfoToManage.X, myViewInfoToManage.Y, myViewInfoToManage.Title)
            End If
        Next
        DoneInitializing = True

        'Select Previously Selection Items into SELECT TAB DataGridView
        For Each myRow As DataGridViewRow In SelectParentViewsDataGridView.Rows
            ' Selection is restored by name before sorting; rows carry their selected state when
            ' they move, so every view with a matching name is selected again.
            If myCurrentSelection.Contains(myRow.Cells.Item(0).Value.ToString) Then
                myRow.Selected = True
            Else
                myRow.Selected = False
            End If
        Next

        'Sort Select Datagridview
        SelectParentViewsDataGridView.Sort(SelectParentViewsDataGridView.Columns.Item(0), System.ComponentModel.ListSortDirection.Ascending)
        SelectParentViewsDataGridView.Refresh()

        'Refresh Views in Manage DataGridView
        ManageViewsDataGridView.Sort(ManageViewsDataGridView.Columns.Item(1), System.ComponentModel.ListSortDirection.Ascending)
        ManageViewsDataGridView.Refresh()

    End Sub

    ''' <summary>
    ''' Scales a length in feet by the host project's length display unit. Metric factors come from
    ''' 1 ft = 0.3048 m, so 1.5 ft gives 457.2 in millimetres. Inch units multiply by 12. Feet
    ''' units, and any unit not listed, return the input unchanged.
    ''' </summary>
    Private Function ConvertFeetToProjectUnits(ByVal FeetInput As Double) As Double
        Dim myUnits As Units = MyDoc.GetUnits
        Dim myDisplayUnit As DisplayUnitType = myUnits.GetFormatOptions(UnitType.UT_Length).DisplayUnits

        Select Case myDisplayUnit

            Case DisplayUnitType.DUT_MILLIMETERS
                Return FeetInput * 304.8

            Case DisplayUnitType.DUT_CENTIMETERS
                Return FeetInput * 30.48

            Case DisplayUnitType.DUT_DECIMETERS
                Return FeetInput * 3.048

            Case DisplayUnitType.DUT_METERS
                Return FeetInput * 0.3048

            ' Metres-and-centimetres display uses the plain metre factor.
            Case DisplayUnitType.DUT_METERS_CENTIMETERS
                Return FeetInput * 0.3048

            Case DisplayUnitType.DUT_DECIMAL_FEET
                Return FeetInput

            Case DisplayUnitType.DUT_FEET_FRACTIONAL_INCHES
                Return FeetInput

            Case DisplayUnitType.DUT_FRACTIONAL_INCHES
                Return FeetInput * 12

            Case DisplayUnitType.DUT_DECIMAL_INCHES
                Return FeetInput * 12

            Case Else
                Return FeetInput
        End Select
    End Function

    ''' <summary>
    ''' Undoes ConvertFeetToProjectUnits for each case: the value in FeetInput is in display units
    ''' and is divided by the same factor, so 609.6 in a millimetre project gives 2 ft. Unlisted
    ''' units return the input unchanged.
    ''' </summary>
    Private Function ConvertProjectUnitsToFeet(ByVal FeetInput As Double) As Double
        Dim myUnits As Units = MyDoc.GetUnits
        Dim myDisplayUnit As DisplayUnitType = myUnits.GetFormatOptions(UnitType.UT_Length).DisplayUnits

        Select Case myDisplayUnit

            Case DisplayUnitType.DUT_MILLIMETERS
                Return FeetInput / 304.8

            Case DisplayUnitType.DUT_CENTIMETERS
                Return FeetInput / 30.48

            Case DisplayUnitType.DUT_DECIMETERS
                Return FeetInput / 3.048

            Case DisplayUnitType.DUT_METERS
                Return FeetInput / 0.3048

            Case DisplayUnitType.DUT_METERS_CENTIMETERS
                Return FeetInput / 0.3048

            Case DisplayUnitType.DUT_DECIMAL_FEET
                Return FeetInput

            Case DisplayUnitType.DUT_FEET_FRACTIONAL_INCHES
                Return FeetInput

            Case DisplayUnitType.DUT_FRACTIONAL_INCHES
                Return FeetInput / 12

            Case DisplayUnitType.DUT_DECIMAL_INCHES
                Return FeetInput / 12

            Case Else
                Return FeetInput
        End Select
    End Function

    ''' <summary>
    ''' Fills the linked-model combo with the central name of each document linked to MyDoc.
    ''' RefreshLinkedViewsLists later resolves the selected name back to a document.
    ''' </summary>
    Private Sub RefreshLinkedDocumentLists()
        Dim myLinkedDocuments As DocumentSet = GetLinkedDocuments(MyDoc)
        ' Old entries are removed first so that names are not listed twice after a repeat call.
        LinkedModelComboBox.Items.Clear()
        For Each myLinkedDocument As Document In myLinkedDocuments
            LinkedModelComboBox.Items.Add(GetDocCentralName(myLinkedDocument))
        Next
    End Sub

#End Region

End Class
