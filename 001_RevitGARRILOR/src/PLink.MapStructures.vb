Option Explicit On
Imports Autodesk.Revit.UI
Imports Autodesk.Revit
Imports Autodesk.Revit.Creation
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture


Partial Public Class PLink
    Inherits System.Windows.Forms.Form

    Private Sub LinkToSelfCheckBox_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles LinkToSelfCheckBox.CheckedChanged
        If LinkToSelfCheckBox.Checked = True Then
            ' The model text is copied before the tree is matched, so the second side names the
            ' same model as the first when the node search runs.
            Model2ComboBox.Text = Model1ComboBox.Text
            MakeTreeView2MatchTreeView1()
            ' Both sides get the same parameter, so each element is paired by its own unique ID.
            Elem1ParameterComboBox.Text = "GUID"
            Elem2ParameterCombobox.Text = "GUID"
'don't let user change anything
            Elem1ParameterComboBox.Enabled = False
            Elem2ParameterCombobox.Enabled = False
            ' TreeView2 is locked only after its selection has been copied. The match reflects
            ' TreeView1 at the moment of ticking, and later changes to TreeView1 are not re-copied
            ' by this handler.
            TreeView2.Enabled = False
            Model2ComboBox.Enabled = False
        Else
'let user change things...
            Elem1ParameterComboBox.Enabled = True
            Elem2ParameterCombobox.Enabled = True
            TreeView2.Enabled = True
            Model2ComboBox.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Selects the TreeView2 node whose text path equals that of TreeView1's selected node at the
    ''' same depth. If no node matches, or nothing is selected in TreeView1, TreeView2's selection
    ''' is left unchanged.
    ''' </summary>
    Private Sub MakeTreeView2MatchTreeView1()
        Dim Nodes2List As New List(Of TreeNode)  'treeview2 nodes to look through
        For Each FamNode As TreeNode In TreeView2.Nodes
            Nodes2List.Add(FamNode)
            ' Each top node is followed by what GetAllTreeViewChildrenNodes returns for it, so one
            ' flat loop can compare nodes of every depth.
            Nodes2List.AddRange(GetAllTreeViewChildrenNodes(FamNode))
        Next

        Dim Node1AsSelected As TreeNode
        'this node will be checked against all the nodes in treeview2 but is reset each time
        Node1AsSelected = TreeView1.SelectedNode

        'make sure a node is selected 
        If Node1AsSelected IsNot Nothing Then
            'Go through all the nodes in treeview2 until a match is found.
            'once a match is found (by text) then high light the node in treeview2
            'also check the nodes parents.
            'because the model name is the name of the family in one model and the category in another model
            'I kept the levels separate when changing (adding the parent node and parent parent node) to treeview1
            'so that the identity of a family type can be uniquely specified.
            For Each Node2 As TreeNode In Nodes2List
                'test if the highlighted node is at the type level
                If Node2.Level = 2 And Node1AsSelected.Level = 2 Then
                    'find it
                    If Node2.Text = Node1AsSelected.Text And
                        Node2.Parent.Text = Node1AsSelected.Parent.Text And
                        Node2.Parent.Parent.Text = Node1AsSelected.Parent.Parent.Text Then
                        ' The loop does not stop on a match, so if several nodes share the same
                        ' text path, the last one in Nodes2List ends up selected. For example,
                        ' "Type A" under "Fam X" under "Model M" matches only a node with that
                        ' same three-part path, not a "Type A" under "Fam Y".
                        TreeView2.SelectedNode = Node2
                    End If
                ElseIf Node2.Level = 1 And Node1AsSelected.Level = 1 Then 'deal with instance level
                    'find it
                    If Node2.Text = Node1AsSelected.Text And
                        Node2.Parent.Text = Node1AsSelected.Parent.Text Then
                        TreeView2.SelectedNode = Node2
                    End If
                ElseIf Node2.Level = 0 And Node1AsSelected.Level = 0 Then 'if its the model level (node level is 0)
                    If Node2.Text = Node1AsSelected.Text Then
                        ' At depth 0 only the node text is compared, because a top node has no
                        ' parent.
                        TreeView2.SelectedNode = Node2
                    End If
                End If
            Next
        End If
    End Sub

#Region "structure for me or dictionary"

    ''' <summary>
    ''' Pairs one source element with one destination element across two documents, together with
    ''' the parameter sets used on each side.
    ''' </summary>
    Structure ElementMap

        Public SourceUniqueID As String
        Public SourceID As String
        Public SourceDocumentName As String
        Public SourceParameterSet As String
        Public DestinationUniqueID As String
        Public DestinationID As String
        Public DestinationDocumentName As String
        Public DestinationParameterSet As String
        Public ShowParameters As String
        Public SortingParameter As String


        ''' <summary>
        ''' Two maps are equal when the source unique ID, source document, destination unique ID and
        ''' destination document all match. SourceID, DestinationID, the parameter sets,
        ''' ShowParameters and SortingParameter are ignored. An argument of another type makes CType
        ''' throw, which is caught and returns False.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Try
                Dim otherSourceUniqueID As String = CType(obj, ElementMap).SourceUniqueID
                Dim otherSourceDocumentName As String = CType(obj, ElementMap).SourceDocumentName
                Dim otherDestinationUniqueID As String = CType(obj, ElementMap).DestinationUniqueID
                Dim otherDestinationDocumentName As String = CType(obj, ElementMap).DestinationDocumentName

                If otherSourceUniqueID = SourceUniqueID And otherSourceDocumentName = SourceDocumentName And otherDestinationUniqueID = DestinationUniqueID And
                    otherDestinationDocumentName = DestinationDocumentName Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try
        End Function

    End Structure

    ''' <summary>
    ''' Holds a named pairing of an element 1 parameter with an element 2 parameter, along with the
    ''' value to use, prefix, suffix and formula text.
    ''' </summary>
    Structure ParameterMap

        Public MapName As String
        Public Element1ParameterName As String  'unique name (I added asterisk notation)
        Public Element2ParameterName As String
        Public ValueToUse As String 'this is shared parameter name uniquely specified
        Public Prefix As String
        Public Suffix As String
        Public Formula As String

        ''' <summary>
        ''' Equality uses only the map name and both parameter names, so ValueToUse, Prefix, Suffix
        ''' and Formula do not affect it. An argument that is not a ParameterMap fails the cast and
        ''' returns False.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Try
                Dim otherMapName As String = CType(obj, ParameterMap).MapName
                Dim otherElement1ParameterName As String = CType(obj, ParameterMap).Element1ParameterName
                Dim otherElement2ParameterName As String = CType(obj, ParameterMap).Element2ParameterName

                If otherMapName = MapName And otherElement1ParameterName = Element1ParameterName And otherElement2ParameterName = Element2ParameterName Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try
        End Function

    End Structure

    ''' <summary>
    ''' Holds the criteria for matching source elements to destination elements: the document,
    ''' category, family, type and parameter on each side, plus the operator between them.
    ''' </summary>
    Structure MatchElementsRule

        Public SourceDocument As String
        Public SourceCategory As String
        Public SourceFamily As String
        Public SourceType As String
        Public SourceParameterName As String
        Public ComparisonOperator As String
        Public DestinationDocument As String
        Public DestinationCategory As String
        Public DestinationFamily As String
        Public DestinationType As String
        Public DestinationParameterName As String
        Public RuleName As String 'unique name for the rule.
        Public ParameterSet As String 'Source or Destination Elements
        ''' <summary>
        ''' Rules are identified by RuleName alone, so two rules with different criteria but the
        ''' same name compare equal. An argument that is not a MatchElementsRule returns False
        ''' through the caught cast failure.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Try
                Dim otherRuleName As String = CType(obj, MatchElementsRule).RuleName

                If otherRuleName = RuleName Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try
        End Function

    End Structure

#End Region

End Class
