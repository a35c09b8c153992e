Imports System.Linq
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System
Imports System.Collections
Imports System.Collections.Generic


Public Class CircuitTagPlacer

    Private revit As Autodesk.Revit.UI.ExternalCommandData
    Dim MyApp As UIApplication
    Dim MyUIDoc As UIDocument
    Dim MyDoc As Document
    Dim docs As DocumentSet
    Dim SelectedElements As ElementSet

    ''' <summary>
    ''' Runs before the form is shown, so the Revit application, active document and current
    ''' selection are captured once here and shared by the click and load handlers below.
    ''' </summary>
    Sub New(ByVal RevitData As ExternalCommandData)
        revit = RevitData
        InitializeComponent()

        MyApp = revit.Application
        MyUIDoc = MyApp.ActiveUIDocument
        MyDoc = MyApp.ActiveUIDocument.Document
        SelectedElements = MyUIDoc.Selection.Elements

        ' Only the selection at construction time is checked here; the click handler re-reads the
        ' live selection rather than using SelectedElements.
        If SelectedElements.IsEmpty Then
            MsgBox("Select elements first.", , "Electrical Fixture Circuit Tagger")
            Me.Close()

        End If

    End Sub

    Private Sub PlaceTagsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlaceTagsButton.Click
        ' Val reads the leading numeric part of the text with a period as the decimal separator,
        ' so "2.1" gives 2.1 and text with no leading number gives 0; the note on the form asks
        ' for decimal input for this reason.
        Dim horizontalOffsetInches As Double = Val(HorizontalOffset.Text)
        Dim verticalOffsetInches As Double = Val(VerticalOffset.Text)
        Me.Close()

        Dim T As New Transaction(MyDoc, "Circuit Tag Placement")

        Dim ActiveView As View = MyUIDoc.Document.ActiveView
        Dim allElements As ICollection(Of Element)
        Dim familyName As String
        Dim typeName As String
        Dim tagTypeNames As String()

        Try

            Dim fClass As ElementClassFilter = New ElementClassFilter(GetType(FamilySymbol))

            Dim ViewScale As Integer = ActiveView.Scale
            ' Scales the typed offsets to the view scale: at a scale of 96 each typed unit becomes
            ' 1 model foot, at 48 it becomes 0.5, and at 192 it becomes 2.
            Dim inchSizeFromFeet As Double = ViewScale / 96

            Dim TagSelection As Reference

            Dim escPressed As Boolean = False
            Dim doneWithSelection As Boolean

            ' collect all the nested tag family symbols for later use.
            Dim collector_tag As FilteredElementCollector = New FilteredElementCollector(MyDoc)
            collector_tag.OfCategory(BuiltInCategory.OST_ElectricalFixtureTags)
            allElements = collector_tag.WherePasses(fClass).ToElements

            'this section checks for the tag to use in the ComboBox
            If FamilyTypeComboBox.Text = "" Then
                MsgBox("Please select a tag type.", , "No Tag Type Selected")
                Exit Sub
            End If

            ' The transaction must be open before CheckForDependentTag runs, because that function
            ' starts a SubTransaction, and before tags are created or moved.
            T.Start()

            ' Combo items are built as "Family: Type" by GetFamilyTypeListFromCategory, so the
            ' text must contain a ':'; only the type part is trimmed, which drops the space after
            ' the colon, while the family part is compared as it stands.
            tagTypeNames = FamilyTypeComboBox.Text.Split(":"c)
            familyName = tagTypeNames(0)
            ' trim the leading and trailing whitespace from the type name that follows the ":".
            typeName = tagTypeNames(1).Trim

            doneWithSelection = False


' With a pre-existing selection the loop body runs once, because doneWithSelection stays False.
' With an empty selection the user picks one element, it is tagged, and control returns here to
' clear it and prompt again until ESC is pressed.
LoopPoint:

            If doneWithSelection Then
                ' Clears the element picked on the previous pass so the Size = 0 test below
                ' triggers a new pick.
                MyUIDoc.Selection.Elements.Clear()
            End If

            ' see if there is an element with it's location property in the current selection.  otherwise, let user choose via objects
            TagSelection = Nothing
            ' check that there is an active selection
            If MyUIDoc.Selection.Elements.Size = 0 Then
                ' Marks pick mode so the jump at the end of the element loop repeats the prompt.
                doneWithSelection = True
                Try
                    ' PickObject throws OperationCanceledException when the user presses ESC; the
                    ' handler below treats any exception as the end of picking and jumps to the
                    ' commit, which keeps every tag already placed.
                    TagSelection = MyUIDoc.Selection.PickObject(ObjectType.Element, "Select Element")
                    ' add this element to the current selection
                    MyUIDoc.Selection.Elements.Add(MyDoc.GetElement(TagSelection.ElementId))
                Catch ex As Exception
                    ' we hit ESC so kill the tool
                    GoTo CleanUpTransaction
                End Try
            End If
            ' OK, at this point we have elements and they can be individually or collectively tagged

            ' We are now going to match tag to Family/Type.

            For Each elem As Element In MyUIDoc.Selection.Elements
                ' Only point-located elements can be tagged this way; elements with curve
                ' locations or no location give Nothing and are skipped.
                Dim typeLocation As LocationPoint = TryCast(elem.Location, LocationPoint)

                ' do not add a tag to something that does not have a location to tag
                If typeLocation Is Nothing Then
                    Continue For
                End If

                ' gonna skip if there already is a tag attached.

                Dim bHasDependentTagAttached As Boolean = False
                If (UntaggedOnlyCheckBox.Checked) Then
                    ' Only called when the box is ticked, since the check deletes and restores the
                    ' element inside a subtransaction for every selected element.
                    bHasDependentTagAttached = CheckForDependentTag(elem)

                End If

                If bHasDependentTagAttached Then
                    Continue For

                End If
                Dim position As XYZ = New XYZ(typeLocation.Point.X, typeLocation.Point.Y, typeLocation.Point.Z)
                ' position is overwritten with the offset tag point, while originalXYZ keeps the
                ' fixture point so the bounding box side can be chosen later.
                Dim originalXYZ As XYZ = New XYZ(typeLocation.Point.X, typeLocation.Point.Y, typeLocation.Point.Z)

                collector_tag = Nothing
                ' Only electrical fixtures get a collector; for any other category collector_tag
                ' stays Nothing and the element is skipped.
                If (elem.Category.Id.IntegerValue = BuiltInCategory.OST_ElectricalFixtures) Then
                    collector_tag = New FilteredElementCollector(MyDoc)
                    collector_tag.OfCategory(BuiltInCategory.OST_ElectricalFixtureTags)
                End If

                If Not collector_tag Is Nothing Then ' Skip to next element to be tagged
                    allElements = collector_tag.WherePasses(fClass).ToElements

                    Dim tagSymbol As Element = Nothing
                    Dim tagFamilyName As String

                    ' collect all the tag family symbols that match the current element category type.
                    For Each tagElem As Element In allElements
                        Try

                            Dim fSym As FamilySymbol = TryCast(tagElem, FamilySymbol)
                            tagFamilyName = fSym.Family.Name

                            ' we only want to add it once or you get a ton of tags placed and they all break apart if you move the elements that they are tagging. So we want to make sure and check if it is nothing first.
                            If (tagFamilyName = familyName) And tagSymbol Is Nothing Then
                                tagSymbol = tagElem
                            End If
                            'so this is setting the tagSymbol variable to the selected family and type
                            If (tagFamilyName = familyName) And (tagElem.Name = typeName) Then
                                tagSymbol = tagElem
                                Exit For ' got it - we can quit looking
                            End If
                        Catch ex As Exception
                            ' A failure on one symbol is reported and the search goes on with the
                            ' next symbol.
                            MsgBox("Error 4:  " & ex.Message.ToString)
                        End Try
                    Next


                    If Not tagSymbol Is Nothing Then
                        Try

                            Dim hinge As Double = 0.0

                            Dim tagFamInst As FamilyInstance = TryCast(elem, FamilyInstance)

                            Dim FacingVec As XYZ = New XYZ()
                            FacingVec = tagFamInst.FacingOrientation

                            Dim HandVec As XYZ = New XYZ()
                            HandVec = tagFamInst.HandOrientation

                            ' The rotation angle comes from the fixture's hand vector; for a hand
                            ' vector of (1, 0) Atan2 gives 0, so hinge becomes pi.
                            hinge = Math.Atan2(HandVec.Y, HandVec.X)
                            hinge = hinge + Math.PI ' half circle around since counter clockwise is positive

                            ' For a flipped work plane the pi added above is taken back out, so a
                            ' hand vector of (1, 0) gives hinge = 0.
                            If tagFamInst.IsWorkPlaneFlipped Then
                                hinge = hinge - Math.PI ' hinge corrected for when work plane is flipped
                            End If

                            Dim holdPosition As XYZ = New XYZ()
                            holdPosition = position

                            Dim imageVerticalOffset As Double = 0
                            Dim distX As Double = inchSizeFromFeet * horizontalOffsetInches
                            Dim distY As Double = inchSizeFromFeet * verticalOffsetInches
                            ' this math is just getting the location in space where the new tag should be placed based upon the rotation of the original object and the values it is offset by.
                            position = New XYZ(position.X + (distX * Math.Cos(hinge) - distY * Math.Sin(hinge)), position.Y - inchSizeFromFeet * imageVerticalOffset + (distY * Math.Cos(hinge) + distX * Math.Sin(hinge)), position.Z)


                            ' The tag is created with no leader and tagged by category, then
                            ' switched to the chosen symbol, because NewTag takes no type
                            ' argument.
                            Dim newTagElem As IndependentTag = MyUIDoc.Document.Create.NewTag(ActiveView, elem, False, TagMode.TM_ADDBY_CATEGORY, TagOrientation.Horizontal, position)
                            newTagElem.ChangeTypeId(tagSymbol.Id)


                            ' tag created, now lets see if it is too close to the original location so we can move it out of the way.
                            Dim tagNewBound As BoundingBoxXYZ = newTagElem.BoundingBox(ActiveView)

                            ' The threshold grows with the view scale in the same way as the
                            ' offsets, so the text inset stays the same size on the printed sheet.
                            Dim threshold As Double = 1.461227 * inchSizeFromFeet


                            Dim tagTextCenter As XYZ
                            ' Picks the bounding box edge facing away from the fixture: a tag left
                            ' of the fixture uses the right edge less threshold/2.7, otherwise the
                            ' left edge plus it; with no horizontal displacement the Else branch
                            ' is used.
                            If (position.X < originalXYZ.X) Then

                                tagTextCenter = New XYZ(tagNewBound.Max.Item(0) - (threshold / 2.7), 0, 0)


                            Else

                                tagTextCenter = New XYZ(tagNewBound.Min.Item(0) + (threshold / 2.7), 0, 0)

                            End If

                            ' The same choice is made vertically: a tag below the fixture, as in
                            ' the 2.1 ft example, uses the top edge less threshold/2, so the text
                            ' side nearest the fixture is the one aligned.
                            If position.Y < originalXYZ.Y Then

                                tagTextCenter = New XYZ(tagTextCenter.X, tagNewBound.Max.Item(1) - (threshold / 2), 0)

                            Else

                                tagTextCenter = New XYZ(tagTextCenter.X, tagNewBound.Min.Item(1) + (threshold / 2), 0)

                            End If

                            ' tag text location, now lets move the text center to the computed position.

                            Dim mTagLocationBeforeCheck As ObjectSnapTypes = (ObjectSnapTypes.Endpoints Or (ObjectSnapTypes.Intersections Or (ObjectSnapTypes.Midpoints Or (ObjectSnapTypes.Nearest Or (ObjectSnapTypes.WorkPlaneGrid Or ObjectSnapTypes.Centers)))))

                            ' This vector carries the chosen text point onto the computed
                            ' position, so the tag text rather than the tag origin ends up at the
                            ' offset point.
                            Dim adjustedtagTextCenter As XYZ = New XYZ(position.X - tagTextCenter.X, position.Y - tagTextCenter.Y, 0)

                            ' Pinned elements are not moved, so such a tag stays at the point it
                            ' was created at.
                            If (Not newTagElem.Pinned) Then
                                ElementTransformUtils.MoveElement(MyDoc, newTagElem.Id, adjustedtagTextCenter)
                            End If

                            position = holdPosition

                        Catch ex As Exception
                            MsgBox("Error 5:  " & ex.Message.ToString)
                        End Try

                    End If

                End If

            Next
            ' Only in pick mode does control go back to LoopPoint; a pre-existing selection is
            ' tagged in a single pass.
            If doneWithSelection Then
                GoTo LoopPoint
            End If

CleanUpTransaction:

        Catch ex As Exception
            MsgBox("Error 5:  " & ex.Message.ToString)
        End Try

        ' Reached after ESC, after a single pass, or after an error is reported, so tags placed
        ' before the stop are kept.
        T.Commit()

    End Sub


    Private Function CheckForDependentTag(e As Element) As Boolean
        ' Deleting inside a subtransaction that is then rolled back reports every element the
        ' delete would remove, including tags hosted on the element, and leaves the document
        ' unchanged. A transaction must already be open.
        Dim st As SubTransaction = New SubTransaction(MyDoc)
        st.Start()

        Dim ids As ICollection(Of ElementId) = MyDoc.Delete(e)

        st.RollBack()

        If Not ids Is Nothing Then
            ' The returned ids include the element itself, so a count of 1 means nothing depends
            ' on it.
            If 1 < ids.Count Then
                For Each id As ElementId In ids
                    ' The rollback has restored the dependents, so GetElement can resolve them and
                    ' read their categories.
                    Dim dependent As Element = MyDoc.GetElement(id)

                    ' Only an electrical fixture tag counts; other dependents, such as a tag of
                    ' another category, do not cause the element to be skipped.
                    If Not dependent Is Nothing AndAlso dependent.Category.Id.IntegerValue = BuiltInCategory.OST_ElectricalFixtureTags Then
                        Return True

                    End If
                Next

            End If


        End If

        Return False


    End Function

    Private Sub CircuitTagPlacer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Try


            Dim fClass As ElementClassFilter = New ElementClassFilter(GetType(FamilySymbol))
            Dim ElementFound As Boolean = False
            Dim allElements As ICollection(Of Element)

            ' Lists the tag symbols already in the document, so the default tag family is loaded
            ' only when no symbol of that family exists.
            Dim collector_tag As FilteredElementCollector = New FilteredElementCollector(MyDoc)
            collector_tag.OfCategory(BuiltInCategory.OST_ElectricalFixtureTags)
            allElements = collector_tag.WherePasses(fClass).ToElements

            'Step One

            'Avoid issues by loading tags via rfa in PersonalFolder\RFTools Files folder
            Dim TagName As String = "Electrical Fixture Tag"
            'on one company's domain a special tag is used first.
            If Environment.UserDomainName.ToUpper.Contains("GARNETRA") Then
                ' On one particular user domain the default family name changes, and the search
                ' and the written file name both use it.
                TagName = "Electrical Fixture Tag (G)"
            End If

            Dim fSym As FamilySymbol
            Dim FamilyName As String

            'Step Two


            For Each elem As Element In allElements
                Try
                    fSym = TryCast(elem, FamilySymbol)
                    FamilyName = fSym.Family.Name
                    ' A match on family name is enough; the type names inside the family are not
                    ' checked here.
                    If FamilyName = TagName Then
                        ElementFound = True
                    End If
                Catch ex As Exception
                    MsgBox("Error 2:  " & ex.Message.ToString)
                End Try
            Next

            'Step Three

            If ElementFound = False Then
                ' Loading a family changes the document, so it needs its own transaction,
                ' committed before the combo box is filled.
                Dim t As New Transaction(MyDoc, "Load Tag")
                t.Start()
                Try
                Dim MyMyDocumentsLocation As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                Dim TagDirectory As String = MyMyDocumentsLocation & "\RFTools Files\"
                ' The folder is created if missing so the write below has a target; an existing
                ' file of the same name is overwritten.
                My.Computer.FileSystem.CreateDirectory(TagDirectory)
                Dim TagPath As String = TagDirectory & TagName & ".rfa"
                ' The same embedded family bytes are written whichever TagName was chosen; only
                ' the file name differs.
                System.IO.File.WriteAllBytes(TagPath, My.Resources.Electrical_Fixture_Tag__G_)
                ' Dir returns an empty string when the path does not exist, so the load is
                ' attempted only if the write left a file.
                If Dir(TagPath) <> "" Then
                    MyDoc.LoadFamily(TagPath)

                Else
                    MsgBox("Cannot find tag at location: " & TagPath, , "Attempting to Load Tag Family")

                End If
                t.Commit()
                Catch
                    If t.GetStatus() = TransactionStatus.Started Then t.RollBack()
                    Throw
                End Try

            End If

            'Step Four - this is what loads the combobox.
            Dim fTypeList As List(Of String) = New List(Of String)
            ' Built after any family load above, so a newly loaded tag family appears in the list.
            fTypeList = GetFamilyTypeListFromCategory(BuiltInCategory.OST_ElectricalFixtureTags, MyDoc)

            ' Add the content of the returned list to the combobox
            FamilyTypeComboBox.Items.Clear()

            FamilyTypeComboBox.Items.AddRange(fTypeList.ToArray())
            ' find the TypeList that has the following name: Electrical Fixture Tag
            For ComboFamIndex As Integer = 0 To FamilyTypeComboBox.Items.Count - 1
                ' Preselects the first Circuit type of either default family; if neither exists
                ' the box stays empty and the click handler asks for a selection.
                If FamilyTypeComboBox.Items(ComboFamIndex).ToString.StartsWith("Electrical Fixture Tag (G): Circuit") Or FamilyTypeComboBox.Items(ComboFamIndex).ToString.StartsWith("Electrical Fixture Tag: Circuit") Then
                    FamilyTypeComboBox.SelectedIndex = ComboFamIndex
                    ' exit the for loop if we found the combo box item we want
                    Exit For
                End If
            Next
        Catch ex As Exception
            MsgBox("Error 3:  " & ex.Message.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Returns one "Family: Type" string per element type of the given category, in collector
    ''' order; the click handler splits these strings on ':' to find the tag symbol again.
    ''' </summary>
    Private Function GetFamilyTypeListFromCategory(ByVal MyBIC As BuiltInCategory, ByVal CurrentDocument As Document) As List(Of String)

        'create the list of families and types we will add to the combobox.

        'create two filters to apply to the element collector.
        'LogicalAndFilters require that both the filters you pass through it be true 
        'CategoryFilters filter to only allow elements of a specific category through them
        'ElementClassFilters filter to only allow elements of a specific class through them
        Dim room_Collector As FilteredElementCollector = New FilteredElementCollector(CurrentDocument)

        Dim catFilter As ElementCategoryFilter = New ElementCategoryFilter(MyBIC)
        ' Filtering on ElementType keeps only types, not placed instances, so each tag type is
        ' listed once.
        Dim classfilter As ElementClassFilter = New ElementClassFilter(GetType(ElementType))
        Dim combinedFilter As LogicalAndFilter = New LogicalAndFilter(catFilter, classfilter)

        Dim allElements As ICollection(Of Element) = room_Collector.WherePasses(combinedFilter).ToElements

        Dim ReturnList As List(Of String) = New List(Of String)

        Dim tools As GeneralTools = New GeneralTools()

        For Each elem As Element In allElements
            Dim famName As String = tools.GetFamilyStringFromElement(elem, CurrentDocument)
            Dim typName As String = tools.GetTypeStringFromElement(elem, CurrentDocument)
            ReturnList.Add(famName & ": " & typName)
        Next

        Return ReturnList

    End Function

End Class
