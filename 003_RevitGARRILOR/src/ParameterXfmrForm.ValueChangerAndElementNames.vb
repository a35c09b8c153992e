Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports System
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Mechanical

Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole edit in one transaction: it checks the inputs, builds a value for each
    ''' selected element, writes it at type level, instance level or both, collects failures and
    ''' shows them once the transaction commits.
    ''' </summary>
    Private Sub button_runvaluechanger_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles button_runvaluechanger.Click
        ' Host model identity: the central model path when the document is workshared, otherwise
        ' its own PathName; elements from other documents are compared against it.
        Dim modelFilePath As String
        If Not MyDoc.GetWorksharingCentralModelPath Is Nothing Then
            modelFilePath = ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath())
        End If
        If modelFilePath = Nothing Then
            modelFilePath = MyDoc.PathName
        End If

        Dim incr As Integer
        Dim incrcounter As Integer
        Dim newvalueStartingAt As Integer
        Dim DoneModifyList As String()
        Dim DoneTypesList As String()
        Dim filter As ElementClassFilter
        Dim i As Integer

        Dim filterRoomRule As ElementCategoryFilter
        Dim filter3 As New FilteredElementCollector(MyDoc)

        filterRoomRule = New ElementCategoryFilter(BuiltInCategory.OST_Sheets)

        ' The second argument inverts the class filter, so combined with the category filter it
        ' passes sheet elements that are not ElementTypes.
        filter = New ElementClassFilter(GetType(ElementType), True)
        Dim filter2 As New LogicalAndFilter(CType(filterRoomRule, ElementFilter), CType(filter, ElementFilter))
        GlobalSheetElementResult = filter3.WherePasses(filter2).ToElements()

        ' Both guards exit before Transaction.Start, so nothing is left open when the parameter
        ' name is blank or the selection is empty.
        If textbox_byname.Text = "" Then
            MsgBox("Please specify a parameter to modify.", , "Specify Parameter")
            Exit Sub
        End If
        If ElementsToModify.Size = 0 Then
            MsgBox("No elements selected for modifying." + ControlChars.CrLf + ControlChars.CrLf + "Select elements in Revit or use the 'Filter' tab to create a selection set.", , "Select Elements for Modify")
            Exit Sub
        End If
        MyApp = RevitData.Application
        MyDoc = MyApp.ActiveUIDocument.Document

        Dim t As Transaction = New Transaction(MyDoc, "Parameter Xfmr")
        Dim EndOfTypesIndexCounter As Integer = 0
        ' Failure and result lines go into this fixed array of 10001 slots, indexed by
        ' CheckStringCounter.
        ReDim DoneModifyList(10000)
        Dim CheckStringCounter As Integer = 0

        ' Instance and type counters both start one below the "start at" number because each is
        ' incremented before use: "5" gives incr = 4, so the first number written is 5. A blank
        ' box leaves both at 0, so numbering starts at 1.
        If textbox_startat.Text = "" Then
            incr = 0
        Else
            incr = CInt(textbox_startat.Text) - 1
            newvalueStartingAt = incr
        End If
        t.Start()

        ' DoneTypesList holds pairs: a "Family,Type" key at an even index and the number given to
        ' that type at the next index.
        ReDim Preserve DoneTypesList(0 To 1)
        For Each currentElement In ElementsToModify
            ' With the box checked, an element is skipped when its document's path (central path,
            ' else PathName) differs from the host path, so only elements owned by the open model
            ' are edited.
            If IncludeLinkedFilesCheckBox.Checked Then
                Dim ElementFilePath As String = Nothing
                If Not currentElement.Document.GetWorksharingCentralModelPath Is Nothing Then
                    ElementFilePath = ModelPathUtils.ConvertModelPathToUserVisiblePath(currentElement.Document.GetWorksharingCentralModelPath())
                End If
                Dim RevitLinkCheckFilePath As String = currentElement.Document.PathName

                Dim useLinkedPath As String

                If Not ElementFilePath = Nothing Then
                    useLinkedPath = ElementFilePath
                Else
                    useLinkedPath = RevitLinkCheckFilePath
                End If

                If Not useLinkedPath = modelFilePath Then
                    Continue For
                End If
            End If

            Dim TypeString As String = ""
            Dim InstanceString As String = ""
            Dim ItemString As String
            Dim PrefixValue As String
            Dim FamilyNameTypeString As String
            ' Only elements whose list label, built the same way as the list entries, is selected
            ' in ItemListBox are changed; all others pass through untouched.
            FamilyNameTypeString = GetFamilyNameAndTypeString(currentElement, MyDoc)

            If ItemListBox.SelectedItems.Contains(FamilyNameTypeString) Then
                If RadioButton_TypeOnly.Checked Or RadioButton_TypeOrInstance.Checked Then
                    ' Linear search of the pairs. A type already numbered reuses its stored number
                    ' and jumps to EndOfLoop, so each type is written once and the instance step
                    ' still runs for every element.
                    FamilyName = GetFamilyStringFromElement(currentElement, MyDoc)
                    TypeName = GetTypeStringFromElement(currentElement, MyDoc)
                    For i = 0 To EndOfTypesIndexCounter
                        If DoneTypesList(i) = FamilyName + "," + TypeName Then
                            incrcounter = Val(DoneTypesList(i + 1))
                            GoTo EndOfLoop
                        End If
                    Next
                    ' A new type takes the next type number, e.g. start at 5 gives 5, 6, 7 for the
                    ' first three distinct types, no matter how many instances share each type.
                    ReDim Preserve DoneTypesList(0 To EndOfTypesIndexCounter + 3)
                    DoneTypesList(EndOfTypesIndexCounter) = FamilyName + "," + TypeName
                    newvalueStartingAt = newvalueStartingAt + 1
                    incrcounter = newvalueStartingAt
                    DoneTypesList(EndOfTypesIndexCounter + 1) = incrcounter
                    EndOfTypesIndexCounter = EndOfTypesIndexCounter + 2
                    If RadioButton_value.Checked Then
                        PrefixValue = textbox_value.Text
                    Else
                        ' Zero padding only prepends zeros, e.g. 7 with 3 digits: d=2 (7<10) and
                        ' d=3 (7<100) each add one, giving "007". A number already as wide, such
                        ' as 1234, is left as is.
                        PrefixValue = CStr(incrcounter)
                        If CheckBox_ForceZeros.Checked Then
                            If Not Val(TextBox_digits.Text) <= 0 Then
                                For d As Integer = 1 To CInt(Val(TextBox_digits.Text))
                                    If incrcounter < (10 ^ (d - 1)) Then
                                        PrefixValue = "0" + PrefixValue
                                    End If
                                Next
                            End If
                        End If

                        ' Order of assembly: padding first, then the text prefix, then the other
                        ' parameter's value in front, e.g. "L2" + "R-" + "007" gives "L2R-007".
                        If CheckBox_Prefix.Checked Then
                            PrefixValue = textbox_prefix.Text + PrefixValue
                        End If

                        If CheckBox_useparamasprefix.Checked Then
                            Dim PrefixValueFromParam As String = ""
                            ' The prefix parameter is read from the element being processed, so
                            ' each element can get a different prefix.
                            PrefixValueFromParam = GetParameterOrPropertyValue(currentElement, textbox_useparamasprefix.Text, MyDoc, "Either", False)
                            PrefixValue = PrefixValueFromParam + PrefixValue
                        End If
                    End If

                    Dim checkByname As Boolean
                    If RadioButton_byname.Checked Then
                        checkByname = True
                    Else
                        checkByname = False
                    End If

                    Try
                        ' A throwing write is recorded as a failure line. The inner Try keeps a
                        ' failure while recording from stopping the loop.
                        TypeString = WriteElementParameters(currentElement, "Type", checkByname, textbox_byname.Text, PrefixValue, t, MyDoc)
                    Catch errType As Exception
                        Try
                            CheckString = "ElementID: " + currentElement.Id.IntegerValue.ToString + " Family: " + FamilyName + " Type: " + TypeName
                            DoneModifyList(CheckStringCounter) = CheckString
                            CheckStringCounter = CheckStringCounter + 1
                        Catch
                        End Try
                    End Try
                End If
EndOfLoop:
                ' Instance numbering uses its own counter, incr, which advances once per instance
                ' written, independent of the type counter.
                If RadioButton_InstanceOnly.Checked Or RadioButton_TypeOrInstance.Checked Then

                    If RadioButton_value.Checked Then
                        ItemString = textbox_value.Text
                    Else
                        incr = incr + 1
                        ItemString = CStr(incr)
                        If CheckBox_ForceZeros.Checked Then
                            If Not Val(TextBox_digits.Text) <= 0 Then
                                For d As Integer = 1 To CInt(Val(TextBox_digits.Text))
                                    If incr < (10 ^ (d - 1)) Then
                                        ItemString = "0" + ItemString
                                    End If
                                Next
                            End If
                        End If

                        If CheckBox_Prefix.Checked Then
                            ItemString = textbox_prefix.Text + ItemString
                        End If

                        If CheckBox_useparamasprefix.Checked Then
                            Dim PrefixValueFromParam As String = ""
                            PrefixValueFromParam = GetParameterOrPropertyValue(currentElement, textbox_useparamasprefix.Text, MyDoc, "Either", False)
                            ItemString = PrefixValueFromParam + ItemString
                        End If
                    End If

                    Dim checkByname As Boolean
                    If RadioButton_byname.Checked Then
                        checkByname = True
                    Else
                        checkByname = False
                    End If

                    Try
                        ' Same write call as the type branch, with "Instance" as the target and
                        ' the per-instance value.
                        InstanceString = WriteElementParameters(currentElement, "Instance", checkByname, textbox_byname.Text, ItemString, t, MyDoc)
                    Catch errType As Exception
                        Try
                            CheckString = "ElementID: " + currentElement.Id.IntegerValue.ToString + " Family: " + FamilyName + " Type: " + TypeName
                            DoneModifyList(CheckStringCounter) = CheckString
                            CheckStringCounter = CheckStringCounter + 1
                        Catch
                        End Try
                    End Try

                End If
            End If

            Try
                CheckString = ""
                ' In the type-and-instance mode a result line is kept only when both writes
                ' returned text, and the instance string is the one recorded.
                If RadioButton_TypeOrInstance.Checked And (InstanceString <> "" And TypeString <> "") Then
                    CheckString = InstanceString
                ElseIf RadioButton_InstanceOnly.Checked And InstanceString <> "" Then
                    CheckString = InstanceString
                ElseIf RadioButton_TypeOnly.Checked And TypeString <> "" Then
                    CheckString = TypeString
                End If

                ' Duplicate result lines are dropped by scanning the entries already stored, so
                ' repeated identical returns appear once.
                If CheckString <> "" Then
                    Dim alreadyinList As Boolean = False
                    If CheckStringCounter > 0 Then
                        For ci = 0 To CheckStringCounter - 1
                            If DoneModifyList(ci) = CheckString Then
                                alreadyinList = True
                            End If
                        Next
                    End If
                    If alreadyinList = False Then
                        DoneModifyList(CheckStringCounter) = CheckString
                        CheckStringCounter = CheckStringCounter + 1
                    End If
                End If
            Catch
                Try
                    CheckString = "ElementID: " + currentElement.Id.IntegerValue.ToString + " Family: " + FamilyName + " Type: " + TypeName
                    DoneModifyList(CheckStringCounter) = CheckString
                    CheckStringCounter = CheckStringCounter + 1
                Catch
                End Try
            End Try

        Next

        ' All writes share this one transaction, so they are committed together here.
        t.Commit()

        ' A parameter name containing "name" can change family or type names, which the list
        ' labels are built from, so the list is rebuilt to match.
        If textbox_byname.Text.ToLower.Contains("name") Then
            RefreshItemList()
        End If
        Try
            If CheckStringCounter > 0 Then
                ' The SelectedCircuits dialog is reused to show every collected line, both the
                ' returned strings and the failure lines.
                Dim CircuitsForm As New SelectedCircuits(RevitData)
                For CheckStringForCounter = 0 To CheckStringCounter - 1
                    CircuitsForm.CircuitsListBox.Items.Add(DoneModifyList(CheckStringForCounter))
                Next
                CircuitsForm.ShowDialog()
            End If
        Catch
            MsgBox("Unable to display list of errors.")
        End Try
        ' Shown after every completed run, whether or not lines were listed.
        MsgBox("Done modifying parameters." + ControlChars.CrLf + ControlChars.CrLf + "Note: If you received a worksharing error from Revit, Revit will have cancelled all edits due to selected elements being owned by other users.", , "Parameter Modify")
    End Sub

    ''' <summary>
    ''' Returns a display name for the element's type. Views and sheets return their own name;
    ''' ViewSheet derives from View, so the views check already covers sheets.
    ''' </summary>
    Public Function GetTypeStringFromElement(ByVal ElementToProcess As Element, ByVal MyDoc As Document) As String
        If ElementToProcess Is Nothing Then
            Return ""
        End If
        Dim ElementToReturn As String = ""
        Dim sheet As ViewSheet = TryCast(ElementToProcess, ViewSheet)
        Dim views As View = TryCast(ElementToProcess, View)
        If Not views Is Nothing Then
            Return views.Name
        End If
        If Not sheet Is Nothing Then
            Return sheet.Name
        End If
        Try
            Dim typeToCheck As ElementId = ElementToProcess.GetTypeId
            ' A type id of -1 means the element has no type, so its own name is used. Any
            ' exception while reading the type also falls back to the element's own name.
            If typeToCheck.IntegerValue = -1 Then
                ElementToReturn = ElementToProcess.Name
            Else
                ElementToReturn = MyDoc.GetElement(typeToCheck).Name
            End If
        Catch ex As Exception
            ElementToReturn = ElementToProcess.Name
        End Try
        Return ElementToReturn
    End Function

    ''' <summary>
    ''' Returns a family-like label used in list labels. The label comes from the family name where
    ''' one exists, from a panel name for two specific category ids, or from the CLR type name,
    ''' which is then adjusted for views. An empty string is returned for Nothing.
    ''' </summary>
    Public Function GetFamilyStringFromElement(ByVal ElementToProcess As Element, ByVal MyDoc As Document) As String
        If ElementToProcess Is Nothing Then
            Return ""
        End If
        Dim Familystring As String = ""
        Try
            ' Elements without a category are labelled by their CLR type name, e.g. "ElementType",
            ' and leave early.
            If ElementToProcess.Category Is Nothing Then
                Try
                    Familystring = ElementToProcess.GetType.Name
                Catch ex As Exception
                    Familystring = ElementToProcess.Name
                End Try
                Dim ElementTypeName As String = ""
                Try
                    Dim tryelementtype As ElementType = TryCast(ElementToProcess, ElementType)
                    If tryelementtype IsNot Nothing Then
                        ElementTypeName = ""
                    End If
                Catch ex As Exception

                End Try

                If Not ElementTypeName = "" And Familystring = "ElementType" Then
                    Familystring = ElementTypeName
                End If

                GoTo EndOfFamilyString
            End If

            ' Elements in either of these two category ids are labelled by
            ' ElectricalSystem.PanelName; if the cast fails, the label stays "".
            If ElementToProcess.Category.Id.IntegerValue = -2008037 Or ElementToProcess.Category.Id.IntegerValue = -2008152 Then
                Dim elesys As ElectricalSystem = TryCast(ElementToProcess, ElectricalSystem)
                If elesys Is Nothing Then
                    GoTo EndOfFamilyString
                End If
                Familystring = elesys.PanelName
                GoTo EndOfFamilyString
            End If

            ' Family instances use the family name through their symbol, so all instances of one
            ' family share a label.
            Dim famInst2 As FamilyInstance = TryCast(ElementToProcess, FamilyInstance)
            If Not famInst2 Is Nothing Then
                Familystring = famInst2.Symbol.Family.Name
                GoTo EndOfFamilyString
            Else
                Try
                    ' Other elements start from their CLR type name. Family symbols and room tag
                    ' types switch to their family's name, tags use the family of their type
                    ' element, and import instances use their category name.
                    Familystring = ElementToProcess.GetType.Name
                    If Familystring.ToLower = "familysymbol" Then
                        Try
                            Dim famsym2 As FamilySymbol = TryCast(ElementToProcess, FamilySymbol)
                            Familystring = famsym2.Family.Name
                            GoTo EndOfStr
                        Catch ex As Exception
                            Dim errstr As String = ex.Message
                            GoTo EndOfStr
                        End Try
                    ElseIf Familystring.ToLower = "independenttag" Then
                        Dim elemtypefam As FamilySymbol = TryCast(MyDoc.GetElement(ElementToProcess.GetTypeId), FamilySymbol)
                        Familystring = elemtypefam.Family.Name
                    ElseIf Familystring.ToLower = "roomtagtype" Then
                        Try
                            Dim RoomSymbol As Architecture.RoomTagType = TryCast(ElementToProcess, Architecture.RoomTagType)
                            If Not RoomSymbol Is Nothing Then
                                Familystring = RoomSymbol.Family.Name
                            End If
                            GoTo EndOfStr
                        Catch ex As Exception
                            GoTo EndOfStr
                        End Try
                    ElseIf Familystring.ToLower = "importinstance" Then
                        Familystring = ElementToProcess.Category.Name.ToString
                    End If

EndOfStr:

                    ' The lowercase test also matches "viewport". Template views get "Template"
                    ' appended, e.g. "ViewPlanTemplate". Viewports showing a legend view get
                    ' "Legend" prepended, e.g. "LegendViewport".
                    If Familystring.ToLower.Contains("view") Then
                        Dim ViewView As View = TryCast(ElementToProcess, View)
                        If Not ViewView Is Nothing Then
                            Try
                                If ViewView.IsTemplate Then
                                    Familystring = Familystring & "Template"
                                End If
                            Catch ex As Exception
                                Dim errstr As String = ex.Message
                            End Try

                        End If
                        Dim ViewportView As Viewport = TryCast(ElementToProcess, Viewport)
                        If Not ViewportView Is Nothing Then
                            Try
                                Dim ViewonVportView As View = TryCast(MyDoc.GetElement(ViewportView.ViewId), View)
                                If ViewonVportView.ViewType = ViewType.Legend Then
                                    Familystring = "Legend" & Familystring
                                End If
                            Catch ex As Exception
                                Dim errstr As String = ex.Message
                            End Try
                        End If

                    End If
                Catch ex As Exception
                    Familystring = ElementToProcess.Name
                End Try
            End If
        Catch ex As Exception
            Try
                Familystring = ElementToProcess.GetType.Name
            Catch
                Familystring = ElementToProcess.Name
            End Try

        End Try
EndOfFamilyString:
        Return Familystring

    End Function

    ''' <summary>
    ''' Builds the label that list entries and the run loop both match on: "[Category]-&gt;Family",
    ''' plus ": Type" when itemizing is on and the type name differs from the family label.
    ''' </summary>
    Public Function GetFamilyNameAndTypeString(ByVal FamilyElementToProcess As Element, ByVal MyDoc As Document) As String
        If FamilyElementToProcess Is Nothing Then
            Return ""
        End If
        Dim FamilyReturnValue As String = GetFamilyStringFromElement(FamilyElementToProcess, MyDoc)
        Dim TypeReturnValue As String = GetTypeStringFromElement(FamilyElementToProcess, MyDoc)
        Dim FamilyResultText As String = FamilyReturnValue

        FamilyReturnValue = "[" + GetCategoryString(FamilyElementToProcess, MyDoc) + "]->" + FamilyReturnValue

        ' With itemizing off, every type of a family shares one label, so selecting it selects
        ' them all. For example, category Doors, family Single-Flush and type 36x84 gives
        ' "[Doors]->Single-Flush: 36x84" when itemizing.
        If ItemizeTypesCheckBox.Checked And FamilyResultText <> TypeReturnValue Then
            FamilyReturnValue = FamilyReturnValue + ": " + TypeReturnValue
        End If

        Return FamilyReturnValue
    End Function

    ''' <summary>
    ''' Returns the bracketed category part of a label: "System" when there is no category or an
    ''' error occurs, "Parent: Child" for subcategories, and a view-kind suffix for plan, 3D and
    ''' section views.
    ''' </summary>
    Public Function GetCategoryString(ByVal FamilyElementToProcess As Element, ByVal MyDoc As Document) As String
        If FamilyElementToProcess Is Nothing Then
            Return ""
        End If
        Dim categoryString As String
        Dim ViewTypeSuffix As String = ""
        Try
            Dim ViewCheck As View = TryCast(FamilyElementToProcess, View)
            If Not IsNothing(ViewCheck) Then
                ' Checks run in the order plan, 3D, section, and the first match wins. Other views
                ' get no suffix.
                Dim ViewplanCheck As ViewPlan = TryCast(FamilyElementToProcess, ViewPlan)
                If Not IsNothing(ViewplanCheck) Then
                    ViewTypeSuffix = "Plan"
                    GoTo EndofViewType
                End If
                Dim View3DCheck As View3D = TryCast(FamilyElementToProcess, View3D)
                If Not IsNothing(View3DCheck) Then
                    ViewTypeSuffix = "3D"
                    GoTo EndofViewType
                End If
                Dim ViewSectionCheck As ViewSection = TryCast(FamilyElementToProcess, ViewSection)
                If Not IsNothing(ViewSectionCheck) Then
                    ViewTypeSuffix = "Section"
                    GoTo EndofViewType
                End If
EndofViewType:
            End If
        Catch ex As Exception
        End Try

        Try
            If FamilyElementToProcess.Category Is Nothing Then
                categoryString = "System"
            Else
                Dim CategoryString1 As String = FamilyElementToProcess.Category.Name.ToString

                ' Any category name containing ".dwg" is grouped under "CAD Links", so imported
                ' CAD files share one label prefix.
                If CategoryString1.ToLower.Contains(".dwg") Then
                    CategoryString1 = "CAD Links"
                End If

                If FamilyElementToProcess.Category.Parent IsNot Nothing Then
                    categoryString = FamilyElementToProcess.Category.Parent.Name.ToString + ": " + CategoryString1
                Else
                    categoryString = CategoryString1
                End If
                ' The suffix is attached directly, e.g. a plan view in category "Views" gives
                ' "ViewsPlan". It is only applied when the element has a category.
                categoryString = categoryString + ViewTypeSuffix
            End If

        Catch ex As Exception
            categoryString = "System"
        End Try
        Return categoryString
    End Function
End Class
