Imports System.Linq
Imports System.Runtime.InteropServices.Marshal
Imports Autodesk.Revit.DB
Imports Microsoft.Office.Interop

Partial Public Class PSched2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Renames a schedule template in the in-memory parameter list, writes the list back to the
    ''' template file and updates the template list box, while two check boxes show or hide detail
    ''' columns in the parameter grids. A rename reloads the template file only if a different file
    ''' was read last, asks for a name through SPTemplateSave, moves the selected template's rows
    ''' under that name and then reselects it. AllParametersFromTemplateList and CurrentTemplateList
    ''' are the shared state the rename edits, and ScheduleTypeListBox must stay in step with
    ''' CurrentTemplateList. LoadFamilyOption answers Revit's family-load callbacks.
    ''' </summary>
    Structure GUIDPair
        Public GUIDToFind As String
        Public GUIDNew As String
    End Structure

    Public Structure FamilyFormulaPair
        Dim Guid As String
        Dim Formula As String
    End Structure

    ''' <summary>
    ''' One template row with every field held as a string; TemplateName groups rows into templates.
    ''' Because this is a structure, List.Remove finds a row by comparing all of its field values.
    ''' </summary>
    Structure ParameterInfo
        Dim TemplateName As String
        Dim GUID As String
        Dim Name As String
        Dim DataType As String
        Dim GroupNumber As String
        Dim GroupName As String
        Dim Visible As String
        Dim InstanceOrType As String
        Dim GroupUnder As String
        Dim Source As String
        Dim ParamToReplace As String
        Dim MapToElecConnector As String
        Dim Data As String
        Dim Formula As String
        Dim SortOrder As String
    End Structure

    Structure ParamDataFormulaGroup
        Dim NewParameter As FamilyParameter
        Dim ParamInfoToCreate As ParameterInfo
    End Structure

    Private Sub RenameButton_Click(sender As System.Object, e As System.EventArgs) Handles RenameButton.Click
        ' Checked before any edit, so the in-memory list is never changed when it cannot be
        ' written back.
        If FileInUse(MyTemplatesFilePath) Then
            MsgBox("File: " & MyTemplatesFilePath & " is in use or read-only.  Check file permissions or try saving to a different file.",
                   , "Permission Denied")
            Exit Sub
        End If

        ' Rereads only when the path changed. Otherwise the cached list is reused, and earlier
        ' unsaved edits stay in it.
        If LastReadTemplateFile <> MyTemplatesFilePath Then
            If MyTemplatesFilePath.EndsWith("xlsx", StringComparison.OrdinalIgnoreCase) Then
                ReadExcelTemplateToArray()
            Else
                ReadTextTemplateToArray()
            End If
        End If

        Dim SelectTemplateForm As New SPTemplateSave(CurrentTemplateList)
        SelectTemplateForm.ShowDialog()

        Dim NewTemplateName As String = SelectTemplateForm.SelectedName

        ' An empty name means the dialog was cancelled or nothing was chosen.
        If NewTemplateName <> "" Then

            ' Rename (move) items 
            Dim TempListMoveSource As IList(Of ParameterInfo) = New List(Of ParameterInfo)

            ' Filter parameters that represent items to copy (reposition)
            For Each ParamA As ParameterInfo In AllParametersFromTemplateList
                ' Rows already stored under the chosen name are queued for removal, so renaming
                ' onto an existing template replaces its rows instead of merging with them.
                If ParamA.TemplateName = NewTemplateName Then TempListMoveSource.Add(ParamA)
            Next
            Dim TempListOverwrite As IList(Of ParameterInfo) = New List(Of ParameterInfo)
            If ScheduleTypeListBox.SelectedItem IsNot Nothing Then
                For Each ParamA As ParameterInfo In AllParametersFromTemplateList
                    If ParamA.TemplateName = ScheduleTypeListBox.SelectedItem.ToString Then
                        ' The row is queued for removal before its name changes. ParamA is a copy
                        ' of the structure, so the rename below leaves the list entry untouched,
                        ' and only the renamed copy goes into TempListOverwrite.
                        TempListMoveSource.Add(ParamA)
                        ParamA.TemplateName = NewTemplateName
                        TempListOverwrite.Add(ParamA)
                    End If
                Next
            End If

            ' Remove this list from all parameter List
            For Each ParamB As ParameterInfo In TempListMoveSource
                ' Each Remove deletes the first row equal in every field. If the chosen name
                ' equals the selected one, each row is queued twice: the second Remove finds
                ' nothing, and the row is re-added once below.
                AllParametersFromTemplateList.Remove(ParamB)
            Next

            ' Now add them again using the new name. These are the ones shared with the overwritten item.
            For Each ParamB As ParameterInfo In TempListOverwrite
                ParamB.TemplateName = NewTemplateName
                AllParametersFromTemplateList.Add(ParamB)
            Next
            ' Report all back to text file
            TransferAllParametersToText()

            ' Add the new template name to the list so it gets selected. 
            If Not CurrentTemplateList.Contains(NewTemplateName) Then
                ' The list and the list box are updated together so that they keep the same names.
                CurrentTemplateList.Add(NewTemplateName)
                ScheduleTypeListBox.Items.Add(NewTemplateName)
            End If

            ' The old name is dropped only if it differs from the new one, so renaming a template
            ' onto itself keeps its entry.
            If ScheduleTypeListBox.SelectedItem IsNot Nothing AndAlso ScheduleTypeListBox.SelectedItem.ToString <> NewTemplateName Then
                CurrentTemplateList.Remove(ScheduleTypeListBox.SelectedItem.ToString)
                ScheduleTypeListBox.Items.Remove(ScheduleTypeListBox.SelectedItem.ToString)
            End If


            ' If the name is missing, IndexOf returns -1 and SetSelected throws, so the first item
            ' is selected instead.
            Try
                ScheduleTypeListBox.SetSelected(ScheduleTypeListBox.Items.IndexOf(NewTemplateName), True)
            Catch ex As Exception
                ' Ignore
                ScheduleTypeListBox.SetSelected(0, True)
            End Try

        Else
            MsgBox("Cancelled.", , "No Template Name Selected")
        End If
    End Sub
    Private Sub SelectedParamsShowDetailsCheckBox_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles SelectedParamsShowDetailsCheckBox.CheckedChanged
        ' Columns 3 to 7 are the detail columns; columns 0 to 2 stay visible either way.
        SelectedParamsDataGrid.Columns(3).Visible = SelectedParamsShowDetailsCheckBox.Checked
        SelectedParamsDataGrid.Columns(4).Visible = SelectedParamsShowDetailsCheckBox.Checked
        SelectedParamsDataGrid.Columns(5).Visible = SelectedParamsShowDetailsCheckBox.Checked
        SelectedParamsDataGrid.Columns(6).Visible = SelectedParamsShowDetailsCheckBox.Checked
        SelectedParamsDataGrid.Columns(7).Visible = SelectedParamsShowDetailsCheckBox.Checked
    End Sub

    Private Sub ShowDetailsSPListCheckBox_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles ShowDetailsSPListCheckBox.CheckedChanged
        ' Columns 1 to 4 follow the check box; column 0 always stays visible.
        SPListDataGrid.Columns(1).Visible = ShowDetailsSPListCheckBox.Checked
        SPListDataGrid.Columns(2).Visible = ShowDetailsSPListCheckBox.Checked
        SPListDataGrid.Columns(3).Visible = ShowDetailsSPListCheckBox.Checked
        SPListDataGrid.Columns(4).Visible = ShowDetailsSPListCheckBox.Checked
    End Sub

    Private Sub SelectedParamsDataGrid_DataError(sender As Object, e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles SelectedParamsDataGrid.DataError, ProjectReviewParamenterDataGridView.DataError
        ' Cell values the grid cannot format or parse raise no exception here.
        e.ThrowException = False
    End Sub

End Class

''' <summary>
''' Revit calls this class when it loads a family that already exists in the project.
''' </summary>
Public Class LoadFamilyOption
    Implements Autodesk.Revit.DB.IFamilyLoadOptions

    Public Function OnFamilyFound(ByVal familyInUse As Boolean, ByRef overwriteParameterValues As Boolean) As Boolean Implements Autodesk.Revit.DB.IFamilyLoadOptions.OnFamilyFound
        ' Both branches do the same thing. The family always reloads and keeps the parameter
        ' values already in the project.
        If familyInUse Then
            overwriteParameterValues = False
            Return True
        Else
            overwriteParameterValues = False
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returning True lets the load go on. source and overwriteParameterValues are left as Revit
    ''' passed them in.
    ''' </summary>
    Public Function OnSharedFamilyFound(ByVal sharedFamily As Family, ByVal familyInUse As Boolean, ByRef source As FamilySource, ByRef overwriteParameterValues As Boolean) As Boolean Implements Autodesk.Revit.DB.IFamilyLoadOptions.OnSharedFamilyFound
        Return True
    End Function
End Class
