#Region "Imports"

Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB

#End Region

Partial Public Class PSched2
    Inherits System.Windows.Forms.Form

#Region "Class Variables"

#End Region

#Region "Methods"

#Region "Data Capture Methods"

    ''' <summary>
    ''' Fills CurrentParameterList from the current selection. Only elements whose family is
    ''' selected in the list box count, and only the first element met for each family is read. Its
    ''' shared instance parameters are added, then shared parameters of its type, each tagged with
    ''' its kind, with optional formula and value.
    ''' </summary>
    Private Sub GetCurrentParameterListFromSelectedElements()
        Dim element As Autodesk.Revit.DB.Element

        ' Resets the list and hides the label first. An empty selection exits before the final
        ' count check, so the label stays hidden in that case.
        CurrentParameterList.Clear()
        NoFoundParametersLabel.Visible = False

        Try
            Dim ElementsInProject As Autodesk.Revit.DB.ElementSet = MyUIDoc.Selection.Elements
            If ElementsInProject.Size = 0 Then
                MsgBox("No elements are selected.", , "Select Elements")
                Exit Sub
            End If

            'iterate the families for filtering
            Dim FamilyStringList As New List(Of String)
            ' Each element has its own Try, so one failing element is skipped without stopping the
            ' rest.
            For Each element In ElementsInProject
                Try
                    ' If this or anything below throws, the family is never added to
                    ' FamilyStringList. Parameters already added for it stay in the list, and a
                    ' later element of the same family is tried again.
                    Dim familyString As String = New GeneralTools().GetFamilyStringFromElement(element, MyDoc)

                    'Check the selected families to filter
                    If SelectedFamiliesListBox.SelectedItems.Contains(familyString) Then
                        ' Later elements of an already processed family are ignored entirely.
                        ' Their instance values are never read, even if they differ from the first
                        ' element's.
                        If Not FamilyStringList.Contains(familyString) Then

                            ' Run formula capture to get the formula list.
                            Dim formulaList As New List(Of Revit.GARRILOR.PSched2.FamilyFormulaPair)
                            If ExtractFormulasCheckBox.Checked Then
                                ' Formulas are captured once per family, from the first element,
                                ' and matched to parameters by GUID below.
                                formulaList = GetFormulaListFromElement(element)
                            End If

                            ' deal with instance parameters
                            Dim memParam As Autodesk.Revit.DB.ParameterSetIterator
                            memParam = element.Parameters.GetEnumerator()
                            While memParam.MoveNext()
                                Dim parameter As Autodesk.Revit.DB.Parameter = memParam.Current
                                ' Only shared parameters are kept, since they carry the GUID used
                                ' for formula matching.
                                If parameter.IsShared Then
                                    Dim paraminfo As ParameterInfo
                                    paraminfo = SetParamInfoFromProjectParam(parameter, "Instance")
                                    'grab formula if it exists
                                    For Each item As Revit.GARRILOR.PSched2.FamilyFormulaPair In formulaList
                                        If item.Guid = paraminfo.GUID Then
                                            paraminfo.Formula = item.Formula
                                        End If
                                    Next
                                    ' A parameter with a formula gets no value. Unmatched
                                    ' parameters keep an empty or Nothing formula, which VB string
                                    ' comparison treats as equal to "", so they do get a value.
                                    If (ExtractValuesCheckBox.Checked = True) And (paraminfo.Formula = "") Then
                                        paraminfo.Data = ReturnParameterValue(parameter, MyDoc)
                                    End If
                                    ' Prevents adding an entry equal to one already present, for
                                    ' example a parameter reported again through the type.
                                    If CurrentParameterList.Contains(paraminfo) = False Then
                                        CurrentParameterList.Add(paraminfo)
                                    End If
                                End If
                            End While
                            'deal with type parameters
                            Dim TypeParameterIterator As Autodesk.Revit.DB.ParameterSetIterator
                            ' Can return Nothing, for example when the element has no type, and
                            ' then type parameters are skipped.
                            TypeParameterIterator = GetTypeParameterSetIterator(element)
                            If Not IsNothing(TypeParameterIterator) Then
                                While TypeParameterIterator.MoveNext()
                                    Dim parameter As Autodesk.Revit.DB.Parameter = TypeParameterIterator.Current
                                    If parameter.IsShared Then
                                        Dim paraminfo As ParameterInfo
                                        ' Same handling as the instance loop, but the entry is
                                        ' tagged "Type".
                                        paraminfo = SetParamInfoFromProjectParam(parameter, "Type")
                                        'grab formula if it exists
                                        For Each item As Revit.GARRILOR.PSched2.FamilyFormulaPair In formulaList
                                            If item.Guid = paraminfo.GUID Then
                                                paraminfo.Formula = item.Formula
                                            End If
                                        Next

                                        If (ExtractValuesCheckBox.Checked = True) And (paraminfo.Formula = "") Then
                                            paraminfo.Data = ReturnParameterValue(parameter, MyDoc)
                                        End If
                                        If CurrentParameterList.Contains(paraminfo) = False Then
                                            CurrentParameterList.Add(paraminfo)
                                        End If

                                    End If
                                End While
                            End If

                            'now put the processed family into an string list
                            FamilyStringList.Add(familyString)
                        End If
                    End If
                Catch ex As Exception
                    'do nothing
                End Try
            Next
        Catch ex As Exception
            ' Reached only when something outside the per-element Try fails, such as reading the
            ' selection.
            MsgBox(ex.Message)
        End Try

        ' Shows the label when nothing was gathered, including when no selected element belongs to
        ' a chosen family.
        If CurrentParameterList.Count = 0 Then
            NoFoundParametersLabel.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Turns a parameter's stored value into display text, choosing the method by storage type. It
    ''' returns "" if anything throws before a value is assigned, because the outer Catch swallows
    ''' the error.
    ''' </summary>
    Public Function ReturnParameterValue(ByVal ParameterToReturn As Autodesk.Revit.DB.Parameter, ByVal MyDoc As Autodesk.Revit.DB.Document) As String
        ReturnParameterValue = ""
        Try
            Select Case ParameterToReturn.StorageType

                ' For a double without a value, "" is returned. Otherwise the internal value is
                ' converted to the parameter's display unit; for example, a length of 1.0 internal
                ' feet shown in millimetres becomes 304.8.
                Case StorageType.Double
                    Dim ConvertedValue As Double
                    Dim x As Double = ParameterToReturn.AsDouble
                    If ParameterToReturn.HasValue = False Then
                        ReturnParameterValue = ""
                    Else
                        Try
                            ConvertedValue = UnitUtils.ConvertFromInternalUnits(x, ParameterToReturn.DisplayUnitType)
                            ' The Double is implicitly converted to a String here, using the
                            ' current culture's number format.
                            ReturnParameterValue = ConvertedValue
                        Catch ex As Exception
                            ' Falls back to the raw internal number when the conversion or the
                            ' display unit lookup throws.
                            ReturnParameterValue = ParameterToReturn.AsDouble.ToString
                        End Try

                    End If

                ' Element ids are resolved against MyDoc. The names listed below produce just the
                ' element's name; all other names produce "ID:[n]" followed by the name.
                Case StorageType.ElementId
                    Dim elemLevel As Autodesk.Revit.DB.Element
                    Try
                        Dim testlevel As Boolean = False 'this is override during debugging level, testlevel
                        ' Comparisons are case-insensitive because the name is lowered. The
                        ' "phase" and "material" checks match any name containing those words.
                        ' testlevel is always False here.
                        If testlevel Or ParameterToReturn.Definition.Name.ToLower = "level" Or ParameterToReturn.Definition.Name.ToLower = "reference level" Or ParameterToReturn.Definition.Name.ToLower = "upper limit" Or ParameterToReturn.Definition.Name.ToLower = "base level" Or ParameterToReturn.Definition.Name.ToLower = "base constraint" Or ParameterToReturn.Definition.Name.ToLower = "top constraint" Or ParameterToReturn.Definition.Name.ToLower = "schedule level" Or ParameterToReturn.Definition.Name.ToLower.Contains("load classification") Or ParameterToReturn.Definition.Name.ToLower = "phase created" Or ParameterToReturn.Definition.Name.ToLower.Contains("phase") Or ParameterToReturn.Definition.Name.ToLower = "scope box" Or ParameterToReturn.Definition.Name.ToLower = "target view" Or ParameterToReturn.Definition.Name.ToLower = "view template" Or ParameterToReturn.Definition.Name.ToLower = "underlay" Or ParameterToReturn.Definition.Name.ToLower.Contains("material") Then
                            elemLevel = MyDoc.GetElement(ParameterToReturn.AsElementId) 'note that asElementId will try to return the element ID, if it's 'none' it returns -1, if the level is deleted it will try to find it
                            If elemLevel Is Nothing Then
                                ' For these names an unresolved id is returned as the bare number,
                                ' for example "-1".
                                ReturnParameterValue = ParameterToReturn.AsElementId.IntegerValue.ToString 'Doesn't resolve against the current database, so returns its ID as a string
                            Else
                                ReturnParameterValue = elemLevel.Name
                            End If
                        Else
                            elemLevel = MyDoc.GetElement(ParameterToReturn.AsElementId)
                            If elemLevel Is Nothing Then
                                ' Other id parameters keep the numeric id in brackets, for example
                                ' "ID:[12345]", or "ID:[12345] Level 1" when the element resolves.
                                ReturnParameterValue = "ID:[" & ParameterToReturn.AsElementId.IntegerValue.ToString & "]" 'Doesn't resolve against the current database, so returns its ID as a string
                            Else
                                ReturnParameterValue = "ID:[" & ParameterToReturn.AsElementId.IntegerValue.ToString & "] " & elemLevel.Name
                            End If
                        End If
                        ' Either form of -1 becomes "none". Only these two exact strings are
                        ' mapped, so a -1 that resolved to a named element would not be.
                        If ReturnParameterValue = "-1" Or ReturnParameterValue = "ID:[-1]" Then
                            ReturnParameterValue = "none"
                        End If
                    Catch ex As Exception
                        ' If resolving the element or reading its name throws, only the bracketed
                        ' id is returned.
                        ReturnParameterValue = "ID:[" & ParameterToReturn.AsElementId.IntegerValue.ToString & "]"
                    End Try

                Case StorageType.Integer
                    ' The raw integer text is the default and stays as the result when no name
                    ' mapping below applies.
                    ReturnParameterValue = ParameterToReturn.AsInteger.ToString
                    ' A workset parameter's integer is matched against workset ids, searching user
                    ' worksets, then standard, view, other and finally family worksets. Each later
                    ' search runs only if nothing has matched yet, and the first match supplies
                    ' the name.
                    If ParameterToReturn.Definition.Name.ToLower = "workset" Then
                        Dim worksetName As Boolean = False
                        Dim fwec As New Autodesk.Revit.DB.FilteredWorksetCollector(MyDoc)
                        ' OfKind already filters the collector, and the Kind check inside the loop
                        ' repeats that filter.
                        fwec.OfKind(WorksetKind.UserWorkset)
                        For Each ws As Workset In fwec
                            If ws.Kind = WorksetKind.UserWorkset Then
                                If ParameterToReturn.AsInteger = ws.Id.IntegerValue Then
                                    ReturnParameterValue = ws.Name
                                    worksetName = True
                                    Exit For
                                End If
                            End If
                        Next
                        If worksetName = False Then
                            Dim fwStandard As New Autodesk.Revit.DB.FilteredWorksetCollector(MyDoc)
                            fwStandard.OfKind(WorksetKind.StandardWorkset)
                            For Each ws As Workset In fwStandard
                                If ws.Kind = WorksetKind.StandardWorkset Then
                                    If ParameterToReturn.AsInteger = ws.Id.IntegerValue Then
                                        ReturnParameterValue = ws.Name
                                        worksetName = True
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                        If worksetName = False Then
                            Dim fwView As New Autodesk.Revit.DB.FilteredWorksetCollector(MyDoc)
                            fwView.OfKind(WorksetKind.ViewWorkset)
                            For Each ws As Workset In fwView
                                If ws.Kind = WorksetKind.ViewWorkset Then
                                    If ParameterToReturn.AsInteger = ws.Id.IntegerValue Then
                                        ReturnParameterValue = ws.Name
                                        worksetName = True
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                        If worksetName = False Then
                            Dim fwOther As New Autodesk.Revit.DB.FilteredWorksetCollector(MyDoc)
                            fwOther.OfKind(WorksetKind.OtherWorkset)
                            For Each ws As Workset In fwOther
                                If ws.Kind = WorksetKind.OtherWorkset Then
                                    If ParameterToReturn.AsInteger = ws.Id.IntegerValue Then
                                        ReturnParameterValue = ws.Name
                                        worksetName = True
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                        ' The empty Then branch means the family workset search runs only when all
                        ' earlier searches failed. With no match at all, the integer text is kept.
                        If worksetName = True Then
                        Else
                            Dim fwFamily As New Autodesk.Revit.DB.FilteredWorksetCollector(MyDoc)
                            fwFamily.OfKind(WorksetKind.FamilyWorkset)
                            For Each ws As Workset In fwFamily
                                If ws.Kind = WorksetKind.FamilyWorkset Then
                                    If ParameterToReturn.AsInteger = ws.Id.IntegerValue Then
                                        ReturnParameterValue = ws.Name
                                        worksetName = True
                                        Exit For
                                    End If
                                End If
                            Next

                        End If
                    ElseIf ParameterToReturn.Definition.Name.ToLower = "discipline" Then
                        ' Discipline codes are mapped to names; any other value stays numeric, for
                        ' example "32" is returned unchanged.
                        If ReturnParameterValue = "1" Then
                            ReturnParameterValue = "Architectural"
                        ElseIf ReturnParameterValue = "2" Then
                            ReturnParameterValue = "Structural"
                        ElseIf ReturnParameterValue = "4" Then
                            ReturnParameterValue = "Mechanical"
                        ElseIf ReturnParameterValue = "8" Then
                            ReturnParameterValue = "Electrical"
                        ElseIf ReturnParameterValue = "16" Then
                            ReturnParameterValue = "Plumbing"
                        ElseIf ReturnParameterValue = "4095" Then
                            ReturnParameterValue = "Coordination"
                        End If
                    ElseIf ParameterToReturn.Definition.Name.ToLower = "detail level" Then
                        ' Detail level 1 to 3 maps to Coarse, Medium and Fine; other values stay
                        ' numeric.
                        If ReturnParameterValue = "1" Then
                            ReturnParameterValue = "Coarse"
                        ElseIf ReturnParameterValue = "2" Then
                            ReturnParameterValue = "Medium"
                        ElseIf ReturnParameterValue = "3" Then
                            ReturnParameterValue = "Fine"
                        End If
                    ElseIf ParameterToReturn.Definition.Name.ToLower = "underlay orientation" Then
                        ' Only 0 and 1 are named for underlay orientation.
                        If ReturnParameterValue = "0" Then
                            ReturnParameterValue = "Plan"
                        ElseIf ReturnParameterValue = "1" Then
                            ReturnParameterValue = "Reflected Ceiling Plan"
                        End If
                    End If
                Case StorageType.None
                    ' Parameters with no storage type use Revit's formatted value string.
                    ReturnParameterValue = ParameterToReturn.AsValueString
                Case StorageType.String
                    ' String parameters are returned as stored, with no formatting.
                    ReturnParameterValue = ParameterToReturn.AsString

            End Select
        Catch ex As Exception
        End Try
    End Function
#End Region
#End Region


End Class
