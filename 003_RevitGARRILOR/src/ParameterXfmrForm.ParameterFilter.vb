Imports System.Management
Imports System.Data.OleDb
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.ExternalService
Imports Autodesk.Revit.DB.ElementId
Imports System.Collections.Generic
Imports System.Object
Imports Microsoft.VisualBasic


Imports Autodesk.Revit.Attributes
Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

#Region "Import Data Functions"
   
    ' Variables for Import PreSets

#End Region

    ''' <summary>
    ''' Runs one filter pass. Each element of ElementsToModify whose family-and-type string is
    ''' selected in ItemListBox is tested against the chosen parameter, comparison and value.
    ''' Host-document matches become the new Revit selection, and matches from other documents go
    ''' into LinkedElementsToModify. The item list is then refreshed and a completion message is
    ''' shown.
    ''' </summary>
    Private Sub RunParameterFilter()
        Dim UousCentralPath As String 'Centrals are not inn uous!
        ' The host document's identity is its central model path when it is workshared, otherwise
        ' its own PathName. Each element's document path is compared with this string to tell
        ' linked elements apart.
        If Not MyDoc.GetWorksharingCentralModelPath Is Nothing Then UousCentralPath = ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath)
        If UousCentralPath = Nothing Then UousCentralPath = MyDoc.PathName
        ' Clearing first keeps linked matches from an earlier run out of this run's result.
        LinkedElementsToModify.Clear()

        ' This check returns before the transaction starts, so an empty parameter choice leaves
        ' the selection and LinkedElementsToModify as they were, apart from the clear above.
        If FilterByParamComboBox.Text = "" Then
            MsgBox("Select a parameter to filter by.", MsgBoxStyle.OkOnly, "Select Parameter")
            Return
        End If

        ' The application and active document are fetched again from RevitData, so the selection
        ' below targets whatever document is active now.
        MyApp = RevitData.Application
        MyDoc = MyApp.ActiveUIDocument.Document
        Dim UIDoc As UIDocument = MyApp.ActiveUIDocument

        ' Host-document matches gather here, and the whole set replaces the UI selection after the
        ' loop.
        Dim selElem As SelElementSet = SelElementSet.Create

        ' A transaction named "Parameter Xfmr" wraps the selection change and is committed once
        ' the loop has finished.
        Dim tx As Transaction
        tx = New Transaction(MyDoc, "Parameter Xfmr")
        tx.Start()

        Dim SheetFilter As LogicalAndFilter
        Dim SheetCollector As FilteredElementCollector
        Dim counter As Integer = 0
        Dim CircuitsList(10000) As String
        Dim CircuitCount As Integer = 0
        Dim ErrorMessage() As String
        ReDim Preserve ErrorMessage(1)

        '----------------------------------------
        ' Collect the sheets in the model
        '----------------------------------------
        ' Filter type: FamilyInstanceFilter, ElementCategoryFilter, ElementClassFilter 
        Dim SheetCategoryFilter As ElementCategoryFilter
        ' Inverting the class filter (True) excludes ElementType objects. Combined with the sheet
        ' category in the AND filter, only placed sheet instances are kept.
        Dim NotTypeFilter As ElementClassFilter
        SheetCollector = New FilteredElementCollector(MyDoc)
        SheetCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_Sheets)
        NotTypeFilter = New ElementClassFilter(GetType(ElementType), True)
        SheetFilter = New LogicalAndFilter(SheetCategoryFilter, NotTypeFilter)
        GlobalSheetElementResult = SheetCollector.WherePasses(SheetFilter).ToElements()

        For Each currentElement In ElementsToModify
            Dim curElemFamName As String = GetFamilyNameAndTypeString(currentElement, MyDoc)
            ' Elements whose family-and-type string is not selected in ItemListBox are skipped
            ' before any parameter is read.
            If Not ItemListBox.SelectedItems.Contains(curElemFamName) Then Continue For
            Dim ElemCentralPath As String = Nothing
            Dim ElemUousPath As String
            ' The element's document path follows the same rule as the host: the central path if
            ' the document is workshared, otherwise PathName. For a host element the two strings
            ' are equal.
            If IncludeLinkedFilesCheckBox.Checked Then
                'Centrals are not inn uous!
                If Not currentElement.Document.GetWorksharingCentralModelPath Is Nothing Then ElemCentralPath = ModelPathUtils.ConvertModelPathToUserVisiblePath(currentElement.Document.GetWorksharingCentralModelPath)
                Dim ewer As String = currentElement.Document.PathName
                ElemUousPath = If(ElemCentralPath <> Nothing, ElemCentralPath, ewer)
            End If
            Dim choosenvalue As String = FilterByValueTextBox.Text
            Dim choosenfilter As String
            ' This choice is passed to GetParameterOrPropertyValue. "Either" is used when neither
            ' the Type nor the Instance radio button is checked.
            If FilterByTypeRadioButton.Checked Then
                choosenfilter = "Type"
            ElseIf FilterByInstanceRadioButton.Checked Then
                choosenfilter = "Instance"
            Else
                choosenfilter = "Either"
            End If
            ' Any exception while reading or comparing one element drops only that element, and
            ' the loop continues with the next.
            Try
                Dim elementvalue As String = GetParameterOrPropertyValue(currentElement, FilterByParamComboBox.Text, MyDoc, choosenfilter, False)
                ' A missing value is treated as an empty string. The text tests then compare
                ' against "", and the numeric tests below turn it into 0.
                If elementvalue Is Nothing Then elementvalue = ""
                If Not elementvalue Is Nothing Then
                    ' Every text comparison lowercases both sides, so it ignores case. For
                    ' example, value "Panel-A" with filter "panel" matches under "contains" and
                    ' "begins with", but not under "ends with".
                    If (FilterByCompareTypeComboBox.Text = "contains") Then
                        If (elementvalue.ToLower.Contains(FilterByValueTextBox.Text.ToLower)) Then
                            ' Routing rule, repeated in every branch: when linked files are
                            ' included and the element's document path differs from the host path,
                            ' the match goes to LinkedElementsToModify. Otherwise it joins the
                            ' selection.
                            If IncludeLinkedFilesCheckBox.Checked AndAlso (ElemUousPath <> UousCentralPath) Then
                                LinkedElementsToModify.Insert(currentElement)
                            Else
                                selElem.Add(currentElement)
                            End If
                        End If
                    ElseIf (FilterByCompareTypeComboBox.Text = "begins with") Then
                        If (elementvalue.ToLower.StartsWith(FilterByValueTextBox.Text.ToLower)) Then
                            If IncludeLinkedFilesCheckBox.Checked AndAlso (ElemUousPath <> UousCentralPath) Then
                                LinkedElementsToModify.Insert(currentElement)
                            Else
                                selElem.Add(currentElement)
                            End If
                        End If
                    ElseIf (FilterByCompareTypeComboBox.Text = "does not begin with") Then
                        ' The empty Then branch discards matching elements, so only values that do
                        ' not start with the filter text are kept.
                        If (elementvalue.ToLower.StartsWith(FilterByValueTextBox.Text.ToLower)) Then
                        Else
                            If IncludeLinkedFilesCheckBox.Checked AndAlso (ElemUousPath <> UousCentralPath) Then
                                LinkedElementsToModify.Insert(currentElement)
                            Else
                                selElem.Add(currentElement)
                            End If
                        End If
                    ElseIf (FilterByCompareTypeComboBox.Text = "ends with") Then
                        If (elementvalue.ToLower.EndsWith(FilterByValueTextBox.Text.ToLower)) Then
                            If IncludeLinkedFilesCheckBox.Checked AndAlso (ElemUousPath <> UousCentralPath) Then
                                LinkedElementsToModify.Insert(currentElement)
                            Else
                                selElem.Add(currentElement)
                            End If
                        End If
                    ElseIf (FilterByCompareTypeComboBox.Text = "does not end with") Then
                        ' The negated test works like the one above: values ending with the filter
                        ' text are skipped, and all others are kept.
                        If (elementvalue.ToLower.EndsWith(FilterByValueTextBox.Text.ToLower)) Then
                        Else
                            If IncludeLinkedFilesCheckBox.Checked AndAlso (ElemUousPath <> UousCentralPath) Then
                                LinkedElementsToModify.Insert(currentElement)
                            Else
                                selElem.Add(currentElement)
                            End If
                        End If
                    ElseIf (FilterByCompareTypeComboBox.Text = "is greater than") Then
                        Dim TempVal As Decimal
                        ' A numeric comparison is used only when the filter text parses as a
                        ' Decimal. Both sides are then converted with CDbl. For example, filter
                        ' "20" with value "25" passes, while an empty value becomes 0 and fails.
                        Dim IsValFilterValNumeric As Boolean = System.Decimal.TryParse(FilterByValueTextBox.Text, TempVal)
                        If (IsValFilterValNumeric) Then
                            If elementvalue = "" Then elementvalue = "0"
                            ' If the element value is not numeric, CDbl throws, and the Catch
                            ' below skips that element.
                            If (CDbl(elementvalue) > CDbl(FilterByValueTextBox.Text)) Then
                                If IncludeLinkedFilesCheckBox.Checked AndAlso (ElemUousPath <> UousCentralPath) Then
                                    LinkedElementsToModify.Insert(currentElement)
                                Else
                                    selElem.Add(currentElement)
                                End If
                            End If
                        Else
                            ' When the filter text is not numeric, the two strings are compared
                            ' directly with the VB operator. For example, value "C" against filter
                            ' "B" passes.
                            If (elementvalue > FilterByValueTextBox.Text) Then
                                If IncludeLinkedFilesCheckBox.Checked AndAlso (ElemUousPath <> UousCentralPath) Then
                                    LinkedElementsToModify.Insert(currentElement)
                                Else
                                    selElem.Add(currentElement)
                                End If
                            End If
                        End If
                    ElseIf (FilterByCompareTypeComboBox.Text = "is greater than or equal to") Then
                        ' This follows the "is greater than" pattern with >=. With filter "20", a
                        ' value of "20" is kept.
                        Dim TempVal As Decimal
                        Dim IsValFilterValNumeric As Boolean = System.Decimal.TryParse(FilterByValueTextBox.Text, TempVal)
                        If (IsValFilterValNumeric) Then
                            If elementvalue = "" Then elementvalue = "0"
                            If (CDbl(elementvalue) >= CDbl(FilterByValueTextBox.Text)) Then
                                If IncludeLinkedFilesCheckBox.Checked AndAlso (ElemUousPath <> UousCentralPath) Then
                                    LinkedElementsToModify.Insert(currentElement)
                                Else
                                    selElem.Add(currentElement)
                                End If
                            End If
                        Else
                            If (elementvalue >= FilterByValueTextBox.Text) Then
                                If IncludeLinkedFilesCheckBox.Checked AndAlso (ElemUousPath <> UousCentralPath) Then
                                    LinkedElementsToModify.Insert(currentElement)
                                Else
                                    selElem.Add(currentElement)
                                End If
                            End If
                        End If
                    ElseIf (FilterByCompareTypeComboBox.Text = "is less than") Then
                        ' This follows the same pattern with <. With filter "20", an empty value
                        ' becomes 0 and is kept.
                        Dim TempVal As Decimal
                        Dim IsValFilterValNumeric As Boolean = System.Decimal.TryParse(FilterByValueTextBox.Text, TempVal)
                        If (IsValFilterValNumeric) Then
                            If elementvalue = "" Then elementvalue = "0"
                            If (CDbl(elementvalue) < CDbl(FilterByValueTextBox.Text)) Then
                                If IncludeLinkedFilesCheckBox.Checked AndAlso (ElemUousPath <> UousCentralPath) Then
                                    LinkedElementsToModify.Insert(currentElement)
                                Else
                                    selElem.Add(currentElement)
                                End If
                            End If
                        Else
                            If (elementvalue < FilterByValueTextBox.Text) Then
                                If IncludeLinkedFilesCheckBox.Checked AndAlso (ElemUousPath <> UousCentralPath) Then
                                    LinkedElementsToModify.Insert(currentElement)
                                Else
                                    selElem.Add(currentElement)
                                End If
                            End If
                        End If
                    ElseIf (FilterByCompareTypeComboBox.Text = "is less than or equal to") Then
                        ' This follows the same pattern with <=. With filter "20", both "20" and
                        ' "19.5" are kept.
                        Dim TempVal As Decimal
                        Dim IsValFilterValNumeric As Boolean = System.Decimal.TryParse(FilterByValueTextBox.Text, TempVal)
                        If (IsValFilterValNumeric) Then
                            If elementvalue = "" Then elementvalue = "0"
                            If (CDbl(elementvalue) <= CDbl(FilterByValueTextBox.Text)) Then
                                If IncludeLinkedFilesCheckBox.Checked AndAlso (ElemUousPath <> UousCentralPath) Then
                                    LinkedElementsToModify.Insert(currentElement)
                                Else
                                    selElem.Add(currentElement)
                                End If
                            End If
                        Else
                            If (elementvalue <= FilterByValueTextBox.Text) Then
                                If IncludeLinkedFilesCheckBox.Checked AndAlso (ElemUousPath <> UousCentralPath) Then
                                    LinkedElementsToModify.Insert(currentElement)
                                Else
                                    selElem.Add(currentElement)
                                End If
                            End If
                        End If
                    ElseIf (FilterByCompareTypeComboBox.Text = "does not equal") Then
                        ' This is a case-insensitive inequality, so "ABC" against filter "abc" is
                        ' excluded.
                        If (elementvalue.ToLower <> FilterByValueTextBox.Text.ToLower) Then
                            If IncludeLinkedFilesCheckBox.Checked AndAlso (ElemUousPath <> UousCentralPath) Then
                                LinkedElementsToModify.Insert(currentElement)
                            Else
                                selElem.Add(currentElement)
                            End If
                        End If
                    ElseIf (FilterByCompareTypeComboBox.Text = "does not contain") Then
                        ' The empty Then branch discards values containing the filter text, so
                        ' only values without it are kept.
                        If (elementvalue.ToLower.Contains(FilterByValueTextBox.Text.ToLower)) Then
                        Else
                            If IncludeLinkedFilesCheckBox.Checked AndAlso (ElemUousPath <> UousCentralPath) Then
                                LinkedElementsToModify.Insert(currentElement)
                            Else
                                selElem.Add(currentElement)
                            End If
                        End If
                    ElseIf (elementvalue.ToLower = FilterByValueTextBox.Text.ToLower) Then
                        ' This last branch is reached for any other compare text, including an
                        ' empty or unlisted one, and acts as a case-insensitive equals test.
                        If IncludeLinkedFilesCheckBox.Checked AndAlso (ElemUousPath <> UousCentralPath) Then
                            LinkedElementsToModify.Insert(currentElement)
                        Else
                            selElem.Add(currentElement)
                        End If
                    End If
                End If
            Catch ex As Exception
                ' Do Nothing
            End Try

        Next

        ' Only host-document matches are selected. Linked matches stay in LinkedElementsToModify
        ' for other code to use.
        UIDoc.Selection.Elements = selElem

        tx.Commit()

        ' The SelectedCircuits dialog is shown only when CircuitCount is positive, and it lists
        ' the first CircuitCount entries of CircuitsList. A failure here shows a message and does
        ' not undo the committed selection.
        Try
            If CircuitCount > 0 Then
                Dim SelectedCircuits As New SelectedCircuits(RevitData)
                Dim ErrorCounter As Integer
                For ErrorCounter = 0 To CircuitCount - 1
                    SelectedCircuits.CircuitsListBox.Items.Add(CircuitsList(ErrorCounter))
                Next
                SelectedCircuits.ShowDialog()
            End If
        Catch ex As Exception
            MsgBox("Unable to display list of errors.")
        End Try

        ' If the selected-items radio button is not checked, checking it raises its CheckedChanged
        ' event instead of calling RefreshItemList here. If it is already checked, setting it
        ' would raise nothing, so the list is refreshed directly.
        If RadioButton_selecteditemsonly.Checked = False Then

            RadioButton_selecteditemsonly.Checked = True
        Else
            RefreshItemList()
        End If
        MsgBox("Done filtering selection.", MsgBoxStyle.OkOnly, "Selection Filter")


    End Sub

    Private Sub FilterSelectionButton_MouseMove(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles FilterSelectionButton.MouseMove

    End Sub

    Private Sub button_runvaluechanger_MouseMove(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles button_runvaluechanger.MouseMove

    End Sub

    ''' <summary>
    ''' Choosing Other enables the category-building controls and disables presets, and any other
    ''' choice does the reverse. The item list is refreshed and focus moves to the category filter
    ''' box only when Other becomes checked.
    ''' </summary>
    Private Sub OtherRadioButton_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles OtherRadioButton.CheckedChanged
        If OtherRadioButton.Checked = True Then
            CategoryListBox.Enabled = True
            CategoriesToUseListBox.Enabled = True
            AddCategoryToListButton.Enabled = True
            RemoveCategoryFromListButton.Enabled = True
            ClearCategoriesButton.Enabled = True
            DisciplineComboBox.Enabled = True
            SaveAsPresetButton.Enabled = True
            TextBoxCategoryFilter.Enabled = True
            RefreshItemList()
            TextBoxCategoryFilter.Select()
            PresetsComboBox.Enabled = False
        Else
            PresetsComboBox.Enabled = True
            CategoryListBox.Enabled = False
            TextBoxCategoryFilter.Enabled = False
            CategoriesToUseListBox.Enabled = False
            DisciplineComboBox.Enabled = False
            AddCategoryToListButton.Enabled = False ' Add, Remove, Clear and Select All ItemList buttons enabled only in the Other RadioButton is picked for Selected Categories
            RemoveCategoryFromListButton.Enabled = False
            ClearCategoriesButton.Enabled = False
            SaveAsPresetButton.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The item list is rebuilt only in Other mode, where the category controls are active.
    ''' </summary>
    Private Sub CategoriesComboBox_SelectedIndexChanged(sender As System.Object, e As System.EventArgs)
        If OtherRadioButton.Checked Then
            RefreshItemList()
        End If
    End Sub

End Class
