Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.IO
Imports System.Windows.Forms
Imports System.Text.RegularExpressions
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Management

Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Turns any parameter into display text by branching on its storage type. Lookups use the
    ''' Document passed in, not the form's MyDoc field. Any exception that escapes a branch is
    ''' swallowed by the outer Catch, and the text built so far is returned, which is "" if
    ''' nothing was assigned yet. For a string parameter with no value the result can be Nothing
    ''' rather than "", so callers should allow for both.
    ''' </summary>
    Function ReturnParameterValue(ByVal ParameterToReturn As Parameter, ByVal MyDoc As Document, ByVal AddApostropheToNumberStringStartingWithZero As Boolean) As String
        Dim sOutputString As String = ""


        Try
            Select Case ParameterToReturn.StorageType

                ' Doubles are stored in internal units and converted to the parameter's
                ' display units. For example, an internal length of 1.0 shown in millimetres
                ' becomes 304.8. CStr formats the number with the current culture's decimal
                ' separator.
                Case StorageType.Double
                    Dim Internalvalue As Double
                    Internalvalue = ParameterToReturn.AsDouble()
                    ' An unset double gives "" rather than the 0 that AsDouble returns, so
                    ' blank cells stay blank.
                    If ParameterToReturn.HasValue = False Then
                        sOutputString = ""
                    Else
                        Try
                            Dim dblAsDispayType As Double
                            ' This call throws for parameters whose display unit cannot be
                            ' converted, which sends control to the Catch below.
                            dblAsDispayType = UnitUtils.ConvertFromInternalUnits(Internalvalue, ParameterToReturn.DisplayUnitType)
                            sOutputString = CStr(dblAsDispayType)
                        Catch
                            'Conversion to the display unit failed, return the internal value instead (this may not return the desired measurement)
                            sOutputString = ParameterToReturn.AsDouble().ToString
                        End Try

                    End If
                ' Id-valued parameters are shown either as a referenced element's name or as
                ' "ID:[n]" text, depending on whether the parameter name is in the known list
                ' below.
                Case StorageType.ElementId

                    'This may require updating each Revit version (it compares the parameter name to known names and labels)
                    'If the name is not matched, it will show the element ID as the value

                    Try
                        ' Starts False and is never changed here, so the decision below rests
                        ' only on the name tests.
                        Dim IsAReference As Boolean = False


                        'These items require an actual reference and display the element name
                        Dim strLoadClassificationText, strSecondaryDisText, strPhaseText, strDistributionText, strPhaseCreatedText, strLevelText, UpperLimitText, strBaseLevelText, strBaseConstraintText, strTopConstraintText, strReferenceLevelText, strScopeBoxText, strTargetViewText, strViewTemplateText, strUnderlayText, strScheduleLevelText, strMaterialText As String

                        ' These labels come from built-in parameter ids, so they follow the
                        ' host's display language. The test below checks both them and the
                        ' fixed English names, which lets matching work outside English
                        ' sessions too.
                        strLevelText = LabelUtils.GetLabelFor(CType(-1001952, BuiltInParameter))
                        strReferenceLevelText = LabelUtils.GetLabelFor(CType(-1001383, BuiltInParameter))
                        UpperLimitText = LabelUtils.GetLabelFor(CType(-1006922, BuiltInParameter))
                        strBaseLevelText = LabelUtils.GetLabelFor(CType(-1001350, BuiltInParameter))
                        strBaseConstraintText = LabelUtils.GetLabelFor(BuiltInParameter.WALL_BASE_CONSTRAINT)
                        strTopConstraintText = LabelUtils.GetLabelFor(BuiltInParameter.WALL_HEIGHT_TYPE)
                        strScheduleLevelText = LabelUtils.GetLabelFor(CType(-1001365, BuiltInParameter))
                        strPhaseCreatedText = LabelUtils.GetLabelFor(BuiltInParameter.PHASE_CREATED)
                        strScopeBoxText = LabelUtils.GetLabelFor(CType(-1012202, BuiltInParameter))
                        strTargetViewText = LabelUtils.GetLabelFor(CType(-1140755, BuiltInParameter))
                        strViewTemplateText = LabelUtils.GetLabelFor(CType(-1005176, BuiltInParameter))
                        strUnderlayText = LabelUtils.GetLabelFor(CType(-1005153, BuiltInParameter))
                        strDistributionText = LabelUtils.GetLabelFor(CType(-1140064, BuiltInParameter))
                        strSecondaryDisText = LabelUtils.GetLabelFor(CType(-1140088, BuiltInParameter))
                        strLoadClassificationText = LabelUtils.GetLabelFor(CType(-1140120, BuiltInParameter))
                        strPhaseText = LabelUtils.GetLabelFor(CType(-1012113, BuiltInParameter))
                        strMaterialText = LabelUtils.GetLabelFor(CType(-1002107, BuiltInParameter))

                        ' Names are compared in lower case. Any name containing "phase",
                        ' "material" or "load classification" matches, so "Phase Demolished"
                        ' and "Structural Material" take this branch too. Every clause is
                        ' evaluated even after one matches, which makes this test costly when
                        ' it runs for many parameters.
                        If IsAReference Or ParameterToReturn.Definition.Name.ToLower = "distribution system" Or ParameterToReturn.Definition.Name.ToLower = "secondary distribution system" Or ParameterToReturn.Definition.Name.ToLower = "level" Or ParameterToReturn.Definition.Name.ToLower = "reference level" Or ParameterToReturn.Definition.Name.ToLower = "upper limit" Or ParameterToReturn.Definition.Name.ToLower = "base level" Or ParameterToReturn.Definition.Name.ToLower = "base constraint" Or ParameterToReturn.Definition.Name.ToLower = "top constraint" Or ParameterToReturn.Definition.Name.ToLower = "schedule level" Or ParameterToReturn.Definition.Name.ToLower.Contains("load classification") Or ParameterToReturn.Definition.Name.ToLower = "phase created" Or ParameterToReturn.Definition.Name.ToLower.Contains("phase") Or ParameterToReturn.Definition.Name.ToLower = "scope box" Or ParameterToReturn.Definition.Name.ToLower = "target view" Or ParameterToReturn.Definition.Name.ToLower = "view template" Or ParameterToReturn.Definition.Name.ToLower = "underlay" Or ParameterToReturn.Definition.Name.ToLower.Contains("material") Or ParameterToReturn.Definition.Name.ToLower = strDistributionText.ToLower Or ParameterToReturn.Definition.Name.ToLower = strSecondaryDisText.ToLower Or ParameterToReturn.Definition.Name.ToLower = strLevelText.ToLower Or ParameterToReturn.Definition.Name.ToLower = strReferenceLevelText.ToLower Or ParameterToReturn.Definition.Name.ToLower = UpperLimitText.ToLower Or ParameterToReturn.Definition.Name.ToLower = strBaseLevelText.ToLower Or ParameterToReturn.Definition.Name.ToLower = strBaseConstraintText.ToLower Or ParameterToReturn.Definition.Name.ToLower = strTopConstraintText.ToLower Or ParameterToReturn.Definition.Name.ToLower = strScheduleLevelText.ToLower Or ParameterToReturn.Definition.Name.ToLower.Contains(strLoadClassificationText.ToLower) Or ParameterToReturn.Definition.Name.ToLower.Contains(strPhaseText.ToLower) Or ParameterToReturn.Definition.Name.ToLower = strPhaseCreatedText.ToLower Or ParameterToReturn.Definition.Name.ToLower = strScopeBoxText.ToLower Or ParameterToReturn.Definition.Name.ToLower = strTargetViewText.ToLower Or ParameterToReturn.Definition.Name.ToLower = strViewTemplateText.ToLower Or ParameterToReturn.Definition.Name.ToLower = strUnderlayText.ToLower Or ParameterToReturn.Definition.Name.ToLower.Contains(strMaterialText.ToLower) Then


                            ' If the id no longer resolves to an element, the raw integer is
                            ' shown. For example, an id of 1234 with no element gives "1234".
                            Dim el As Element = MyDoc.GetElement(ParameterToReturn.AsElementId)
                            If el Is Nothing Then
                                sOutputString = ParameterToReturn.AsElementId().IntegerValue.ToString
                            Else
                                sOutputString = el.Name
                            End If
                        Else

                            'These items just show the element ID, followed by the element name when there is one
                            Dim el As Element = MyDoc.GetElement(ParameterToReturn.AsElementId)
                            If el Is Nothing Then
                                ' Unlisted names keep the id visible so the value can be
                                ' traced. An id of 5678 on an element named "Wall 1" gives
                                ' "ID:[5678] Wall 1".
                                sOutputString = "ID:[" & ParameterToReturn.AsElementId().IntegerValue.ToString & "]"
                            Else
                                sOutputString = "ID:[" & ParameterToReturn.AsElementId().IntegerValue.ToString & "] " & el.Name
                            End If
                        End If
                        ' -1 is the integer of an invalid (empty) element id, so both output
                        ' forms of an empty reference are shown as "none".
                        If sOutputString = "-1" Or sOutputString = "ID:[-1]" Then sOutputString = "none"

                    Catch ex As Exception
                        ' Any failure during the label lookups or the name test falls back to
                        ' the bare id form. If AsElementId itself throws here, the outer Catch
                        ' returns "".
                        sOutputString = "ID:[" & ParameterToReturn.AsElementId().IntegerValue.ToString & "]"

                    End Try
                Case StorageType.Integer
                    ' The raw integer is the default text. The name checks below replace it
                    ' only when a known value is recognised; otherwise the number stays.
                    sOutputString = ParameterToReturn.AsInteger.ToString
                    'this section converts Revit's numbers for values to a word
                    If ParameterToReturn.Definition.Name.ToLower = "workset" Then 'Default in RevitAPI is E.g. "4" and should be looked up as Element ID of workset"
                        Dim bFound As Boolean = False
                        ' Each kind needs its own collector, because a collector that has been
                        ' filtered by OfKind cannot be reset to another kind.
                        Dim WSCollector As FilteredWorksetCollector = New FilteredWorksetCollector(MyDoc)

                        WSCollector.OfKind(WorksetKind.UserWorkset)
                        For Each ws As Workset In WSCollector
                            If Not bFound AndAlso ws.Kind = WorksetKind.UserWorkset AndAlso ParameterToReturn.AsInteger = ws.Id.IntegerValue Then
                                sOutputString = ws.Name
                                bFound = True
                                Exit For
                            End If
                        Next

                        ' Each later search runs only if the earlier kinds found nothing. If
                        ' no workset matches, the number from the start of this branch is
                        ' returned unchanged.
                        If Not bFound Then
                            WSCollector = New FilteredWorksetCollector(MyDoc)
                            WSCollector.OfKind(WorksetKind.StandardWorkset)
                            For Each ws As Workset In WSCollector
                                If Not bFound AndAlso ws.Kind = WorksetKind.StandardWorkset AndAlso ParameterToReturn.AsInteger = ws.Id.IntegerValue Then
                                    sOutputString = ws.Name
                                    bFound = True
                                    Exit For
                                End If
                            Next
                        End If

                        If Not bFound Then
                            WSCollector = New FilteredWorksetCollector(MyDoc)
                            WSCollector.OfKind(WorksetKind.ViewWorkset)
                            For Each ws As Workset In WSCollector
                                If Not bFound AndAlso ws.Kind = WorksetKind.ViewWorkset AndAlso ParameterToReturn.AsInteger = ws.Id.IntegerValue Then
                                    sOutputString = ws.Name
                                    bFound = True
                                    Exit For
                                End If
                            Next
                        End If

                        If Not bFound Then
                            WSCollector = New FilteredWorksetCollector(MyDoc)
                            WSCollector.OfKind(WorksetKind.OtherWorkset)
                            For Each ws As Workset In WSCollector
                                If Not bFound AndAlso ws.Kind = WorksetKind.OtherWorkset AndAlso ParameterToReturn.AsInteger = ws.Id.IntegerValue Then
                                    sOutputString = ws.Name
                                    bFound = True
                                    Exit For
                                End If
                            Next
                        End If

                        If Not bFound Then
                            WSCollector = New FilteredWorksetCollector(MyDoc)
                            WSCollector.OfKind(WorksetKind.FamilyWorkset)
                            For Each ws As Workset In WSCollector
                                If Not bFound AndAlso ws.Kind = WorksetKind.FamilyWorkset AndAlso ParameterToReturn.AsInteger = ws.Id.IntegerValue Then
                                    sOutputString = ws.Name
                                    bFound = True
                                    Exit For
                                End If
                            Next
                        End If
                    ElseIf ParameterToReturn.Definition.Name.ToLower = "discipline" Then

                        ' Discipline codes map to words as follows: 1 Architectural, 2
                        ' Structural, 4 Mechanical, 8 Electrical, 16 Plumbing, 4095
                        ' Coordination. Any other code, for example 32, stays as its digits.
                        If sOutputString = "1" Then
                            sOutputString = "Architectural"
                        ElseIf sOutputString = "2" Then
                            sOutputString = "Structural"
                        ElseIf sOutputString = "4" Then
                            sOutputString = "Mechanical"
                        ElseIf sOutputString = "8" Then
                            sOutputString = "Electrical"
                        ElseIf sOutputString = "16" Then
                            sOutputString = "Plumbing"
                        ElseIf sOutputString = "4095" Then
                            sOutputString = "Coordination"
                        End If
                    ElseIf ParameterToReturn.Definition.Name.ToLower = "detail level" Then
                        ' Detail level maps 1 to Coarse, 2 to Medium and 3 to Fine. Other
                        ' values stay numeric.
                        If sOutputString = "1" Then
                            sOutputString = "Coarse"
                        ElseIf sOutputString = "2" Then
                            sOutputString = "Medium"
                        ElseIf sOutputString = "3" Then
                            sOutputString = "Fine"
                        End If
                    ElseIf ParameterToReturn.Definition.Name.ToLower = "underlay orientation" Then
                        ' Underlay orientation maps 0 to Plan and 1 to Reflected Ceiling Plan.
                        If sOutputString = "0" Then
                            sOutputString = "Plan"
                        ElseIf sOutputString = "1" Then
                            sOutputString = "Reflected Ceiling Plan"
                        End If
                    End If

                Case StorageType.None

                    ' Storage type None has no typed getter, so the formatted value string is
                    ' the only text available.
                    sOutputString = ParameterToReturn.AsValueString

                Case StorageType.String


                    Dim sOutputString2 As String = ParameterToReturn.AsString
                    ' When the caller asks for it, a leading apostrophe is added so a
                    ' spreadsheet reads the value as text and keeps leading zeros.
                    If AddApostropheToNumberStringStartingWithZero Then
                        If sOutputString2 IsNot Nothing AndAlso sOutputString2.Length > 0 Then
                            ' Dots and commas are removed only for the test; the value written
                            ' out keeps them.
                            Dim sTest As String = sOutputString2.Replace(".", "").Replace(",", "")
                            ' The stripped text must be only digits and spaces, and the
                            ' original must either start with "0" or belong to a parameter
                            ' named "Number". For example, "007" becomes "'007"; "1.50" on
                            ' "Number" becomes "'1.50"; "0A1" and "12" on another name stay
                            ' unchanged.
                            If Regex.IsMatch(sTest, "^[0-9 ]+$") And (sOutputString2.StartsWith("0") Or ParameterToReturn.Definition.Name.ToLower = "number") Then
                                sOutputString2 = "'" & sOutputString2
                            End If
                        End If
                    End If
                    sOutputString = sOutputString2


            End Select
        Catch ex As Exception

        End Try

        Return sOutputString
    End Function

    ''' <summary>
    ''' Runs only when this option becomes checked, not when it is cleared. DontRunRefresh can
    ''' suppress the refresh for this option only.
    ''' </summary>
    Private Sub RadioButton_selecteditemsonly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton_selecteditemsonly.CheckedChanged
        If RadioButton_selecteditemsonly.Checked Then
            If DontRunRefresh = False Then
                RefreshItemList()
            End If
        End If
    End Sub

    Private Sub RadioButton_entireproject_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton_entireproject.CheckedChanged
        If RadioButton_entireproject.Checked Then
            ' The "All Items" preset is cleared when switching to the whole project. This
            ' refresh does not check DontRunRefresh, so it always runs.
            If PresetsComboBox.Text = "All Items" Then
                PresetsComboBox.Text = ""
            End If
            RefreshItemList()
        End If
    End Sub

    ''' <summary>
    ''' RevitData must be assigned before the form loads, because the application and document
    ''' are read from it first.
    ''' </summary>
    Private Sub QUARAROParameterModifier_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        MyApp = RevitData.Application
        MyDoc = MyApp.ActiveUIDocument.Document

        ' The host version must equal the Version constant. On a mismatch the form closes, and
        ' Exit Sub stops the lists from being filled for a closing form.
        If Not MyApp.Application.VersionNumber = Version Then
            MsgBox("This version of Revit appears to be unsupported by this application.  Please contact the supplier if you feel you have received this in error.", MsgBoxStyle.OkOnly, "Version Exception")
            Me.Close()
            Exit Sub
        End If


        ' The user guide button is shown to every user except those on one particular domain.
        If Environment.UserDomainName.ToUpper.Contains("GARNETRA") = False Then ViewUserGuideButton.Visible = True

        ' Yearnum is passed as text. Only a result of 1 or 2 keeps the export, import,
        ' value-changing and filter buttons enabled; any other result disables them and shows
        ' RegLabel.
        Dim c As Integer = Mac2.get_status(CStr(Yearnum), True)
        If c <> 1 And c <> 2 Then
            RegLabel.Visible = True
            ExportToExcelButton.Enabled = False
            WriteParamFromXLButton.Enabled = False
            button_runvaluechanger.Enabled = False
            FilterSelectionButton.Enabled = False
        End If

        'Get the colection of available categories from this project and make a list of all of them in the category listbox
        'This should happen even if the selection changed event doesn't fire.
        Dim GatheredSelection As List(Of String) = New List(Of String)
        ' The category list is filled before any item refresh, so the list box has entries
        ' when RefreshItemList runs.
        GatheredSelection = GetListofCategoriesAndSubcategories()

        CategoryListBox.Items.Clear()
        CategoryListBox.Items.AddRange(GatheredSelection.ToArray)


        DisciplineComboBox.Items.Clear()
        ' "All" heads the discipline choices, and the text matches the names produced for the
        ' discipline parameter in ReturnParameterValue. Coordination is not offered here.
        DisciplineComboBox.Items.AddRange(New Object() {"All", "Architectural", "Structural", "Mechanical", "Electrical", "Plumbing"})

        RefreshPresetsCombobox()

        ' With nothing selected, checking the entire-project option relies on that button's
        ' CheckedChanged handler to do the refresh. With a selection, the list is refreshed
        ' directly.
        If MyApp.ActiveUIDocument.Selection.GetElementIds.Count = 0 Then
            PresetsComboBox.Text = ""
            RadioButton_entireproject.Checked = True
        Else
            RefreshItemList()
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the preset drop-down: a blank entry, a header, the user presets in alphabetical
    ''' order, then fixed groups of built-in presets. The separator lines are ordinary items and
    ''' can be selected.
    ''' </summary>
    Private Sub RefreshPresetsCombobox()
        'This routine sets up the user preset configurations.
        'The user defined presets are read from the settings file in the user's documents folder
        Dim DocumentsFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim myIniDirectory As String = DocumentsFolder & "\RFTools Files\"
        ' The folder is created before the settings file is read, so the reader always finds
        ' an existing folder. If the folder already exists, this call does nothing.
        My.Computer.FileSystem.CreateDirectory(myIniDirectory)
        Dim myIniPathname As String = myIniDirectory & "RFSettings.ini"

        Dim CustomPTPresets As List(Of String) = New List(Of String)
        CustomPTPresets = GetListOfPTPresetsFromFile(myIniPathname)
        ' Sort is ordinal-culture alphabetical, so user presets appear in name order whatever
        ' order the file holds them in.
        CustomPTPresets.Sort()

        PresetsComboBox.Items.Clear()
        PresetsComboBox.Items.Add("")
        PresetsComboBox.Items.Add("------------User Defined Presets----------------------")
        For Each preset As String In CustomPTPresets
            PresetsComboBox.Items.Add(preset)
        Next
        PresetsComboBox.Items.Add("____________________________________________")
        PresetsComboBox.Items.Add("All Items")
        PresetsComboBox.Items.Add("All Items (Non-system)")
        PresetsComboBox.Items.Add("Views")
        PresetsComboBox.Items.Add("Sheets")
        PresetsComboBox.Items.Add("____________________________________________")
        PresetsComboBox.Items.Add("Plumbing Fixtures")
        PresetsComboBox.Items.Add("Mechanical Equipment")
        PresetsComboBox.Items.Add("Mechanical Equip w/Elec Connectors")
        PresetsComboBox.Items.Add("Spaces")
        PresetsComboBox.Items.Add("Air Terminals")
        PresetsComboBox.Items.Add("____________________________________________")
        PresetsComboBox.Items.Add("Electrical Equipment")
        PresetsComboBox.Items.Add("Electrical Fixtures")
        PresetsComboBox.Items.Add("Lighting Fixtures")
        PresetsComboBox.Items.Add("Lighting Devices")
        PresetsComboBox.Items.Add("Circuits")


    End Sub


    ''' <summary>
    ''' Turns list-box text back into a Category. The text is either a bare category name or
    ''' "Category: Subcategory", the same form GetListofCategoriesAndSubcategories builds. All
    ''' open documents are scanned in order, and the first match wins.
    ''' </summary>
    Private Function GetCategoryFromString(ByVal CurrentCategory As String) As Category

        Dim FoundCategory As Category = Nothing
        For Each doc As Document In MyApp.Application.Documents
            For Each cat As Category In doc.Settings.Categories
                Try
                    ' Matching is exact and case-sensitive. A top-level name is checked before
                    ' that category's subcategories.
                    If cat.Name = CurrentCategory Then
                        FoundCategory = cat
                        Return FoundCategory
                    Else
                        'scan subcategories
                        For Each subcat As Category In cat.SubCategories
                            Try

                                ' The joined text must match exactly, including the single
                                ' space after the colon. For example, "Walls: Common Edges"
                                ' matches subcategory "Common Edges" of "Walls".
                                If cat.Name & ": " & subcat.Name = CurrentCategory Then
                                    FoundCategory = subcat
                                    Return FoundCategory
                                End If
                            Catch ex As Exception
                                Dim ems2 As String = ""
                            End Try
                        Next subcat

                    End If
                Catch ex As Exception
                    Dim ems As String = ""
                End Try


            Next cat
        Next doc


        ' Reached only when no document has a match, so the result is Nothing and callers must
        ' check for it.
        Return FoundCategory
    End Function

    ''' <summary>
    ''' Builds the category list shown in CategoryListBox. Entries keep document order and then
    ''' category order, are not sorted, and are de-duplicated across all open documents.
    ''' </summary>
    Private Function GetListofCategoriesAndSubcategories() As List(Of String)
        'This function returns a list of strings representing all categories and subcategories in the open documents
        'we include the ":" so it can be re-vetted when reloaded to be turned into a category. 
        Dim GatheredSelection As List(Of String) = New List(Of String)

        ' categories
        Dim cats As Categories
        For Each doc As Document In MyApp.Application.Documents
            cats = doc.Settings.Categories
            For Each cat As Category In cats
                Try
                    Dim s As String = cat.Name
                    ' Imported DWG categories are skipped, and Continue For also skips their
                    ' subcategories.
                    If s.ToLower.Contains(".dwg") Then Continue For
                    ' Contains is case-sensitive, so names differing only in case are both
                    ' kept.
                    If Not GatheredSelection.Contains(s) Then
                        GatheredSelection.Add(s)
                    End If



                    'scan subcategories
                    For Each subcat As Category In cat.SubCategories
                        Try

                            ' Subcategory entries use the "Category: Subcategory" form that
                            ' GetCategoryFromString splits back out.
                            If Not GatheredSelection.Contains(s & ": " & subcat.Name) Then
                                GatheredSelection.Add(s & ": " & subcat.Name)
                            End If
                        Catch ex As Exception
                            ' A category whose subcategories cannot be read keeps its own
                            ' entry and loses only the failed subcategory.
                            Dim ems2 As String = ""
                        End Try
                    Next subcat


                Catch ex As Exception
                    Dim ems As String = ""
                End Try
            Next cat
        Next doc

        ' This entry is added without a duplicate check, unlike the fixed names that follow.
        GatheredSelection.Add("Imported Categories CAD Links")

        ' These fixed names are always present, whether or not any open document defines them.
        If Not GatheredSelection.Contains("System_Links_Other") Then GatheredSelection.Add("System_Links_Other")
        If Not GatheredSelection.Contains("Wall Reveals") Then GatheredSelection.Add("Wall Reveals")
        If Not GatheredSelection.Contains("Wall Openings") Then GatheredSelection.Add("Wall Openings")
        If Not GatheredSelection.Contains("Electrical Circuits") Then GatheredSelection.Add("Electrical Circuits")

        Return GatheredSelection
    End Function

End Class
