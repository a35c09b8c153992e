' Event handlers for the PSched2 form. One handler re-reads the selected elements' parameters when
' an option changes. Two buttons narrow the Revit selection to chosen families or to the contents
' of chosen schedules. On the "Project Schedules Review" tab, opening the tab lists the project's
' schedules. Picking a schedule fills ReviewFieldIds and ReviewElements and selects all of its
' families, which builds a grid of shared schedule parameters that some selected families lack.
' Rows can be removed from the grid. The Fix button edits each listed family, adds the rows'
' parameters, reloads the family, and then re-runs the schedule pick so the grid reflects the
' reloaded families.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection

' Handlers of the controls that had none, built from the form's own methods.
Partial Public Class PSched2
    Inherits System.Windows.Forms.Form

    ' The elements shown in the schedule chosen on the "Project Schedules Review" tab, and its fields.
    Dim ReviewElements As New List(Of Element)
    ''' <summary>
    ''' Holds one parameter id per schedule field, in field order. It is filled together with
    ''' ReviewElements and read by the families handler and by FindScheduledParameter.
    ''' </summary>
    Dim ReviewFieldIds As New List(Of ElementId)

    ' Re-read the parameters of the selected elements when an option or the family filter changes
    ' (muted while the list is filled in code).
    Private Sub SelectedElementsOptions_Changed(sender As Object, e As EventArgs) Handles ExtractFormulasCheckBox.CheckedChanged, ExtractValuesCheckBox.CheckedChanged, SelectedFamiliesListBox.SelectedIndexChanged
        ' DoneInitializing is the mute described above. The re-read happens only while the
        ' selected-elements source is chosen.
        If Not DoneInitializing OrElse Not SelectedElemsRadioButton.Checked Then Exit Sub
        GetCurrentParameterListFromSelectedElements()
        FillListFromCurrentParameterList()
    End Sub

    Private Sub SetSelectedFamiliesButton_Click(sender As Object, e As EventArgs) Handles SetSelectedFamiliesButton.Click
        Dim NewSelection As New SelElementSet
        For Each Elem As Element In MyUIDoc.Selection.Elements
            ' Only elements already selected whose family label is highlighted are kept, so this
            ' can narrow the Revit selection but never add to it.
            If SelectedFamiliesListBox.SelectedItems.Contains(New GeneralTools().GetFamilyStringFromElement(Elem, MyDoc)) Then NewSelection.Insert(Elem)
        Next
        MyUIDoc.Selection.Elements = NewSelection
    End Sub

    Private Sub SetScheduledElementsButton_Click(sender As Object, e As EventArgs) Handles SetScheduledElementsButton.Click
        Dim NewSelection As New SelElementSet
        ' Every schedule whose name is highlighted contributes the elements that its view
        ' collects, and the Revit selection is replaced by them.
        For Each Sched As Element In New FilteredElementCollector(MyDoc).OfClass(GetType(ViewSchedule))
            If ListBoxSchedules.SelectedItems.Contains(Sched.Name) Then
                For Each Elem As Element In New FilteredElementCollector(MyDoc, Sched.Id)
                    NewSelection.Insert(Elem)
                Next
            End If
        Next
        MyUIDoc.Selection.Elements = NewSelection
    End Sub

    Private Sub ProgressCancelButton_Click(sender As Object, e As EventArgs) Handles ProgressCancelButton.Click
        ' Only sets the flag; nothing in this handler stops running work directly.
        HasCancelled = True
    End Sub

    ' The code holds no link to the demo video itself: the button opens the site that the form's
    ' "Web error" message names.
    Private Sub WatchVideoButton_Click(sender As Object, e As EventArgs) Handles WatchVideoButton.Click
        Try
            System.Diagnostics.Process.Start("www.toolsuite.example")
        Catch ex As Exception
            MsgBox("Unable to open the video.  Please go to www.toolsuite.example.", , "Web error")
        End Try
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        ' This runs only when TabPage2 becomes the selected tab, and only in a project document.
        If TabControl1.SelectedTab IsNot TabPage2 OrElse MyDoc Is Nothing OrElse MyDoc.IsFamilyDocument Then Exit Sub
        ProjectReviewSchedulesListbox.Items.Clear()
        For Each Sched As ViewSchedule In New FilteredElementCollector(MyDoc).OfClass(GetType(ViewSchedule))
            ' Revision schedules, matched case-insensitively by "<revision" in the name, and
            ' schedule templates are left out of the list.
            If Not (Sched.Name.ToLower.Contains("<revision") Or Sched.IsTemplate) Then ProjectReviewSchedulesListbox.Items.Add(Sched.Name)
        Next
        ' Preselecting the active schedule fires the list's SelectedIndexChanged, so the review
        ' loads straight away.
        If TypeOf MyDoc.ActiveView Is ViewSchedule Then ProjectReviewSchedulesListbox.SelectedItem = MyDoc.ActiveView.Name
    End Sub

    Private Sub ProjectReviewSchedulesListbox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ProjectReviewSchedulesListbox.SelectedIndexChanged
        ' The shared lists are cleared first, so a new pick never mixes fields or elements from
        ' the previous schedule.
        ReviewElements.Clear() : ReviewFieldIds.Clear()
        ProjectReviewScheduledParametersListBox.Items.Clear()
        ProjectReviewFamiliesListBox.Items.Clear()
        For Each Sched As ViewSchedule In New FilteredElementCollector(MyDoc).OfClass(GetType(ViewSchedule))
            If Sched.Name = ProjectReviewSchedulesListbox.SelectedItem Then
                For Each FieldId As ScheduleFieldId In Sched.Definition.GetFieldOrder
                    ProjectReviewScheduledParametersListBox.Items.Add(Sched.Definition.GetField(FieldId).GetName)
                    ' The schedulable field's ParameterId is what FindScheduledParameter compares
                    ' against each Parameter's Id.
                    ReviewFieldIds.Add(Sched.Definition.GetField(FieldId).GetSchedulableField.ParameterId)
                Next
                ReviewElements.AddRange(New FilteredElementCollector(MyDoc, Sched.Id).ToElements)
            End If
        Next
        For Each Elem As Element In ReviewElements
            Dim FamilyName As String = New GeneralTools().GetFamilyStringFromElement(Elem, MyDoc)
            If Not ProjectReviewFamiliesListBox.Items.Contains(FamilyName) Then ProjectReviewFamiliesListBox.Items.Add(FamilyName)
        Next
        ' Selecting each family raises the families handler once per item. The direct call
        ' afterwards also clears and rebuilds the grid when the schedule has no families at all.
        For i As Integer = 0 To ProjectReviewFamiliesListBox.Items.Count - 1
            ProjectReviewFamiliesListBox.SetSelected(i, True)
        Next
        ProjectReviewFamiliesListBox_SelectedIndexChanged(sender, e)
    End Sub

    ' The element's (or its type's) parameter that a schedule field shows; Kind says which.
    Private Function FindScheduledParameter(ByVal Elem As Element, ByVal FieldId As ElementId, ByRef Kind As String) As Parameter
        ' Instance parameters are searched first, then the parameters of the element's type. Kind
        ' reports which one matched. A caller that passes a literal only uses the returned
        ' parameter.
        For Each P As Parameter In Elem.Parameters
            If P.Id = FieldId Then Kind = "Instance" : Return P
        Next
        Dim TypeSet As ParameterSetIterator = GetTypeParameterSetIterator(Elem)
        While TypeSet IsNot Nothing AndAlso TypeSet.MoveNext()
            If CType(TypeSet.Current, Parameter).Id = FieldId Then Kind = "Type" : Return TypeSet.Current
        End While
        Return Nothing
    End Function

    ' The schedule's shared parameters that the chosen families' elements lack, one row per family.
    Private Sub ProjectReviewFamiliesListBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ProjectReviewFamiliesListBox.SelectedIndexChanged
        ProjectReviewParamenterDataGridView.Rows.Clear()
        For Each FieldId As ElementId In ReviewFieldIds
            ' The first element carrying the field supplies the parameter's definition. Fields
            ' that no element carries, or that are not shared parameters, are skipped.
            Dim Kind As String = "Instance", Found As Parameter = Nothing
            For Each Elem As Element In ReviewElements
                Found = FindScheduledParameter(Elem, FieldId, Kind)
                If Found IsNot Nothing Then Exit For
            Next
            If Found Is Nothing OrElse Not Found.IsShared Then Continue For
            Dim Info As ParameterInfo = SetParamInfoFromProjectParam(Found, Kind)
            ' One row is added per highlighted family that has no element carrying the field. For
            ' example, if families A and B are selected and only A's elements have the field, a
            ' single row for B is added.
            For Each FamilyName As String In ProjectReviewFamiliesListBox.SelectedItems
                Dim Lacks As Boolean = True
                For Each Elem As Element In ReviewElements
                    If New GeneralTools().GetFamilyStringFromElement(Elem, MyDoc) = FamilyName AndAlso FindScheduledParameter(Elem, FieldId, "") IsNot Nothing Then Lacks = False
                Next
                ' The last four columns (ParamToReplace, MapToElecConnector, Data and Formula)
                ' start empty. The Fix button reads them back by the same column positions.
                If Lacks Then ProjectReviewParamenterDataGridView.Rows.Add(Info.Name, Info.InstanceOrType, FamilyName, Info.GroupUnder, Info.DataType, Info.Source, Info.GroupName, Info.GUID, Info.Visible, Nothing, Nothing, Nothing, Nothing)
            Next
        Next
        FoundMissingLabel.Visible = ProjectReviewParamenterDataGridView.Rows.Count > 0
        NoMissingLabel.Visible = Not FoundMissingLabel.Visible
    End Sub

    Private Sub RemoveParamFromMissingListButton_Click(sender As Object, e As EventArgs) Handles RemoveParamFromMissingListButton.Click
        ' Every row touched by a selected cell is selected whole. The selection is copied to a
        ' list first, because removing rows changes SelectedRows.
        For Each c As DataGridViewCell In ProjectReviewParamenterDataGridView.SelectedCells
            ProjectReviewParamenterDataGridView.Rows(c.RowIndex).Selected = True
        Next
        For Each r As DataGridViewRow In ProjectReviewParamenterDataGridView.SelectedRows.Cast(Of DataGridViewRow).ToList
            ProjectReviewParamenterDataGridView.Rows.Remove(r)
        Next
    End Sub

    Private Sub FixMissingParametersButton_Click(sender As Object, e As EventArgs) Handles FixMissingParametersButton.Click
        Dim ByFamily As New Dictionary(Of String, List(Of ParameterInfo))
        For Each r As DataGridViewRow In ProjectReviewParamenterDataGridView.Rows
            Dim Info As ParameterInfo
            Info.Name = r.Cells(0).Value : Info.InstanceOrType = r.Cells(1).Value : Info.GroupUnder = r.Cells(3).Value
            Info.DataType = r.Cells(4).Value : Info.Source = r.Cells(5).Value : Info.GroupName = r.Cells(6).Value
            Info.GUID = r.Cells(7).Value : Info.Visible = r.Cells(8).Value : Info.ParamToReplace = r.Cells(9).Value
            Info.MapToElecConnector = r.Cells(10).Value : Info.Data = r.Cells(11).Value : Info.Formula = r.Cells(12).Value
            ' Rows are grouped by the family column, so each family is opened once with all of its
            ' missing parameters.
            If Not ByFamily.ContainsKey(r.Cells(2).Value) Then ByFamily(r.Cells(2).Value) = New List(Of ParameterInfo)
            ByFamily(r.Cells(2).Value).Add(Info)
        Next
        For Each FamilyName As String In ByFamily.Keys
            ' The first family instance of each family opens that family for editing, and Exit For
            ' stops after it. Families with no FamilyInstance among the review elements are never
            ' edited.
            For Each Inst As FamilyInstance In ReviewElements.OfType(Of FamilyInstance)()
                If New GeneralTools().GetFamilyStringFromElement(Inst, MyDoc) = FamilyName Then
                    Dim OpenDoc As Document = MyDoc.EditFamily(Inst.Symbol.Family)
                    SetFamilyDocumentParameters(OpenDoc, ByFamily(FamilyName))
                    ' The edited family is loaded back into the project with LoadFamilyOption, and
                    ' the family document is then closed without saving.
                    OpenDoc.LoadFamily(MyDoc, New LoadFamilyOption)
                    OpenDoc.Close(False)
                    Exit For
                End If
            Next
        Next
        ' The review is re-run for the chosen schedule, so parameters that have now been added
        ' drop out of the grid.
        ProjectReviewSchedulesListbox_SelectedIndexChanged(sender, e)
    End Sub
End Class
