Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.IO
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.ExtensibleStorage

Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    'Schedule Operations
    Private Sub ListBoxSchedules_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBoxSchedules.SelectedIndexChanged
        ' Collects names across every selected schedule; Contains keeps each name once, in
        ' first-seen order, so a field in two schedules appears once.
        Dim ParamNamesList As IList(Of String) = New List(Of String)
        Dim SelectedSchedule As ViewSchedule = Nothing

        'find selected schedules
        For Each SchedName As String In ListBoxSchedules.SelectedItems
            For Each SchedElem As Element In New FilteredElementCollector(MyDoc).WherePasses(New ElementClassFilter(GetType(ViewSchedule))).ToElements

                Dim currentschedule As ViewSchedule = TryCast(SchedElem, ViewSchedule)
                If SchedName = currentschedule.Name Then
                    SelectedSchedule = currentschedule
                    Exit For
                End If
            Next SchedElem

            If Not IsNothing(SelectedSchedule) Then

                Dim FieldOrderArray As IList(Of Autodesk.Revit.DB.ScheduleFieldId)
                FieldOrderArray = SelectedSchedule.Definition.GetFieldOrder
                Dim invalidfieldnames As String = ""
                ' Walking GetFieldOrder keeps the fields in the column order the schedule shows.
                For Each FieldId As ScheduleFieldId In FieldOrderArray
                    Dim SchedField As Autodesk.Revit.DB.ScheduleField = SelectedSchedule.Definition.GetField(FieldId)
                    Try
                        ' GetSchedulableField.GetName throws for fields the message below treats
                        ' as not element parameters; the catch records SchedField.GetName instead,
                        ' so with fields Mark and a failing Count the list gets Mark and the
                        ' message names Count.
                        Dim FieldName As String = SelectedSchedule.Definition.GetField(FieldId).GetSchedulableField.GetName(MyDoc)
                        If Not ParamNamesList.Contains(FieldName) Then ParamNamesList.Add(FieldName)

                    Catch ex As Exception
                        If invalidfieldnames = "" Then
                            invalidfieldnames = SchedField.GetName
                        Else
                            invalidfieldnames = invalidfieldnames & ", " & SchedField.GetName
                        End If

                    End Try
                Next FieldId
                If Not (invalidfieldnames = "") Then
                    MsgBox("The following fields are not exportable as parameters: " & invalidfieldnames & vbCrLf & "These may be calculated schedule fields that are not element parameters.", , "Invalid Fields")
                End If

            End If
        Next SchedName

        If Not IsNothing(ParamNamesList) Then
            ' The export list is replaced rather than appended to, so it always reflects only the
            ' current schedule selection.
            ListBoxParamsToExport.Items.Clear()
            For Each ParamName As String In ParamNamesList
                ListBoxParamsToExport.Items.Add(ParamName)
            Next ParamName
        Else
            MsgBox("No Parameter Names found.")
        End If
    End Sub

    ''' <summary>
    ''' CheckedChanged fires on both check and uncheck, so the refresh runs only when this button
    ''' becomes checked.
    ''' </summary>
    Private Sub RadioButton_CurrentView_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton_CurrentView.CheckedChanged
        'reset form when source (new selection set) selected
        If RadioButton_CurrentView.Checked Then RefreshItemList()
    End Sub

    Private Sub ViewUserGuideButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewUserGuideButton.Click
        ' Opens PDF for user guide
        Try
            ' Hands the guide to the shell; any launch failure is caught and replaced by a message
            ' pointing to the documentation page.
            Process.Start("www.toolmaker.example/files/ToolsForRevitUserGuide.pdf")
        Catch webex As System.Exception
            Dim strWEB As String = "Unable to document.  Please go to www.toolmaker.example and click on the Documentation page."
            MsgBox(strWEB, , "Web error")
        End Try
    End Sub

    Private Sub UseScheduledElementsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseScheduledElementsButton.Click
        Dim FilePathString As String
        If Not MyDoc.GetWorksharingCentralModelPath Is Nothing Then
            FilePathString = ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath)
        End If
        If FilePathString = Nothing Then FilePathString = MyDoc.PathName

        ' Linked elements are always dropped, while ElementsToModify is cleared only when a
        ' schedule is selected.
        LinkedElementsToModify.Clear()
        ' Re-reads the application and active document so the selection is built in the document
        ' now active.
        MyApp = RevitData.Application
        MyDoc = MyApp.ActiveUIDocument.Document

        Dim MyUIdoc As UIDocument = MyApp.ActiveUIDocument
        Dim NewSelection As Autodesk.Revit.UI.Selection.SelElementSet = Autodesk.Revit.UI.Selection.SelElementSet.Create

        ' Started before the branch and committed after it, so the no-schedule path still opens
        ' and commits an empty transaction.
        Dim ST As Transaction = New Transaction(MyDoc, "Set Selection")
        ST.Start()
        Dim i As Integer = 0
        Dim strSaveWorkbookList(10000) As String
        Dim Counter As Integer = 0

        If ListBoxSchedules.SelectedIndex <> -1 Then 'If a Schedule is Selected....


            ElementsToModify.Clear()

            'find selected schedules
            For Each SchedName As String In ListBoxSchedules.SelectedItems
                Dim SelectedSchedule As View = Nothing
                For Each SchedElem As Element In New FilteredElementCollector(MyDoc).WherePasses(New ElementClassFilter(GetType(ViewSchedule))).ToElements

                    Dim currentschedule As ViewSchedule = TryCast(SchedElem, ViewSchedule)
                    ' Names containing "<revision" fall into the empty branch and are never
                    ' matched; the comparison is case-insensitive.
                    If currentschedule.Name.ToLower.Contains("<revision") Then

                    ElseIf SchedName.ToLower = currentschedule.Name.ToLower Then
                        SelectedSchedule = currentschedule
                        Exit For
                    End If
                Next SchedElem

                If Not IsNothing(SelectedSchedule) Then

                    ' A collector scoped to the schedule view's id returns the elements that view
                    ' shows, i.e. its rows.
                    Dim SchedCollector As FilteredElementCollector = New FilteredElementCollector(MyDoc, SelectedSchedule.Id)
                    Dim SchedElementList As ICollection(Of Element) = SchedCollector.ToElements
                    Dim CheckRevision As Boolean = False
                    For Each SchedElement As Element In SchedElementList
                        CheckRevision = False
                        Try
                            ' The try guards elements whose Category is missing; once
                            ' CheckRevision is set, that element is left out (it is reset for
                            ' each element).
                            If SchedElement.Category.Id.IntegerValue = -2001352 Then CheckRevision = True 'Schedule Revisions tend to not be the result of a filter for elements in the model
                        Catch ex As Exception

                        End Try
                        If Not CheckRevision Then
                            ' Each kept element goes into both ElementsToModify and NewSelection,
                            ' so the stored set and the UI selection match.
                            ElementsToModify.Insert(SchedElement)
                            NewSelection.Add(SchedElement)
                        End If
                    Next SchedElement
                Else
                    MsgBox("Unable to load schedule.", , "Schedule not found.")
                End If
            Next SchedName


            'Make it the current "source" selection set.
            MyUIdoc.Selection.Elements = NewSelection
            DontRunRefresh = True
            RadioButton_selecteditemsonly.Checked = True
            PresetsRadioButton.Checked = True
            ' Puts the source controls on selected items with the All Items preset, so the refresh
            ' below lists everything that was just selected.
            PresetsComboBox.Text = "All Items"
            DontRunRefresh = False
        Else
            MsgBox("Select a schedule", , "Select Schedule")
        End If
        ST.Commit()
        ' Runs even when no schedule was chosen, after the transaction is committed.
        RefreshItemList()
        MsgBox("Done setting selection.", , "Use Scheduled Elements as Selection Set")


    End Sub

    Private Sub ParamListSearchTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParamListSearchTextBox.TextChanged

        ' The list is rebuilt on every keystroke, so deleting text widens the results again.
        ListBoxParams.Items.Clear() 'remove all items for re-adding which match selection criteria
        If ParamListSearchTextBox.Text = "" Then
            'Not Filtered if not typed in
            ListBoxParams.Items.AddRange(ListOfParamsForUse)
        Else
            Dim ElementTypeName As String
            For Each ElementTypeName In ListOfParamsForUse
                ' Case-insensitive substring match, e.g. typing MARK keeps both Mark and Type
                ' Mark.
                If ElementTypeName.ToLower.Contains(ParamListSearchTextBox.Text.ToLower) Then 'Should be able to basically remove all that do not meet current search text string
                    ListBoxParams.Items.Add(ElementTypeName)
                End If
            Next ElementTypeName
        End If
    End Sub

End Class
