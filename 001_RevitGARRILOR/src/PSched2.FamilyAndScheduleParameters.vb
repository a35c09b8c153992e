Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Partial Public Class PSched2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Turns the value a family parameter holds in the family's current type into display text. The
    ''' document argument shadows the MyDoc field, and it must be a family document because the
    ''' value is read through its FamilyManager. Returns an empty string when the family has no
    ''' current type or the storage type is unhandled. It also returns whatever text was set so far
    ''' when an error is thrown, because the outer handler swallows it.
    ''' </summary>
    Public Function ReturnFamilyParameterValue(ByVal ParameterToReturn As FamilyParameter, ByVal MyDoc As Document) As String
        Dim sParameterValue As String = ""

        ' do not use the element parameter here
        ' use the family parameter

        Dim CurrentType As Autodesk.Revit.DB.FamilyType
        ' Every value below is read from this type, so the result depends on which type is current
        ' when the call is made.
        CurrentType = MyDoc.FamilyManager.CurrentType

        If Not CurrentType Is Nothing Then
            Try
                Dim sDoubleParamValue As Double
                Dim sConvertedDoubleParam As Double
                Select Case ParameterToReturn.StorageType
                    Case StorageType.None
                        sParameterValue = CurrentType.AsValueString(ParameterToReturn)
                    Case StorageType.Integer
                        ' The integer is stored as plain digits first. The name checks below
                        ' replace it with a label only on a match, so unrecognised codes come back
                        ' as digits.
                        Dim isParmAnInteger As Integer? = CurrentType.AsInteger(ParameterToReturn)
                        sParameterValue = isParmAnInteger.ToString

                        ' A workset value is a workset id. The kinds are searched in the order
                        ' user, standard, view, other, family, and the first workset whose integer
                        ' id equals the value supplies its name. If none matches, for example a
                        ' value of 0 with no workset of that id, the digits "0" stay.
                        If ParameterToReturn.Definition.Name.ToLower = "workset" Then
                            Dim bFoundWorkset As Boolean = False
                            Dim worksetCollector = New FilteredWorksetCollector(MyDoc)
                            worksetCollector.OfKind(WorksetKind.UserWorkset)
                            For Each workset In worksetCollector
                                If workset.Kind = WorksetKind.UserWorkset Then
                                    Dim thisWorksetID = workset.Id.IntegerValue
                                    If CurrentType.AsInteger(ParameterToReturn) = thisWorksetID Then
                                        sParameterValue = workset.Name
                                        bFoundWorkset = True
                                        Exit For
                                    End If
                                End If
                            Next
                            ' Each later kind is searched only while bFoundWorkset is still False,
                            ' so a match in an earlier kind always wins.
                            If Not bFoundWorkset Then
                                Dim sdWorksetCollector = New FilteredWorksetCollector(MyDoc)
                                sdWorksetCollector.OfKind(WorksetKind.StandardWorkset)
                                For Each workset In sdWorksetCollector
                                    If workset.Kind = WorksetKind.StandardWorkset Then
                                        Dim thisWorksetID = workset.Id.IntegerValue
                                        If CurrentType.AsInteger(ParameterToReturn) = thisWorksetID Then
                                            sParameterValue = workset.Name
                                            bFoundWorkset = True
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                            If Not bFoundWorkset Then
                                Dim vtWorksetCollector = New FilteredWorksetCollector(MyDoc)
                                vtWorksetCollector.OfKind(WorksetKind.ViewWorkset)
                                For Each workset In vtWorksetCollector
                                    If workset.Kind = WorksetKind.ViewWorkset Then
                                        Dim thisWorksetID = workset.Id.IntegerValue
                                        If CurrentType.AsInteger(ParameterToReturn) = thisWorksetID Then
                                            sParameterValue = workset.Name
                                            bFoundWorkset = True
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                            If Not bFoundWorkset Then
                                Dim otWorksetCollector = New FilteredWorksetCollector(MyDoc)
                                otWorksetCollector.OfKind(WorksetKind.OtherWorkset)
                                For Each workset In otWorksetCollector
                                    If workset.Kind = WorksetKind.OtherWorkset Then
                                        Dim thisWorksetID = workset.Id.IntegerValue
                                        If CurrentType.AsInteger(ParameterToReturn) = thisWorksetID Then
                                            sParameterValue = workset.Name
                                            bFoundWorkset = True
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                            If Not bFoundWorkset Then
                                Dim libWorksetCollector = New FilteredWorksetCollector(MyDoc)
                                libWorksetCollector.OfKind(WorksetKind.FamilyWorkset)
                                For Each workset In libWorksetCollector
                                    If workset.Kind = WorksetKind.FamilyWorkset Then
                                        Dim thisWorksetID = workset.Id.IntegerValue
                                        If CurrentType.AsInteger(ParameterToReturn) = thisWorksetID Then
                                            sParameterValue = workset.Name
                                            bFoundWorkset = True
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                        ElseIf ParameterToReturn.Definition.Name.ToLower = "discipline" Then
                            ' Names are lowercased before comparison, so "Discipline" in any
                            ' casing reaches this mapping. A code not listed here keeps its
                            ' digits.
                            If sParameterValue = "1" Then sParameterValue = "Architectural"
                            If sParameterValue = "2" Then sParameterValue = "Structural"
                            If sParameterValue = "4" Then sParameterValue = "Mechanical"
                            If sParameterValue = "8" Then sParameterValue = "Electrical"
                            If sParameterValue = "16" Then sParameterValue = "Plumbing"
                            If sParameterValue = "4095" Then sParameterValue = "Coordination"
                        ElseIf ParameterToReturn.Definition.Name.ToLower = "detail level" Then
                            ' Same pattern as the discipline mapping: only these three codes
                            ' become words, and anything else stays numeric.
                            If sParameterValue = "1" Then sParameterValue = "Coarse"
                            If sParameterValue = "2" Then sParameterValue = "Medium"
                            If sParameterValue = "3" Then sParameterValue = "Fine"
                        ElseIf ParameterToReturn.Definition.Name.ToLower = "underlay orientation" Then
                            If sParameterValue = "0" Then sParameterValue = "Plan"
                            If sParameterValue = "1" Then sParameterValue = "Reflected Ceiling Plan"
                        End If
                    Case StorageType.Double
                        ' AsDouble gives the value in Revit's internal units, not the units shown
                        ' in the user interface.
                        sDoubleParamValue = CurrentType.AsDouble(ParameterToReturn)

                        ' for double fields of zero length, value will be set to zero in the field.
                        ' no null value exception is thrown.

                        Dim testvalue As Double? = CurrentType.AsDouble(ParameterToReturn)


                        If Not testvalue Is Nothing Then
                            Try
                                ' Converts from internal units to the parameter's display unit
                                ' type. For example, 1.0 internal feet with a millimetre display
                                ' unit becomes 304.8. The number then becomes text through
                                ' implicit conversion, with no unit symbol. If the conversion
                                ' throws, the handler falls back to the unconverted internal
                                ' value.
                                sConvertedDoubleParam = UnitUtils.ConvertFromInternalUnits(sDoubleParamValue, ParameterToReturn.DisplayUnitType)
                                sParameterValue = sConvertedDoubleParam
                            Catch
                                sParameterValue = CurrentType.AsDouble(ParameterToReturn).ToString
                            End Try
                        Else
                            sParameterValue = ""
                        End If

                    Case StorageType.String
                        sParameterValue = CurrentType.AsString(ParameterToReturn)
                    Case StorageType.ElementId
                        Try

                            Dim isElement As Boolean = Nothing
                            ' Any name listed here is treated as a reference whose target's name
                            ' alone is shown. Or does not short-circuit, so every test runs. Any
                            ' name that merely contains "phase", "material" or "load
                            ' classification" also takes this branch.
                            If isElement _
                            Or ParameterToReturn.Definition.Name.ToLower = "level" _
                            Or ParameterToReturn.Definition.Name.ToLower = "reference level" _
                            Or ParameterToReturn.Definition.Name.ToLower = "upper limit" _
                            Or ParameterToReturn.Definition.Name.ToLower = "base level" _
                            Or ParameterToReturn.Definition.Name.ToLower = "base constraint" _
                            Or ParameterToReturn.Definition.Name.ToLower = "top constraint" _
                            Or ParameterToReturn.Definition.Name.ToLower = "schedule level" _
                            Or ParameterToReturn.Definition.Name.ToLower.Contains("load classification") _
                            Or ParameterToReturn.Definition.Name.ToLower = "phase created" _
                            Or ParameterToReturn.Definition.Name.ToLower.Contains("phase") _
                            Or ParameterToReturn.Definition.Name.ToLower = "scope box" _
                            Or ParameterToReturn.Definition.Name.ToLower = "target view" _
                            Or ParameterToReturn.Definition.Name.ToLower = "view template" _
                            Or ParameterToReturn.Definition.Name.ToLower = "underlay" _
                            Or ParameterToReturn.Definition.Name.ToLower.Contains("material") _
                            Then
                                Dim linkedElem As Element
                                ' Shows the referenced element's name. When the id resolves to no
                                ' element, the bare integer is shown instead, such as "-1" for an
                                ' empty reference, and that is turned into "none" below.
                                linkedElem = MyDoc.GetElement(CurrentType.AsElementId(ParameterToReturn))
                                If linkedElem Is Nothing Then
                                    sParameterValue = CurrentType.AsElementId(ParameterToReturn).IntegerValue.ToString
                                Else
                                    sParameterValue = linkedElem.Name
                                End If

                            Else

                                ' This is not a level or other reference to another element

                                Dim bIdHasElement As Element
                                ' Any other id is shown as "ID:[n]", followed by the element's
                                ' name when n resolves. For example, id 42 naming "Concrete" gives
                                ' "ID:[42] Concrete".
                                bIdHasElement = MyDoc.GetElement(CurrentType.AsElementId(ParameterToReturn))
                                If bIdHasElement Is Nothing Then
                                    sParameterValue = "ID:[" & CurrentType.AsElementId(ParameterToReturn).IntegerValue.ToString & "]"
                                Else
                                    sParameterValue = "ID:[" & CurrentType.AsElementId(ParameterToReturn).IntegerValue.ToString & "] " & bIdHasElement.Name
                                End If
                            End If

                            ' Revit uses -1 as the id of no element. Both output forms of an empty
                            ' reference therefore become "none".
                            If sParameterValue = "-1" Or sParameterValue = "ID:[-1]" Then
                                sParameterValue = "none"
                            End If

                        Catch ex As Exception
                            ' When a lookup throws, only the bare id form is produced. This path
                            ' skips the "none" check, so an empty reference here yields "ID:[-1]".
                            sParameterValue = "ID:[" & CurrentType.AsElementId(ParameterToReturn).IntegerValue.ToString & "]"
                        End Try
                    Case Else
                        'do nothing
                End Select
            Catch ex As Exception
            End Try
        End If
        Return sParameterValue
    End Function

    ''' <summary>
    ''' Opens the family of a family instance as a separate family document. For every family
    ''' parameter it records the shared-parameter GUID and the formula. An element that is not a
    ''' family instance gives an empty list. The family document is closed without saving, so
    ''' nothing is written back to the project.
    ''' </summary>
    Private Function GetFormulaListFromElement(ByVal currentElement As Element) As List(Of FamilyFormulaPair)
        Dim resultsList As New List(Of FamilyFormulaPair)
        Try
            Dim fam As Document

            Dim famInst As FamilyInstance = TryCast(currentElement, FamilyInstance)
            If famInst IsNot Nothing Then

                ' EditFamily returns a separate family document, which is read here and closed at
                ' the end of this branch.
                fam = MyDoc.EditFamily(famInst.Symbol.Family)

                ' The entries follow the iteration order of FamilyManager.Parameters.
                Dim fmParamIterator As FamilyParameterSetIterator = fam.FamilyManager.Parameters.GetEnumerator
                While fmParamIterator.MoveNext
                    Dim currentFmParam As FamilyParameter = fmParamIterator.Current
                    Try
                        Dim newResult As FamilyFormulaPair
                        Try
                            ' Reading GUID throws for a parameter that is not shared. The handler
                            ' records "<Not Shared>" for it instead.
                            newResult.Guid = currentFmParam.GUID.ToString()
                        Catch ex As Exception
                            newResult.Guid = "<Not Shared>"
                        End Try
                        ' The formula is copied exactly as Revit returns it, with no check for
                        ' parameters that have none.
                        newResult.Formula = currentFmParam.Formula
                        ' If reading a parameter throws for any reason besides the GUID, that
                        ' parameter is skipped, so the list can be shorter than the family's
                        ' parameter count.
                        resultsList.Add(newResult)
                    Catch ex As Exception
                    End Try
                End While
                fam.Close(False)
            End If
        Catch ex As Exception
            ' On any other failure, a message box shows the error and the pairs gathered so far
            ' are still returned.
            MsgBox("Error: " + ex.Message)
        End Try
        Return resultsList
    End Function

    ''' <summary>
    ''' Rebuilds CurrentParameterList from the schedules selected in ListBoxSchedules. For each
    ''' selected name it finds the schedule and collects the elements shown in it. For each field,
    ''' in column order, it then finds the first scheduled element that carries the field's
    ''' parameter as an instance or type parameter. Each parameter found becomes a ParameterInfo
    ''' through SetParamInfoFromProjectParam. Fields whose parameter exists but is carried by no
    ''' scheduled element are named in a message box, one per schedule.
    ''' </summary>
    Private Sub GetCurrentParameterListFromSelectedSchedules()
        CurrentParameterList.Clear()
        NoFoundParametersLabel.Visible = False
        Try
            Dim CurrentSchedule As ViewSchedule = Nothing
            For Each SchedName As String In ListBoxSchedules.SelectedItems
                ' All schedules in the document are collected again for each selected name, and
                ' the first one with an equal name is taken.
                Dim fec1 As New FilteredElementCollector(MyDoc)
                Dim elemClassFilter1 As New ElementClassFilter(GetType(ViewSchedule))
                Dim elems1 As ICollection(Of Element) = fec1.WherePasses(elemClassFilter1).ToElements
                For Each elem As Element In elems1
                    Dim schedule As ViewSchedule = TryCast(elem, ViewSchedule)
                    If SchedName = schedule.Name Then
                        CurrentSchedule = schedule
                        Exit For
                    End If
                Next
                If Not CurrentSchedule Is Nothing Then
                    ' A collector restricted to the schedule's view id returns the elements shown
                    ' in that schedule, which are the rows searched below.
                    Dim fec2 As New FilteredElementCollector(MyDoc, CurrentSchedule.Id)
                    Dim elems2 As ICollection(Of Element) = fec2.ToElements
                    Dim MissingParamString = ""
                    Dim MissingIdString = ""
                    ' GetFieldOrder gives the field ids in column order, so both the added entries
                    ' and the names in the message follow the schedule's column order.
                    Dim FieldOrder As IList(Of ScheduleFieldId) = CurrentSchedule.Definition.GetFieldOrder

                    For Each schedFid As ScheduleFieldId In FieldOrder
                        Dim schedField As ScheduleField = CurrentSchedule.Definition.GetField(schedFid)
                        Try
                            Dim currentParam As Parameter = Nothing
                            Dim fct1 As ElementId = CurrentSchedule.Definition.GetField(schedFid).GetSchedulableField.ParameterId
                            ' Defaults to "Instance". It is switched to "Type" only when the
                            ' parameter is found through the type parameter set.
                            Dim tstr As String = "Instance"


                            ' Resolves the field's parameter id to an element. A field whose id
                            ' resolves to no element is passed over without being reported.
                            Dim currentElem As Element = MyDoc.GetElement(CurrentSchedule.Definition.GetField(schedFid).GetSchedulableField.ParameterId)

                            If Not currentElem Is Nothing Then

                                ' Elements are tried in collector order, and the first one
                                ' carrying the parameter wins. The ParameterInfo is therefore
                                ' built from that element's parameter.
                                For Each elem In elems2
                                    Try
                                        Dim FilteredSets As ParameterSetIterator = elem.Parameters.GetEnumerator
                                        While FilteredSets.MoveNext()
                                            Dim thisParam As Parameter = FilteredSets.Current
                                            ' Matching compares the parameter's Id with the
                                            ' resolved element's Id, so only parameters backed by
                                            ' an element in the document can match.
                                            If thisParam.Id = currentElem.Id Then
                                                currentParam = thisParam
                                                Exit While
                                            End If
                                        End While

                                        If currentParam Is Nothing Then
                                            ' Type parameters are searched only when the instance
                                            ' set has no match, so an instance parameter with the
                                            ' same id takes precedence.
                                            Dim TypeSet = GetTypeParameterSetIterator(elem)
                                            If Not TypeSet Is Nothing Then
                                                While TypeSet.MoveNext()
                                                    Dim thisParam As Parameter = TypeSet.Current
                                                    If thisParam.Id = currentElem.Id Then
                                                        currentParam = thisParam
                                                        tstr = "Type"
                                                        Exit While

                                                    End If
                                                End While
                                            End If
                                        End If


                                        If Not currentParam Is Nothing Then
                                            Exit For
                                        End If
                                    Catch ex As Exception
                                        'do nothing
                                    End Try
                                Next
                                ' For example, in a schedule with fields A and B where only A is
                                ' carried by some element, A is added and B is named in the
                                ' message below.
                                If Not currentParam Is Nothing Then
                                    'add it!
                                    Dim ParamInfo As ParameterInfo = SetParamInfoFromProjectParam(currentParam, tstr)
                                    CurrentParameterList.Add(ParamInfo)
                                Else
                                    'call it a loss
                                    If MissingIdString = "" Then
                                        MissingIdString = currentElem.Name
                                    Else
                                        MissingIdString = MissingIdString & ", " & currentElem.Name
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                            ' Fields whose lookup throws are collected here, separately from the
                            ' names shown in the message below.
                            If MissingParamString = "" Then
                                MissingParamString = schedField.GetName
                            Else
                                MissingParamString = MissingParamString & ", " & schedField.GetName
                            End If
                        End Try

                    Next


                    If MissingParamString <> "" Then 'the param doesn't exist and wasn't used
                        MsgBox("The following parameters could not be read and will be omitted: " & MissingParamString & ".", MsgBoxStyle.OkOnly, "Parameters not found")
                    End If
                    If MissingIdString <> "" Then 'the param exists, but was not used
                        ' One message per schedule that has such fields, so selecting several
                        ' schedules can raise several messages before the label check.
                        MsgBox("The following parameters are not used by any scheduled elements and will be omitted: " & MissingIdString & ".", MsgBoxStyle.OkOnly, "Parameters not in use")
                    End If

                End If
            Next
            ' Checked once, after all selected schedules, so the label appears only when none of
            ' them yielded a parameter.
            If CurrentParameterList.Count = 0 Then
                NoFoundParametersLabel.Visible = True
            End If
        Catch ex As Exception
            ' An error outside the per-field handling stops the remaining schedules. Entries
            ' already added stay in the list.
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Returns an iterator over the element's type parameters. For a family instance these come
    ''' from its symbol; otherwise they come from the element that GetTypeId resolves to. Returns
    ''' Nothing when the lookup throws, for example when the type id resolves to no element, and the
    ''' caller checks for Nothing before iterating.
    ''' </summary>
    Private Function GetTypeParameterSetIterator(ByVal CurrentElem As Element) As ParameterSetIterator
        Try
            Dim FamInst As FamilyInstance = TryCast(CurrentElem, FamilyInstance)
            If FamInst IsNot Nothing Then
                Return FamInst.Symbol.Parameters.GetEnumerator
            Else
                Dim paramSet As ParameterSet = MyDoc.GetElement(CurrentElem.GetTypeId()).Parameters
                Return paramSet.GetEnumerator
            End If
        Catch ex As Exception

        End Try
        ' Reached only after a caught exception. The function's return value is then Nothing.
        Exit Function
    End Function


End Class
