Imports System.Linq
Imports System.Windows.Forms
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.UI

Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds ElementsToModify, the family-and-type name list and the parameter pickers from the
    ''' form's current options. Control runs in stages. It finds open documents whose titles match
    ''' the host's link types, then collects candidates from the host (active view or whole model)
    ''' and from each matched linked document. It narrows them by the chosen preset, or by the
    ''' categories listed in CategoriesToUseListBox, and keeps only selected ones when the selection
    ''' option is on. The method reads and writes the shared fields MyApp, MyDoc, ElementsToModify,
    ''' LinkedElementsToModify and ListOfParamsForUse. ElementsToModify must be final before
    ''' LinkedElementsToModify is pruned, the names are listed and the parameter list is built.
    ''' </summary>
    Private Sub RefreshItemList()

        ' Until FinishedInitializing is True the method returns at once, so any call made before
        ' then leaves the list, the sets, the label and the pickers untouched.
        If FinishedInitializing = False Then
            Exit Sub
        End If

        ' MyApp and MyDoc are re-read on every call, so each refresh works on whichever document
        ' is active at that moment rather than the one active when the form opened.
        MyApp = RevitData.Application
        Dim uidoc As UIDocument = MyApp.ActiveUIDocument
        MyDoc = MyApp.ActiveUIDocument.Document

        'Determine if we should gather linked files and their elements
        Dim CheckForLinkedModels As Boolean = IncludeLinkedFilesCheckBox.Checked


        '~~~~The following section gets a collection of all links in the current doc, adds a document pointer to the linked document set
        Dim LinkedDocuments As New DocumentSet

        ' Linked documents are only gathered when the checkbox is ticked; with it cleared
        ' LinkedDocuments stays empty and every later linked-document loop is skipped by the same
        ' flag.
        If CheckForLinkedModels = True Then
            Dim RevitLinkTypeCollector As New FilteredElementCollector(MyDoc)

            ' This collects link types (RevitLinkType elements), not placed link instances, so
            ' each linked file is considered once however many times it is placed.
            Dim LinkedFileList2 As IList(Of Element) = RevitLinkTypeCollector.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkType)).ToElements()

            For Each MyLinkedInstance As Element In LinkedFileList2
                Try

                    Dim RVLink As RevitLinkType = TryCast(MyLinkedInstance, RevitLinkType)
                    ' A link is matched to an open document purely by comparing the document title
                    ' with the link type's name; a link whose loaded document has a different
                    ' title, or is not open in the session, adds nothing.
                    For Each doc As Document In MyApp.Application.Documents
                        If doc.Title.Equals(RVLink.Name) Then
                            LinkedDocuments.Insert(doc)
                            ' Stops at the first title match, so two open documents sharing a
                            ' title contribute only the first one found.
                            Exit For
                        End If
                    Next

                Catch ex As Exception
                    ' An error for one link shows its message and the loop moves on to the next
                    ' link; links already matched stay in LinkedDocuments.
                    MsgBox(ex.Message)
                End Try
            Next

        End If


        '~~~End Part that looks for linked documents
        '~~~Prepare for the selected items

        Dim setID As ICollection(Of ElementId) = uidoc.Selection.GetElementIds()

        Dim FamInstanceCollector As FilteredElementCollector
        Dim FamInstanceList As ICollection(Of Element)

        FamInstanceCollector = New FilteredElementCollector(MyDoc)

        'Gather the family instances
        FamInstanceList = FamInstanceCollector.OfClass(GetType(FamilyInstance)).ToElements

        'Now gather all the elements in the current view
        Dim thiscollection As FilteredElementCollector


        ' The view-scoped collector only yields elements visible in the active view; otherwise the
        ' whole host document is searched. The selected-items option does not pick a scope of its
        ' own here; selection is applied later by id.
        If Me.RadioButton_CurrentView.Checked Then
            thiscollection = New FilteredElementCollector(MyDoc, MyDoc.ActiveView.Id)

        Else
            thiscollection = New FilteredElementCollector(MyDoc)
        End If

        'Loop through all elements passing the filter

        Dim categoryFilter As ElementClassFilter = New ElementClassFilter(GetType(FamilyInstance))
        ' An OR of a filter with itself passes exactly what the filter alone passes, so this
        ' starts the base filter as FamilyInstance elements only, typed as LogicalOrFilter so
        ' later steps can wrap it.
        Dim BigFilter As LogicalOrFilter = New LogicalOrFilter(categoryFilter, categoryFilter)


        ' These filter variables are reused later by the Circuits, Spaces, Views and Sheets
        ' presets, which overwrite them with their own filters.
        Dim ToGetCircuitsCategoryFilter, ToGetSpaceCategory, ToGetViewCategory, ToGetSheetCategory, ToElecEquip As ElementCategoryFilter

        ' In selected-items mode the base filter is widened so that selected elements of several
        ' extra categories pass even though they are not FamilyInstances. Each step wraps the
        ' previous BigFilter in a new OR, so the final filter passes an element matching the class
        ' filter or any one of the added categories.
        If Me.RadioButton_selecteditemsonly.Checked Then

            'Check if anything selected. if not, clear the list and end function
            If setID.Count = 0 And LinkedElementsToModify.Size = 0 Then
                ItemListBox.Items.Clear()
                ElementsToModify.Clear()
                ItemCountLabel.Text = "0 Elements in Filtered Selection"
                Exit Sub
            End If

            ' The numeric values are category ids cast to BuiltInCategory; they are used as given,
            ' alongside the named enum members.
            ToGetCircuitsCategoryFilter = New ElementCategoryFilter(CType(-2005008, BuiltInCategory))
            BigFilter = New LogicalOrFilter(ToGetCircuitsCategoryFilter, categoryFilter)

            ToGetSpaceCategory = New ElementCategoryFilter(CType(-2005004, BuiltInCategory))
            BigFilter = New LogicalOrFilter(ToGetSpaceCategory, BigFilter)

            ToGetViewCategory = New ElementCategoryFilter(CType(-2005003, BuiltInCategory))
            BigFilter = New LogicalOrFilter(ToGetViewCategory, BigFilter)

            ToElecEquip = New ElementCategoryFilter(CType(-2005009, BuiltInCategory))
            BigFilter = New LogicalOrFilter(ToElecEquip, BigFilter)

            ToElecEquip = New ElementCategoryFilter(BuiltInCategory.OST_LightingDeviceTags)
            BigFilter = New LogicalOrFilter(ToElecEquip, BigFilter)

            ToElecEquip = New ElementCategoryFilter(CType(-2008003, BuiltInCategory))
            BigFilter = New LogicalOrFilter(ToElecEquip, BigFilter)

            ToElecEquip = New ElementCategoryFilter(CType(-2008057, BuiltInCategory))
            BigFilter = New LogicalOrFilter(ToElecEquip, BigFilter)

            ToElecEquip = New ElementCategoryFilter(CType(-2005010, BuiltInCategory))
            BigFilter = New LogicalOrFilter(ToElecEquip, BigFilter)

            ToElecEquip = New ElementCategoryFilter(CType(-2008047, BuiltInCategory))
            BigFilter = New LogicalOrFilter(ToElecEquip, BigFilter)

            ToElecEquip = New ElementCategoryFilter(BuiltInCategory.OST_FireAlarmDeviceTags)
            BigFilter = New LogicalOrFilter(ToElecEquip, BigFilter)

            ToElecEquip = New ElementCategoryFilter(CType(-2008004, BuiltInCategory))
            BigFilter = New LogicalOrFilter(ToElecEquip, BigFilter)

            ToElecEquip = New ElementCategoryFilter(CType(-2008048, BuiltInCategory))
            BigFilter = New LogicalOrFilter(ToElecEquip, BigFilter)

            ToElecEquip = New ElementCategoryFilter(CType(-2008038, BuiltInCategory))
            BigFilter = New LogicalOrFilter(ToElecEquip, BigFilter)

        End If


        ' This base list is what the "All Items (Non-system)" preset and the single-category
        ' presets (Mechanical Equipment through Plumbing Fixtures) filter. In non-selection mode
        ' it holds only FamilyInstances, so those presets never see other element kinds unless the
        ' selection widening above applied.
        Dim filteredElementList As ICollection(Of Element) = thiscollection.WherePasses(BigFilter).ToElements

        'Perform same operation on the linked documents
        '-Change Scope to collection of linked documents!


        If CheckForLinkedModels = True Then

            ' Linked collectors always span the whole linked document, whatever the current-view
            ' option says.
            For Each ALinkedDoc As Document In LinkedDocuments

                Dim linkedthiscollection As FilteredElementCollector = New FilteredElementCollector(ALinkedDoc)


                Try

                    Dim linkedcategoryFilter As ElementClassFilter = New ElementClassFilter(GetType(FamilyInstance))
                    ' Same starting point as the host: FamilyInstance only, widened below in
                    ' selection mode with the same category list the host uses.
                    Dim BiglinkedFilter As LogicalOrFilter = New LogicalOrFilter(linkedcategoryFilter, linkedcategoryFilter)

                    ' This repeats the host's empty-selection check. If it fires, the method exits
                    ' without finishing the remaining linked documents or any later step.
                    If Me.RadioButton_selecteditemsonly.Checked Then

                        'Check if anything selected. if not, clear the list and end function
                        If setID.Count = 0 And LinkedElementsToModify.Size = 0 Then
                            ItemListBox.Items.Clear()
                            ElementsToModify.Clear()
                            ItemCountLabel.Text = "0 Elements in Filtered Selection"
                            Exit Sub
                        End If

                        Dim linkedCategoryToAdd As ElementCategoryFilter

                        linkedCategoryToAdd = New ElementCategoryFilter(CType(-2005008, BuiltInCategory))
                        BiglinkedFilter = New LogicalOrFilter(linkedCategoryToAdd, linkedcategoryFilter)

                        linkedCategoryToAdd = New ElementCategoryFilter(CType(-2005004, BuiltInCategory))
                        BiglinkedFilter = New LogicalOrFilter(linkedCategoryToAdd, BiglinkedFilter)

                        linkedCategoryToAdd = New ElementCategoryFilter(CType(-2005003, BuiltInCategory))
                        BiglinkedFilter = New LogicalOrFilter(linkedCategoryToAdd, BiglinkedFilter)

                        linkedCategoryToAdd = New ElementCategoryFilter(CType(-2005009, BuiltInCategory))
                        BiglinkedFilter = New LogicalOrFilter(linkedCategoryToAdd, BiglinkedFilter)

                        linkedCategoryToAdd = New ElementCategoryFilter(BuiltInCategory.OST_LightingDeviceTags)
                        BiglinkedFilter = New LogicalOrFilter(linkedCategoryToAdd, BiglinkedFilter)

                        linkedCategoryToAdd = New ElementCategoryFilter(CType(-2008003, BuiltInCategory))
                        BiglinkedFilter = New LogicalOrFilter(linkedCategoryToAdd, BiglinkedFilter)

                        linkedCategoryToAdd = New ElementCategoryFilter(CType(-2008057, BuiltInCategory))
                        BiglinkedFilter = New LogicalOrFilter(linkedCategoryToAdd, BiglinkedFilter)

                        linkedCategoryToAdd = New ElementCategoryFilter(CType(-2005010, BuiltInCategory))
                        BiglinkedFilter = New LogicalOrFilter(linkedCategoryToAdd, BiglinkedFilter)

                        linkedCategoryToAdd = New ElementCategoryFilter(CType(-2008047, BuiltInCategory))
                        BiglinkedFilter = New LogicalOrFilter(linkedCategoryToAdd, BiglinkedFilter)

                        linkedCategoryToAdd = New ElementCategoryFilter(BuiltInCategory.OST_FireAlarmDeviceTags)
                        BiglinkedFilter = New LogicalOrFilter(linkedCategoryToAdd, BiglinkedFilter)

                        linkedCategoryToAdd = New ElementCategoryFilter(CType(-2008004, BuiltInCategory))
                        BiglinkedFilter = New LogicalOrFilter(linkedCategoryToAdd, BiglinkedFilter)

                        linkedCategoryToAdd = New ElementCategoryFilter(CType(-2008048, BuiltInCategory))
                        BiglinkedFilter = New LogicalOrFilter(linkedCategoryToAdd, BiglinkedFilter)

                        linkedCategoryToAdd = New ElementCategoryFilter(CType(-2008038, BuiltInCategory))
                        BiglinkedFilter = New LogicalOrFilter(linkedCategoryToAdd, BiglinkedFilter)

                    End If
                    ' The linked document is filtered with its own copy of the filter so that host
                    ' and linked results use the same rule.
                    Dim linkedFilteredElementList As ICollection(Of Element) = linkedthiscollection.WherePasses(BiglinkedFilter).ToElements

                    'now process the rest of linked doc and fold both types into one list

                    For Each linkedElement In linkedFilteredElementList
                        ' Linked elements are appended to the host list, so every later step
                        ' treats host and linked elements alike. Selection tests later check
                        ' either the host selection ids or membership in LinkedElementsToModify.
                        filteredElementList.Add(linkedElement)
                    Next 'end of catch for linked elements passing filters
                Catch
                    ' Any failure while filtering or appending for one linked document shows this
                    ' message and moves on to the next document.
                    MsgBox("Unable to filter one of the selected categories.")

                End Try

            Next

        End If

        ' The working set is emptied before the branches below refill it, so it never keeps
        ' elements from an earlier refresh.
        ElementsToModify.Clear()


        ' Presets are chosen by exact text match on the combo box; text that matches no branch
        ' leaves ElementsToModify empty.
        If Me.PresetsRadioButton.Checked = True Then
            If Me.PresetsComboBox.Text = "All Items (Non-system)" Then
                If Me.RadioButton_selecteditemsonly.Checked = True Then

                    For Each currentElement In filteredElementList
                        ' In selection mode an element is kept if its id is in the host selection
                        ' or it is one of the stored linked elements; Or evaluates both tests.
                        If setID.Contains(currentElement.Id) Or LinkedElementsToModify.Contains(currentElement) Then
                            ElementsToModify.Insert(currentElement)
                        End If

                    Next
                Else
                    For Each currentElement In filteredElementList
                        ' Without selection mode every element of the base list is kept, host and
                        ' linked alike.
                        ElementsToModify.Insert(currentElement)
                    Next
                End If

            ElseIf Me.PresetsComboBox.Text = "All Items" Then
                'Get the entire collection of elements and cycle through them
                Dim myCol7 As FilteredElementCollector

                ' "All Items" ignores the base list and builds a fresh collector with the same
                ' view-or-document scope.
                If Me.RadioButton_CurrentView.Checked Then
                    myCol7 = New FilteredElementCollector(MyDoc, MyDoc.ActiveView.Id)
                Else
                    myCol7 = New FilteredElementCollector(MyDoc)
                End If

                'Loop through all elements passing the filter
                filteredElementList = myCol7.WhereElementIsNotElementType.ToElements

                'Perform same operation on the linked documents
                '-Change Scope to collection of linked documents!
                If CheckForLinkedModels = True Then

                    ' Each linked document contributes all of its non-type elements; its scope is
                    ' the whole linked document.
                    For Each ALinkedDoc As Document In LinkedDocuments
                        Dim linkedcollection As FilteredElementCollector = New FilteredElementCollector(ALinkedDoc)

                        Try
                            Dim linkedElementList As ICollection(Of Element) = linkedcollection.WhereElementIsNotElementType.ToElements
                            For Each linkedElement In linkedElementList
                                filteredElementList.Add(linkedElement)
                            Next 'end of catch for linked elements passing filters
                        Catch
                            MsgBox("Unable to filter one of the selected categories.")

                        End Try


                    Next

                End If



                ' The same selection rule as the other presets: host selection ids or stored
                ' linked elements.
                If Me.RadioButton_selecteditemsonly.Checked = True Then
                    For Each currentElement In filteredElementList
                        If setID.Contains(currentElement.Id) Or LinkedElementsToModify.Contains(currentElement) Then
                            ElementsToModify.Insert(currentElement)
                        End If
                    Next
                Else
                    For Each currentElement In filteredElementList
                        ElementsToModify.Insert(currentElement)
                    Next

                End If

            ElseIf Me.PresetsComboBox.Text = "Mechanical Equipment" Then
                'select mech equip using filter
                If Me.RadioButton_selecteditemsonly.Checked = True Then
                    For Each currentElement In filteredElementList
                        If setID.Contains(currentElement.Id) Or LinkedElementsToModify.Contains(currentElement) Then
                            ' Category ids are compared as integers against the enum value, so
                            ' only elements whose category is exactly Mechanical Equipment are
                            ' kept, and subcategories do not match.
                            If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_MechanicalEquipment Then
                                ElementsToModify.Insert(currentElement)
                            End If
                        End If

                    Next
                Else
                    For Each currentElement In filteredElementList

                        If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_MechanicalEquipment Then
                            ElementsToModify.Insert(currentElement)
                        End If

                    Next
                End If

            ElseIf Me.PresetsComboBox.Text = "Mechanical Equip w/Elec Connectors" Then
                'select mech equip using filter
                If Me.RadioButton_selecteditemsonly.Checked = True Then
                    ' Keeps mechanical equipment that has at least one electrical-domain
                    ' connector. For example, a unit with two duct connectors and one power
                    ' connector sets the flag on the power connector and is kept; a unit with only
                    ' duct connectors leaves the flag False and is dropped.
                    For Each currentElement In filteredElementList
                        If setID.Contains(currentElement.Id) Or LinkedElementsToModify.Contains(currentElement) Then
                            If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_MechanicalEquipment Then
                                Dim Test As FamilyInstance = TryCast(currentElement, FamilyInstance)
                                Dim MepModel As MEPModel = Test.MEPModel

                                ' Only family instances with an MEP model are tested; others are
                                ' skipped without being kept.
                                If MepModel IsNot Nothing Then
                                    Dim eSystems As ElectricalSystemSet = MepModel.ElectricalSystems

                                    Dim conMgr As ConnectorManager
                                    Try
                                        conMgr = MepModel.ConnectorManager
                                    Catch ex As Exception
                                        ' If reading the connector manager fails, the element is
                                        ' skipped and the loop continues with the next one.
                                        Continue For
                                    End Try


                                    Dim conSet As ConnectorSet = Nothing
                                    If conMgr IsNot Nothing Then
                                        Try
                                            ' A failure reading the connectors is swallowed,
                                            ' leaving conSet Nothing, so the element is treated as
                                            ' having no electrical connector and is not kept.
                                            conSet = conMgr.Connectors
                                        Catch
                                        End Try
                                    End If
                                    Dim hasElecConnector As Boolean = False

                                    If conSet IsNot Nothing Then
                                        Dim cC As Connector
                                        For Each cC In conSet
                                            If cC.Domain = Domain.DomainElectrical Then
                                                hasElecConnector = True
                                                ' One electrical connector is enough; the scan stops
                                                ' at the first.
                                                Exit For
                                            End If
                                        Next
                                    End If

                                    If hasElecConnector = True Then
                                        ElementsToModify.Insert(currentElement)
                                    End If
                                End If
                            End If
                        End If

                    Next
                Else
                    ' Same connector test as the selection branch, applied to every mechanical
                    ' equipment element in the base list.
                    For Each currentElement In filteredElementList

                        If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_MechanicalEquipment Then
                            Dim Test As FamilyInstance = TryCast(currentElement, FamilyInstance)
                            Dim MepModel As MEPModel = Test.MEPModel

                            If MepModel IsNot Nothing Then
                                Dim eSystems As ElectricalSystemSet = MepModel.ElectricalSystems

                                Dim conMgr As ConnectorManager
                                Try
                                    conMgr = MepModel.ConnectorManager
                                Catch ex As Exception
                                    Continue For
                                End Try


                                Dim conSet As ConnectorSet = Nothing
                                If conMgr IsNot Nothing Then
                                    Try
                                        conSet = conMgr.Connectors
                                    Catch
                                    End Try
                                End If
                                Dim hasElecConnector As Boolean = False

                                If conSet IsNot Nothing Then
                                    Dim cC As Connector
                                    For Each cC In conSet
                                        If cC.Domain = Domain.DomainElectrical Then
                                            hasElecConnector = True
                                            Exit For
                                        End If
                                    Next
                                End If

                                If hasElecConnector = True Then
                                    ElementsToModify.Insert(currentElement)
                                End If
                            End If
                        End If

                    Next
                End If

            ElseIf Me.PresetsComboBox.Text = "Electrical Equipment" Then
                'select elec equip using filter
                If Me.RadioButton_selecteditemsonly.Checked = True Then
                    For Each currentElement In filteredElementList
                        If setID.Contains(currentElement.Id) Or LinkedElementsToModify.Contains(currentElement) Then
                            ' Exact category match on Electrical Equipment, restricted to selected
                            ' elements.
                            If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_ElectricalEquipment Then
                                ElementsToModify.Insert(currentElement)
                            End If
                        End If

                    Next
                Else
                    For Each currentElement In filteredElementList

                        ' Exact category match on Electrical Equipment over the whole base list.
                        If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_ElectricalEquipment Then
                            ElementsToModify.Insert(currentElement)
                        End If

                    Next
                End If


            ElseIf Me.PresetsComboBox.Text = "Electrical Fixtures" Then
                'select elec fix using filter
                If Me.RadioButton_selecteditemsonly.Checked = True Then
                    For Each currentElement In filteredElementList
                        If setID.Contains(currentElement.Id) Or LinkedElementsToModify.Contains(currentElement) Then
                            ' Exact category match on Electrical Fixtures, restricted to selected
                            ' elements.
                            If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_ElectricalFixtures Then
                                ElementsToModify.Insert(currentElement)
                            End If
                        End If

                    Next
                Else
                    For Each currentElement In filteredElementList

                        If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_ElectricalFixtures Then
                            ElementsToModify.Insert(currentElement)
                        End If

                    Next
                End If

            ElseIf Me.PresetsComboBox.Text = "Lighting Devices" Then
                'select lighting devices using filter
                If Me.RadioButton_selecteditemsonly.Checked = True Then
                    For Each currentElement In filteredElementList
                        If setID.Contains(currentElement.Id) Or LinkedElementsToModify.Contains(currentElement) Then
                            ' Exact category match on Lighting Devices, restricted to selected
                            ' elements.
                            If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_LightingDevices Then
                                ElementsToModify.Insert(currentElement)
                            End If
                        End If

                    Next
                Else
                    For Each currentElement In filteredElementList

                        If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_LightingDevices Then
                            ElementsToModify.Insert(currentElement)
                        End If

                    Next
                End If

            ElseIf Me.PresetsComboBox.Text = "Lighting Fixtures" Then
                'select lighting fixtures using filter
                If Me.RadioButton_selecteditemsonly.Checked = True Then
                    For Each currentElement In filteredElementList
                        If setID.Contains(currentElement.Id) Or LinkedElementsToModify.Contains(currentElement) Then
                            ' Exact category match on Lighting Fixtures, restricted to selected
                            ' elements.
                            If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_LightingFixtures Then
                                ElementsToModify.Insert(currentElement)
                            End If
                        End If

                    Next
                Else
                    For Each currentElement In filteredElementList

                        If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_LightingFixtures Then
                            ElementsToModify.Insert(currentElement)
                        End If

                    Next
                End If


            ElseIf Me.PresetsComboBox.Text = "Air Terminals" Then
                'select Air Terminals using filter
                If Me.RadioButton_selecteditemsonly.Checked = True Then
                    For Each currentElement In filteredElementList
                        If setID.Contains(currentElement.Id) Or LinkedElementsToModify.Contains(currentElement) Then
                            ' Air Terminals are matched by the duct terminal category.
                            If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_DuctTerminal Then
                                ElementsToModify.Insert(currentElement)
                            End If
                        End If

                    Next
                Else
                    For Each currentElement In filteredElementList

                        If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_DuctTerminal Then
                            ElementsToModify.Insert(currentElement)
                        End If

                    Next
                End If


            ElseIf Me.PresetsComboBox.Text = "Plumbing Fixtures" Then
                'select Plumbing Fixtures using filter
                If Me.RadioButton_selecteditemsonly.Checked = True Then
                    For Each currentElement In filteredElementList
                        If setID.Contains(currentElement.Id) Or LinkedElementsToModify.Contains(currentElement) Then
                            ' Exact category match on Plumbing Fixtures, restricted to selected
                            ' elements.
                            If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_PlumbingFixtures Then
                                ElementsToModify.Insert(currentElement)
                            End If
                        End If

                    Next
                Else
                    For Each currentElement In filteredElementList

                        If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_PlumbingFixtures Then
                            ElementsToModify.Insert(currentElement)
                        End If

                    Next
                End If

            ElseIf Me.PresetsComboBox.Text = "Circuits" Then
                'choose only electrical circuit elements

                Try
                    ' Circuits replace the base list with a fresh query in the same scope. If this
                    ' Try fails, filteredElementList keeps the base list, and the category test
                    ' further down still limits the result to the two circuit categories.
                    If Me.RadioButton_CurrentView.Checked Then
                        thiscollection = New FilteredElementCollector(MyDoc, MyDoc.ActiveView.Id)
                    Else
                        thiscollection = New FilteredElementCollector(MyDoc)
                    End If

                    'get categories
                    ToGetCircuitsCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_ElectricalCircuit)
                    ToElecEquip = New ElementCategoryFilter(CType(-2008152, BuiltInCategory))

                    ' An element passes if it is in either the electrical circuit category or the
                    ' second numeric category.
                    BigFilter = New LogicalOrFilter(ToGetCircuitsCategoryFilter, ToElecEquip)

                    ' The inverted class filter passes everything that is not an ElementType, so
                    ' the AND below keeps only instances of those categories.
                    Dim systemclassFilter = New ElementClassFilter(GetType(ElementType), True)

                    Dim FiltersCombined As New LogicalAndFilter(BigFilter, systemclassFilter)

                    filteredElementList = thiscollection.WherePasses(FiltersCombined).ToElements

                Catch ex As Exception
                    MsgBox("Unable to filter selected category.")

                End Try

                'Perform same operation on the linked documents
                If CheckForLinkedModels = True Then
                    ' Each linked document gets its own copy of the circuit filters, and its
                    ' matches are appended to the host list.
                    For Each ALinkedDoc As Document In LinkedDocuments
                        Dim linkedcollection As FilteredElementCollector = New FilteredElementCollector(ALinkedDoc)



                        Try
                            'get categories
                            Dim linkedToGetCircuitsCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_ElectricalCircuit)
                            Dim linkedSecondCircuitsCategoryFilter = New ElementCategoryFilter(CType(-2008152, BuiltInCategory))

                            Dim linkedBigFilter = New LogicalOrFilter(linkedToGetCircuitsCategoryFilter, linkedSecondCircuitsCategoryFilter)

                            Dim systemclassFilter = New ElementClassFilter(GetType(ElementType), True)

                            Dim FiltersCombined As New LogicalAndFilter(linkedBigFilter, systemclassFilter)

                            Dim linkedElementList As ICollection(Of Element) = linkedcollection.WherePasses(FiltersCombined).ToElements

                            For Each linkedElement In linkedElementList
                                filteredElementList.Add(linkedElement)
                            Next 'end of catch for linked elements passing filters
                        Catch
                            MsgBox("Unable to filter one of the selected categories.")

                        End Try

                    Next
                End If

                If Me.RadioButton_selecteditemsonly.Checked = True Then
                    For Each currentElement In filteredElementList
                        If setID.Contains(currentElement.Id) Or LinkedElementsToModify.Contains(currentElement) Then
                            ' The result is narrowed again to the same two categories used by the
                            ' query filter.
                            If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_ElectricalCircuit Or currentElement.Category.Id.IntegerValue = CType(-2008152, BuiltInCategory) Then
                                ElementsToModify.Insert(currentElement)
                            End If
                        End If

                    Next
                Else
                    For Each currentElement In filteredElementList

                        If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_ElectricalCircuit Or currentElement.Category.Id.IntegerValue = CType(-2008152, BuiltInCategory) Then
                            ElementsToModify.Insert(currentElement)
                        End If

                    Next
                End If


            ElseIf Me.PresetsComboBox.Text = "Spaces" Then
                'choose only Spaces elements

                Try
                    ' Spaces follow the same pattern as Circuits: a fresh scoped query of MEP
                    ' spaces that are not element types, with linked matches appended.
                    If Me.RadioButton_CurrentView.Checked Then
                        thiscollection = New FilteredElementCollector(MyDoc, MyDoc.ActiveView.Id)
                    Else
                        thiscollection = New FilteredElementCollector(MyDoc)
                    End If

                    'get categories
                    ToGetSpaceCategory = New ElementCategoryFilter(BuiltInCategory.OST_MEPSpaces)

                    Dim systemclassFilter = New ElementClassFilter(GetType(ElementType), True)

                    Dim FiltersCombined As New LogicalAndFilter(ToGetSpaceCategory, systemclassFilter)

                    ' If this query fails, the base list stays in place and the category test
                    ' below still keeps only spaces.
                    filteredElementList = thiscollection.WherePasses(FiltersCombined).ToElements


                Catch ex As Exception
                    MsgBox("Unable to filter selected category.")

                End Try

                'Perform same operation on the linked documents
                If CheckForLinkedModels = True Then
                    For Each ALinkedDoc As Document In LinkedDocuments
                        Dim linkedcollection As FilteredElementCollector = New FilteredElementCollector(ALinkedDoc)

                        Try
                            'get categories
                            Dim linkedToGetSpaceCategory = New ElementCategoryFilter(BuiltInCategory.OST_MEPSpaces)
                            Dim linkedsystemclassFilter = New ElementClassFilter(GetType(ElementType), True)

                            Dim linkedFiltersCombined As New LogicalAndFilter(linkedToGetSpaceCategory, linkedsystemclassFilter)

                            Dim linkedElementList As ICollection(Of Element) = linkedcollection.WherePasses(linkedFiltersCombined).ToElements

                            For Each linkedElement In linkedElementList
                                filteredElementList.Add(linkedElement)
                            Next 'end of catch for linked elements passing filters
                        Catch
                            MsgBox("Unable to filter one of the selected categories.")

                        End Try

                    Next
                End If

                If Me.RadioButton_selecteditemsonly.Checked = True Then
                    For Each currentElement In filteredElementList
                        If setID.Contains(currentElement.Id) Or LinkedElementsToModify.Contains(currentElement) Then
                            ' Only elements whose category is exactly MEP Spaces pass.
                            If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_MEPSpaces Then
                                ElementsToModify.Insert(currentElement)
                            End If
                        End If

                    Next
                Else
                    For Each currentElement In filteredElementList

                        If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_MEPSpaces Then
                            ElementsToModify.Insert(currentElement)
                        End If

                    Next
                End If


            ElseIf Me.PresetsComboBox.Text = "Views" Then
                'choose only views


                Try
                    ' Views use the same fresh-query pattern, with the Views category ANDed with
                    ' the non-type filter.
                    If Me.RadioButton_CurrentView.Checked Then
                        thiscollection = New FilteredElementCollector(MyDoc, MyDoc.ActiveView.Id)
                    Else
                        thiscollection = New FilteredElementCollector(MyDoc)
                    End If

                    'get categories
                    ToGetViewCategory = New ElementCategoryFilter(BuiltInCategory.OST_Views)
                    Dim systemclassFilter = New ElementClassFilter(GetType(ElementType), True)

                    Dim FiltersCombined As New LogicalAndFilter(ToGetViewCategory, systemclassFilter)

                    filteredElementList = thiscollection.WherePasses(FiltersCombined).ToElements

                Catch ex As Exception
                    MsgBox("Unable to filter selected category.")

                End Try

                'Perform same operation on the linked documents
                If CheckForLinkedModels = True Then
                    For Each ALinkedDoc As Document In LinkedDocuments
                        Dim linkedcollection As FilteredElementCollector = New FilteredElementCollector(ALinkedDoc)

                        Try
                            'get categories
                            Dim linkedToGetViewCategory = New ElementCategoryFilter(BuiltInCategory.OST_Views)
                            Dim linkedsystemclassFilter = New ElementClassFilter(GetType(ElementType), True)

                            Dim linkedFiltersCombined As New LogicalAndFilter(linkedToGetViewCategory, linkedsystemclassFilter)

                            Dim linkedElementList As ICollection(Of Element) = linkedcollection.WherePasses(linkedFiltersCombined).ToElements

                            For Each linkedElement In linkedElementList
                                filteredElementList.Add(linkedElement)
                            Next 'end of catch for linked elements passing filters
                        Catch
                            MsgBox("Unable to filter one of the selected categories.")

                        End Try

                    Next
                End If

                ' Unlike the other category presets, no category test follows here; every element
                ' in filteredElementList is kept, or only selected ones in selection mode.
                If Me.RadioButton_selecteditemsonly.Checked = True Then
                    For Each currentElement In filteredElementList
                        If setID.Contains(currentElement.Id) Or LinkedElementsToModify.Contains(currentElement) Then
                            ElementsToModify.Insert(currentElement)
                        End If

                    Next
                Else
                    For Each currentElement In filteredElementList
                        ElementsToModify.Insert(currentElement)
                    Next
                End If


            ElseIf Me.PresetsComboBox.Text = "Sheets" Then
                'choose only sheets


                Try
                    ' Sheets use the same fresh-query pattern with the Sheets category.
                    If Me.RadioButton_CurrentView.Checked Then
                        thiscollection = New FilteredElementCollector(MyDoc, MyDoc.ActiveView.Id)
                    Else
                        thiscollection = New FilteredElementCollector(MyDoc)
                    End If

                    'get categories
                    ToGetSheetCategory = New ElementCategoryFilter(BuiltInCategory.OST_Sheets)


                    Dim systemclassFilter = New ElementClassFilter(GetType(ElementType), True)

                    Dim FiltersCombined As New LogicalAndFilter(ToGetSheetCategory, systemclassFilter)

                    filteredElementList = thiscollection.WherePasses(FiltersCombined).ToElements

                Catch ex As Exception
                    MsgBox("Unable to filter selected category.")

                End Try

                'Perform same operation on the linked documents
                If CheckForLinkedModels = True Then
                    For Each ALinkedDoc As Document In LinkedDocuments
                        Dim linkedcollection As FilteredElementCollector = New FilteredElementCollector(ALinkedDoc)

                        Try
                            'get categories
                            Dim linkedToGetSheetCategory = New ElementCategoryFilter(BuiltInCategory.OST_Sheets)

                            Dim linkedsystemclassFilter = New ElementClassFilter(GetType(ElementType), True)

                            Dim linkedFiltersCombined As New LogicalAndFilter(linkedToGetSheetCategory, linkedsystemclassFilter)

                            Dim linkedElementList As ICollection(Of Element) = linkedcollection.WherePasses(linkedFiltersCombined).ToElements

                            For Each linkedElement In linkedElementList
                                filteredElementList.Add(linkedElement)
                            Next 'end of catch for linked elements passing filters
                        Catch
                            MsgBox("Unable to filter one of the selected categories.")

                        End Try

                    Next
                End If

                If Me.RadioButton_selecteditemsonly.Checked = True Then
                    For Each currentElement In filteredElementList
                        If setID.Contains(currentElement.Id) Or LinkedElementsToModify.Contains(currentElement) Then
                            ' Only elements whose category is exactly Sheets pass.
                            If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_Sheets Then
                                ElementsToModify.Insert(currentElement)
                            End If
                        End If

                    Next
                Else
                    For Each currentElement In filteredElementList
                        If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_Sheets Then
                            ElementsToModify.Insert(currentElement)
                        End If
                    Next
                End If

            End If

        ElseIf Me.OtherRadioButton.Checked = True Then
            'define filtered element set subject to the various combinations of the lists, on the main form

            'Get the entire collection of elements and cycle through them
            If Me.RadioButton_CurrentView.Checked Then
                ' The category-list mode uses the same view-or-document scope as the presets.
                thiscollection = New FilteredElementCollector(MyDoc, MyDoc.ActiveView.Id)
            Else
                thiscollection = New FilteredElementCollector(MyDoc)
            End If

            'Loop through all elements passing the filter

            'Retrieve the categories selected from the list of categories in the repository and use a LogicalOrFilter to gather those items. 
            If Me.CategoriesToUseListBox.Items.Count > 0 Then

                Try
                    ' Resetting BigFilter drops the FamilyInstance base filter, so this mode only
                    ' ever matches what the listed entries add.
                    BigFilter = Nothing
                    Dim eachItemName As String
                    For Each eachItemName In CategoriesToUseListBox.Items 'Add a filter for each category
                        ' Names for which GetCategoryFromString returns Nothing add no category
                        ' filter; the special entries tested below are handled separately.
                        Dim myCategory As Category = GetCategoryFromString(eachItemName)

                        If myCategory Is Nothing Then
                        Else 'Forms a big filter out of all the categories
                            Try
                                Dim aFilter As ElementCategoryFilter = New ElementCategoryFilter(myCategory.Id)
                                ' The first category seeds the filter as OR(a, a); each category
                                ' after that wraps it in another OR. For example, A then B gives
                                ' OR(OR(OR(a, a), a), b), which passes elements in A or B.
                                If BigFilter Is Nothing Then 'because the BigFilter is not yet assigned a value, we want to set it to the first filter. 
                                    BigFilter = New LogicalOrFilter(aFilter, aFilter)
                                End If
                                BigFilter = New LogicalOrFilter(BigFilter, aFilter)

                            Catch ex As Exception
                                ' A failure for one category is ignored and that category is
                                ' simply left out of the filter.
                                Dim testmessage As String = ""
                            End Try
                        End If
                    Next
                Catch ex As Exception
                    MsgBox("Unable to filter one of the selected categories.")

                End Try
            End If

            ' This holds the final host filter. It stays Nothing until BigFilter or one of the
            ' special-entry blocks below assigns it.
            Dim linkedBigandParamHasValueFilter As LogicalAndFilter

            Try
                ' Inverted class filter: passes elements that are not ElementTypes, so the
                ' selected categories yield instances and not their types.
                Dim linkedElHasCatFilter As ElementClassFilter = New ElementClassFilter(GetType(ElementType), True)

                If BigFilter Is Nothing Then
                    'If the BigFilter is not instantiated with an instance of the filters, then, in order to add a filter by family or class, we have to do something different
                Else
                    'Combine with a filter for elements that are not element types
                    linkedBigandParamHasValueFilter = New LogicalAndFilter(BigFilter, linkedElHasCatFilter)
                End If

                ' "System_Links_Other" builds an AND of the non-type filter with an inverted
                ' filter for every category and subcategory in the document's settings. The result
                ' passes instances whose category is none of them, that is, elements outside every
                ' listed category.
                If Me.CategoriesToUseListBox.Items.Contains("System_Links_Other") Then
                    Dim ElHasCatFilter As ElementClassFilter = New ElementClassFilter(GetType(ElementType), True)

                    Dim BigllinklFilter2 As LogicalAndFilter = New LogicalAndFilter(ElHasCatFilter, ElHasCatFilter)

                    For Each thecatgory As Category In MyDoc.Settings.Categories
                        Try
                            Dim aFilter As ElementCategoryFilter = New ElementCategoryFilter(thecatgory.Id, True)
                            ' Each inverted category filter narrows the AND further; a category
                            ' whose filter fails to build is skipped, so its elements are not
                            ' excluded.
                            BigllinklFilter2 = New LogicalAndFilter(BigllinklFilter2, aFilter)

                            'add subcategories
                            For Each thesubcat As Category In thecatgory.SubCategories
                                Try
                                    aFilter = New ElementCategoryFilter(thesubcat.Id, True)
                                    BigllinklFilter2 = New LogicalAndFilter(BigllinklFilter2, aFilter)

                                Catch ex As Exception
                                    Dim testmessage As String = ""
                                End Try
                            Next

                        Catch ex As Exception
                            Dim testmessage As String = ""
                        End Try
                    Next

                    ' These three categories are excluded explicitly as well, in addition to those
                    ' found in the document settings.
                    Dim linkedDefaultMEPFilters As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_ElectricalCircuit, True)
                    BigllinklFilter2 = New LogicalAndFilter(BigllinklFilter2, linkedDefaultMEPFilters)

                    linkedDefaultMEPFilters = New ElementCategoryFilter(CType(-2000182, BuiltInCategory), True)
                    BigllinklFilter2 = New LogicalAndFilter(BigllinklFilter2, linkedDefaultMEPFilters)

                    linkedDefaultMEPFilters = New ElementCategoryFilter(CType(-2000999, BuiltInCategory), True)
                    BigllinklFilter2 = New LogicalAndFilter(BigllinklFilter2, linkedDefaultMEPFilters)

                    Dim LinkedOrFilter As LogicalOrFilter
                    ' Each special-entry block ORs its own filter with whatever has been built so
                    ' far, then wraps the result as AND(x, x). That passes the same elements as x
                    ' alone and fits the LogicalAndFilter-typed accumulator.
                    If linkedBigandParamHasValueFilter Is Nothing Then
                        'If the filter is not instantiated with an instance of the filters, then, in order to add a filter by family or class, we have to do something different
                        LinkedOrFilter = New LogicalOrFilter(BigllinklFilter2, BigllinklFilter2)

                    Else
                        LinkedOrFilter = New LogicalOrFilter(linkedBigandParamHasValueFilter, BigllinklFilter2)
                    End If

                    'finally, add to the full filter
                    linkedBigandParamHasValueFilter = New LogicalAndFilter(LinkedOrFilter, LinkedOrFilter)

                End If


                If Me.CategoriesToUseListBox.Items.Contains("Wall Reveals") Then


                    ' Wall Reveals: one numeric category id ANDed with the non-type filter.
                    Dim LinkedWallRevealFilter As LogicalAndFilter = New LogicalAndFilter(New ElementCategoryFilter(CType(-2000182, BuiltInCategory)), linkedElHasCatFilter)

                    Dim LinkedWallRevealOrFilter As LogicalOrFilter
                    If linkedBigandParamHasValueFilter Is Nothing Then
                        LinkedWallRevealOrFilter = New LogicalOrFilter(LinkedWallRevealFilter, LinkedWallRevealFilter)
                    Else
                        LinkedWallRevealOrFilter = New LogicalOrFilter(linkedBigandParamHasValueFilter, LinkedWallRevealFilter)
                    End If

                    linkedBigandParamHasValueFilter = New LogicalAndFilter(LinkedWallRevealOrFilter, LinkedWallRevealOrFilter)

                End If


                If Me.CategoriesToUseListBox.Items.Contains("Wall Openings") Then
                    ' Wall Openings: instances of either of two numeric category ids.
                    Dim LinkedWallOpeningFilter As LogicalOrFilter = New LogicalOrFilter(New ElementCategoryFilter(CType(-2000999, BuiltInCategory)), New ElementCategoryFilter(CType(-2000997, BuiltInCategory)))
                    Dim LinkedWallOpFilter As LogicalAndFilter = New LogicalAndFilter(LinkedWallOpeningFilter, linkedElHasCatFilter)

                    Dim LinkedWallOpOrFilter As LogicalOrFilter
                    If linkedBigandParamHasValueFilter Is Nothing Then
                        LinkedWallOpOrFilter = New LogicalOrFilter(LinkedWallOpFilter, LinkedWallOpFilter)
                    Else
                        LinkedWallOpOrFilter = New LogicalOrFilter(linkedBigandParamHasValueFilter, LinkedWallOpFilter)
                    End If
                    linkedBigandParamHasValueFilter = New LogicalAndFilter(LinkedWallOpOrFilter, LinkedWallOpOrFilter)

                End If


                If Me.CategoriesToUseListBox.Items.Contains("Electrical Circuits") Then
                    ' Electrical Circuits: the same two categories used by the Circuits preset,
                    ' limited to non-type elements.
                    Dim LinkedSystemCircuitsFilter As LogicalOrFilter = New LogicalOrFilter(New ElementCategoryFilter(BuiltInCategory.OST_ElectricalCircuit), New ElementCategoryFilter(CType(-2008152, BuiltInCategory)))

                    Dim LinkedElectricalCircuitsFilter As LogicalAndFilter = New LogicalAndFilter(LinkedSystemCircuitsFilter, linkedElHasCatFilter)

                    Dim LinkedElectricalCircuitsOrFilter As LogicalOrFilter
                    If linkedBigandParamHasValueFilter Is Nothing Then
                        LinkedElectricalCircuitsOrFilter = New LogicalOrFilter(LinkedElectricalCircuitsFilter, LinkedElectricalCircuitsFilter)
                    Else
                        LinkedElectricalCircuitsOrFilter = New LogicalOrFilter(linkedBigandParamHasValueFilter, LinkedElectricalCircuitsFilter)
                    End If

                    linkedBigandParamHasValueFilter = New LogicalAndFilter(LinkedElectricalCircuitsOrFilter, LinkedElectricalCircuitsOrFilter)

                End If

                If Me.CategoriesToUseListBox.Items.Contains("Imported Categories CAD Links") Then

                    Dim LinkedImportOrFilter As LogicalOrFilter
                    If linkedBigandParamHasValueFilter Is Nothing Then
                        ' Imported CAD is matched by class (ImportInstance), not by category, and
                        ' gets no non-type restriction.
                        LinkedImportOrFilter = New LogicalOrFilter(New ElementClassFilter(GetType(ImportInstance)),
                                                                   New ElementClassFilter(GetType(ImportInstance)))
                    Else
                        LinkedImportOrFilter = New LogicalOrFilter(linkedBigandParamHasValueFilter, New ElementClassFilter(GetType(ImportInstance)))
                    End If
                    linkedBigandParamHasValueFilter = New LogicalAndFilter(LinkedImportOrFilter, LinkedImportOrFilter)
                End If

                ' The preset-stage list is emptied first. If no filter was assigned at all, the
                ' host contributes nothing and only linked elements can fill the list.
                filteredElementList.Clear()
                If Not linkedBigandParamHasValueFilter Is Nothing Then 'need if because linked elements can be in a previously-selected category in the link list, but NOT in the "FIRST DOCUMENT"

                    filteredElementList = thiscollection.WherePasses(linkedBigandParamHasValueFilter).ToElements

                End If

            Catch

                ' Any failure while building or running the host filter shows this message; the
                ' list may then be empty or partly built.
                MsgBox("Unable to filter one or more of the selected categories.")
            End Try

            'Perform the same task as above, this time for each of the projects in the repository.
            Dim BigLinkedFilter As LogicalAndFilter

            ' The same construction is repeated for each linked document, and its matches are
            ' appended to filteredElementList.
            If CheckForLinkedModels = True Then
                For Each linkedDocument As Document In LinkedDocuments

                    Dim linkedthiscollection As FilteredElementCollector = New FilteredElementCollector(linkedDocument)

                    'Loop through all elements passing the filter
                    'Retrieve the categories selected from the list of categories in the repository and use a LogicalOrFilter to gather those items. 
                    If Me.CategoriesToUseListBox.Items.Count > 0 Then

                        Try
                            ' BigFilter is rebuilt from scratch for each linked document from the
                            ' same list entries.
                            BigFilter = Nothing
                            Dim eachItemName As String
                            For Each eachItemName In CategoriesToUseListBox.Items 'Add a filter for each category
                                Dim myCategory As Category = GetCategoryFromString(eachItemName)

                                If myCategory Is Nothing Then
                                Else 'Forms a big filter out of all the categories
                                    Try
                                        Dim aFilter As ElementCategoryFilter = New ElementCategoryFilter(myCategory.Id)
                                        If BigFilter Is Nothing Then 'because the BigFilter is not yet assigned a value, we want to set it to the first filter. 
                                            BigFilter = New LogicalOrFilter(aFilter, aFilter)
                                        End If
                                        BigFilter = New LogicalOrFilter(BigFilter, aFilter)

                                    Catch ex As Exception
                                        Dim testmessage As String = ""
                                    End Try
                                End If
                            Next
                        Catch
                            MsgBox("Unable to filter one of the linked categories")

                        End Try

                    End If

                    ' This list is only assigned when BigLinkedFilter is not Nothing; otherwise
                    ' the append loop below raises an error, and the Catch reports it for this
                    ' document.
                    Dim filteredLinkedElementList As ICollection(Of Element)

                    Try
                        Dim linkedElHasCatFilter2 As ElementClassFilter = New ElementClassFilter(GetType(ElementType), True)


                        If BigFilter Is Nothing Then
                            'If the BigFilter is not instantiated with an instance of the filters, then, in order to add a filter by family or class, we have to do something different
                        Else
                            'Combine with a filter for elements that are not element types
                            BigLinkedFilter = New LogicalAndFilter(BigFilter, linkedElHasCatFilter2)
                        End If

                        If Me.CategoriesToUseListBox.Items.Contains("System_Links_Other") Then
                            Dim ElHasCatFilter3 As ElementClassFilter = New ElementClassFilter(GetType(ElementType), True)

                            Dim BigllinklFilter4 As LogicalAndFilter = New LogicalAndFilter(ElHasCatFilter3, ElHasCatFilter3)

                            ' Here the exclusion list comes from the linked document's own
                            ' categories, not from the host's.
                            For Each thecatgory As Category In linkedDocument.Settings.Categories
                                Try
                                    Dim aFilter As ElementCategoryFilter = New ElementCategoryFilter(thecatgory.Id, True)
                                    BigllinklFilter4 = New LogicalAndFilter(BigllinklFilter4, aFilter)

                                    'add subcategories
                                    For Each thesubcat As Category In thecatgory.SubCategories
                                        Try
                                            aFilter = New ElementCategoryFilter(thesubcat.Id, True)
                                            BigllinklFilter4 = New LogicalAndFilter(BigllinklFilter4, aFilter)

                                        Catch ex As Exception
                                            Dim testmessage As String = ""
                                        End Try
                                    Next

                                Catch ex As Exception
                                    Dim testmessage As String = ""
                                End Try
                            Next

                            Dim linkedDefaultMEPFilters2 As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_ElectricalCircuit, True)
                            BigllinklFilter4 = New LogicalAndFilter(BigllinklFilter4, linkedDefaultMEPFilters2)

                            linkedDefaultMEPFilters2 = New ElementCategoryFilter(CType(-2000182, BuiltInCategory), True)
                            BigllinklFilter4 = New LogicalAndFilter(BigllinklFilter4, linkedDefaultMEPFilters2)
                            linkedDefaultMEPFilters2 = New ElementCategoryFilter(CType(-2000999, BuiltInCategory), True)
                            BigllinklFilter4 = New LogicalAndFilter(BigllinklFilter4, linkedDefaultMEPFilters2)

                            Dim LinkedOrFilter2 As LogicalOrFilter
                            If BigLinkedFilter Is Nothing Then
                                'If the filter is not instantiated with an instance of the filters, then, in order to add a filter by family or class, we have to do something different
                                LinkedOrFilter2 = New LogicalOrFilter(BigllinklFilter4, BigllinklFilter4)

                            Else
                                LinkedOrFilter2 = New LogicalOrFilter(BigLinkedFilter, BigllinklFilter4)
                            End If

                            'finally, add to the full filter
                            BigLinkedFilter = New LogicalAndFilter(LinkedOrFilter2, LinkedOrFilter2)

                        End If

                        If Me.CategoriesToUseListBox.Items.Contains("Wall Reveals") Then


                            Dim LinkedWallRevealFilter2 As LogicalAndFilter = New LogicalAndFilter(New ElementCategoryFilter(CType(-2000182, BuiltInCategory)), linkedElHasCatFilter2)

                            Dim LinkedWallRevealOrFilter2 As LogicalOrFilter
                            If BigLinkedFilter Is Nothing Then
                                LinkedWallRevealOrFilter2 = New LogicalOrFilter(LinkedWallRevealFilter2, LinkedWallRevealFilter2)
                            Else
                                LinkedWallRevealOrFilter2 = New LogicalOrFilter(BigLinkedFilter, LinkedWallRevealFilter2)
                            End If

                            BigLinkedFilter = New LogicalAndFilter(LinkedWallRevealOrFilter2, LinkedWallRevealOrFilter2)

                        End If


                        If Me.CategoriesToUseListBox.Items.Contains("Wall Openings") Then
                            ' In linked documents this block uses the same two wall-opening
                            ' category ids that the host block ORs together.
                            Dim LinkedWallOpeningFilter3 As LogicalOrFilter = New LogicalOrFilter(New ElementCategoryFilter(CType(-2000999, BuiltInCategory)), New ElementCategoryFilter(CType(-2000997, BuiltInCategory)))
                            Dim LinkedWallOpFilter3 As LogicalAndFilter = New LogicalAndFilter(LinkedWallOpeningFilter3, linkedElHasCatFilter2)

                            Dim LinkedWallOpOrFilter3 As LogicalOrFilter
                            If BigLinkedFilter Is Nothing Then
                                LinkedWallOpOrFilter3 = New LogicalOrFilter(LinkedWallOpFilter3, LinkedWallOpFilter3)
                            Else
                                LinkedWallOpOrFilter3 = New LogicalOrFilter(BigLinkedFilter, LinkedWallOpFilter3)
                            End If
                            BigLinkedFilter = New LogicalAndFilter(LinkedWallOpOrFilter3, LinkedWallOpOrFilter3)

                        End If


                        If Me.CategoriesToUseListBox.Items.Contains("Electrical Circuits") Then
                            Dim LinkedSystemCircuitsFilter4 As LogicalOrFilter = New LogicalOrFilter(New ElementCategoryFilter(BuiltInCategory.OST_ElectricalCircuit), New ElementCategoryFilter(CType(-2008152, BuiltInCategory)))

                            Dim LinkedElectricalCircuitsFilter4 As LogicalAndFilter = New LogicalAndFilter(LinkedSystemCircuitsFilter4, linkedElHasCatFilter2)

                            Dim LinkedElectricalCircuitsOrFilter4 As LogicalOrFilter
                            If BigLinkedFilter Is Nothing Then
                                LinkedElectricalCircuitsOrFilter4 = New LogicalOrFilter(LinkedElectricalCircuitsFilter4, LinkedElectricalCircuitsFilter4)
                            Else
                                LinkedElectricalCircuitsOrFilter4 = New LogicalOrFilter(BigLinkedFilter, LinkedElectricalCircuitsFilter4)
                            End If

                            BigLinkedFilter = New LogicalAndFilter(LinkedElectricalCircuitsOrFilter4, LinkedElectricalCircuitsOrFilter4)

                        End If

                        If Me.CategoriesToUseListBox.Items.Contains("Imported Categories CAD Links") Then

                            Dim LinkedImportOrFilter2 As LogicalOrFilter
                            If BigLinkedFilter Is Nothing Then
                                LinkedImportOrFilter2 = New LogicalOrFilter(New ElementClassFilter(GetType(ImportInstance)),
                                                                            New ElementClassFilter(GetType(ImportInstance)))
                            Else
                                LinkedImportOrFilter2 = New LogicalOrFilter(BigLinkedFilter, New ElementClassFilter(GetType(ImportInstance)))
                            End If
                            BigLinkedFilter = New LogicalAndFilter(LinkedImportOrFilter2, LinkedImportOrFilter2)
                        End If


                        If Not BigLinkedFilter Is Nothing Then
                            filteredLinkedElementList = linkedthiscollection.WherePasses(BigLinkedFilter).ToElements
                        End If

                        'now process the rest of linked doc and fold both types into one list

                        For Each linkedElement In filteredLinkedElementList
                            ' Matches from the linked document are appended after the host
                            ' results.
                            filteredElementList.Add(linkedElement)
                        Next 'end of catch for linked elements passing filters
                    Catch
                        ' A failure for one linked document shows this message and the loop
                        ' continues with the next document.
                        MsgBox("Unable to filter one or more of the linked categories.")
                    End Try

                Next
            End If

            ' With an empty category list nothing is added, so ElementsToModify stays empty in
            ' this mode.
            If Me.CategoriesToUseListBox.Items.Count > 0 Then
                If Me.RadioButton_selecteditemsonly.Checked = True Then
                    For Each currentElement In filteredElementList
                        ' The same selection rule as the presets: host selection ids or stored
                        ' linked elements.
                        If setID.Contains(currentElement.Id) Or LinkedElementsToModify.Contains(currentElement) Then
                            ElementsToModify.Insert(currentElement)
                        End If

                    Next
                Else
                    For Each currentElement In filteredElementList
                        ElementsToModify.Insert(currentElement)
                    Next
                End If
            End If
        End If

        'Make sure current linked element set doesn't contain anything that's not supposed to be there. these are items that used to be selected but are currently not selected.

        If Me.IncludeLinkedFilesCheckBox.Checked = True Then
            ' Stored linked elements that did not survive this refresh's filtering are erased, so
            ' LinkedElementsToModify never holds more than the current result. This only runs when
            ' linked files are included.
            For Each Anitem As Element In LinkedElementsToModify.Cast(Of Element)().ToList()
                If ElementsToModify.Contains(Anitem) Then
                Else
                    LinkedElementsToModify.Erase(Anitem)

                End If
            Next
        End If


        'Prepare an array for storing family name strings. Name length can exceed 100 characters (this is unknown). Begin with 1 million names.
        Dim NameList(1000000) As String
        ' Count of unique names stored so far; it is also the next free slot in NameList.
        Dim ItemCount As Integer = 0

        'clear the list box
        ItemListBox.Items.Clear()

        ' Each element becomes one display string; identical strings are shown only once in the
        ' list box.
        For Each currentElement In ElementsToModify

            ' The name is looked up against MyDoc even when the element comes from a linked
            ' document.
            Dim NextName As String = GetFamilyNameAndTypeString(currentElement, MyDoc)

            'Add strings to the array if unique
            Try


                ' Once 99,999 unique names are stored, ItemCount is held at 99999, so the scan
                ' never passes slot 99999 and each further new name is written into that same
                ' slot.
                If ItemCount > 99999 Then
                    ItemCount = 99999
                End If

                ' A linear scan over the stored names. For example, with names A, B, A: A goes to
                ' slot 0 (count 1), B to slot 1 (count 2), and the second A matches slot 0 and is
                ' skipped.
                For counter As Integer = 0 To ItemCount
                    If NameList(counter) = NextName Then

                        ' Jumps to the label just before Next, skipping the store and the list-box
                        ' add for a name already listed.
                        GoTo NextElement

                    End If

                Next
                'add new name to the list because it wasn't found
                NameList(ItemCount) = NextName
                ItemCount = ItemCount + 1

                ' Repaints the form every 100 unique names so a long listing stays visible while
                ' it is being built.
                If ItemCount Mod 100 = 0 Then Me.Refresh()

                'Add the same string to the box - faster that way
                ItemListBox.Items.Add(NextName)

            Catch ex As Exception
                ' A failed lookup shows its message and that element adds no name; the loop
                ' continues.
                MsgBox("Failed on Family Lookup: " & ex.Message)
            End Try

NextElement:
        Next

        'This will select all classes in the box

        Dim Ctr2 As Integer
        ' Every listed family-and-type entry starts selected.
        For Ctr2 = 0 To ItemListBox.Items.Count - 1
            ItemListBox.SetSelected(Ctr2, True)
        Next Ctr2


        Try
            Refresh()
            ' Lets the form repaint before the parameter gathering below; any error here is
            ' ignored.
            System.Windows.Forms.Application.DoEvents()

        Catch ex As Exception
            Dim testmessage As String = ""
        End Try

        ' Runs only after ElementsToModify is final. The same array then fills all four parameter
        ' pickers.
        ListOfParamsForUse = GetListOfPropertiesAndParametersFromSet()

        ' Each picker is cleared before AddRange so entries from earlier refreshes do not pile up.
        FilterByParamComboBox.Items.Clear()
        FilterByParamComboBox.Items.AddRange(ListOfParamsForUse)

        'Add the fields for Set by Name
        textbox_byname.Items.Clear()
        textbox_byname.Items.AddRange(ListOfParamsForUse)

        'Update the Set Parameter to Text tab
        ListBoxParams.Items.Clear()
        ListBoxParams.Items.AddRange(ListOfParamsForUse)

        'update the Use parameter as prefix box
        textbox_useparamasprefix.Items.Clear()
        textbox_useparamasprefix.Items.AddRange(ListOfParamsForUse)


        ' The label counts elements, not list entries: twelve lights of one type show one name in
        ' the list but "12 Elements in Filtered Selection".
        ItemCountLabel.Text = ElementsToModify.Size & " Elements in Filtered Selection"

    End Sub


End Class
