Option Strict On
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Windows.Forms
Imports System.Linq

Partial Public Class PLink
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Entering tab 1 rebuilds both candidate lists. It first takes parameters from the links
    ''' selected in the table, then adds either the match combo box entries or the parameters of the
    ''' picked elements. Entries are added only when non-empty and not already listed.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        If TabControl1.SelectedIndex = 1 Then
            GroupBox3.Visible = True
            'get actively selected elements from ElementMapsDataGrid
            'sort out which items were selected from the datagrid
            'first, for selected cells, turn that row on for finding element params
            For Each MapCell As DataGridViewCell In ElementMapsDataGrid.SelectedCells
                ' Selecting the whole row of every selected cell turns a cell selection into a row
                ' selection. Each row then appears once in SelectedRows, however many of its cells
                ' were picked.
                ElementMapsDataGrid.Rows.Item(MapCell.RowIndex).Selected = True
            Next
            Dim SelectedElementMaps As New List(Of ElementMap)
            'ensure uniqueness in selection
            For Each MapRow As DataGridViewRow In ElementMapsDataGrid.SelectedRows
                Dim SelectedElementMap As ElementMap = GetElementMapFromSelectedDataGridRow(MapRow)
                ' Rows that yield no SourceUniqueID contribute nothing, so the lookup below is
                ' called only with real links.
                If Not SelectedElementMap.SourceUniqueID Is Nothing Then
                    SelectedElementMaps.Add(SelectedElementMap)
                End If
            Next

            Element1ListBox.Items.Clear()
            If SelectedElementMaps.Count > 0 Then
                ' GetListOfPropertiesAndParametersFromElementMap returns a String array of names
                ' read from the source side of the given maps. The list was just cleared, so this
                ' forms the base list.
                Element1ListBox.Items.AddRange(GetListOfPropertiesAndParametersFromElementMap(SelectedElementMaps, "Source", False, New List(Of Element)))
            End If
            ' In match mode the extra candidates are the entries of the source parameter combo
            ' box. Otherwise they are read from the picked source element.
            If CreateByMatchRadioButton.Checked Then
                For Each item As String In Elem1ParameterComboBox.Items
                    If item <> "" Then
                        If Not Element1ListBox.Items.Contains(item) Then
                            Element1ListBox.Items.Add(item)
                        End If
                    End If
                Next
            Else 'add params scanned from picked element
                ' Both the Nothing test and the empty test must pass before the picked source is
                ' queried. This covers a cleared pick as well as one never made.
                If Not PickedElementsElementMapVariable.SourceUniqueID Is Nothing Then
                    If PickedElementsElementMapVariable.SourceUniqueID <> "" Then
                        Dim Link1List As New List(Of ElementMap)
                        Link1List.Add(PickedElementsElementMapVariable)
                        'add specific elements picked
                        Dim Link1ElementParamList() As String
                        Link1ElementParamList = GetListOfPropertiesAndParametersFromElementMap(Link1List, "Source", False, New List(Of Element))
                        For Each item As String In Link1ElementParamList
                            If item <> "" Then
                                If Not Element1ListBox.Items.Contains(item) Then
                                    Element1ListBox.Items.Add(item)
                                End If
                            End If
                        Next
                    End If
                End If
            End If


            ' The destination list is built the same way as the source list, except for the
            ' multiple-selection case below.
            Element2ListBox.Items.Clear()
            If SelectedElementMaps.Count > 0 Then
                Element2ListBox.Items.AddRange(GetListOfPropertiesAndParametersFromElementMap(SelectedElementMaps, "Destination", False, New List(Of Element)))
            End If
            If CreateByMatchRadioButton.Checked Then
                For Each item As String In Elem2ParameterCombobox.Items
                    If item <> "" Then
                        If Not Element2ListBox.Items.Contains(item) Then
                            Element2ListBox.Items.Add(item)
                        End If
                    End If
                Next
            Else 'add params scanned from picked element
                ' With the multiple-selection marker set, destination parameters are gathered from
                ' every picked map that has a non-empty DestinationUniqueID. These are passed in
                ' one call, so the names come from all of those elements.
                If PickedElementsElementMapVariable.DestinationUniqueID = "<Multiple Elements Selected>" Then
                    Dim ElementMapsPicked As New List(Of ElementMap)
                    For Each thisitem As ElementMap In PickedListOfElementsElementMapVariable
                        If Not thisitem.DestinationUniqueID Is Nothing Then
                            If thisitem.DestinationUniqueID <> "" Then
                                ElementMapsPicked.Add(thisitem)
                            End If
                        End If
                    Next
                    Dim Link1ElementParamList() As String
                    Link1ElementParamList = GetListOfPropertiesAndParametersFromElementMap(ElementMapsPicked, "Destination", False, New List(Of Element))
                    For Each item As String In Link1ElementParamList
                        If item <> "" Then
                            If Not Element2ListBox.Items.Contains(item) Then
                                Element2ListBox.Items.Add(item)
                            End If
                        End If
                    Next
                Else
                    ' Single pick: only the one picked destination is queried, and only when it
                    ' has a unique ID.
                    If Not PickedElementsElementMapVariable.DestinationUniqueID Is Nothing Then
                        If PickedElementsElementMapVariable.DestinationUniqueID <> "" Then
                            Dim Link1List As New List(Of ElementMap)
                            Link1List.Add(PickedElementsElementMapVariable)
                            'add specific elements picked
                            Dim Link1ElementParamList() As String
                            Link1ElementParamList = GetListOfPropertiesAndParametersFromElementMap(Link1List, "Destination", False, New List(Of Element))
                            For Each item As String In Link1ElementParamList
                                If item <> "" Then
                                    If Not Element2ListBox.Items.Contains(item) Then
                                        Element2ListBox.Items.Add(item)
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
            End If


            ' Clearing the chosen pair means a pair left over from an earlier visit to the tab
            ' cannot be added by mistake.
            Link1TextBox.Text = ""
            Link2TextBox.Text = ""
        ElseIf TabControl1.SelectedIndex = 0 Then 'tables tab
            ' Leaving tab 1 hides the group box that is only used there.
            GroupBox3.Visible = False
        ElseIf TabControl1.SelectedIndex = 2 Then
            GroupBox3.Visible = False
            ' Tab 2 reloads rule names every time it is opened, so renamed or added rules appear.
            RefreshRuleList()
        End If


    End Sub

    ''' <summary>
    ''' Refills the rule list box from AllMatchElementRules, then updates the rule detail fields
    ''' through RefreshMatchDisplayFields.
    ''' </summary>
    Private Sub RefreshRuleList()
        RuleNameListBox.Items.Clear()
        For Each thisrule As MatchElementsRule In AllMatchElementRules
            ' Rules with an empty name are kept in the list but not shown.
            If thisrule.RuleName <> "" Then
                RuleNameListBox.Items.Add(thisrule.RuleName)
            End If
        Next
        RefreshMatchDisplayFields()
    End Sub

    ''' <summary>
    ''' Clicking a candidate copies it into the pair text box. The add button reads the pair from
    ''' these boxes, not from the lists.
    ''' </summary>
    Private Sub Element1ListBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Element1ListBox.SelectedIndexChanged
        If Element1ListBox.SelectedItem IsNot Nothing Then
            Link1TextBox.Text = Element1ListBox.SelectedItem.ToString
        End If
    End Sub
    Private Sub Element2ListBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Element2ListBox.SelectedIndexChanged
        If Element2ListBox.SelectedItem IsNot Nothing Then
            Link2TextBox.Text = Element2ListBox.SelectedItem.ToString
        End If
    End Sub
    ''' <summary>
    ''' Adds one pair, from Link1TextBox and Link2TextBox, to the set named in
    ''' CurrentParamSetComboBox. It needs both names and a set name. Only on a new pair does it
    ''' save, redraw the set grid and refresh the link table.
    ''' </summary>
    Private Sub AddParamsToSetButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddParamsToSetButton.Click
        'add selected parameters to the current parameter map
        'load from table
        If Link1TextBox.Text = "" Or Link2TextBox.Text = "" Then
            MsgBox("Please select parameters first.", , "Select Parameters")
            Exit Sub
        End If
        If CurrentParamSetComboBox.Text = "" Then
            MsgBox("Please select a parameter set first.", , "Select Parameter Set")
            Exit Sub
        End If

        ' A pair is identified by its two parameter names plus the set name. For example,
        ' "Mark"/"Comments" in set "Default" is one entry, and the same names in another set are a
        ' separate entry.
        Dim ParamMap As New ParameterMap
        ParamMap.Element1ParameterName = Link1TextBox.Text
        ParamMap.Element2ParameterName = Link2TextBox.Text
        ParamMap.MapName = CurrentParamSetComboBox.Text
        ' List.Contains uses the type's equality. A pair already present only raises the "Map
        ' already exists" message, and nothing is saved or redrawn.
        If Not AllParameterMaps.Contains(ParamMap) Then
            AllParameterMaps.Add(ParamMap)
            'update params grid with params from current set
            WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)
            'refresh grid for new data
            ParametersInSetDataGridView.Rows.Clear()
            For Each item As ParameterMap In AllParameterMaps
                If item.MapName = CurrentParamSetComboBox.Text Then
                    ' Entries with no Element1ParameterName belong to the set but are never drawn
                    ' as rows.
                    If Not item.Element1ParameterName Is Nothing Then
                        If item.Element1ParameterName <> "" Then
                            ParametersInSetDataGridView.Rows.Add(item.Element1ParameterName, item.Element2ParameterName)
                        End If
                    End If
                End If
            Next
            'display notice that there are no params
            If ParametersInSetDataGridView.Rows.Count = 0 Then
                EmptySetLabel.Visible = True
            Else
                EmptySetLabel.Visible = False
            End If
            'update view and commit
            If Not ElementMapsDataGrid.CurrentCell Is Nothing Then
                ' The link table is redrawn with the map of the row holding the current cell, as
                ' read back from that row.
                TransferMapsToDataGrid(False, GetElementMapFromSelectedDataGridRow(ElementMapsDataGrid.Rows.Item(ElementMapsDataGrid.CurrentCell.RowIndex)), False)
            Else
                ' With no current cell, an unassigned ElementMap variable is passed instead of a
                ' row's map.
                Dim DummyMap As ElementMap
                TransferMapsToDataGrid(False, DummyMap, False)
            End If
        Else
            MsgBox("Map already exists.", , "Map Exists")
        End If
    End Sub
    ''' <summary>
    ''' Redraws the set grid for the newly chosen set name. Only entries whose MapName equals the
    ''' combo box text and that have a non-empty first parameter name are shown.
    ''' </summary>
    Private Sub CurrentParamSetComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CurrentParamSetComboBox.SelectedIndexChanged
        ParametersInSetDataGridView.Rows.Clear()
        For Each item As ParameterMap In AllParameterMaps
            If item.MapName = CurrentParamSetComboBox.Text Then
                If Not item.Element1ParameterName Is Nothing Then
                    If item.Element1ParameterName <> "" Then
                        ParametersInSetDataGridView.Rows.Add(item.Element1ParameterName, item.Element2ParameterName)
                    End If
                End If
            End If
        Next
        If ParametersInSetDataGridView.Rows.Count = 0 Then
            EmptySetLabel.Visible = True
        Else
            EmptySetLabel.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Removes the pairs in the selected rows of the set grid from AllParameterMaps. It then
    ''' redraws the grid for the current set, saves, and refreshes the link table.
    ''' </summary>
    Private Sub RemoveParamRowsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveParamRowsButton.Click
        'sort out which items were selected from the datagrid
        'sort out which items were selected from the datagrid
        'first, for selected cells, turn that row on for finding element params
        For Each SetCell As DataGridViewCell In ParametersInSetDataGridView.SelectedCells
            ' Promoting cells to whole rows lets a partly selected row count once in SelectedRows.
            ParametersInSetDataGridView.Rows.Item(SetCell.RowIndex).Selected = True
        Next
        'ensure uniqueness in selection
        For Each SetRow As DataGridViewRow In ParametersInSetDataGridView.SelectedRows
            Dim ParameterMapToRemove As ParameterMap = GetParameterMapFromSelectedDataGridRow(SetRow)
            ' List.Remove drops the first equal entry and does nothing when none is found. The
            ' grid is cleared only after this loop, because clearing it first would empty
            ' SelectedRows.
            AllParameterMaps.Remove(ParameterMapToRemove)
        Next
        ' The grid is rebuilt from the list rather than by deleting rows, so what it shows always
        ' matches AllParameterMaps.
        ParametersInSetDataGridView.Rows.Clear()
        For Each thismap As ParameterMap In AllParameterMaps
            If thismap.MapName = CurrentParamSetComboBox.Text Then
                If Not thismap.Element1ParameterName Is Nothing Then
                    If thismap.Element1ParameterName <> "" Then
                        ParametersInSetDataGridView.Rows.Add(thismap.Element1ParameterName, thismap.Element2ParameterName)
                    End If
                End If
            End If
        Next
        'display notice that there are no params
        If ParametersInSetDataGridView.Rows.Count = 0 Then
            EmptySetLabel.Visible = True
        Else
            EmptySetLabel.Visible = False
        End If
        ' Saving happens after the list change, so the written data holds the removals.
        WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)
        If Not ElementMapsDataGrid.CurrentCell Is Nothing Then
            TransferMapsToDataGrid(False, GetElementMapFromSelectedDataGridRow(ElementMapsDataGrid.Rows.Item(ElementMapsDataGrid.CurrentCell.RowIndex)), False)
        Else
            Dim DummyMap As ElementMap
            TransferMapsToDataGrid(False, DummyMap, False)
        End If
    End Sub
    ''' <summary>
    ''' Assigns the current set to every selected link, with the link's source as Element1. For set
    ''' "Default", the source gets "Default-[Element1]" and the destination gets
    ''' "Default-[Element2]".
    ''' </summary>
    Private Sub AddElement1ParametersToSourceButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddElement1ParametersToSourceButton.Click

        'sort out which items were selected from the datagrid
        'first, for selected cells, turn that row on for finding element params
        For Each MapCell As DataGridViewCell In ElementMapsDataGrid.SelectedCells
            ' Same cell-to-row promotion as on the tabs, so each selected link is handled once.
            ElementMapsDataGrid.Rows.Item(MapCell.RowIndex).Selected = True
        Next
        'ensure uniqueness in selection
        For Each MapRow As DataGridViewRow In ElementMapsDataGrid.SelectedRows
            Dim SelectedElementMap As ElementMap = GetElementMapFromSelectedDataGridRow(MapRow)
            ' Rows without a SourceUniqueID are skipped.
            If SelectedElementMap.SourceUniqueID Is Nothing Then
                'don't add it
            Else
                ' Remove runs before the set names change, so it searches for the map as read from
                ' the row. The edited map is then appended to the end of the list.
                AllElementMaps.Remove(SelectedElementMap)
                ' No check is made for an empty set box here. An empty box yields "-[Element1]"
                ' and "-[Element2]".
                SelectedElementMap.SourceParameterSet = CurrentParamSetComboBox.Text & "-" & "[Element1]"
                SelectedElementMap.DestinationParameterSet = CurrentParamSetComboBox.Text & "-" & "[Element2]"
                AllElementMaps.Add(SelectedElementMap)
            End If
        Next
        WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)
        If Not ElementMapsDataGrid.CurrentCell Is Nothing Then
            TransferMapsToDataGrid(False, GetElementMapFromSelectedDataGridRow(ElementMapsDataGrid.Rows.Item(ElementMapsDataGrid.CurrentCell.RowIndex)), False)
        Else
            Dim DummyMap As ElementMap
            TransferMapsToDataGrid(False, DummyMap, False)
        End If
    End Sub

    ''' <summary>
    ''' Mirror of the Element1 handler. The source side gets "&lt;set&gt;-[Element2]" and the
    ''' destination gets "&lt;set&gt;-[Element1]", so the set's second-column names apply to the
    ''' source.
    ''' </summary>
    Private Sub AddElement2ParametersToDestinationButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddElement2ParametersToDestinationButton.Click
        'sort out which items were selected from the datagrid
        'first, for selected cells, turn that row on for finding element params
        For Each MapCell As DataGridViewCell In ElementMapsDataGrid.SelectedCells
            ElementMapsDataGrid.Rows.Item(MapCell.RowIndex).Selected = True
        Next
        'ensure uniqueness in selection
        For Each MapRow As DataGridViewRow In ElementMapsDataGrid.SelectedRows
            Dim SelectedElementMap As ElementMap = GetElementMapFromSelectedDataGridRow(MapRow)
            If SelectedElementMap.SourceUniqueID Is Nothing Then
                'don't add it
            Else
                AllElementMaps.Remove(SelectedElementMap)
                ' The rename handler reads this orientation back by testing the source set text
                ' for "Element1".
                SelectedElementMap.SourceParameterSet = CurrentParamSetComboBox.Text & "-" & "[Element2]"
                SelectedElementMap.DestinationParameterSet = CurrentParamSetComboBox.Text & "-" & "[Element1]"
                AllElementMaps.Add(SelectedElementMap)
            End If
        Next
        WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)
        If Not ElementMapsDataGrid.CurrentCell Is Nothing Then
            TransferMapsToDataGrid(False, GetElementMapFromSelectedDataGridRow(ElementMapsDataGrid.Rows.Item(ElementMapsDataGrid.CurrentCell.RowIndex)), False)
        Else
            Dim DummyMap As ElementMap
            TransferMapsToDataGrid(False, DummyMap, False)
        End If
    End Sub
    ''' <summary>
    ''' After a Yes/No confirmation, deletes every pair whose MapName equals the current set. It
    ''' then refreshes the set combo boxes, selects "Default", saves and refreshes the link table.
    ''' </summary>
    Private Sub DeleteParamSetButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteParamSetButton.Click
        'delete all parameter maps currently with current parameter set name
        'add confirm message box
        Dim result As DialogResult
        ' Answering No leaves every list and the saved data unchanged.
        result = MessageBox.Show("Are you sure you want to delete all parameter maps in the current parameter set?", _
                                     "Confirm Delete", _
                                     MessageBoxButtons.YesNo, _
                                     MessageBoxIcon.Question)
        If result = System.Windows.Forms.DialogResult.No Then
            Exit Sub
        End If


        'this can't delete, because it screws up the 'for each' loop
        'rather, build a list, then delete them afterwards
        Dim ParamsToRemove As New List(Of ParameterMap)
        ' Equality is by MapName only, so every pair of the set is collected, including ones with
        ' no parameter names.
        For Each thisparammap As ParameterMap In AllParameterMaps
            If thisparammap.MapName = CurrentParamSetComboBox.Text Then
                ParamsToRemove.Add(thisparammap)
            End If
        Next
        'now remove those listed for removal
        For Each ParamToRemove As ParameterMap In ParamsToRemove
            AllParameterMaps.Remove(ParamToRemove)
        Next

        'refresh choices, go back to "Defaut"
        RefreshParameterMapComboBoxesFromMap()
        ' Element maps are not touched in this handler, so links that name the deleted set keep
        ' that set text.
        CurrentParamSetComboBox.Text = "Default"

        ' Saving follows the combo box refresh, after both lists are final.
        WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)
        If Not ElementMapsDataGrid.CurrentCell Is Nothing Then
            TransferMapsToDataGrid(False, GetElementMapFromSelectedDataGridRow(ElementMapsDataGrid.Rows.Item(ElementMapsDataGrid.CurrentCell.RowIndex)), False)
        Else
            Dim DummyMap As ElementMap
            TransferMapsToDataGrid(False, DummyMap, False)
        End If
    End Sub
    ''' <summary>
    ''' Renames the current set in both lists. Pairs get the new MapName, and links whose set text
    ''' begins with the old name get the new name with their Element1/Element2 orientation kept. It
    ''' then refreshes the combo boxes, selects the new name, saves and refreshes the table.
    ''' </summary>
    Private Sub SaveAsNewSetButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsNewSetButton.Click
        'do proper rename
        'the name of the current paramset will change
        'update all elementmaps and all parametermaps with current name with new name
        'create a new temporary parameter map list to load with renamed items
        Dim TempParameterMapList As New List(Of ParameterMap)
        Dim NewNameString As String = ""
        ' InputBox offers the current name. Cancel or an empty answer leaves everything unchanged.
        NewNameString = InputBox("New Parameter Set Name:", "Rename Parameter Set", CurrentParamSetComboBox.Text)
        If NewNameString = "" Then
            Exit Sub
        End If
        ' CurrentParamSetComboBox.Text still holds the old name throughout both loops and is
        ' changed only afterwards. If the new name is already used, the two sets merge into one.
        For Each thisparamap As ParameterMap In AllParameterMaps
            'rename those with the same name as the current parameter set
            If thisparamap.MapName = CurrentParamSetComboBox.Text Then
                ' Pairs of other sets pass through unchanged, but every entry is copied into the
                ' new list.
                thisparamap.MapName = NewNameString
            End If
            ' The rebuilt list, renamed and unchanged entries alike, replaces AllParameterMaps
            ' after the loop.
            TempParameterMapList.Add(thisparamap)
        Next
        'overwrite the global parameter map list with the renamed items
        AllParameterMaps = TempParameterMapList

        'do the same for elementmaps sourceparameterset and destinationparamterset where 
        'the nameof the current parameter set was in the string
        Dim TempElementMapsList As New List(Of ElementMap)
        ' Links with no SourceParameterSet are carried over unchanged.
        For Each thiselementmap As ElementMap In AllElementMaps
            If thiselementmap.SourceParameterSet Is Nothing = False Then
                'splitString will be array of text before and after the two separating minus symbols
                Dim SubStrings() As String = thiselementmap.SourceParameterSet.Split(New [Char]() {"-"c})
                Dim ElementMapSetString As String = If(thiselementmap.SourceParameterSet.LastIndexOf("-"c) >= 0, thiselementmap.SourceParameterSet.Substring(0, thiselementmap.SourceParameterSet.LastIndexOf("-"c)), SubStrings(0))
                If ElementMapSetString = CurrentParamSetComboBox.Text Then
                    ' Orientation is kept. "Old-[Element1]" becomes
                    ' "New-[Element1]"/"New-[Element2]", and "Old-[Element2]" becomes
                    ' "New-[Element2]"/"New-[Element1]".
                    If thiselementmap.SourceParameterSet.Contains("Element1") Then 'element1 is the source
                        thiselementmap.SourceParameterSet = NewNameString & "-" & "[Element1]"
                        thiselementmap.DestinationParameterSet = NewNameString & "-" & "[Element2]"
                    Else
                        thiselementmap.SourceParameterSet = NewNameString & "-" & "[Element2]"
                        thiselementmap.DestinationParameterSet = NewNameString & "-" & "[Element1]"
                    End If
                End If
            End If
            ' Every link is copied to the new list, renamed or not, and that list then replaces
            ' AllElementMaps.
            TempElementMapsList.Add(thiselementmap)
        Next
        'overwrite the global elementmaps list with the renamed items
        AllElementMaps = TempElementMapsList
        'update comboboxes
        RefreshParameterMapComboBoxesFromMap()
        'set current combobox to renamed item, which should be the currently selected one

        CurrentParamSetComboBox.Text = NewNameString
        ' Saving follows the combo box update, so the saved sets and the visible set name agree.
        WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)
        If Not ElementMapsDataGrid.CurrentCell Is Nothing Then
            TransferMapsToDataGrid(False, GetElementMapFromSelectedDataGridRow(ElementMapsDataGrid.Rows.Item(ElementMapsDataGrid.CurrentCell.RowIndex)), False)
        Else
            Dim DummyMap As ElementMap
            TransferMapsToDataGrid(False, DummyMap, False)
        End If
    End Sub
    ''' <summary>
    ''' Creates links from the current pick and assigns the current set. It has two modes: one
    ''' source with several picked destinations, or a single source and destination pair. After a
    ''' successful add it saves, clears the pick and rebuilds the sort list.
    ''' </summary>
    Private Sub AddPairAndAssignSetButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddPairAndAssignSetButton.Click
        'if single link mode, same as before
        'if multiple elements selected, assign every element in picked list to this mode
        If PickedElementsElementMapVariable.DestinationUniqueID = "<Multiple Elements Selected>" Then
            'create single elementmap for 1st element picked with assigned parameter names
            Dim SingleElementSourceMap As New ElementMap
            ' Multiple-destination mode. A template map is filled from the picked source, and its
            ' source fields, sort key and set names are then copied onto each picked destination
            ' map.
            Dim ThisGeneralTools As New GeneralTools

            ' Without a picked source the handler stops with a message, and no destination is
            ' changed.
            If Not PickedElementsElementMapVariable.SourceUniqueID Is Nothing Then
                SingleElementSourceMap.ShowParameters = "+"
                SingleElementSourceMap.SourceUniqueID = PickedElementsElementMapVariable.SourceUniqueID
                SingleElementSourceMap.SourceDocumentName = PickedElementsElementMapVariable.SourceDocumentName
                SingleElementSourceMap.SourceID = PickedElementsElementMapVariable.SourceID
                ' The source document is found from the stored document name. Revit's
                ' Document.GetElement then loads the element by its unique ID string.
                Dim SourceDoc As Document = GetDocumentFromDocumentName(SingleElementSourceMap.SourceDocumentName)
                Dim SourceElement As Element = SourceDoc.GetElement(SingleElementSourceMap.SourceUniqueID)
                'by default, sorting parameter is source parameter
                Dim SortingParam1 As String
                ' With a sort parameter chosen, the sort key starts with that parameter's value on
                ' the source element. Otherwise it starts with the text shown for the picked
                ' source.
                If SortParametersComboBox.Text <> "" Then
                    SortingParam1 = ThisGeneralTools.GetParameterOrPropertyValue(SourceElement, SortParametersComboBox.Text, SourceDoc, "Either")
                Else
                    SortingParam1 = SelectedElement1TextBox.Text
                End If

                ' Key = sort value & "_" & SourceUniqueID & DestinationID. The template's
                ' DestinationID is never assigned here, so all destinations share one key built
                ' from the source.
                SingleElementSourceMap.SortingParameter = SortingParam1 & "_" & SingleElementSourceMap.SourceUniqueID & SingleElementSourceMap.DestinationID
                ' With an empty set box, the set names stay as the new map holds them, and those
                ' values are copied to the destinations.
                If CurrentParamSetComboBox.Text <> "" Then
                    'parameter set assigned to this element without a destination link yet has to be different, indicate which element is the link source
                    'this is just for assigning to first element in a SingleElementSourceMap. The set name will be appended with "-[Element1]" to indicate that is the source element of that set
                    SingleElementSourceMap.SourceParameterSet = CurrentParamSetComboBox.Text & "-" & "[Element1]"
                    SingleElementSourceMap.DestinationParameterSet = CurrentParamSetComboBox.Text & "-" & "[Element2]"
                End If
            Else
                MsgBox("Select source element first.", , "Select Elements")
                Exit Sub
            End If

            'apply same params to and add all picked elements to list as destinations
            For Each DestinationElementMAP As ElementMap In PickedListOfElementsElementMapVariable
                'in this case, we don't want to set the destination parameters yet
                'just set the sorting parameter and graph parameters
                'when the link is created, the destination will get ATTACHED PARAMETER SET (not formatted destination parameters
                ' just like any other element in the picked list
                If Not DestinationElementMAP.DestinationUniqueID Is Nothing Then
                    ' Only maps that have a DestinationUniqueID receive the source data. Others in
                    ' the picked list are left alone.
                    DestinationElementMAP.ShowParameters = SingleElementSourceMap.ShowParameters
                    DestinationElementMAP.SourceUniqueID = SingleElementSourceMap.SourceUniqueID
                    DestinationElementMAP.SourceID = SingleElementSourceMap.SourceID
                    DestinationElementMAP.SourceParameterSet = SingleElementSourceMap.SourceParameterSet
                    DestinationElementMAP.SourceDocumentName = SingleElementSourceMap.SourceDocumentName
                    DestinationElementMAP.SortingParameter = SingleElementSourceMap.SortingParameter
                    DestinationElementMAP.DestinationParameterSet = SingleElementSourceMap.DestinationParameterSet
                    'check that it's not already in the list of all maps
                    If Not AllElementMaps.Contains(DestinationElementMAP) Then
                        ' Maps already in AllElementMaps, judged after the edits above, are not
                        ' added a second time.
                        AllElementMaps.Add(DestinationElementMAP)
                    End If
                End If
            Next

            'create and add elementmap to list
            TransferMapsToDataGrid(False, Nothing, True)
            ' The table is refreshed before saving, and both happen once for the whole batch.
            WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)
            ' Clearing both IDs also removes the multiple-selection marker. The next click
            ' therefore takes single mode and stops at "Select elements first" until something is
            ' picked again.
            PickedElementsElementMapVariable.DestinationUniqueID = Nothing
            PickedElementsElementMapVariable.SourceUniqueID = Nothing
            SelectedElement1TextBox.Text = ""
            SelectedElem2TextBox.Text = ""
            ' The typed sort name is saved, the list is refilled from the source parameters of all
            ' links including the new ones, and the name is put back.
            DoneInitializing = False
            Dim CurrentSortingParam As String = SortParametersComboBox.Text
            SortParametersComboBox.Items.Clear()
            SortParametersComboBox.Items.AddRange(GetListOfPropertiesAndParametersFromElementMap(AllElementMaps, "Source", False, New List(Of Element)))
            SortParametersComboBox.Text = CurrentSortingParam
            DoneInitializing = True

        Else
            'create params for elementmap to add
            PickedElementsElementMapVariable.ShowParameters = "+"
            ' Provisional key from the shown source text. It is replaced on the next branch
            ' whenever the link goes ahead.
            PickedElementsElementMapVariable.SortingParameter = SelectedElement1TextBox.Text & "_" & PickedElementsElementMapVariable.SourceUniqueID & PickedElementsElementMapVariable.DestinationID
            Dim ThisGeneralTools As New GeneralTools
            Dim SortingParam2 As String

            ' Both IDs must be present. Otherwise the handler shows a message and nothing is added
            ' or saved.
            If Not PickedElementsElementMapVariable.SourceUniqueID Is Nothing And Not PickedElementsElementMapVariable.DestinationUniqueID Is Nothing Then
                Dim SourceDoc As Document = GetDocumentFromDocumentName(PickedElementsElementMapVariable.SourceDocumentName)
                Dim SourceElement As Element = SourceDoc.GetElement(PickedElementsElementMapVariable.SourceUniqueID)
                'by default, sorting parameter is source parameter
                If SortParametersComboBox.Text <> "" Then
                    SortingParam2 = ThisGeneralTools.GetParameterOrPropertyValue(SourceElement, SortParametersComboBox.Text, SourceDoc, "Either")
                Else
                    SortingParam2 = SelectedElement1TextBox.Text
                End If

                ' Example: sort value "L2", SourceUniqueID "u7" and DestinationID "315" give
                ' "L2_u7315", so links sort first by the chosen value.
                PickedElementsElementMapVariable.SortingParameter = SortingParam2 & "_" & PickedElementsElementMapVariable.SourceUniqueID & PickedElementsElementMapVariable.DestinationID
                If CurrentParamSetComboBox.Text <> "" Then
                    'make this look different from when it's assigned only to the destination
                    PickedElementsElementMapVariable.SourceParameterSet = CurrentParamSetComboBox.Text & "-" & "[Element1]"
                    PickedElementsElementMapVariable.DestinationParameterSet = CurrentParamSetComboBox.Text & "-" & "[Element2]"
                End If
            Else
                MsgBox("Select elements first.", , "Select Elements")
                Exit Sub
            End If
            ' A duplicate link is rejected with a message, and the pick and text boxes are kept.
            If Not AllElementMaps.Contains(PickedElementsElementMapVariable) Then
                AllElementMaps.Add(PickedElementsElementMapVariable)
                'create and add elementmap to list
                TransferMapsToDataGrid(False, Nothing, True)
                WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)
                ' The pick is cleared only after the map has been added and saved, so a failed add
                ' can be retried with the same elements.
                PickedElementsElementMapVariable.DestinationUniqueID = Nothing
                PickedElementsElementMapVariable.SourceUniqueID = Nothing
                SelectedElement1TextBox.Text = ""
                SelectedElem2TextBox.Text = ""
                'refresh Params for sorting to incorporate any newly added
                DoneInitializing = False
                ' As in multiple mode, the sort list is rebuilt from every link's source
                ' parameters, and the user's chosen sort name is restored.
                Dim CurrentSortingParam As String = SortParametersComboBox.Text
                SortParametersComboBox.Items.Clear()
                SortParametersComboBox.Items.AddRange(GetListOfPropertiesAndParametersFromElementMap(AllElementMaps, "Source", False, New List(Of Element)))
                SortParametersComboBox.Text = CurrentSortingParam
                DoneInitializing = True
            Else
                ' No state changes on a duplicate: nothing is saved and the table is not
                ' refreshed.
                MsgBox("Link already exists.", , "Link Exists")
            End If

        End If

    End Sub

End Class
