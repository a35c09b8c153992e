Option Explicit On

Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.IO

Partial Public Class PLink
    Inherits System.Windows.Forms.Form

    Private HasCancelled As Boolean = False
    Private FilteredElement1List As New List(Of Element)
    Private FilteredElement2List As New List(Of Element)
    Private Parameter1ValueListMap As New List(Of ElementMap)
    Private Parameter2ValueListMap As New List(Of ElementMap)

    Private SPFilesListFromTemplate As IList(Of String) = New List(Of String)
    Private SPFilesListFromCurrentSession As IList(Of String) = New List(Of String)
    Private CurrentTemplateList As IList(Of String) = New List(Of String)

    ''' <summary>
    ''' Working list of parameter pairs, grouped into sets by MapName; it fills the parameter-set
    ''' combo box and drives reading and writing values between linked elements.
    ''' </summary>
    Private AllParameterMaps As New List(Of ParameterMap)
    ''' <summary>
    ''' Working list of element links; a grid row is matched back to its entry through the unique
    ''' IDs held in cells 8 and 9.
    ''' </summary>
    Private AllElementMaps As New List(Of ElementMap)

    ''' <summary>
    ''' Each Orig list is refilled item by item from the loaded list instead of pointing at the same
    ''' list object, so adding or removing entries in the working list leaves its membership
    ''' unchanged.
    ''' </summary>
    Private OrigParameterMaps As New List(Of ParameterMap)
    Private OrigElementMaps As New List(Of ElementMap)

    Private AllMatchElementRules As New List(Of MatchElementsRule)
    Private OrigMatchElementRules As New List(Of MatchElementsRule)

    Private PickedListOfElementsElementMapVariable As New List(Of ElementMap)
    ''' <summary>
    ''' Filled in the constructor from a two-element selection, before the controls exist, and read
    ''' in Load to fill the two selected-element text boxes.
    ''' </summary>
    Private PickedElementsElementMapVariable As New ElementMap


    ''' <summary>
    ''' Order matters: the selection is read first, then the controls are built, access is gated,
    ''' the saved file is loaded, the grid and combo boxes are filled from it, the model lists and
    ''' tree views are set up, and DoneInitializing is set last.
    ''' </summary>
    Public Sub New(ByVal RevitData As ExternalCommandData, ByVal messageString As String)

        revit = RevitData
        MyApp = revit.Application
        MyUIDoc = MyApp.ActiveUIDocument
        MyDoc = MyApp.ActiveUIDocument.Document

        ''USE PICKED ELEMENTS
        Dim selectionIds As ICollection(Of ElementId) = MyUIDoc.Selection.GetElementIds
        ' Only a selection of exactly two elements is used. The first ID the collection yields
        ' becomes the source and the second the destination, and both are tagged with the active
        ' document's central name.
        If selectionIds.Count = 2 Then

            Dim GenTools As New GeneralTools

            Dim count As Integer = 1
            For Each selectedId As ElementId In selectionIds

                Dim selectedElement As Element = MyDoc.GetElement(selectedId)

                ' count starts at 1, so the first pass fills the source fields and the second pass
                ' fills the destination fields.
                If count = 1 Then
                    Me.PickedElementsElementMapVariable.SourceUniqueID = selectedElement.UniqueId.ToString
                    Me.PickedElementsElementMapVariable.SourceID = selectedElement.Id.ToString
                    Me.PickedElementsElementMapVariable.SourceDocumentName = GetDocCentralName(MyDoc)
                ElseIf count = 2 Then
                    Me.PickedElementsElementMapVariable.DestinationUniqueID = selectedElement.UniqueId.ToString
                    Me.PickedElementsElementMapVariable.DestinationID = selectedElement.Id.ToString
                    Me.PickedElementsElementMapVariable.DestinationDocumentName = GetDocCentralName(MyDoc)
                Else
                    Exit For
                End If

                count += 1

            Next

        End If


        InitializeComponent()

        ' Unless the user's domain name contains a fixed text or messageString contains
        ' "RFProjects", the tabs and group box are disabled and the unregistered label is shown.
        If ((System.Environment.UserDomainName.ToUpper.Contains("GARNETRA")) = False) AndAlso (messageString.Contains("RFProjects") = False) Then
            Me.TabControl1.Enabled = False
            Me.GroupBox3.Enabled = False
            Me.UnregisteredLabel.Visible = True
        End If

        MyDocsPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal)
        RFToolsFilesPath = MyDocsPath & "\RFTools Files\"
        My.Computer.FileSystem.CreateDirectory(RFToolsFilesPath)

        Dim plinkFilePath As String
        plinkFilePath = GetPLinkFilePath()

        Dim ElemListandParamSetAndMatchRules As List(Of Object)
        ' The result is either Nothing or a list whose items 0, 1 and 2 hold the parameter maps,
        ' element maps and match rules, and each of those items can be Nothing on its own.
        ElemListandParamSetAndMatchRules = ReadElementAndParameterMapsFromTextFile(plinkFilePath)

        Dim DiffTextFile As New FileInfo(plinkFilePath)
        Me.DateMapsFileLastModified = DiffTextFile.LastWriteTime

        If ElemListandParamSetAndMatchRules IsNot Nothing Then

            If ElemListandParamSetAndMatchRules.Item(0) IsNot Nothing Then
                Me.AllParameterMaps.Clear()
                ' Clear empties the old working list, and then the field is pointed at the list
                ' read from the file.
                Me.AllParameterMaps = DirectCast(ElemListandParamSetAndMatchRules.Item(0), List(Of ParameterMap))

                'TO TRACK CHANGES
                Me.OrigParameterMaps.Clear()
                For Each CurrentMap As ParameterMap In Me.AllParameterMaps
                    Me.OrigParameterMaps.Add(CurrentMap)
                Next
            End If

            If ElemListandParamSetAndMatchRules.Item(1) IsNot Nothing Then
                Me.AllElementMaps.Clear()
                Me.AllElementMaps = DirectCast(ElemListandParamSetAndMatchRules.Item(1), List(Of ElementMap))

                'TO TRACK CHANGES
                Me.OrigElementMaps.Clear()
                For Each CurrentMap As ElementMap In Me.AllElementMaps
                    Me.OrigElementMaps.Add(CurrentMap)
                Next
            End If

            If ElemListandParamSetAndMatchRules.Item(2) IsNot Nothing Then
                Me.AllMatchElementRules.Clear()
                Me.AllMatchElementRules = DirectCast(ElemListandParamSetAndMatchRules.Item(2), List(Of MatchElementsRule))

                'TO TRACK CHANGES
                Me.OrigMatchElementRules.Clear()
                For Each CurrentRule As MatchElementsRule In Me.AllMatchElementRules
                    Me.OrigMatchElementRules.Add(CurrentRule)
                Next
            End If
        End If

        ' These calls run only after all three lists are loaded, so the grid and the parameter-set
        ' combo box reflect the file's contents.
        AddLinksFromSavedRules()
        TransferMapsToDataGrid(False, Nothing, False)
        RefreshParameterMapComboBoxesFromMap()


        Me.SortParametersComboBox.Items.Clear()
        ' The sort choices come from the source side of every element link.
        Me.SortParametersComboBox.Items.AddRange(GetListOfPropertiesAndParametersFromElementMap(Me.AllElementMaps, "Source", False, New List(Of Element)))
        Me.SortParametersComboBox.Text = "[Category]->Family-Type"


        docs = MyApp.Application.Documents

        Me.Model1ComboBox.Items.Clear()
        Me.Model2ComboBox.Items.Clear()

        ' Other open documents are listed by file name. The active document is skipped here and
        ' added once under its central name below, so it is the last item and the one preselected
        ' in both combo boxes.
        For Each d As Document In docs
            If d.PathName <> Me.MyDoc.PathName Then
                Me.Model1ComboBox.Items.Add(Path.GetFileName(d.PathName))
                Me.Model2ComboBox.Items.Add(Path.GetFileName(d.PathName))
            End If
        Next

        Me.Model1ComboBox.Items.Add(GetDocCentralName(MyDoc))
        Me.Model2ComboBox.Items.Add(GetDocCentralName(MyDoc))

        Me.Model1ComboBox.Text = GetDocCentralName(MyDoc)

        Me.Model2ComboBox.Text = GetDocCentralName(MyDoc)

        RefreshTreeViewFromSelectedDocument(Me.TreeView1, MyDoc)

        Dim newTreeView2 As TreeNode
        ' TreeView2 gets clones of TreeView1's root nodes instead of being rebuilt from the
        ' document; each clone carries its own subtree, so the two trees can be expanded or
        ' changed independently.
        For Each oldTreeViewNode As TreeNode In Me.TreeView1.Nodes
            newTreeView2 = New TreeNode
            newTreeView2 = DirectCast(oldTreeViewNode.Clone(), TreeNode)
            Me.TreeView2.Nodes.Add(newTreeView2)
        Next


        ' Set only after every control above has been filled.
        Me.DoneInitializing = True


    End Sub

    Private Sub PLink_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Me.Show() ''THIS IS FOR FIRST CLICK ON BUTTON BUG

        ' Uses the same domain-name test as the constructor, without the message check: the help
        ' buttons are shown to any user outside that domain.
        If ((System.Environment.UserDomainName.ToUpper.Contains("GARNETRA")) = False) Then
            ViewUserGuideButton.Visible = True
            WatchVideoButton.Visible = True
        End If

        Try
            Dim RevitAppID As AddInId = MyApp.ActiveAddInId
            ' The updater ID combines the running add-in's ID with a fixed GUID. When it is
            ' registered, the button offers to disable updates; if anything throws, the button
            ' keeps its designer state.
            Dim RevitUpdaterID As UpdaterId = New UpdaterId(RevitAppID, New Guid("AA43510F-38CB-4980-844C-72174A674DFF"))

            If UpdaterRegistry.IsUpdaterRegistered(RevitUpdaterID) = True Then
                Me.ToggleAutoUpdatesButton.Text = "Disable Auto-Updates"
                Me.ToggleAutoUpdatesButton.BackColor = System.Drawing.Color.PaleGreen
            End If

        Catch ex As Exception
            Dim UpdaterStatus As String = ex.Message
        End Try

        Me.StatusCommandVariable = ""

        Dim GenTools As New GeneralTools
        ' SourceUniqueID is set only when the constructor found exactly two selected elements. The
        ' document is looked up by name, and the lookup falls back to the active document.
        If Me.PickedElementsElementMapVariable.SourceUniqueID IsNot Nothing Then
            Dim DocToLookIn As Document = GetDocumentFromDocumentName(Me.PickedElementsElementMapVariable.SourceDocumentName)
            Dim FirstElement As Element = DocToLookIn.GetElement(Me.PickedElementsElementMapVariable.SourceUniqueID)
            Dim FamilyNameTypeString As String = GenTools.GetFamilyNameAndTypeString(FirstElement, DocToLookIn)

            Me.SelectedElement1TextBox.Text = FamilyNameTypeString
        End If

        If Me.PickedElementsElementMapVariable.DestinationUniqueID IsNot Nothing Then

            ' This marker text is shown as it is, with no element lookup.
            If Me.PickedElementsElementMapVariable.DestinationUniqueID = "<Multiple Elements Selected>" Then

                Me.SelectedElem2TextBox.Text = "<Multiple Elements Selected>"

            Else

                Dim DocToLookIn As Document = GetDocumentFromDocumentName(Me.PickedElementsElementMapVariable.DestinationDocumentName)
                Dim SecondElement As Element = DocToLookIn.GetElement(Me.PickedElementsElementMapVariable.DestinationUniqueID)
                Dim FamilyNameTypeString As String = GenTools.GetFamilyNameAndTypeString(SecondElement, DocToLookIn)

                Me.SelectedElem2TextBox.Text = FamilyNameTypeString

            End If

        End If

    End Sub

    ''' <summary>
    ''' Builds the set list from distinct map names and then adds "Default" and an empty entry if
    ''' they are missing. Example: maps named A, A and B give A, B, Default and "", with Default
    ''' selected.
    ''' </summary>
    Private Sub RefreshParameterMapComboBoxesFromMap()
        Me.CurrentParamSetComboBox.Items.Clear()
        For Each ParamMap As ParameterMap In Me.AllParameterMaps
            If Me.CurrentParamSetComboBox.Items.Contains(ParamMap.MapName) = False Then
                Me.CurrentParamSetComboBox.Items.Add(ParamMap.MapName)
            End If
        Next

        If Me.CurrentParamSetComboBox.Items.Contains("Default") = False Then
            Me.CurrentParamSetComboBox.Items.Add("Default")
        End If

        If Me.CurrentParamSetComboBox.Items.Contains("") = False Then
            Me.CurrentParamSetComboBox.Items.Add("")
        End If

        Me.CurrentParamSetComboBox.Text = "Default"
    End Sub

    Private Sub ElementMapsDataGrid_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ElementMapsDataGrid.CellClick

    End Sub

    ''' <summary>
    ''' Searches linearly. A row matches only when its cell 0 reads "ElementMap" and cells 8 and 9
    ''' equal the map's source and destination unique IDs. With no match the function ends without a
    ''' Return and yields the default value of ElementMap.
    ''' </summary>
    Private Function GetElementMapFromSelectedDataGridRow(ByVal CurrentGridRow As Object) As ElementMap

        For Each SingleMap As ElementMap In Me.AllElementMaps

            If CurrentGridRow.Cells(0).Value.ToString = "ElementMap" Then

                If CurrentGridRow.Cells(8).Value.ToString = SingleMap.SourceUniqueID And CurrentGridRow.Cells(9).Value.ToString = SingleMap.DestinationUniqueID Then

                    Return SingleMap

                End If

            End If

        Next

    End Function

    ''' <summary>
    ''' Considers only pairs in the set currently named in the combo box, and matches a row whose
    ''' cells 0 and 1 hold the element 1 and element 2 parameter names; these rows use cell 0 for a
    ''' parameter name instead of the "ElementMap" marker.
    ''' </summary>
    Private Function GetParameterMapFromSelectedDataGridRow(ByVal CurrentGridRow As Object) As ParameterMap

        For Each SingleMap As ParameterMap In Me.AllParameterMaps

            If Me.CurrentParamSetComboBox.Text = SingleMap.MapName Then

                If CurrentGridRow.Cells(0).Value.ToString = SingleMap.Element1ParameterName And CurrentGridRow.Cells(1).Value.ToString = SingleMap.Element2ParameterName Then
                    Return SingleMap
                End If

            End If

        Next

    End Function


    Private Sub ElementMapsDataGrid_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ElementMapsDataGrid.CellEndEdit

        Dim dataGridView As DataGridView = ElementMapsDataGrid
        Dim dataGridViewCell As DataGridViewCell = dataGridView.CurrentCell

        If dataGridViewCell Is Nothing Then
            Exit Sub
        End If


    End Sub

    ''' <summary>
    ''' Turns a cell selection into whole-row selection and stores the rows before editing begins,
    ''' because the dirty-state handler copies values into this snapshot and not into the live
    ''' selection.
    ''' </summary>
    Private Sub ElementMapsDataGrid_CellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles ElementMapsDataGrid.CellMouseDown

        ''Automatically select row based on selected cell
        For Each currentCell As DataGridViewCell In ElementMapsDataGrid.SelectedCells
            ElementMapsDataGrid.Rows(currentCell.RowIndex).Selected = True
        Next

        selected = ElementMapsDataGrid.SelectedRows

    End Sub

    ''' <summary>
    ''' On the second tab, the two list boxes are rebuilt from the source and destination sides of
    ''' every link in the selected rows, and the link text boxes are cleared for a new pick.
    ''' </summary>
    Private Sub ElementMapsDataGrid_CellMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles ElementMapsDataGrid.CellMouseUp

        If Me.TabControl1.SelectedIndex = 1 Then
            ''Automatically select row based on selected cell
            For Each currentCell As DataGridViewCell In ElementMapsDataGrid.SelectedCells
                ElementMapsDataGrid.Rows(currentCell.RowIndex).Selected = True
            Next

            Dim selectedRowElementMaps As New List(Of ElementMap)
            ' Rows that match no element link, such as parameter rows, are skipped through the
            ' SourceUniqueID check.
            For Each row As DataGridViewRow In ElementMapsDataGrid.SelectedRows

                Dim SingleElementMap As ElementMap = GetElementMapFromSelectedDataGridRow(row)
                If SingleElementMap.SourceUniqueID IsNot Nothing Then
                    selectedRowElementMaps.Add(SingleElementMap)
                End If

            Next

            Me.Element1ListBox.Items.Clear()
            Me.Element1ListBox.Items.AddRange(GetListOfPropertiesAndParametersFromElementMap(selectedRowElementMaps, "Source", False, New List(Of Element)))
            Me.Element2ListBox.Items.Clear()
            Me.Element2ListBox.Items.AddRange(GetListOfPropertiesAndParametersFromElementMap(selectedRowElementMaps, "Destination", False, New List(Of Element)))

            Me.Link1TextBox.Text = ""
            Me.Link2TextBox.Text = ""

        End If


        ' A click on a header reports index -1, so it stops here after the list-box refresh.
        If e.RowIndex < 0 Or e.ColumnIndex < 0 Then
            Exit Sub
        End If

        Dim dataGridView As DataGridView = ElementMapsDataGrid
        Dim dataGridViewCell As DataGridViewCell = dataGridView.CurrentCell

        If dataGridViewCell Is Nothing Then
            Exit Sub
        End If

        Dim SelectedElementMap As ElementMap = GetElementMapFromSelectedDataGridRow(ElementMapsDataGrid.Rows(ElementMapsDataGrid.CurrentCell.RowIndex))

        ' SourceParameterSet holds a set name, optionally followed by "-" and a tag. Example:
        ' "Walls-[Element2]" splits to "Walls", and the combo box switches to it only if that set
        ' is listed.
        If SelectedElementMap.SourceParameterSet IsNot Nothing AndAlso SelectedElementMap.SourceParameterSet <> "" Then
            Dim ParamSetAndElem2() As String = SelectedElementMap.SourceParameterSet.Split(CChar("-"))
            Dim ParamSetName As String = If(SelectedElementMap.SourceParameterSet.LastIndexOf("-"c) >= 0, SelectedElementMap.SourceParameterSet.Substring(0, SelectedElementMap.SourceParameterSet.LastIndexOf("-"c)), ParamSetAndElem2(0))
            If Me.CurrentParamSetComboBox.Text <> ParamSetName And Me.CurrentParamSetComboBox.Items.Contains(ParamSetName) Then
                Me.CurrentParamSetComboBox.Text = ParamSetName
            End If
        End If

        ' Column 1 holds "+" or "-" as a show-parameters toggle. Every selected row flips its
        ' value, so a multi-row click inverts each row separately rather than setting them all
        ' alike.
        If dataGridViewCell.ColumnIndex = 1 Then

            Dim ClickedElementMap As ElementMap = GetElementMapFromSelectedDataGridRow(ElementMapsDataGrid.Rows(dataGridViewCell.RowIndex))

            ''Automatically select row based on selected cell
            If Me.TabControl1.SelectedIndex <> 1 Then
                For Each currentCell As DataGridViewCell In ElementMapsDataGrid.SelectedCells
                    ElementMapsDataGrid.Rows(currentCell.RowIndex).Selected = True
                Next
            End If


            For Each currentRow As DataGridViewRow In ElementMapsDataGrid.SelectedRows

                Dim CurrentCheckboxCell As DataGridViewCell = currentRow.Cells(1)

                If CurrentCheckboxCell.Value IsNot Nothing Then

                    If CurrentCheckboxCell.Value.ToString = "+" Then

                        Dim CurrentElemMap As ElementMap = GetElementMapFromSelectedDataGridRow(ElementMapsDataGrid.Rows(CurrentCheckboxCell.RowIndex))

                        CurrentCheckboxCell.Value = "-"

                        ' The link is removed, changed and added again, so after a toggle it sits
                        ' at the end of AllElementMaps.
                        Me.AllElementMaps.Remove(CurrentElemMap)
                        CurrentElemMap.ShowParameters = "-"
                        Me.AllElementMaps.Add(CurrentElemMap)

                    ElseIf CurrentCheckboxCell.Value.ToString = "-" Then

                        Dim CurrentElemMap As ElementMap = GetElementMapFromSelectedDataGridRow(ElementMapsDataGrid.Rows(CurrentCheckboxCell.RowIndex))

                        CurrentCheckboxCell.Value = "+"

                        Me.AllElementMaps.Remove(CurrentElemMap)
                        CurrentElemMap.ShowParameters = "+"
                        Me.AllElementMaps.Add(CurrentElemMap)
                    End If

                End If

            Next

            ' The grid is redrawn once after all toggles, with the clicked link passed in.
            TransferMapsToDataGrid(False, ClickedElementMap, False)

        End If

    End Sub

    Private Sub ElementMapsDataGrid_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ElementMapsDataGrid.CurrentCellDirtyStateChanged

        ' Runs only when more than one row was snapshotted on mouse down; a single-row edit falls
        ' through to normal grid behaviour.
        If Me.selected IsNot Nothing AndAlso Me.selected.Count > 1 Then
            Dim columnValue As String = CStr(Nothing)
            Dim dataGridView As DataGridView = DirectCast(sender, DataGridView)
            Dim dataGridViewCell As DataGridViewCell = dataGridView.CurrentCell

            If dataGridViewCell.RowIndex >= 0 Then

                ' Copies the pending text only when it differs from the stored value. Example:
                ' with three rows selected, typing "X" in column 5 of one row writes "X" to column
                ' 5 of all three, and then commits the edit.
                If (dataGridView.Rows(dataGridViewCell.RowIndex).Cells(dataGridViewCell.ColumnIndex).EditedFormattedValue IsNot Nothing) And (dataGridView.Rows(dataGridViewCell.RowIndex).Cells(dataGridViewCell.ColumnIndex).EditedFormattedValue <> Convert.ToString(dataGridView.Rows(dataGridViewCell.RowIndex).Cells(dataGridViewCell.ColumnIndex).Value)) Then
                    columnValue = CStr(dataGridView.Rows(dataGridViewCell.RowIndex).Cells(dataGridViewCell.ColumnIndex).EditedFormattedValue)
                End If

                If columnValue IsNot Nothing Then
                    For i As Integer = 0 To selected.Count - 1
                        dataGridView.Rows(selected(i).Index).Cells(dataGridViewCell.ColumnIndex).Value = columnValue
                        Dim dcell As DataGridViewCell = dataGridView.Rows(selected(i).Index).Cells(dataGridViewCell.ColumnIndex)
                    Next
                    ElementMapsDataGrid.CommitEdit(DataGridViewDataErrorContexts.Commit)
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' For every pair in the set named before "-", reads the source element's value into
    ''' ValueToUse. The "[Element2]" tag chooses the element 2 parameter name and its absence
    ''' chooses element 1. Pairs from other sets pass through unchanged, and the returned list keeps
    ''' the input order.
    ''' </summary>
    Private Function FillParameterValuePairsFromElement(ByVal SourceElement As Element, ByVal SourceDocument As Document, ByVal SourceParameterValuePairsToModify As List(Of ParameterMap), ByVal UseParameterSet As String) As List(Of ParameterMap)

        Dim GenTools As New GeneralTools

        If UseParameterSet Is Nothing Then UseParameterSet = ""
        Dim UseElem1OrElem2 As String() = UseParameterSet.Split(CChar("-"))
        Dim UseElem1OrElem2String As String = If(UseParameterSet.LastIndexOf("-"c) >= 0, UseParameterSet.Substring(0, UseParameterSet.LastIndexOf("-"c)), UseElem1OrElem2(0))

        Dim UpdatedParameterValuePairsToUse As New List(Of ParameterMap)

        For Each ParMapToME In SourceParameterValuePairsToModify

            If ParMapToME.MapName = UseElem1OrElem2String Then

                Dim strParam As String
                If UseParameterSet.Contains("[Element2]") Then
                    strParam = ParMapToME.Element2ParameterName
                Else
                    strParam = ParMapToME.Element1ParameterName
                End If
                ' "Either" is passed so the lookup can match a parameter or a property of that
                ' name.
                ParMapToME.ValueToUse = GenTools.GetParameterOrPropertyValue(SourceElement, strParam, SourceDocument, "Either")
            End If

            UpdatedParameterValuePairsToUse.Add(ParMapToME)

        Next

        Return UpdatedParameterValuePairsToUse

    End Function


    ''' <summary>
    ''' Mirrors the parsing in the filling method, so values gathered there can be written here.
    ''' Each pair in the chosen set with a non-empty name is written through the caller's
    ''' transaction, and all notices are collected into one message box at the end.
    ''' </summary>
    Private Sub SetElementParametersFromMappedValues(ByVal DestinationElement As Element, ByVal DestinationDocument As Document, ByVal ParameterValuePairsToUse As List(Of ParameterMap), ByVal UseParameterSet As String, ByVal CurrentTransaction As Transaction)

        Dim GenTools As New GeneralTools
        Dim StatusCommand As String = ""
        If UseParameterSet Is Nothing Then UseParameterSet = ""
        Dim UseElem1OrElem2 As String() = UseParameterSet.Split(CChar("-"))
        Dim UseElem1OrElem2String As String = If(UseParameterSet.LastIndexOf("-"c) >= 0, UseParameterSet.Substring(0, UseParameterSet.LastIndexOf("-"c)), UseElem1OrElem2(0))

        For Each ParMapToME In ParameterValuePairsToUse

            If ParMapToME.MapName = UseElem1OrElem2String Then

                Dim strParam As String
                If UseParameterSet.Contains("[Element2]") Then
                    strParam = ParMapToME.Element2ParameterName
                Else
                    strParam = ParMapToME.Element1ParameterName
                End If

                If strParam Is Nothing = False Then
                    If strParam <> "" Then

                        ' Only the active document is written. For any other document a single
                        ' notice is recorded in place of every write.
                        If DestinationDocument.Equals(MyApp.ActiveUIDocument.Document) Then
                            Dim CurrentStatusCommand As String = GenTools.WriteElementParameters(DestinationElement, "Both", True, strParam, ParMapToME.ValueToUse, CurrentTransaction, MyDoc)

                            If StatusCommand = "" Then
                                StatusCommand = CurrentStatusCommand
                            Else
                                ' Notices are de-duplicated by substring and joined with line
                                ' breaks. Example: three pairs that each return "X" produce one
                                ' "X".
                                If StatusCommand.Contains(CurrentStatusCommand) = False Then
                                    StatusCommand = StatusCommand & vbCrLf & CurrentStatusCommand
                                End If
                            End If
                        Else
                            Dim CurrentStatusCommand As String = "Any elements in a linked model must be modified in that model."

                            If StatusCommand = "" Then
                                StatusCommand = CurrentStatusCommand
                            Else
                                If StatusCommand.Contains(CurrentStatusCommand) = False Then
                                    StatusCommand = StatusCommand & vbCrLf & CurrentStatusCommand
                                End If
                            End If
                        End If

                    End If
                End If
            End If

        Next
        If StatusCommand <> "" Then
            MsgBox(StatusCommand, MsgBoxStyle.OkOnly, "Parameter Linker Notice")
        End If

    End Sub

    ''' <summary>
    ''' Compares file names case-insensitively and refreshes the docs field on each call. A missing
    ''' name, or a name that matches no open file, such as a central name that differs from the
    ''' local file name, returns the active document.
    ''' </summary>
    Private Function GetDocumentFromDocumentName(ByVal DocName As String) As Document
        If DocName Is Nothing Then Return Me.MyDoc
        docs = MyApp.Application.Documents

        For Each d As Document In docs
            If Path.GetFileName(d.PathName).ToLower = DocName.ToLower Then
                Return d
            End If
        Next
        Return Me.MyDoc
    End Function

End Class
