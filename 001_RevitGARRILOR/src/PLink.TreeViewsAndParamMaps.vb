Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.ApplicationServices
Imports System.IO
Imports System.Collections
Imports Autodesk.Revit.DB.Analysis
Imports System.Windows.Forms

Partial Public Class PLink
    Inherits System.Windows.Forms.Form

#Region " Variables "

#End Region

#Region " Link with Specific IDs "
    ''' <summary>
    ''' Asks for a numeric ID. Cancelling or typing text gives a string that CInt rejects, and an
    ''' unknown ID makes GetElement return Nothing, so sel.UniqueId throws. Both cases land in the
    ''' Catch before any field is written, so the stored source half is unchanged.
    ''' </summary>
    Private Sub Specify1ByIDButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Specify1ByIDButton.Click
        Dim selectedID As String = InputBox("Specify Element ID:", "Element ID Lookup")
        Try
            Dim eid As New ElementId(CInt(selectedID))
            Dim sel As Element = MyDoc.GetElement(eid)
            PickedElementsElementMapVariable.SourceUniqueID = sel.UniqueId.ToString
            PickedElementsElementMapVariable.SourceID = sel.Id.ToString
            ' The central name is stored so that GetDocumentFromDocumentName can find this
            ' document again, both below and wherever the map is used later.
            PickedElementsElementMapVariable.SourceDocumentName = GetDocCentralName(MyDoc)

        Catch ex As Exception
            MsgBox("Unable to locate specified elementID." & vbCrLf & vbCrLf & ex.Message, Title:="Invalid ElementID")
            Exit Sub
        End Try

        Dim G As New GeneralTools
        ' The element is read back through its stored document name and UniqueId, so the text box
        ' shows the family and type of the half that is actually stored.
        If Not PickedElementsElementMapVariable.SourceUniqueID Is Nothing Then
            Dim doc As Document = GetDocumentFromDocumentName(PickedElementsElementMapVariable.SourceDocumentName)
            Dim el As Element = doc.GetElement(PickedElementsElementMapVariable.SourceUniqueID)
            Dim s As String = G.GetFamilyNameAndTypeString(el, doc)
            SelectedElement1TextBox.Text = s
        End If
    End Sub

    ''' <summary>
    ''' Mirrors Specify1ByIDButton_Click but fills only the destination half. The ID is still
    ''' resolved in MyDoc, and a failed lookup leaves the previous destination untouched.
    ''' </summary>
    Private Sub Specify2ByIDButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Specify2ByIDButton.Click
        Dim selectedID As String = InputBox("Specify Element ID:", "Element ID Lookup")
        Try
            Dim eid As New ElementId(CInt(selectedID))
            Dim sel As Element = MyDoc.GetElement(eid)
            PickedElementsElementMapVariable.DestinationUniqueID = sel.UniqueId.ToString
            PickedElementsElementMapVariable.DestinationID = sel.Id.ToString
            PickedElementsElementMapVariable.DestinationDocumentName = GetDocCentralName(MyDoc)

        Catch ex As Exception
            MsgBox("Unable to locate specified elementID." & vbCrLf & vbCrLf & ex.Message, Title:="Invalid ElementID")
            Exit Sub
        End Try

        Dim G As New GeneralTools
        ' Reloads the destination element by stored name and UniqueId to show its family and type
        ' in the second text box.
        If Not PickedElementsElementMapVariable.DestinationUniqueID Is Nothing Then
            Dim doc As Document = GetDocumentFromDocumentName(PickedElementsElementMapVariable.DestinationDocumentName)
            Dim el As Element = doc.GetElement(PickedElementsElementMapVariable.DestinationUniqueID)
            Dim s As String = G.GetFamilyNameAndTypeString(el, doc)
            SelectedElem2TextBox.Text = s
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Merges parameter sets from a chosen text file into AllParameterMaps, then saves every map
    ''' list and refreshes the parameter set combo boxes. Element maps in the file are not merged
    ''' here.
    ''' </summary>
    Private Sub ImportParamSetsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportParamSetsButton.Click
        Dim InitialTextFileDirectory As String
        Dim OFD As New OpenFileDialog
        ' For a workshared model the folder of the central model's user-visible path is used.
        ' Otherwise the string stays Nothing, which VB treats as equal to "", so the Else branch runs.
        If Not MyDoc.GetWorksharingCentralModelPath Is Nothing Then
            InitialTextFileDirectory = System.IO.Path.GetDirectoryName(ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath))
        End If
        If InitialTextFileDirectory <> "" Then
            OFD.InitialDirectory = InitialTextFileDirectory
        Else
            ' An unsaved document has an empty PathName, and FileInfo throws on an empty path; the
            ' Catch then leaves the dialog on its default folder.
            Try
                Dim f As New System.IO.FileInfo(MyDoc.PathName)
                OFD.InitialDirectory = f.DirectoryName
            Catch ex As System.Exception

            End Try
        End If
        OFD.Filter = "Text|*.txt|All files (*.*)|*.*"
        If OFD.ShowDialog = DialogResult.OK Then
            Dim returnset As List(Of Object)
            returnset = ReadElementAndParameterMapsFromTextFile(OFD.FileName)
            If Not returnset Is Nothing Then
                ' Only element 0 of the returned list, the parameter maps, is used. Contains
                ' depends on ParameterMap's equality, so a set already present is not added a
                ' second time.
                If Not returnset(0) Is Nothing Then
                    Dim imported_parametermaps As New List(Of ParameterMap)
                    imported_parametermaps = returnset(0)
                    For Each parmap In imported_parametermaps
                        If AllParameterMaps.Contains(parmap) = False Then
                            AllParameterMaps.Add(parmap)
                        End If
                    Next
                    ' Saves the merged result right away, then reloads the combo boxes from
                    ' AllParameterMaps so the imported sets can be chosen.
                    WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)
                    RefreshParameterMapComboBoxesFromMap()
                End If
            End If
            ' This message appears whenever a file was picked, even if nothing was read from it or
            ' nothing new was added.
            MsgBox("Finished merging Parameter Sets from selected file into current project.", Title:="Import Parameter Sets")
        End If
    End Sub

    ''' <summary>
    ''' Swaps source and destination, including IDs, document names and parameter sets, on every
    ''' selected row's element map, then saves and redraws the grid.
    ''' </summary>
    Private Sub SwapSourceAndDestinationButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SwapSourceAndDestinationButton.Click
        ' Selecting whole rows for every selected cell makes SelectedRows include rows where the
        ' user clicked only one cell.
        For Each cel As System.Windows.Forms.DataGridViewCell In ElementMapsDataGrid.SelectedCells
            ElementMapsDataGrid.Rows(cel.RowIndex).Selected = True
        Next

        ' newEM ends up as the last swapped map, or a fresh empty ElementMap if no row was
        ' swapped, and is passed to TransferMapsToDataGrid after saving.
        Dim newEM As New ElementMap

        For Each drow As System.Windows.Forms.DataGridViewRow In ElementMapsDataGrid.SelectedRows
            Dim em As ElementMap = GetElementMapFromSelectedDataGridRow(drow)
            Dim emtemp As ElementMap = em
            ' Rows whose map has no source UniqueID are left exactly as they are.
            If em.SourceUniqueID Is Nothing Then
            Else
                ' The map is taken out of AllElementMaps before its fields change and added back
                ' afterwards, so the list holds the swapped entry when it is written to the file.
                AllElementMaps.Remove(em)
                em.SourceUniqueID = emtemp.DestinationUniqueID
                em.SourceID = emtemp.DestinationID
                em.SourceDocumentName = emtemp.DestinationDocumentName
                em.SourceParameterSet = emtemp.DestinationParameterSet
                em.DestinationUniqueID = emtemp.SourceUniqueID
                em.DestinationID = emtemp.SourceID
                em.DestinationDocumentName = emtemp.SourceDocumentName
                em.DestinationParameterSet = emtemp.SourceParameterSet
                newEM = em
                AllElementMaps.Add(em)
            End If
        Next
        WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)
        TransferMapsToDataGrid(False, newEM, True)
    End Sub

    ''' <summary>
    ''' Builds a three-level Category, Family, Type tree from every non-type element of the
    ''' document. Node texts must equal the GeneralTools strings, because the AfterSelect handlers
    ''' match elements by comparing against node Text.
    ''' </summary>
    Private Sub RefreshTreeViewFromSelectedDocument(ByVal SelectedTreeview As System.Windows.Forms.TreeView, ByVal SelectedDocument As Document)
        Dim collector As New FilteredElementCollector(SelectedDocument)
        Dim declist As ICollection(Of Element) = collector.WhereElementIsNotElementType.ToElements
        Dim G As New GeneralTools
        SelectedTreeview.Nodes.Clear()
        Dim CatList As New List(Of String)
        Dim FamList As New List(Of String)
        Dim TypeList As New List(Of String)
        For Each elem As Element In declist
            Dim ElementCategory As String
            ElementCategory = G.GetCategoryString(elem, SelectedDocument)
            Dim ElementFamily As String
            ElementFamily = G.GetFamilyStringFromElement(elem, SelectedDocument)
            Dim ElementType As String
            ElementType = G.GetTypeStringFromElement(elem, SelectedDocument)
            ' Treeview Code
            Dim NewCat As TreeNode
            ' Category nodes are keyed by their own name, so Nodes.Item(ElementCategory) can fetch
            ' an existing node instead of adding a copy.
            If Not CatList.Contains(ElementCategory) Then
                NewCat = SelectedTreeview.Nodes.Add(ElementCategory, ElementCategory)
                CatList.Add(ElementCategory)
            Else
                NewCat = SelectedTreeview.Nodes.Item(ElementCategory)
            End If

            ' The family key includes the category, so one family name under two categories
            ' becomes two separate nodes. For example, category Walls with family Basic Wall gives
            ' the key "[Walls] Basic Wall", while the node's text stays "Basic Wall".
            Dim CatFam As String = "[" & ElementCategory & "] " & ElementFamily
            Dim NewFam As TreeNode
            If Not FamList.Contains(CatFam) Then
                NewFam = NewCat.Nodes.Add(CatFam, ElementFamily)
                FamList.Add(CatFam)
            Else
                NewFam = NewCat.Nodes.Item(CatFam)
            End If

            ' The type key adds "->" and the type name, for example "[Walls] Basic Wall->Generic",
            ' so the same type name under different families stays distinct.
            Dim CatFamType As String = "[" & ElementCategory & "] " & ElementFamily & "->" & ElementType
            Dim NewType As TreeNode
            If Not TypeList.Contains(CatFamType) Then
                ' No type node is added when the type name equals the family name, so such
                ' elements can only be picked at family level.
                If ElementFamily <> ElementType Then
                    NewType = NewFam.Nodes.Add(CatFamType, ElementType)
                    TypeList.Add(CatFamType)
                End If
            Else
                NewType = NewFam.Nodes.Item(CatFamType)
            End If

        Next
        ' Sorts every level alphabetically by node text after all nodes exist.
        SelectedTreeview.Sort()
    End Sub

    Private Sub Model1ComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Model1ComboBox.SelectedIndexChanged
        ' Skipped during form setup, and when the box is blank, since an empty name cannot be
        ' resolved to a document.
        If DoneInitializing = True Then
            If Model1ComboBox.Text <> "" Then
                RefreshTreeViewFromSelectedDocument(TreeView1, GetDocumentFromDocumentName(Model1ComboBox.Text))
            End If
        End If
    End Sub

    Private Sub Model2ComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Model2ComboBox.SelectedIndexChanged
        ' Same guard as for model 1; this refreshes only TreeView2.
        If DoneInitializing = True Then
            If Model2ComboBox.Text <> "" Then
                RefreshTreeViewFromSelectedDocument(TreeView2, GetDocumentFromDocumentName(Model2ComboBox.Text))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Re-collects every non-type element of model 1 and keeps the ones under the selected node.
    ''' Level 0 matches the category, level 1 matches category and family, and level 2 matches
    ''' category, family and type, using the node's parents for the higher levels.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        ' Project Level Categories
        Dim Doc1 As Document = GetDocumentFromDocumentName(Model1ComboBox.Text)
        Dim collector As New FilteredElementCollector(Doc1)
        Dim declist As ICollection(Of Element) = collector.WhereElementIsNotElementType.ToElements

        ' Cleared in place, so fields that point to this list see the new contents.
        FilteredElement1List.Clear()
        Dim G As New GeneralTools
        For Each elem As Element In declist
            If TreeView1.SelectedNode.Level = 0 Then
                ' Only Category Specified
                If G.GetCategoryString(elem, GetDocumentFromDocumentName(Model1ComboBox.Text)) = TreeView1.SelectedNode.Text Then
                    FilteredElement1List.Add(elem)
                End If
            ElseIf TreeView1.SelectedNode.Level = 1 Then
                ' Only Category and Family Specified
                If G.GetCategoryString(elem, GetDocumentFromDocumentName(Model1ComboBox.Text)) = TreeView1.SelectedNode.Parent.Text Then
                    If G.GetFamilyStringFromElement(elem, GetDocumentFromDocumentName(Model1ComboBox.Text)) = TreeView1.SelectedNode.Text Then
                        FilteredElement1List.Add(elem)
                    End If
                End If
            ElseIf TreeView1.SelectedNode.Level = 2 Then
                ' Category, Family, and Type Specified
                If G.GetCategoryString(elem, GetDocumentFromDocumentName(Model1ComboBox.Text)) = TreeView1.SelectedNode.Parent.Parent.Text Then
                    If G.GetFamilyStringFromElement(elem, GetDocumentFromDocumentName(Model1ComboBox.Text)) = TreeView1.SelectedNode.Parent.Text Then
                        If G.GetTypeStringFromElement(elem, GetDocumentFromDocumentName(Model1ComboBox.Text)) = TreeView1.SelectedNode.Text Then
                            FilteredElement1List.Add(elem)
                        End If
                    End If
                End If
            End If
        Next

        Elem1ParameterComboBox.Items.Clear()
        ' The parameter choices are taken only from the elements just filtered, so they change
        ' with every tree selection.
        Elem1ParameterComboBox.Items.AddRange(GetListOfPropertiesAndParametersFromElementMap(New List(Of ElementMap), "", True, FilteredElement1List))
        ' The blank entry lets the user clear the choice; when both parameter boxes are blank,
        ' RefreshParameterMapsDataGrid empties the grid.
        Elem1ParameterComboBox.Items.Add("")
        ' With no parameter chosen, "" rebuilds neither value list and only redraws the grid.
        ' Otherwise the model 1 values are recomputed for the new element set.
        If Elem1ParameterComboBox.Text = "" Then
            RefreshParameterMapsDataGrid("")
        Else
            RefreshParameterMapsDataGrid("1")
        End If

        ' With LinkToSelfCheckBox ticked, the model 2 tree is made to follow this selection.
        If Me.LinkToSelfCheckBox.Checked = True Then
            MakeTreeView2MatchTreeView1()
        End If

    End Sub

    ''' <summary>
    ''' Same filtering as TreeView1_AfterSelect, but for model 2 against TreeView2. It has no
    ''' link-to-self step.
    ''' </summary>
    Private Sub TreeView2_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView2.AfterSelect
        ' Project Level Categories
        Dim Doc2 As Document = GetDocumentFromDocumentName(Model2ComboBox.Text)
        Dim collector As New FilteredElementCollector(Doc2)
        Dim declist As ICollection(Of Element) = collector.WhereElementIsNotElementType.ToElements

        FilteredElement2List.Clear()
        Dim G As New GeneralTools
        For Each elem As Element In declist
            If TreeView2.SelectedNode.Level = 0 Then
                ' Only Category Specified
                If G.GetCategoryString(elem, GetDocumentFromDocumentName(Model2ComboBox.Text)) = TreeView2.SelectedNode.Text Then
                    FilteredElement2List.Add(elem)
                End If
            ElseIf TreeView2.SelectedNode.Level = 1 Then
                ' Only Category and Family Specified
                If G.GetCategoryString(elem, GetDocumentFromDocumentName(Model2ComboBox.Text)) = TreeView2.SelectedNode.Parent.Text Then
                    If G.GetFamilyStringFromElement(elem, GetDocumentFromDocumentName(Model2ComboBox.Text)) = TreeView2.SelectedNode.Text Then
                        FilteredElement2List.Add(elem)
                    End If
                End If
            ElseIf TreeView2.SelectedNode.Level = 2 Then
                ' Category, Family, and Type Specified
                If G.GetCategoryString(elem, GetDocumentFromDocumentName(Model2ComboBox.Text)) = TreeView2.SelectedNode.Parent.Parent.Text Then
                    If G.GetFamilyStringFromElement(elem, GetDocumentFromDocumentName(Model2ComboBox.Text)) = TreeView2.SelectedNode.Parent.Text Then
                        If G.GetTypeStringFromElement(elem, GetDocumentFromDocumentName(Model2ComboBox.Text)) = TreeView2.SelectedNode.Text Then
                            FilteredElement2List.Add(elem)
                        End If
                    End If
                End If
            End If
        Next

        Elem2ParameterCombobox.Items.Clear()
        Elem2ParameterCombobox.Items.AddRange(GetListOfPropertiesAndParametersFromElementMap(New List(Of ElementMap), "", True, FilteredElement2List))
        Elem2ParameterCombobox.Items.Add("")
        ' The model 2 values are rebuilt only when a model 2 parameter is already chosen.
        If Elem2ParameterCombobox.Text = "" Then
            RefreshParameterMapsDataGrid("")
        Else
            RefreshParameterMapsDataGrid("2")
        End If
    End Sub

    Private Sub Elem1ParameterComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Elem1ParameterComboBox.SelectedIndexChanged
        RefreshParameterMapsDataGrid("1")
    End Sub


    Private Sub RefreshParameterMapsDataGrid(ByVal ListToReset As String)
        'Rebuild list of elements and Parameter values and combine with selected parameter value lists as subordinates

        ' Reset ParameterValueMaps based on Reset parameter
        If Elem1ParameterComboBox.Text = "" And Elem2ParameterCombobox.Text = "" Then
            ' When neither parameter is chosen the grid is emptied, but both value lists keep
            ' their old contents.
            ParameterMatchesDataGridView.Rows.Clear()
            Exit Sub
        End If

        Dim G As New GeneralTools
        ' ListToReset picks which value lists are rebuilt: "1", "2" or "Both". Any other string,
        ' such as "", rebuilds neither list and only recombines the existing ones.
        If ListToReset = "2" Or ListToReset = "Both" Then
            Parameter2ValueListMap.Clear()
            For Each elem As Element In FilteredElement2List
                Dim value As String = G.GetParameterOrPropertyValue(elem, Elem2ParameterCombobox.Text, GetDocumentFromDocumentName(Model2ComboBox.Text), "Either")
                ' Elements with an empty value are dropped, so they can never be paired or shown
                ' in the grid.
                If value = "" Then
                    Continue For
                End If
                Dim map As New ElementMap
                ' The combo box text is stored as the document name, and later steps pass it back
                ' to GetDocumentFromDocumentName.
                map.DestinationDocumentName = Model2ComboBox.Text
                map.DestinationID = elem.Id.ToString
                map.DestinationUniqueID = elem.UniqueId.ToString
                map.SortingParameter = value
                Parameter2ValueListMap.Add(map)
            Next
        End If
        If ListToReset = "1" Or ListToReset = "Both" Then
            Parameter1ValueListMap.Clear()
            For Each elem As Element In FilteredElement1List
                Dim value As String = G.GetParameterOrPropertyValue(elem, Elem1ParameterComboBox.Text, GetDocumentFromDocumentName(Model1ComboBox.Text), "Either")
                If value = "" Then
                    Continue For
                End If
                Dim map As New ElementMap
                map.SourceDocumentName = Model1ComboBox.Text
                map.SourceID = elem.Id.ToString
                map.SourceUniqueID = elem.UniqueId.ToString
                map.SortingParameter = value
                Parameter1ValueListMap.Add(map)
            Next
        End If
        ' Combine Parameter Maps to form new DataGridRows
        ParameterMatchesDataGridView.Rows.Clear()
        ' Grid columns are 0 source ID, 1 source value, 2 destination value and 3 destination ID.
        ' AcceptPairsAndParamSetButton_Click reads columns 0 and 3.
        ParameterMatchesDataGridView.Columns(1).HeaderText = Elem1ParameterComboBox.Text
        ParameterMatchesDataGridView.Columns(2).HeaderText = Elem2ParameterCombobox.Text
        If Parameter1ValueListMap.Count > 0 Then
            For Each map1 In Parameter1ValueListMap
                Dim LinkFound As Boolean = False
                For Each map2 In Parameter2ValueListMap
                    ' Pairing is plain string equality, and every match makes its own row. If two
                    ' source elements have the value "A" and three destination elements have "A",
                    ' six rows are added.
                    If map2.SortingParameter = map1.SortingParameter Then
                        Dim newindex As Integer = ParameterMatchesDataGridView.Rows.Add(map1.SourceID, map1.SortingParameter, map2.SortingParameter, map2.DestinationID)
                        ParameterMatchesDataGridView.Rows(newindex).Cells(1).Style.BackColor = Color.PaleGreen
                        ParameterMatchesDataGridView.Rows(newindex).Cells(2).Style.BackColor = Color.PaleGreen
                        ' Matched rows start selected, so accepting straight away links every
                        ' match unless the user narrows the selection.
                        ParameterMatchesDataGridView.Rows(newindex).Selected = True
                        LinkFound = True
                    End If
                Next
                ' Unmatched source values get a row only while the destination list is empty; once
                ' both sides have values, only matches are shown.
                If LinkFound = False And Parameter2ValueListMap.Count = 0 Then
                    ParameterMatchesDataGridView.Rows.Add(map1.SourceID, map1.SortingParameter, "", "")
                End If
            Next
        Else
            ' Reached only when the source list is empty, so nothing can match and each
            ' destination value gets its own row with blank source columns.
            For Each map2 In Parameter2ValueListMap
                Dim LinkFound As Boolean = False
                For Each map1 In Parameter1ValueListMap
                    If map2.SortingParameter = map1.SortingParameter Then
                        Dim newindex As Integer = ParameterMatchesDataGridView.Rows.Add(map1.SourceID, map1.SortingParameter, map2.SortingParameter, map2.DestinationID)
                        ParameterMatchesDataGridView.Rows(newindex).Cells(1).Style.BackColor = Color.PaleGreen
                        ParameterMatchesDataGridView.Rows(newindex).Cells(2).Style.BackColor = Color.PaleGreen
                        ParameterMatchesDataGridView.Rows(newindex).Selected = True
                        LinkFound = True
                    End If
                Next
                If LinkFound = False And Parameter1ValueListMap.Count = 0 Then
                    ParameterMatchesDataGridView.Rows.Add("", "", map2.SortingParameter, map2.DestinationID)
                End If
            Next
        End If
        ' Sorts by the source value as text, so rows with a blank source value come first.
        ParameterMatchesDataGridView.Sort(ParameterMatchesDataGridView.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
    End Sub

    Private Sub Elem2ParameterCombobox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Elem2ParameterCombobox.SelectedIndexChanged
        RefreshParameterMapsDataGrid("2")
    End Sub

    ''' <summary>
    ''' Turns the chosen pairs into element maps. The value matching is repeated, and a map is made
    ''' only for pairs whose source ID (column 0) and destination ID (column 3) share a row with at
    ''' least one selected cell.
    ''' </summary>
    Private Sub AcceptPairsAndParamSetButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcceptPairsAndParamSetButton.Click
        ' Link based on the list of selected cells in the dgv

        Dim G As New GeneralTools
        ' Both value lists must be non-empty; otherwise nothing is linked and the message at the
        ' end is shown.
        If Parameter1ValueListMap.Count > 0 And Parameter2ValueListMap.Count > 0 Then
            ' Link Based on Parameter Values
            For Each map1 In Parameter1ValueListMap
                Dim LinkFound As Boolean = False
                For Each map2 In Parameter2ValueListMap
                    If map2.SortingParameter = map1.SortingParameter Then
                        Dim CreateElementMapBoolean As Boolean = False
                        For Each cell As System.Windows.Forms.DataGridViewCell In ParameterMatchesDataGridView.SelectedCells
                            If ParameterMatchesDataGridView.Rows.Item(cell.RowIndex).Cells(0).Value = map1.SourceID And ParameterMatchesDataGridView.Rows.Item(cell.RowIndex).Cells(3).Value = map2.DestinationID Then
                                CreateElementMapBoolean = True
                                Exit For
                            End If
                        Next
                        If CreateElementMapBoolean = True Then
                            'create a new element map based on map1/map2
                            Dim NewElementMap As New ElementMap
                            NewElementMap.SourceUniqueID = map1.SourceUniqueID
                            NewElementMap.SourceID = map1.SourceID
                            NewElementMap.SourceDocumentName = map1.SourceDocumentName
                            NewElementMap.DestinationUniqueID = map2.DestinationUniqueID
                            NewElementMap.DestinationID = map2.DestinationID
                            NewElementMap.DestinationDocumentName = map2.DestinationDocumentName

                            ' Choose appropriate Naming for ElementMap
                            Dim SName As String
                            ' The display name comes from the source element's value for the
                            ' chosen sort parameter, or from its family and type when no sort
                            ' parameter is chosen.
                            Dim SDoc As Document = GetDocumentFromDocumentName(NewElementMap.SourceDocumentName)
                            Dim Selem As Element = SDoc.GetElement(NewElementMap.SourceUniqueID)
                            If SortParametersComboBox.Text <> "" Then
                                SName = G.GetParameterOrPropertyValue(Selem, SortParametersComboBox.Text, SDoc, "Either")
                            Else
                                SName = G.GetFamilyNameAndTypeString(Selem, SDoc)
                            End If

                            ' Joins the name, "_", the source UniqueID and the destination ID. For
                            ' example, name "D1", UniqueID "abc" and destination ID "123" give
                            ' "D1_abc123".
                            NewElementMap.SortingParameter = SName & "_" & NewElementMap.SourceUniqueID & NewElementMap.DestinationID
                            NewElementMap.ShowParameters = "+"

                            ' Each side is tagged with the chosen parameter set name plus a side
                            ' suffix; for example, "Fire" becomes "Fire-[Element1]" and
                            ' "Fire-[Element2]". With no set chosen, both stay unset.
                            If CurrentParamSetComboBox.Text <> "" Then
                                NewElementMap.SourceParameterSet = CurrentParamSetComboBox.Text & "-[Element1]"
                                NewElementMap.DestinationParameterSet = CurrentParamSetComboBox.Text & "-[Element2]"
                            End If
                            ' Duplicate detection depends on ElementMap's equality, so accepting
                            ' the same selection twice does not add the same map again.
                            If AllElementMaps.Contains(NewElementMap) = False Then
                                AllElementMaps.Add(NewElementMap)
                            End If
                        End If
                    End If
                Next
            Next
            ' Redraws the element map grid, passing the current row's map when a cell is current,
            ' or Nothing when none is.
            If Not ElementMapsDataGrid.CurrentCell Is Nothing Then
                TransferMapsToDataGrid(False, GetElementMapFromSelectedDataGridRow(ElementMapsDataGrid.Rows(ElementMapsDataGrid.CurrentCell.RowIndex)), True)
            Else
                TransferMapsToDataGrid(False, Nothing, True)
            End If

            ' Saves before the sort box is refilled, so the new maps are stored even if the refill
            ' fails.
            WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)

            ' The sort parameter list is rebuilt from the source elements of all maps. The text in
            ' the box is saved first and put back after the refill, with DoneInitializing held
            ' False during the change.
            DoneInitializing = False
            Dim str As String = SortParametersComboBox.Text
            SortParametersComboBox.Items.Clear()
            SortParametersComboBox.Items.AddRange(GetListOfPropertiesAndParametersFromElementMap(AllElementMaps, "Source", False, New List(Of Element)))
            SortParametersComboBox.Text = str
            DoneInitializing = True

        Else
            ' Shown when either value list is empty, whatever is selected in the grid.
            MsgBox("No matches selected.")
        End If
    End Sub

End Class
