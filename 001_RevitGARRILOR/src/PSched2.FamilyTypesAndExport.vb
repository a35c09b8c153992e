Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices


Partial Public Class PSched2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Applies the formula once, then walks every family type, making each current and writing the
    ''' value converted by the parameter's storage type. Each stage has its own Try, so a failed
    ''' formula still lets the values be attempted. The value Try wraps the whole loop, so a failure
    ''' on one type reports once and skips the remaining types.
    ''' </summary>
    Private Sub SetParamDataForFamilyTypes(ByVal MyDoc As Document, ByVal NewlyCreatedParameter As FamilyParameter, ByVal ParameterInfoToCreate As ParameterInfo)

        If Not DontSetFormulasCheckBox.Checked Then
            ' An empty formula means there is nothing to apply, and SetFormula is not called.
            If Not ParameterInfoToCreate.Formula = "" Then
                Try
                    MyDoc.FamilyManager.SetFormula(NewlyCreatedParameter, ParameterInfoToCreate.Formula)
                Catch ex As Exception
                    MsgBox("Unable to set formula: " & ParameterInfoToCreate.Formula & " for parameter '" & ParameterInfoToCreate.Name & "'" & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.OkOnly, "Unable to set formula")
                End Try
            End If

            ' Empty data leaves every type's value untouched.
            If Not ParameterInfoToCreate.Data = "" Then
                Try
                    For Each FamType As FamilyType In MyDoc.FamilyManager.Types

                        ' FamilyManager.Set writes only to the current type, so switching the
                        ' current type before each Set is what spreads the value across all types.
                        ' The last type in the collection stays current afterwards.
                        MyDoc.FamilyManager.CurrentType = FamType

                        Dim strValueToSet As String = ParameterInfoToCreate.Data
                        Dim DataValueToSet As Double
                        Dim ElemIDValueToSet As ElementId
                        Select Case NewlyCreatedParameter.StorageType

                            Case StorageType.Double 'Value was recorded as StorageType.Double
                                ' Val reads the leading number, so "304.8" with millimeters as the
                                ' display unit becomes 1.0 in Revit's internal feet. Text with no
                                ' leading number becomes 0 rather than failing.
                                DataValueToSet = UnitUtils.ConvertToInternalUnits(Val(strValueToSet), NewlyCreatedParameter.DisplayUnitType)
                                MyDoc.FamilyManager.Set(NewlyCreatedParameter, DataValueToSet)

                            Case StorageType.ElementId 'Value was recorded as StorageType.ElementID
                                ' "none" in any letter case becomes -1, which is then built into
                                ' the invalid element id and so clears the reference.
                                If strValueToSet.ToLower = "none" Then strValueToSet = "-1"
                                If strValueToSet = "-1" Then
                                    ElemIDValueToSet = New ElementId(CInt(strValueToSet)) 'Shared parameter data may be an ElementId if the shared parameter refers to a material material, Family, FamilySymbol, or Category.
                                ElseIf NewlyCreatedParameter.Definition.Name.ToLower.Contains("material") Or NewlyCreatedParameter.Definition.Name.ToLower.Contains("load classification") Then
                                    Dim elems As New FilteredElementCollector(MyDoc)
                                    Dim filter As ElementCategoryFilter

                                    ' The material test comes first, so a name containing both
                                    ' phrases searches materials.
                                    If NewlyCreatedParameter.Definition.Name.ToLower.Contains("material") Then
                                        filter = New ElementCategoryFilter(BuiltInCategory.OST_Materials)
                                    ElseIf NewlyCreatedParameter.Definition.Name.ToLower.Contains("load classification") Then
                                        filter = New ElementCategoryFilter(BuiltInCategory.OST_ElectricalLoadClassifications)
                                    End If


                                    Dim Levels As ICollection(Of Element) = elems.WherePasses(filter).ToElements()
                                    For Each level As Element In Levels
                                        ' The match ignores case and the first match wins, so
                                        ' "Concrete" picks a material named "CONCRETE".
                                        If level.Name.ToLower = strValueToSet.ToLower Then
                                            ElemIDValueToSet = level.Id
                                            Exit For
                                        End If
                                    Next
                                Else
                                    ' CInt throws on non-numeric text; the outer handler reports
                                    ' it and stops setting the remaining types.
                                    ElemIDValueToSet = New ElementId(CInt(strValueToSet))
                                End If
                                MyDoc.FamilyManager.Set(NewlyCreatedParameter, ElemIDValueToSet)

                            Case StorageType.Integer 'Value was recorded as StorageType.Integer
                                ' CInt rounds to the nearest even integer on halves, so "2.5"
                                ' stores 2 and "3.5" stores 4.
                                MyDoc.FamilyManager.Set(NewlyCreatedParameter, CInt(strValueToSet))
                            Case StorageType.None 'Value was recorded as StorageType.None
                                ' The raw text is passed unchanged, as for String storage.
                                MyDoc.FamilyManager.Set(NewlyCreatedParameter, ParameterInfoToCreate.Data) 'A string value is assumed.
                            Case StorageType.String 'Value was recorded as StorageType.String
                                MyDoc.FamilyManager.Set(NewlyCreatedParameter, ParameterInfoToCreate.Data)
                        End Select

                    Next
                Catch ex As Exception
                    MsgBox("Unable to set data: " & ParameterInfoToCreate.Data & " for parameter '" & ParameterInfoToCreate.Name & "'" & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.OkOnly, "Unable to set data")
                End Try
            End If

        End If

    End Sub

    ''' <summary>
    ''' Finds the list entry whose GUID text equals the text in cell 6 of the row, returning the
    ''' first match. The row is typed Object, so Cells is resolved late at run time. If nothing
    ''' matches, the function ends without Return and yields Nothing.
    ''' </summary>
    Private Function GetParameterInfoFromSelectedDataGridRow(ByVal CurrentGridRow As Object) As ParameterInfo

        For Each ParameterData As ParameterInfo In SelectedParameterList
            If CurrentGridRow.Cells(6).Value.ToString = ParameterData.GUID.ToString Then
                Return ParameterData
            End If
        Next
    End Function

    Private Sub ExportToFileButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportToFileButton.Click

        Dim dlg As New SaveFileDialog
        dlg.InitialDirectory = RFToolsFilesPath
        dlg.FileName = "ExportedSharedParams.txt"
        dlg.Filter = "Text|*.txt|All files (*.*)|*.*"
        ' With the overwrite prompt off, choosing an existing file asks for no confirmation;
        ' FileInUse is the only check made on it.
        dlg.OverwritePrompt = False

        If dlg.ShowDialog() = DialogResult.OK Then
            'Check if file already exists and is not accessible (perhaps in use or read-only)
            If FileInUse(dlg.FileName) Then
                MsgBox("File: " & dlg.FileName & " is in use or read-only.  Check file permissions or try saving to a different file.", MsgBoxStyle.OkOnly, "Permission Denied")
                Exit Sub
            End If
            ' The success message appears only when the export returns True; the export shows its
            ' own messages on every other path.
            If ExportSelectedParametersToFile(dlg.FileName, SelectedParameterList) Then
                MsgBox("Shared parameters have been exported to: " & dlg.FileName, MsgBoxStyle.OkOnly, "Finished Export")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Remembers the application's shared-parameter file setting, opens the chosen file through
    ''' CreateOrAppendSharedParamsFile, and adds one definition per parameter under its group. It
    ''' collects GUID pairs, shows warnings for skipped parameters, rewrites GUIDs in the file, then
    ''' puts the setting back. It returns False for an empty list or any outer exception.
    ''' </summary>
    Private Function ExportSelectedParametersToFile(ByVal ExportFileName As String, ByVal MyParameterList As IList(Of ParameterInfo)) As Boolean
        Try
            Dim myapp As Autodesk.Revit.ApplicationServices.Application = MyDoc.Application
            ' Kept so the user's own shared-parameter file setting can be put back once the export
            ' completes.
            Dim prevParamFile As String = myapp.SharedParametersFilename

            Dim filename As String = ExportFileName
            ' The file is opened before the empty-list check, so CreateOrAppendSharedParamsFile
            ' runs even when nothing is selected.
            Dim DefinitionFile As DefinitionFile = CreateOrAppendSharedParamsFile(myapp, filename)

            Dim GUIDList As New List(Of GUIDPair)
            Dim WarningList As New List(Of String)


            If MyParameterList.Count = 0 Then
                MsgBox("No parameters are selected.", MsgBoxStyle.OkOnly, "Select Parameters")
                Return False
            End If

            Try
                'Create the new shared parameters from the retrieved definitions.
                For Each ParameterData As ParameterInfo In MyParameterList.ToList()
                    Try
                        Dim ParamGUID As String = ParameterData.GUID
                        Dim ParamName As String = ParameterData.Name
                        Dim isVisible As Boolean
                        ' Only the text "0" means hidden; any other value, including empty, counts
                        ' as visible.
                        If ParameterData.Visible = "0" Then
                            isVisible = False
                        Else
                            isVisible = True
                        End If

                        Dim RFParamType As String = ParameterData.DataType
                        Dim ParamType As ParameterType = ReturnParameterTypeFromName(RFParamType)

                        ' Unknown types and "familytype" are skipped with a warning instead of
                        ' failing the whole export.
                        If ParamType = ParameterType.Invalid Then
                            WarningList.Add("Unknown Data Type: '" & RFParamType & "'.  Parameter '" & ParamName & "' was skipped.")
                            Continue For
                        ElseIf RFParamType.ToLower = "familytype" Then
                            WarningList.Add("FamilyType Data type is currently unsupported in this version.  Parameter '" & ParamName & "' was skipped.")
                            Continue For
                        End If

                        Dim ParamGroupName As String = ParameterData.GroupName
                        ' Parameters without a group are filed under a default group name.
                        If ParamGroupName = "" Then ParamGroupName = "Exported Parameters"

                        Dim MyGroup As DefinitionGroup = GetOrCreateSharedParamsGroup(DefinitionFile, ParamGroupName)
                        Dim MyDefinition As Definition = GetOrCreateSharedParamDefinition(MyGroup, ParamType, ParamName, True)

                        ' TryCast yields Nothing for a non-external definition. Reading its GUID
                        ' then throws, and the per-parameter catch skips that parameter with a
                        ' warning.
                        Dim NewDefinition As ExternalDefinition = TryCast(MyDefinition, ExternalDefinition)

                        Dim guids As GUIDPair
                        ' Pairs the GUID the new definition received with the parameter's own
                        ' GUID. All pairs go to ReplaceGUIsForSharedParameters together after
                        ' every definition has been written.
                        guids.GUIDToFind = NewDefinition.GUID.ToString
                        guids.GUIDNew = ParamGUID
                        GUIDList.Add(guids)

                        'This part seems unnecessary after refactoring due to new GUID so just updating here instead of updating above if a match is found
                        If ParameterData.GUID = "" Then
                            ' The list is changed inside this loop, so Exit For ends enumeration
                            ' right after the change; the updated entry moves to the end of the
                            ' list.
                            For Each SelectedParameterData As ParameterInfo In SelectedParameterList
                                If ParameterData.GUID = SelectedParameterData.GUID.ToString And ParameterData.Name = SelectedParameterData.Name.ToString Then
                                    'Update GUID stored for existing parameter found in list
                                    SelectedParameterList.Remove(SelectedParameterData)
                                    SelectedParameterData.GUID = NewDefinition.GUID.ToString
                                    ParameterData.GUID = NewDefinition.GUID.ToString
                                    SelectedParameterList.Add(SelectedParameterData)
                                    Exit For
                                End If
                            Next
                        End If

                    Catch ex As Exception
                        'Shared parameter for existing element parameter may already exist so nothing is added to the file.
                        WarningList.Add("Parameter '" & ParameterData.Name & "' was skipped: " & ex.Message)
                    End Try
                Next
            Catch ex As Exception
            End Try

            ' All warnings are joined with line breaks into one message box, shown before the
            ' GUIDs are rewritten.
            If WarningList.Count > 0 Then
                Dim Message As String
                For Each Warning As String In WarningList
                    Message = Message & Warning & vbCrLf
                Next
                MsgBox(Message, MsgBoxStyle.OkOnly, "Parameter Data Types")
            End If

            ' Runs only after every definition exists, so each pair can be found in the written
            ' file.
            Call ReplaceGUIsForSharedParameters(filename, GUIDList)
            myapp.SharedParametersFilename = prevParamFile

            Return True

        Catch ex As Exception
            ' Any failure outside the per-parameter handling shows its message and returns False,
            ' so the caller shows no success message.
            MsgBox(ex.Message)
            Return False
        End Try
    End Function

End Class
