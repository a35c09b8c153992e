Imports Autodesk.Revit.DB

Partial Public Class GeneralTools
#Region "ParameterHandling"
    ''' <summary>
    ''' Builds a display string for one parameter by branching on how its value is stored. Doubles
    ''' become numbers in the parameter's display unit. Element ids become the referenced element's
    ''' name. Integers may become a workset name or a fixed label. Strings pass through unchanged.
    ''' Every path writes strReturnValue, and it is returned once at the end.
    ''' </summary>
    Public Function ReturnParameterValue(ByVal ParameterToReturn As Parameter, ByVal MyDoc As Document) As String

        ' Starts empty, and the outer Catch leaves it as it is. An exception before any assignment
        ' therefore returns an empty string.
        Dim strReturnValue As String = ""
        Try

            ' Each storage type below reads its value through the matching As... accessor, so the
            ' branch chosen decides which accessor is safe to call.
            Select Case ParameterToReturn.StorageType
                Case StorageType.Double
                    'the internal database unit for all lengths is feet.
                    'so getting the AsValueString, which is formatted according to the format
                    'settings in the file will give inconsistent results because of rounding
                    'so to ensure consistency our formatting has to start with a value in feet
                    Dim FeetValue As Double = ParameterToReturn.AsDouble
                    ' AsDouble has already been read, but an unset parameter still yields an empty
                    ' string rather than a zero.
                    If ParameterToReturn.HasValue = False Then
                        strReturnValue = ""
                    Else
                        Try
                            ' Scales the internal feet value into the unit this parameter displays
                            ' in, with no rounding from the document's format settings. For
                            ' example, 10 feet on a parameter shown in millimetres becomes 3048.
                            Dim FeetConverted As Double = Autodesk.Revit.DB.UnitUtils.ConvertFromInternalUnits(FeetValue, ParameterToReturn.DisplayUnitType)
                            ' Assigning the Double to the String uses Visual Basic's implicit
                            ' conversion, so 3048 becomes "3048" and fractions keep all their
                            ' digits.
                            strReturnValue = FeetConverted
                        Catch
                            ' If the conversion throws, the raw internal value is returned
                            ' instead, still in feet for lengths.
                            strReturnValue = ParameterToReturn.AsDouble.ToString
                        End Try

                    End If

                ' Element-id parameters are resolved to text through the document, and the format
                ' depends on the parameter's name.
                Case StorageType.ElementId
                    Try

                        Dim bParameterIsSpace As Boolean = False

                        ' These labels come from the API in the session's language. Comparing
                        ' against them lets the name test below also match localized parameter
                        ' names, not only the English literals.
                        Dim strUnitLabel As String = LabelUtils.GetLabelFor(CType(-1001952, BuiltInParameter))
                        Dim strAreaKeyLabel As String = LabelUtils.GetLabelFor(CType(-1001383, BuiltInParameter))
                        Dim strUpperLimitLabel As String = LabelUtils.GetLabelFor(CType(-1006922, BuiltInParameter))
                        Dim strReferenceLevelLabel As String = LabelUtils.GetLabelFor(CType(-1001350, BuiltInParameter))
                        Dim strBaseConstraintLabel As String = LabelUtils.GetLabelFor(CType(-1001107, BuiltInParameter))
                        Dim strTopConstraintLabel As String = LabelUtils.GetLabelFor(CType(-1001103, BuiltInParameter))
                        Dim strEndLevelLabel As String = LabelUtils.GetLabelFor(CType(-1001365, BuiltInParameter))
                        Dim strPhaseCreatedLabel As String = LabelUtils.GetLabelFor(CType(-1012101, BuiltInParameter))
                        Dim strTargetViewLabel As String = LabelUtils.GetLabelFor(CType(-1012202, BuiltInParameter))
                        Dim strRunBaseLevelLable As String = LabelUtils.GetLabelFor(CType(-1140755, BuiltInParameter))
                        Dim strViewTemplateLabel As String = LabelUtils.GetLabelFor(CType(-1005176, BuiltInParameter))
                        Dim strReferenceElemLabel As String = LabelUtils.GetLabelFor(CType(-1005153, BuiltInParameter))
                        Dim strReferenceLevelNameLabel As String = LabelUtils.GetLabelFor(CType(-1140064, BuiltInParameter))
                        Dim strDestinationRoomLevelLabel As String = LabelUtils.GetLabelFor(CType(-1140088, BuiltInParameter))
                        Dim strViewNameLabel As String = LabelUtils.GetLabelFor(CType(-1140120, BuiltInParameter))
                        Dim strPhaseDemolishedLabel As String = LabelUtils.GetLabelFor(CType(-1012113, BuiltInParameter))
                        Dim strMaterialLabel As String = LabelUtils.GetLabelFor(CType(-1002107, BuiltInParameter))
                        ' The parameter name is lowercased and compared against English literals
                        ' and the looked-up labels. Most tests are exact. Names containing "load
                        ' classification", "phase", "material" or one of two labels match on a
                        ' substring, so any name with "phase" in it takes this branch. A match
                        ' yields just the element's name.
                        If bParameterIsSpace = True Or ParameterToReturn.Definition.Name.ToLower = "distribution system" Or ParameterToReturn.Definition.Name.ToLower = "secondary distribution system" Or ParameterToReturn.Definition.Name.ToLower = "level" Or ParameterToReturn.Definition.Name.ToLower = "reference level" Or ParameterToReturn.Definition.Name.ToLower = "upper limit" Or ParameterToReturn.Definition.Name.ToLower = "base level" Or ParameterToReturn.Definition.Name.ToLower = "base constraint" Or ParameterToReturn.Definition.Name.ToLower = "top constraint" Or ParameterToReturn.Definition.Name.ToLower = "schedule level" Or ParameterToReturn.Definition.Name.ToLower.Contains("load classification") = True Or ParameterToReturn.Definition.Name.ToLower = "phase created" Or ParameterToReturn.Definition.Name.ToLower.Contains("phase") = True Or ParameterToReturn.Definition.Name.ToLower = "scope box" Or ParameterToReturn.Definition.Name.ToLower = "target view" Or ParameterToReturn.Definition.Name.ToLower = "view template" Or ParameterToReturn.Definition.Name.ToLower = "underlay" Or ParameterToReturn.Definition.Name.ToLower.Contains("material") Or ParameterToReturn.Definition.Name.ToLower = strReferenceLevelNameLabel.ToLower Or ParameterToReturn.Definition.Name.ToLower = strDestinationRoomLevelLabel.ToLower Or ParameterToReturn.Definition.Name.ToLower = strUnitLabel.ToLower Or ParameterToReturn.Definition.Name.ToLower = strAreaKeyLabel.ToLower Or ParameterToReturn.Definition.Name.ToLower = strUpperLimitLabel.ToLower Or ParameterToReturn.Definition.Name.ToLower = strReferenceLevelLabel.ToLower Or ParameterToReturn.Definition.Name.ToLower = strBaseConstraintLabel.ToLower Or ParameterToReturn.Definition.Name.ToLower = strTopConstraintLabel.ToLower Or ParameterToReturn.Definition.Name.ToLower = strEndLevelLabel.ToLower Or ParameterToReturn.Definition.Name.ToLower.Contains(strViewNameLabel.ToLower) = True Or ParameterToReturn.Definition.Name.ToLower.Contains(strPhaseDemolishedLabel.ToLower) = True Or ParameterToReturn.Definition.Name.ToLower = strPhaseCreatedLabel.ToLower Or ParameterToReturn.Definition.Name.ToLower = strTargetViewLabel.ToLower Or ParameterToReturn.Definition.Name.ToLower = strRunBaseLevelLable.ToLower Or ParameterToReturn.Definition.Name.ToLower = strViewTemplateLabel.ToLower Or ParameterToReturn.Definition.Name.ToLower = strReferenceElemLabel.ToLower Or ParameterToReturn.Definition.Name.ToLower.Contains(strMaterialLabel.ToLower) = True Then
                            'this is a room
                            'all we need to know is its name

                            Dim myElem As Element = MyDoc.GetElement(ParameterToReturn.AsElementId)
                            ' A missing element leaves only the bare integer, which the -1 check
                            ' below turns into "none".
                            If myElem Is Nothing Then
                                strReturnValue = ParameterToReturn.AsElementId.IntegerValue.ToString
                            Else
                                strReturnValue = myElem.Name
                            End If
                        Else
                            ' Element ids outside the list above keep their numeric id in
                            ' brackets, followed by the name when the element exists. For example,
                            ' id 12345 with a wall named "Generic" gives "ID:[12345] Generic".
                            Dim myElem As Element = MyDoc.GetElement(ParameterToReturn.AsElementId)
                            If myElem Is Nothing Then
                                strReturnValue = "ID:[" & ParameterToReturn.AsElementId.IntegerValue.ToString & "]"
                            Else
                                strReturnValue = "ID:[" & ParameterToReturn.AsElementId.IntegerValue.ToString & "] " & myElem.Name

                            End If
                        End If

                        ' -1 is the integer of an invalid element id, meaning nothing is assigned.
                        ' Both output formats are caught here. For example, an unset level gives
                        ' GetElement returning Nothing, then "-1", then "none".
                        If strReturnValue = "-1" Or strReturnValue = "ID:[-1]" Then
                            strReturnValue = "none"
                        End If
                    Catch ex As Exception
                        ' Any failure while resolving the element falls back to the bracketed id
                        ' alone, without a name.
                        strReturnValue = "ID:[" & ParameterToReturn.AsElementId.IntegerValue.ToString & "]"
                    End Try

                Case StorageType.Integer
                    ' This numeric text is the default result. The name checks below replace it
                    ' only when they find a match.
                    strReturnValue = ParameterToReturn.AsInteger.ToString
                    ' A workset parameter holds the workset's integer id. The name is found by
                    ' searching the document's worksets kind by kind: view, family, standard,
                    ' other, then user. The first workset whose id matches wins.
                    If ParameterToReturn.Definition.Name.ToLower = "workset" Then
                        Dim bFoundMatchingWorkset As Boolean = False
                        ' A fresh collector is built for each kind, and OfKind narrows it before
                        ' it is enumerated.
                        Dim ThisWorksetCol As New FilteredWorksetCollector(MyDoc)
                        ThisWorksetCol.OfKind(WorksetKind.ViewWorkset)
                        For Each CurrentWorkset As Workset In ThisWorksetCol
                            'this is kind of overkill, but I wanted to be safe
                            'we are loopng through every workset till we find a match
                            'so in theory faster to loop through templists and check
                            'if current workset "is in the list" -- using GetWorksetIds()

                            If CurrentWorkset.Kind = WorksetKind.ViewWorkset Then
                                ' The parameter's integer is compared directly with the workset
                                ' id's integer value.
                                If ParameterToReturn.AsInteger = CurrentWorkset.Id.IntegerValue Then
                                    strReturnValue = CurrentWorkset.Name
                                    bFoundMatchingWorkset = True
                                    Exit For
                                End If
                            End If
                        Next

                        ' Each later search runs only while no match has been found, so a name
                        ' found earlier is never overwritten.
                        If bFoundMatchingWorkset = False Then
                            Dim ThisWorksetCol2 As New FilteredWorksetCollector(MyDoc)
                            ThisWorksetCol2.OfKind(WorksetKind.FamilyWorkset)
                            For Each CurrentWorkset As Workset In ThisWorksetCol2
                                If CurrentWorkset.Kind = WorksetKind.FamilyWorkset Then
                                    If ParameterToReturn.AsInteger = CurrentWorkset.Id.IntegerValue Then
                                        strReturnValue = CurrentWorkset.Name
                                        bFoundMatchingWorkset = True
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                        If bFoundMatchingWorkset = False Then
                            Dim ThisWorksetCol3 As New FilteredWorksetCollector(MyDoc)
                            ThisWorksetCol3.OfKind(WorksetKind.StandardWorkset)
                            For Each CurrentWorkset As Workset In ThisWorksetCol3

                                If CurrentWorkset.Kind = WorksetKind.StandardWorkset Then
                                    If ParameterToReturn.AsInteger = CurrentWorkset.Id.IntegerValue Then
                                        strReturnValue = CurrentWorkset.Name
                                        bFoundMatchingWorkset = True
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                        If bFoundMatchingWorkset = False Then
                            Dim ThisWorksetCol4 As New FilteredWorksetCollector(MyDoc)
                            ThisWorksetCol4.OfKind(WorksetKind.OtherWorkset)
                            For Each CurrentWorkset As Workset In ThisWorksetCol4

                                If CurrentWorkset.Kind = WorksetKind.OtherWorkset Then
                                    If ParameterToReturn.AsInteger = CurrentWorkset.Id.IntegerValue Then
                                        strReturnValue = CurrentWorkset.Name
                                        bFoundMatchingWorkset = True
                                        Exit For
                                    End If
                                End If
                            Next

                        End If
                        ' The empty Then branch means the user-workset search runs only when every
                        ' earlier kind failed. If that also fails, the result stays the numeric
                        ' text.
                        If bFoundMatchingWorkset = True Then

                        Else
                            Dim ThisWorksetCol5 As New FilteredWorksetCollector(MyDoc)
                            ThisWorksetCol5.OfKind(WorksetKind.UserWorkset)
                            For Each CurrentWorkset As Workset In ThisWorksetCol5
                                If CurrentWorkset.Kind = WorksetKind.UserWorkset Then
                                    If ParameterToReturn.AsInteger = CurrentWorkset.Id.IntegerValue Then
                                        strReturnValue = CurrentWorkset.Name
                                        bFoundMatchingWorkset = True
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                    ElseIf ParameterToReturn.Definition.Name.ToLower = "discipline" Then
                        ' Discipline is compared as the string form of the integer. The listed
                        ' values map to names, and any other value, such as "3", stays numeric.
                        If strReturnValue = "1" Then
                            strReturnValue = "Architectural"
                        ElseIf strReturnValue = "2" Then
                            strReturnValue = "Structural"
                        ElseIf strReturnValue = "4" Then
                            strReturnValue = "Mechanical"
                        ElseIf strReturnValue = "8" Then
                            strReturnValue = "Electrical"
                        ElseIf strReturnValue = "16" Then
                            strReturnValue = "Plumbing"
                        ElseIf strReturnValue = "4095" Then
                            strReturnValue = "Coordination"
                        End If
                    ElseIf ParameterToReturn.Definition.Name.ToLower = "detail level" Then
                        ' Detail level is mapped from 1 to 3 as Coarse, Medium and Fine. Other
                        ' values pass through as numbers.
                        If strReturnValue = "1" Then
                            strReturnValue = "Coarse"
                        ElseIf strReturnValue = "2" Then
                            strReturnValue = "Medium"
                        ElseIf strReturnValue = "3" Then
                            strReturnValue = "Fine"
                        End If
                    ElseIf ParameterToReturn.Definition.Name.ToLower = "underlay orientation" Then
                        ' Underlay orientation is mapped for 0 and 1 only.
                        If strReturnValue = "0" Then
                            strReturnValue = "Plan"
                        ElseIf strReturnValue = "1" Then
                            strReturnValue = "Reflected Ceiling Plan"
                        End If

                    End If

                Case StorageType.String
                    strReturnValue = ParameterToReturn.AsString


                Case StorageType.None
                    ' With no storage type there is no typed accessor, so the API's own formatted
                    ' text is used.
                    strReturnValue = ParameterToReturn.AsValueString


            End Select


        Catch ex As Exception

        End Try

        ' The result is empty after an exception unless an earlier branch had already set it.
        Return strReturnValue

    End Function
    ''' <summary>
    ''' Returns an enumerator over the parameters of the element's type rather than the instance. A
    ''' family instance reaches its type through Symbol, and any other element through the document
    ''' lookup of its type id.
    ''' </summary>
    Public Function GetTypeParameterSetIterator(ByVal CurrentElem As Element, ByVal MyDoc As Document) As ParameterSetIterator
        Try
            If TypeOf (CurrentElem) Is FamilyInstance Then
                Dim famElem As FamilyInstance
                ' This is an implicit narrowing assignment from Element to FamilyInstance. The
                ' TypeOf check above guarantees it succeeds.
                famElem = CurrentElem
                Return CType(famElem.Symbol, Element).Parameters.GetEnumerator
            Else
                ' An element without a type gives an id that GetElement does not resolve. Reading
                ' Parameters on Nothing then throws, and the empty Catch lets the function return
                ' Nothing, so callers must check for it.
                Return MyDoc.GetElement(CurrentElem.GetTypeId).Parameters.GetEnumerator
            End If

        Catch ex As Exception
        End Try

    End Function
    ''' <summary>
    ''' Multiplies a length in feet by a factor chosen from the document's display unit. For
    ''' example, 10 feet becomes 3048 when the project displays millimetres, and 30.48 for metres.
    ''' </summary>
    Private Function ConvertFeetToProjectUnits(ByVal FeetInput As Double, ByVal MyDoc As Document) As Double
        Dim MyPrj As Units = MyDoc.GetUnits
        ' Only this single display unit from the document's Units decides the factor.
        Dim MyUnitType As DisplayUnitType = MyPrj.GetDisplayUnitType
        If MyUnitType = DisplayUnitType.DUT_MILLIMETERS Then
            Return FeetInput * 304.8

        ElseIf MyUnitType = DisplayUnitType.DUT_CENTIMETERS Then
            Return FeetInput * 30.48

        ElseIf MyUnitType = 236 Then
            Return FeetInput * 3.048

        ElseIf MyUnitType = DisplayUnitType.DUT_METERS Then
            Return FeetInput * 0.3048

        ElseIf MyUnitType = DisplayUnitType.DUT_METERS_CENTIMETERS Then
            Return FeetInput * 0.3048

        ElseIf MyUnitType = DisplayUnitType.DUT_DECIMAL_FEET Then
            Return FeetInput


        ElseIf MyUnitType = DisplayUnitType.DUT_FEET_FRACTIONAL_INCHES Then
            ' For this unit the feet value is returned unchanged.
            Return FeetInput

        ElseIf MyUnitType = DisplayUnitType.DUT_FRACTIONAL_INCHES Then
            ' Feet to inches, so 2 feet becomes 24.
            Return FeetInput * 12

        ElseIf MyUnitType = DisplayUnitType.DUT_DECIMAL_INCHES Then
            Return FeetInput * 12
        Else
            'assume that Revit continues to store lengths fundamentally in feet (as of rev 2013)
            'so if you send back the same project units in dut_custom as you sent in -- you will be fine
            Return FeetInput

        End If
    End Function
    'don't need the below function, since Revit is now storing everytihng in feet -- but leave it here in case
    'we need it later if for some reasons the type changes

    Private Function ConvertProjectUnitsToFeet(ByVal FeetInput As Double, ByVal MyDoc As Document) As Double
        ' Mirrors ConvertFeetToProjectUnits, dividing by the same factor for each unit. For
        ' example, 3048 in a millimetre project returns 10, so a value run through both methods
        ' comes back unchanged.
        Dim MyPrj As Units = MyDoc.GetUnits
        Dim MyUnitType As DisplayUnitType = MyPrj.GetDisplayUnitType
        If MyUnitType = DisplayUnitType.DUT_MILLIMETERS Then
            Return FeetInput / 304.8

        ElseIf MyUnitType = DisplayUnitType.DUT_CENTIMETERS Then
            Return FeetInput / 30.48

        ElseIf MyUnitType = 236 Then
            Return FeetInput / 3.048

        ElseIf MyUnitType = DisplayUnitType.DUT_METERS Then
            Return FeetInput / 0.3048

        ElseIf MyUnitType = DisplayUnitType.DUT_METERS_CENTIMETERS Then
            Return FeetInput / 0.3048

        ElseIf MyUnitType = DisplayUnitType.DUT_DECIMAL_FEET Then
            Return FeetInput


        ElseIf MyUnitType = DisplayUnitType.DUT_FEET_FRACTIONAL_INCHES Then
            ' Returned unchanged here, matching the forward method's handling of this unit.
            Return FeetInput

        ElseIf MyUnitType = DisplayUnitType.DUT_FRACTIONAL_INCHES Then
            Return FeetInput / 12

        ElseIf MyUnitType = DisplayUnitType.DUT_DECIMAL_INCHES Then
            ' Inches back to feet, so 24 becomes 2.
            Return FeetInput / 12
        Else
            'assume that Revit continues to store lengths fundamentally in feet (as of rev 2013)
            'so if you send back the same project units in dut_custom as you sent in -- you will be fine
            Return FeetInput

        End If
    End Function


#End Region

End Class
