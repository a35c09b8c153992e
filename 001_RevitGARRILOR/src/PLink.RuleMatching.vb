Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.UI
Imports System.IO
Imports System.IO.Path

Partial Public Class PLink
    Inherits System.Windows.Forms.Form

    Private Sub ResetPathLinkLabel_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles ResetPathLinkLabel.LinkClicked
        ' Revit refuses document changes outside an open transaction, so the entity deletion below
        ' has to happen between Start and Commit.
        Using trans As New Transaction(MyDoc, "RemoveProjectPath")

        trans.Start()
        ' create field and schema
        Dim g2 As New Guid("DF0080CB-DA99-40DC-9415-E53F280AA1FD")
        ' DeleteEntity removes the entity belonging to the schema object passed in, so this GUID
        ' is what decides which stored data on ProjectInformation gets removed.
        Dim sb2 As New SchemaBuilder(g2)
        sb2.SetReadAccessLevel(AccessLevel.Public)
        ' The schema built here allows public reads, while writes are limited to the vendor set on
        ' the next line.
        sb2.SetWriteAccessLevel(AccessLevel.Vendor)
        sb2.SetVendorId("RUSH")
        Dim fb2 As FieldBuilder = sb2.AddSimpleField("RFSharedFilesPath", GetType(System.String))
        sb2.SetSchemaName("RFProjects")
        Dim sch2 As Schema = sb2.Finish
        Dim ent2 As New Entity(sch2)
        Dim f2 As Field = sch2.GetField("RFSharedFilesPath")

        ' Remove the stored values
        MyDoc.ProjectInformation.DeleteEntity(sch2)

        ' The commit comes before the reload, so GetPLinkFilePath reads the document after the
        ' stored entity is gone.
        trans.Commit()
        End Using

        ' Reload filename
        GetPLinkFilePath()

        ' Maps are re-read only after the path has been reloaded, so the form reflects the
        ' project's new state.
        RereadAllMaps()
    End Sub

    ''' <summary>
    ''' Builds a MatchElementsRule from the create-tab selections and saves it without applying it.
    ''' The level of each selected tree node sets the rule's scope: level 0 is a category, level 1 a
    ''' family and level 2 a type, and the node's ancestors fill in the broader fields. For example,
    ''' selecting type node "T1" under family "F1" under category "Doors" gives Category=Doors,
    ''' Family=F1 and Type=T1.
    ''' </summary>
    Private Sub ApplyRuleButton_Click(sender As Object, e As EventArgs) Handles ApplyRuleButton.Click
        ' All four inputs are required. Or evaluates every operand, but none of them dereferences
        ' a node, so a missing selection is caught here before the Level reads below.
        If TreeView1.SelectedNode Is Nothing Or TreeView2.SelectedNode Is Nothing Or Elem1ParameterComboBox.Text = "" Or Elem2ParameterCombobox.Text = "" Then
            MsgBox("Please fill out all fields.", vbOKOnly, "Incomplete Rule")
            Exit Sub
        End If

        Dim rule As New MatchElementsRule
        ' Every field starts as an empty string, so anything the selections don't set stays ""
        ' rather than Nothing. AddLinksFromSavedRules treats "" as "not part of the scope".
        rule.SourceDocument = ""
        rule.SourceCategory = ""
        rule.SourceFamily = ""
        rule.SourceType = ""
        rule.SourceParameterName = ""
        ' "Equals" is the only operator ever written here. The pairing in AddLinksFromSavedRules
        ' compares values with plain string equality.
        rule.ComparisonOperator = "Equals"
        rule.DestinationDocument = ""
        rule.DestinationCategory = ""
        rule.DestinationFamily = ""
        rule.DestinationType = ""
        rule.DestinationParameterName = ""

        ' If reading the selections throws, the message is shown but execution still falls through
        ' to naming, so the rule keeps whatever fields were set before the exception.
        Try
            rule.SourceDocument = Model1ComboBox.Text
            rule.SourceParameterName = Elem1ParameterComboBox.Text
            ' Only levels 0 to 2 are handled. A node at any other level leaves the source scope
            ' fields as the empty strings set above.
            If TreeView1.SelectedNode.Level = 0 Then
                rule.SourceCategory = TreeView1.SelectedNode.Text
                rule.SourceFamily = ""
                rule.SourceType = ""
            ElseIf TreeView1.SelectedNode.Level = 1 Then
                rule.SourceCategory = TreeView1.SelectedNode.Parent.Text
                rule.SourceFamily = TreeView1.SelectedNode.Text
                rule.SourceType = ""
            ElseIf TreeView1.SelectedNode.Level = 2 Then
                rule.SourceCategory = TreeView1.SelectedNode.Parent.Parent.Text
                rule.SourceFamily = TreeView1.SelectedNode.Parent.Text
                rule.SourceType = TreeView1.SelectedNode.Text
            End If
            rule.DestinationDocument = Model2ComboBox.Text
            rule.DestinationParameterName = Elem2ParameterCombobox.Text
            If TreeView2.SelectedNode.Level = 0 Then
                rule.DestinationCategory = TreeView2.SelectedNode.Text
                rule.DestinationFamily = ""
                rule.DestinationType = ""
            ElseIf TreeView2.SelectedNode.Level = 1 Then
                rule.DestinationCategory = TreeView2.SelectedNode.Parent.Text
                rule.DestinationFamily = TreeView2.SelectedNode.Text
                rule.DestinationType = ""
            ElseIf TreeView2.SelectedNode.Level = 2 Then
                rule.DestinationCategory = TreeView2.SelectedNode.Parent.Parent.Text
                rule.DestinationFamily = TreeView2.SelectedNode.Parent.Text
                rule.DestinationType = TreeView2.SelectedNode.Text
            End If
            ' A non-empty parameter set is later tagged with "-[Element1]" and "-[Element2]" on
            ' every pair this rule creates.
            rule.ParameterSet = CurrentParamSetComboBox.Text
        Catch ex As Exception
            MsgBox(ex.Message, vbOKOnly, "Error saving")
        End Try

' Both a blank name and a declined overwrite jump back to this label, so the prompt repeats until
' a name is accepted or the blank-name message is cancelled. InputBox returns an empty string on
' Cancel, so Cancel also lands in the blank-name branch.
NameBlank:
        ' GET RULE NAME
        rule.RuleName = InputBox("Provide a name for this rule:", "Rule Name", rule.SourceCategory & " Rule")
        If rule.RuleName = "" Then
            If MsgBox("Rule name cannot be blank", vbOKCancel, "Enter Valid Name") = MsgBoxResult.Cancel Then
                Exit Sub
            End If
            GoTo NameBlank
        End If
        ' Rule names act as keys. Removing r inside the For Each is followed straight away by Exit
        ' For, so the enumerator is never advanced after the list changes.
        For Each r In AllMatchElementRules
            If r.RuleName = rule.RuleName Then
                ' Name exists, provide option to overwrite
                Dim qstMessage As String = "Rule name already exists.  Would you like to overwrite?"
                Dim dr As DialogResult = MessageBox.Show(qstMessage, "Confirm Overwrite", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

                If dr = System.Windows.Forms.DialogResult.No Then
                    ' Answering No returns to the name prompt instead of saving under the existing
                    ' name.
                    GoTo NameBlank
                End If
                AllMatchElementRules.Remove(r)
                Exit For
            End If
        Next

        ' Don't allow duplicates!
        AllMatchElementRules.Add(rule)
        OrigMatchElementRules.Add(rule)
        ' All three collections are written in one call, so the shared file matches the in-memory
        ' element maps, parameter maps and rules.
        WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)

        ' The rule is only stored at this point. Pairs come from AddLinksFromSavedRules, which
        ' runs over every saved rule.
        MsgBox("Saved." & vbCrLf & vbCrLf & "Rule has been saved and will create additional element matches as new elements are created.  Re-open this tool after creating elements to finalize and review matches.", vbOKOnly, "Match Rule Created")

    End Sub

    ''' <summary>
    ''' For each saved rule, gathers instance elements from the source and destination documents
    ''' that fall inside the rule's scope and reads each one's matching parameter value. It then
    ''' pairs every source with every destination whose value is equal. One source value equal to
    ''' three destination values gives three pairs, so the work grows with the product of the two
    ''' list sizes.
    ''' </summary>
    Private Sub AddLinksFromSavedRules()
        Dim gtools As New GeneralTools
        ' Only pairs that are new to AllElementMaps are counted. A count of zero skips the grid
        ' refresh, the file write and the combo rebuild at the end.
        Dim numCreated As Integer = 0
        For Each r As MatchElementsRule In AllMatchElementRules
            Dim d1 As Document = GetDocumentFromDocumentName(r.SourceDocument)
            ' Get elements
            Dim fec1 As New Autodesk.Revit.DB.FilteredElementCollector(d1)
            ' WhereElementIsNotElementType keeps only instances, so type elements never become
            ' part of a pair.
            Dim allElems1 As ICollection(Of Element) = fec1.WhereElementIsNotElementType.ToElements
            ' FilteredElement1List is a form-level list reused for each rule. Clearing it keeps
            ' elements found by the previous rule from leaking into this one.
            FilteredElement1List.Clear()
            For Each e As Element In allElems1
                ' The scope is chosen by which fields are non-empty: category only, category plus
                ' family, or all three. Any other combination, such as an empty category, matches
                ' no branch, so the list stays empty and the rule creates nothing.
                If r.SourceCategory <> "" And r.SourceFamily = "" And r.SourceType = "" Then
                    'category level
                    If gtools.GetCategoryString(e, d1) = r.SourceCategory Then
                        FilteredElement1List.Add(e)
                    End If
                ElseIf r.SourceCategory <> "" And r.SourceFamily <> "" And r.SourceType = "" Then
                    ' family level
                    If gtools.GetCategoryString(e, d1) = r.SourceCategory Then
                        If gtools.GetFamilyStringFromElement(e, d1) = r.SourceFamily Then
                            FilteredElement1List.Add(e)
                        End If
                    End If
                ElseIf r.SourceCategory <> "" And r.SourceFamily <> "" And r.SourceType <> "" Then
                    ' type level
                    If gtools.GetCategoryString(e, d1) = r.SourceCategory Then
                        If gtools.GetFamilyStringFromElement(e, d1) = r.SourceFamily Then
                            If gtools.GetTypeStringFromElement(e, d1) = r.SourceType Then
                                FilteredElement1List.Add(e)
                            End If
                        End If
                    End If
                End If
            Next

            ' The destination side is filtered exactly like the source side, but using the rule's
            ' destination fields and document.
            Dim d2 As Document = GetDocumentFromDocumentName(r.DestinationDocument)
            ' Get elements
            Dim fec2 As New Autodesk.Revit.DB.FilteredElementCollector(d2)
            Dim allElems2 As ICollection(Of Element) = fec2.WhereElementIsNotElementType.ToElements
            FilteredElement2List.Clear()
            For Each e As Element In allElems2
                If r.DestinationCategory <> "" And r.DestinationFamily = "" And r.DestinationType = "" Then
                    'category level
                    If gtools.GetCategoryString(e, d2) = r.DestinationCategory Then
                        FilteredElement2List.Add(e)
                    End If
                ElseIf r.DestinationCategory <> "" And r.DestinationFamily <> "" And r.DestinationType = "" Then
                    ' family level
                    If gtools.GetCategoryString(e, d2) = r.DestinationCategory Then
                        If gtools.GetFamilyStringFromElement(e, d2) = r.DestinationFamily Then
                            FilteredElement2List.Add(e)
                        End If
                    End If
                ElseIf r.DestinationCategory <> "" And r.DestinationFamily <> "" And r.DestinationType <> "" Then
                    ' type level
                    If gtools.GetCategoryString(e, d2) = r.DestinationCategory Then
                        If gtools.GetFamilyStringFromElement(e, d2) = r.DestinationFamily Then
                            If gtools.GetTypeStringFromElement(e, d2) = r.DestinationType Then
                                FilteredElement2List.Add(e)
                            End If
                        End If
                    End If
                End If
            Next

            ' Parameter2ValueListMap will contain the elements from list 2
            Parameter2ValueListMap.Clear()

            ' Destination elements with an empty value are skipped, so a blank destination value
            ' can never pair with a blank source value.
            For Each e As Element In FilteredElement2List
                ' For each dest element in doc collector which meets criteria, the sorting parameter of the dest element
                Dim sortParameter As String = gtools.GetParameterOrPropertyValue(e, r.DestinationParameterName, d2, "Either")
                If sortParameter = "" Then
                Else


                    ' Create a new map linking IDs
                    Dim em As New ElementMap
                    ' Only the destination half is filled in. These maps are temporary holders of
                    ' ID plus value used for the comparison below; they are not added to
                    ' AllElementMaps.
                    em.DestinationDocumentName = r.DestinationDocument
                    em.DestinationID = e.Id.ToString
                    em.DestinationUniqueID = e.UniqueId.ToString
                    em.SortingParameter = sortParameter

                    ' Add to map
                    Parameter2ValueListMap.Add(em)
                End If
            Next

            ' Parameter1ValueListMap will contain the elements from list 1
            Parameter1ValueListMap.Clear()
            ' Mirrors the destination pass, filling only the source half of each temporary map.
            For Each e2 As Element In FilteredElement1List
                ' For each source element in the doc collector which meets criteria, the sorting parameter of the source element
                Dim sortParameter As String = gtools.GetParameterOrPropertyValue(e2, r.SourceParameterName, d1, "Either")
                If sortParameter = "" Then
                Else

                    ' Create a new map linking IDs
                    Dim em As New ElementMap
                    em.SourceDocumentName = r.SourceDocument
                    em.SourceID = e2.Id.ToString
                    em.SourceUniqueID = e2.UniqueId.ToString
                    em.SortingParameter = sortParameter

                    ' Add to map
                    Parameter1ValueListMap.Add(em)
                End If
            Next
            Dim added As Boolean = False
            ' With no source values nothing can pair, so the rule is skipped.
            If Parameter1ValueListMap.Count > 0 Then
                ' Create links

                For Each s As ElementMap In Parameter1ValueListMap
                    added = False
                    For Each d As ElementMap In Parameter2ValueListMap
                        ' The comparison is exact string equality. For example, a source with Mark
                        ' "D-101" pairs with every destination whose Mark is "D-101", and with no
                        ' destination whose Mark is "d-101".
                        If d.SortingParameter = s.SortingParameter Then
                            Dim em As New ElementMap
                            ' Create a new map linking IDs

                            em.SourceUniqueID = s.SourceUniqueID
                            em.SourceID = s.SourceID
                            em.SourceDocumentName = s.SourceDocumentName

                            em.DestinationUniqueID = d.DestinationUniqueID
                            em.DestinationID = d.DestinationID
                            em.DestinationDocumentName = d.DestinationDocumentName

                            ' Create name
                            Dim sDoc As Document = GetDocumentFromDocumentName(em.SourceDocumentName)
                            ' The source element is fetched again by its UniqueId only to build
                            ' the display key for the new pair.
                            Dim e As Element = sDoc.GetElement(em.SourceUniqueID)
                            Dim sortParam As String
                            ' The sort parameter the user has selected takes priority. With
                            ' nothing selected, the family and type name is used instead.
                            If SortParametersComboBox.Text <> "" Then
                                ' Use selected sort parameter
                                sortParam = gtools.GetParameterOrPropertyValue(e, SortParametersComboBox.Text, sDoc, "Either")
                            Else
                                ' Use family/type name
                                sortParam = gtools.GetFamilyNameAndTypeString(e, sDoc)
                            End If
                            ' The IDs are appended so that pairs sharing a sort value still get
                            ' different keys. For example, "Single Flush" plus source UniqueId
                            ' "u1" and destination Id "305" gives "Single Flush_u1305".
                            em.SortingParameter = sortParam & "_" & em.SourceUniqueID & em.DestinationID

                            ' "-" marks the pair as shown expanded, as the final message tells the
                            ' user.
                            em.ShowParameters = "-"

                            If r.ParameterSet <> "" Then
                                em.SourceParameterSet = r.ParameterSet & "-[Element1]"
                                em.DestinationParameterSet = r.ParameterSet & "-[Element2]"
                            End If

                            ' Duplicates are judged by ElementMap's Contains equality. Running the
                            ' same rules again adds, and counts, only the pairs it reports as
                            ' absent.
                            If Not AllElementMaps.Contains(em) Then
                                AllElementMaps.Add(em)
                                numCreated += 1

                            End If
                            added = True
                        End If
                    Next

                Next

            End If

        Next
        If numCreated > 0 Then
            ' Refresh grid
            ' If there is a current selected cell, preserve expanded view by selecting everything expanded
            If ElementMapsDataGrid.CurrentCell IsNot Nothing Then
                ' Passing the map of the current row lets the refreshed grid keep that row's
                ' expanded view.
                TransferMapsToDataGrid(False, GetElementMapFromSelectedDataGridRow(ElementMapsDataGrid.Rows(ElementMapsDataGrid.CurrentCell.RowIndex)), True)
            Else
                TransferMapsToDataGrid(False, Nothing, True)
            End If
            ' Write new stuff to project
            WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)

            ' DoneInitializing is held False while the combo is rebuilt. The remembered text is
            ' put back afterwards so the user's sort choice survives Items.Clear.
            DoneInitializing = False
            Dim mem As String = SortParametersComboBox.Text
            SortParametersComboBox.Items.Clear()
            ' Refill the sort parameter list from the updated element maps
            SortParametersComboBox.Items.AddRange(GetListOfPropertiesAndParametersFromElementMap(AllElementMaps, "Source", False, New List(Of Element)))
            SortParametersComboBox.Text = mem
            DoneInitializing = True

            MsgBox(numCreated & " new element pairs were created using your saved rules.  They have been added to the list and expanded (indicated by '-').  Review the element pairs list to see the changes.", vbOKOnly, "New Element Pairs Created")
        End If
    End Sub

    Private Sub ManageRulesButton_Click(sender As Object, e As EventArgs) Handles ManageRulesButton.Click
        TabControl1.SelectedIndex = 2
    End Sub

    ''' <summary>
    ''' Removes the first rule matching each selected name. Exit For after Remove stops the
    ''' enumeration of the list that just changed, and names are kept unique when rules are saved.
    ''' The file is rewritten only if something was removed, but the list box is always refreshed.
    ''' </summary>
    Private Sub DeleteButton_Click(sender As Object, e As EventArgs) Handles DeleteButton.Click
        Dim removed As Boolean = False
        For Each name As String In RuleNameListBox.SelectedItems
            For Each r As MatchElementsRule In AllMatchElementRules

                If r.RuleName = name Then

                    AllMatchElementRules.Remove(r)
                    removed = True
                    Exit For
                End If
            Next

        Next

        If removed Then
            ' Write to shared file
            WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)
        End If

        ' Update listbox removing name
        RefreshRuleList()
    End Sub

    Private Sub RuleNameListBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles RuleNameListBox.SelectedIndexChanged
        ' Every change of selection repopulates the rule detail boxes, which
        ' ApplyValuesButton_Click later reads.
        RefreshMatchDisplayFields()
    End Sub

    ''' <summary>
    ''' Copies the selected rule's fields into the detail text boxes. With several names selected,
    ''' each one is processed in turn, so the boxes end up showing the last selected name that has a
    ''' rule. When nothing is selected, all boxes are cleared.
    ''' </summary>
    Private Sub RefreshMatchDisplayFields()
        If RuleNameListBox.SelectedIndex > -1 Then
            ' Select corresponding rule in collection
            For Each r As String In RuleNameListBox.SelectedItems


                For Each rule As MatchElementsRule In AllMatchElementRules
                    If rule.RuleName = r Then


                        MatchDocumentSourceTextBox.Text = rule.SourceDocument
                        MatchCategorySourceTextBox.Text = rule.SourceCategory
                        MatchFamilySourceTextBox.Text = rule.SourceFamily
                        MatchTypeSourceTextBox.Text = rule.SourceType
                        MatchParameterSourceTextBox.Text = rule.SourceParameterName

                        MatchDocumentDestinationTextBox.Text = rule.DestinationDocument
                        MatchCategoryDestinationTextBox.Text = rule.DestinationCategory
                        MatchFamilyDestinationTextBox.Text = rule.DestinationFamily
                        MatchTypeDestinationTextBox.Text = rule.DestinationType
                        MatchParameterDestinationTextBox.Text = rule.DestinationParameterName

                        MatchParameterSetTextBox.Text = rule.ParameterSet

                        ' Stops at the first rule with this name.
                        Exit For

                    End If
                Next
            Next
        Else
            MatchDocumentSourceTextBox.Text = ""
            MatchCategorySourceTextBox.Text = ""
            MatchFamilySourceTextBox.Text = ""
            MatchTypeSourceTextBox.Text = ""
            MatchParameterSourceTextBox.Text = ""

            MatchDocumentDestinationTextBox.Text = ""
            MatchCategoryDestinationTextBox.Text = ""
            MatchFamilyDestinationTextBox.Text = ""
            MatchTypeDestinationTextBox.Text = ""
            MatchParameterDestinationTextBox.Text = ""

            MatchParameterSetTextBox.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the create-tab state from the detail text boxes rather than from a rule object, so
    ''' it depends on RefreshMatchDisplayFields having filled them. It sets the combos, then selects
    ''' in each tree the node that corresponds to the stored category, family and type.
    ''' </summary>
    Private Sub ApplyValuesButton_Click(sender As Object, e As EventArgs) Handles ApplyValuesButton.Click
        If RuleNameListBox.SelectedIndex < 0 Then
            MsgBox("Select a rule first", vbOKOnly, "Select Rule")
            Exit Sub
        End If
        ' Force back to create tab
        TabControl1.SelectedIndex = 0
        ' Refresh fields on create tab
        LinkToSelfCheckBox.Checked = False
        CreateByMatchRadioButton.Checked = True

        Model1ComboBox.Text = MatchDocumentSourceTextBox.Text
        Model2ComboBox.Text = MatchDocumentDestinationTextBox.Text
        Elem1ParameterComboBox.Text = MatchParameterSourceTextBox.Text
        Elem2ParameterCombobox.Text = MatchParameterDestinationTextBox.Text
        CurrentParamSetComboBox.Text = MatchParameterSetTextBox.Text
        ' Now the hard part.. trying to synchronize the selected tree views!!!
        ' Determine what level of tree view selection to use for source list, them select that node in the treeview
        Dim trans1 As Boolean = False
        Dim tran2 As Boolean = False
        Dim fam1 As Boolean = False
        Dim fam2 As Boolean = False
        Dim cat1 As Boolean = False
        Dim cat2 As Boolean = False
        ' In this part determine which level of tree view selection to use for source list
        If MatchTypeSourceTextBox.Text <> "" Then
            trans1 = True
        ElseIf MatchFamilySourceTextBox.Text <> "" Then
            fam1 = True
        ElseIf MatchCategorySourceTextBox.Text <> "" Then
            cat1 = True
        End If

        ' In this part, select the correct node in the treeview.
        ' Compile a list of all treeview nodes, and then iterate through the list
        Dim treeNodeList As New List(Of TreeNode)

        ' The tree is flattened in pre-order. Each top node is added before its descendants,
        ' because GetAllTreeViewChildrenNodes leaves out the node it is given.
        For Each top As TreeNode In TreeView1.Nodes
            treeNodeList.Add(top)
            treeNodeList.AddRange(GetAllTreeViewChildrenNodes(top))
        Next

        ' Every matching node is selected in turn, so the last match in pre-order is the one left
        ' selected. If nothing matches, the tree's previous selection stays.
        For Each n As TreeNode In treeNodeList
            If trans1 Then
                If n.Level = 2 Then
                    ' type
                    ' Check that cell parent and its parent matches
                    If n.Text = MatchTypeSourceTextBox.Text And n.Parent.Text = MatchFamilySourceTextBox.Text And n.Parent.Parent.Text = MatchCategorySourceTextBox.Text Then
                        TreeView1.SelectedNode = n
                    End If
                End If
            ElseIf fam1 Then
                If n.Level = 1 Then
                    ' family
                    ' Check that cell parent matches
                    If n.Text = MatchFamilySourceTextBox.Text And n.Parent.Text = MatchCategorySourceTextBox.Text Then
                        TreeView1.SelectedNode = n
                    End If
                End If
            ElseIf cat1 Then
                If n.Level = 0 Then
                    ' categories
                    If n.Text = MatchCategorySourceTextBox.Text Then
                        TreeView1.SelectedNode = n
                    End If
                End If
            End If
        Next

        ' In this part determine which level of tree view selection to use for destination list
        If MatchTypeDestinationTextBox.Text <> "" Then
            tran2 = True
        ElseIf MatchFamilyDestinationTextBox.Text <> "" Then
            fam2 = True
        ElseIf MatchCategoryDestinationTextBox.Text <> "" Then
            cat2 = True
        End If

        ' In this part, select the correct node in the treeview.
        ' Compile a list of all treeview nodes, and then iterate through the list
        Dim treeNodeList2 As New List(Of TreeNode)

        For Each top As TreeNode In TreeView2.Nodes
            treeNodeList2.Add(top)
            treeNodeList2.AddRange(GetAllTreeViewChildrenNodes(top))
        Next

        ' Repeats the source-side search for the destination tree, using the destination text
        ' boxes.
        For Each n As TreeNode In treeNodeList2
            If tran2 Then
                If n.Level = 2 Then
                    ' type
                    ' Check that cell parent and its parent matches
                    If n.Text = MatchTypeDestinationTextBox.Text And n.Parent.Text = MatchFamilyDestinationTextBox.Text And n.Parent.Parent.Text = MatchCategoryDestinationTextBox.Text Then
                        TreeView2.SelectedNode = n
                    End If
                End If
            ElseIf fam2 Then
                If n.Level = 1 Then
                    ' family
                    ' Check that cell parent matches
                    If n.Text = MatchFamilyDestinationTextBox.Text And n.Parent.Text = MatchCategoryDestinationTextBox.Text Then
                        TreeView2.SelectedNode = n
                    End If
                End If
            ElseIf cat2 Then
                If n.Level = 0 Then
                    ' categories
                    If n.Text = MatchCategoryDestinationTextBox.Text Then
                        TreeView2.SelectedNode = n
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Recursive depth-first walk that adds each child followed by all of its descendants. The node
    ''' passed in is not included, and a leaf returns an empty list.
    ''' </summary>
    Public Function GetAllTreeViewChildrenNodes(ByVal parentNode As TreeNode) As List(Of TreeNode)
        Dim allNodes As New List(Of TreeNode)
        For Each n As TreeNode In parentNode.Nodes
            allNodes.Add(n)
            allNodes.AddRange(GetAllTreeViewChildrenNodes(n))
        Next
        Return allNodes
    End Function

    ''' <summary>
    ''' Lets the user pick a text file, reads its rules, and adds those not already present to
    ''' AllMatchElementRules. It then writes the merged set back and refreshes the rule list;
    ''' existing rules are never replaced.
    ''' </summary>
    Private Sub ImportRulesButton_Click(sender As Object, e As EventArgs) Handles ImportRulesButton.Click
        ' Pick text file!

        Dim ofd As New OpenFileDialog
        Dim startingPath As String
        ' Set project path in OFD
        If (MyDoc.GetWorksharingCentralModelPath IsNot Nothing) Then
            startingPath = ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath)
        End If
        ' If the model isn't workshared, startingPath stays Nothing. In VB, Nothing compares equal
        ' to "", so that case takes the Else branch.
        If startingPath <> "" Then
            ofd.InitialDirectory = Path.GetDirectoryName(startingPath)
        Else
            ' Try using default location of current project and go from there
            Try
                ' FileInfo throws on an empty path, for example a project that has never been
                ' saved. The empty Catch then leaves the dialog at its default folder.
                Dim fi As New FileInfo(MyDoc.PathName)
                ofd.InitialDirectory = fi.DirectoryName

            Catch ex As Exception

            End Try

        End If
        ofd.Filter = "Text|*.txt|All files (*.*)|*.*"
        Dim dr As DialogResult = ofd.ShowDialog

        If dr = System.Windows.Forms.DialogResult.OK Then

            ' Read the maps and rules from the selected file
            Dim lst As List(Of Object) = ReadElementAndParameterMapsFromTextFile(ofd.FileName)
            If lst IsNot Nothing Then
                If lst(2) IsNot Nothing Then
                    ' roll through the match element rules and add to all rules, write file, update list
                    Dim mears As New List(Of MatchElementsRule)
                    mears = lst(2)
                    For Each r In mears
                        ' Contains uses MatchElementsRule equality, so an imported rule that is
                        ' equal to an existing one is skipped.
                        If Not AllMatchElementRules.Contains(r) Then
                            AllMatchElementRules.Add(r)
                        End If
                    Next
                    ' Write merged rules to file
                    WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)
                    ' Update listbox
                    RefreshRuleList()
                End If

            End If

            ' This message appears whenever the dialog returns OK, even if the file yielded no
            ' rules.
            MsgBox("Finished merging Match Rules from selected file into current project.", vbOKOnly, "Import Match Rules")


        End If


    End Sub

End Class
