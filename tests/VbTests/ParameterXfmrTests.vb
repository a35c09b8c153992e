' Drives the parameter transformer add-in in two ways. The first group of tests swaps the example
' XML model's last dialog entry and runs the command through the host, then reads the saved model
' back. The in-process tests open the form on a Document loaded from the same model and script its
' controls directly. Those tests share static state: Open resets Said and Saved, and Click picks a
' fresh SaveAs path before each press. Meanwhile a polling timer from Answering answers every
' modal dialog, and Answered collects those dialogs so Click can dispose them newest first.
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports ClosedXML.Excel
Imports Xunit

' Parameter Transformer: from the host through the bridge (Updateparametermodifier) to
' 2014ParameterXfmr.dll, on the example model; the form's controls are scripted by <dialog> entries.
Public Class ParameterXfmrTests
    ''' <summary>
    ''' Only the last dialog element is replaced, so the earlier scripted steps of the example stay
    ''' and each test varies just the final one. The model goes to a unique temp file, the host runs
    ''' the bridge command on it, and the same file is loaded again, so the asserts read whatever
    ''' the run wrote into it.
    ''' </summary>
    Function Run(answer As XElement) As XElement
        Dim model = XElement.Load(Path.Combine(AppContext.BaseDirectory, "..", "examples", "parameterxfmr.xml"))
        ' Last throws InvalidOperationException if the example model has no dialog element at all.
        model.Elements("dialog").Last().ReplaceWith(answer)
        ' A new GUID per call keeps repeated or parallel runs from sharing a model file.
        Dim file = Path.Combine(Path.GetTempPath(), "px-" & Guid.NewGuid().ToString("N") & ".xml")
        model.Save(file)
        RevitHost.Host.Run(file, "2014Bridge.dll", "Revit.GARRILOR.Updateparametermodifier")
        Return XElement.Load(file)
    End Function

    ''' <summary>
    ''' Both First calls throw when the element id or its Mark param is absent, so a wrong id fails
    ''' the test instead of comparing Nothing.
    ''' </summary>
    Function Mark(model As XElement, id As String) As String
        Return model.Elements("element").First(Function(e) e.@id = id).Elements("param").First(Function(p) p.@name = "Mark").@value
    End Function

    ''' <summary>
    ''' Each row filters Comments with one compare mode and expects the space-joined ids of the
    ''' selection attribute. For example, contains fire matches element 30 (fire rated) and element
    ''' 32 (fire exit), but not 31 (plain), giving 30 32.
    ''' </summary>
    <Theory>
    <InlineData("contains", "fire", "30 32")>
    <InlineData("does not contain", "fire", "31")>
    <InlineData("begins with", "plain", "31")>
    <InlineData("ends with", "exit", "32")>
    Sub FilterByParameterSetsTheSelection(compare As String, value As String, expected As String)
        ' The set attribute is a semicolon-separated list of control=value pairs, with the row's
        ' compare text and value spliced in.
        Dim result = Run(<dialog button="FilterSelectionButton" set=<%= "FilterByParamComboBox=Comments;FilterByCompareTypeComboBox=" & compare & ";FilterByValueTextBox=" & value %>/>)
        Assert.Equal(expected, result.@selection)
    End Sub

    <Fact>
    Sub SequentialNumbersWithZerosAndPrefix()
        ' Starting at 7 with forced zeros and 3 digits gives 007, and the D- prefix makes it
        ' D-007. Elements 30, 31 and 32 then take 7, 8 and 9 in that order.
        Dim result = Run(<dialog button="Modify Parameters" set="TabControl1=TabPage2;textbox_byname=Mark;RadioButton_sequential=true;textbox_startat=7;CheckBox_ForceZeros=true;TextBox_digits=3;CheckBox_Prefix=true;textbox_prefix=D-;RadioButton_InstanceOnly=true"/>)
        Assert.Equal({"D-007", "D-008", "D-009"}, {Mark(result, "30"), Mark(result, "31"), Mark(result, "32")})
    End Sub

    <Fact>
    Sub SequentialAfterFindReplaceTickedNumbers()
        ' Find-replace is ticked with no find text, and the expected values show the sequence
        ' starting at 1 with no X in them.
        Dim result = Run(<dialog button="Modify Parameters" set="TabControl1=TabPage2;textbox_byname=Mark;CheckBox_FindReplace=true;TextBox_replace=X;RadioButton_sequential=true;RadioButton_InstanceOnly=true"/>)
        Assert.Equal({"1", "2", "3"}, {Mark(result, "30"), Mark(result, "31"), Mark(result, "32")})
    End Sub

    <Fact>
    Sub FixedValueIsWritten()
        ' In fixed-value mode the same textbox_value is written to every instance.
        Dim result = Run(<dialog button="Modify Parameters" set="TabControl1=TabPage2;textbox_byname=Mark;RadioButton_value=true;textbox_value=X1;RadioButton_InstanceOnly=true"/>)
        Assert.Equal({"X1", "X1", "X1"}, {Mark(result, "30"), Mark(result, "31"), Mark(result, "32")})
    End Sub

    ' Find ignores case, and so does the replace it leads to.
    <Fact>
    Sub FindReplaceIgnoresCase()
        ' Here textbox_value serves as the find text. FIRE matches the lowercase fire in fire
        ' rated and fire exit, and smoke replaces it, while plain has no match and keeps its
        ' value.
        Dim result = Run(<dialog button="Modify Parameters" set="TabControl1=TabPage2;textbox_byname=Comments;CheckBox_FindReplace=true;RadioButton_value=true;textbox_value=FIRE;TextBox_replace=smoke;RadioButton_InstanceOnly=true"/>)
        ' Same lookup as Mark, but for the Comments param.
        Dim comments = Function(id As String) result.Elements("element").First(Function(e) e.@id = id).Elements("param").First(Function(p) p.@name = "Comments").@value
        Assert.Equal({"smoke rated", "plain", "smoke exit"}, {comments("30"), comments("31"), comments("32")})
    End Sub

    <Fact>
    Sub TypeOnlyWritesEveryType()
        ' Type-only mode is expected to write Type Mark on the type elements 21 and 22, not on the
        ' instances.
        Dim result = Run(<dialog button="Modify Parameters" set="TabControl1=TabPage2;textbox_byname=Type Mark;RadioButton_value=true;textbox_value=LX;RadioButton_TypeOnly=true"/>)
        ' The first param is taken with no name check, so this reads Type Mark only while it is
        ' each type element's first param.
        Dim typeMark = Function(id As String) result.Elements("element").First(Function(e) e.@id = id).Elements("param").First().@value
        Assert.Equal({"LX", "LX"}, {typeMark("21"), typeMark("22")})
    End Sub

    ' The form itself on the example model plus extra elements; modal boxes are answered by a timer (Yes, Save/Open to
    ' the file SaveAs, all names in the create-parameters list, Save in Manage Presets), their texts kept in Said.
    Shared Said As New List(Of String), SaveAs As String, Doc As Document, Saved As Boolean
    ''' <summary>
    ''' Appends the extra elements to the example model, saves it to a temp file and loads that into
    ''' the shared Doc, so each call starts from a fresh document. The form is shown while Answering
    ''' runs, and the timer is disposed as soon as Show returns.
    ''' </summary>
    Shared Function Open(ParamArray extra As XElement()) As Revit.GARRILOR.ParameterXfmrForm
        ' Both are reset here because Said gathers dialog texts and Saved allows one Manage
        ' Presets answer for the whole test.
        Said.Clear() : Saved = False
        Dim file = Path.GetTempFileName()
        Dim m = XElement.Load(Path.Combine(AppContext.BaseDirectory, "..", "examples", "parameterxfmr.xml"))
        m.Add(extra) : m.Save(file)
        Doc = StandIn.ModelFile.Load(file, New Autodesk.Revit.ApplicationServices.Application())
        Dim f As New Revit.GARRILOR.ParameterXfmrForm(New ExternalCommandData(New UIApplication(Doc.Application)))
        Using Answering() : f.Show() : End Using
        Return f
    End Function
    ''' <summary>
    ''' Searches the form and all nested children. Indexing (0) throws when no control has that
    ''' name, and takes the first when several share it.
    ''' </summary>
    Shared Function C(Of T As Control)(f As Form, name As String) As T
        Return CType(f.Controls.Find(name, True)(0), T)
    End Function
    ''' <summary>
    ''' Lists descendants depth-first, each control followed by its own descendants. The starting
    ''' control itself is not included.
    ''' </summary>
    Shared Function All(x As Control) As IEnumerable(Of Control)
        Return x.Controls.Cast(Of Control).SelectMany(Function(y) {y}.Concat(All(y)))
    End Function
    ' The dialogs answered, disposed after each click while their owner stands: Mono's finalizer of a dialog whose
    ' owner is gone crashes the process.
    Shared ReadOnly Answered As New List(Of Form)
    ''' <summary>
    ''' Every 200 ms the tick visits each visible modal form and logs its title and any private
    ''' msgbox_text in Said. It then applies the first matching rule: select all in the parameter
    ''' selector and press OK; press Save Preset once in Manage Presets; press Yes; type SaveAs into
    ''' an editable combo and press Save or Open; otherwise close. A modal dialog runs its own
    ''' message loop, so this WinForms timer keeps ticking while PerformClick is blocked.
    ''' </summary>
    Shared Function Answering() As Timer
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               ' ToList takes a snapshot first, because answering a dialog closes
                               ' it and would change OpenForms during the loop.
                               For Each d As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal AndAlso x.Visible).ToList()
                                   ' Kept so Click can dispose every answered dialog once the
                                   ' press has returned.
                                   If Not Answered.Contains(d) Then Answered.Add(d)
                                   ' With no msgbox_text field the ?. yields Nothing, and CStr
                                   ' turns that into an empty string, so Said still gets the
                                   ' title.
                                   Said.Add(d.Text & ": " & CStr(d.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(d)))
                                   Dim buttons = All(d).OfType(Of Button)
                                   ' The first combo box with DropDown style, meaning editable
                                   ' text, is treated as the file-name box.
                                   Dim box = All(d).OfType(Of ComboBox).FirstOrDefault(Function(x) x.DropDownStyle = ComboBoxStyle.DropDown)
                                   If TypeOf d Is Revit.GARRILOR.ParameterToCreateSelector Then
                                       Dim l = All(d).OfType(Of ListBox).First()
                                       For i = 0 To l.Items.Count - 1 : l.SetSelected(i, True) : Next
                                       buttons.First(Function(b) b.Text = "OK").PerformClick()
                                   ElseIf d.Text = "Manage Presets" AndAlso Not Saved Then
                                       Saved = True
                                       ' Saved is set before the click, so later ticks on a
                                       ' still-open Manage Presets fall through the other rules
                                       ' and it ends up closed. BeginInvoke posts the click, so it
                                       ' runs after this tick handler has returned.
                                       d.BeginInvoke(New Action(AddressOf buttons.First(Function(b) b.Text = "Save Preset").PerformClick))
                                   ElseIf buttons.Any(Function(b) b.Text.Replace("&", "") = "Yes") Then
                                       buttons.First(Function(b) b.Text.Replace("&", "") = "Yes").PerformClick()
                                   ElseIf box IsNot Nothing AndAlso d.Text <> "Manage Presets" Then
                                       ' Click sets SaveAs just before each press, so every save
                                       ' or open dialog in a test points at that press's workbook.
                                       box.Text = SaveAs
                                       buttons.First(Function(b) {"Save", "&Save", "Open", "&Open"}.Contains(b.Text)).PerformClick()
                                   Else
                                       ' Any other modal form is closed unanswered.
                                       d.Close()
                                   End If
                               Next
                           End Sub
        t.Start()
        Return t
    End Function
    ''' <summary>
    ''' A tab index of 0 or more selects that page of TabControl1 first, and the default -1 leaves
    ''' the current page. A fresh .xlsx path is chosen, then the button is pressed while the
    ''' answering timer runs.
    ''' </summary>
    Shared Sub Click(f As Form, button As String, Optional tab As Integer = -1)
        If tab >= 0 Then C(Of TabControl)(f, "TabControl1").SelectedIndex = tab
        SaveAs = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xlsx")
        Using Answering() : C(Of Button)(f, button).PerformClick() : End Using
        ' Disposal runs in reverse order of first appearance, so a dialog opened from another goes
        ' before its owner, which stands until then.
        For Each d In Enumerable.Reverse(Answered.ToList()) : d.Dispose() : Next
        Answered.Clear()
    End Sub
    ''' <summary>
    ''' Joins every used cell of the first sheet as address=text separated by spaces. Asserts
    ''' compare the whole string, so any extra, missing or moved cell changes it.
    ''' </summary>
    Shared Function Cells(file As String) As String
        Using wb As New XLWorkbook(file)
            Return String.Join(" ", wb.Worksheet(1).CellsUsed().Select(Function(x) x.Address.ToStringRelative() & "=" & x.GetString()))
        End Using
    End Function
    ''' <summary>
    ''' Keeps, in the given order, only the ids whose elements still exist in Doc. Purge and delete
    ''' tests compare this list of survivors.
    ''' </summary>
    Shared Function Present(ParamArray ids As Integer()) As String
        Return String.Join(" ", ids.Where(Function(i) Doc.GetElement(New ElementId(i)) IsNot Nothing))
    End Function

    <Fact> Sub ParametersGoToExcelAndEditedValuesComeBackCreatingMissingParameters()
        Dim f = Open()
        ' Selected-parameters mode exports only the names added to ListBoxParamsToExport.
        C(Of RadioButton)(f, "RadioButtonSelectedParams").Checked = True
        C(Of ListBox)(f, "ListBoxParamsToExport").Items.AddRange({"Comments", "Mark"})
        ' Tab index 2 is selected before the press, and the export's save dialog gets SaveAs from
        ' Answering.
        Click(f, "ExportToExcelButton", 2)
        ' Rows 5 and 6 both carry the headers, and the element rows start at 7 with ids 30 to 32
        ' in column A. No D cell appears below the headers, so the exported Mark values are empty.
        Assert.Equal("A5=ElementID C5=Comments D5=Mark A6=ElementID C6=Comments D6=Mark A7=30 C7=fire rated A8=31 C8=plain A9=32 C9=fire exit", Cells(SaveAs))
        ' Said holds every dialog text, so this checks that no message reported a write failure.
        Assert.DoesNotContain(Said, Function(x) x.Contains("Failed to write"))
        Using wb As New XLWorkbook(SaveAs)
            ' C8 is element 31's Comments. E5 adds a parameter column that was not exported, and
            ' E9 gives element 32 a value in it.
            wb.Worksheet(1).Cell("C8").Value = "edited" : wb.Worksheet(1).Cell("E5").Value = "Fire Rating" : wb.Worksheet(1).Cell("E9").Value = "60 min"
            wb.Save()
        End Using
        ' With creation enabled, missing parameters are offered in ParameterToCreateSelector,
        ' where Answering selects every listed name and presses OK.
        C(Of CheckBox)(f, "EnableParamCreateCheckBox").Checked = True
        ' Pressed directly rather than through Click, so SaveAs still holds the edited workbook's
        ' path when the open dialog asks for it.
        Using Answering() : C(Of Button)(f, "WriteParamFromXLButton").PerformClick() : End Using
        Assert.Equal("edited", Doc.GetElement(New ElementId(31)).LookupParameter("Comments").AsString())
        Assert.Equal("60 min", Doc.GetElement(New ElementId(32)).LookupParameter("Fire Rating").AsString())
    End Sub

    <Fact> Sub ScheduledElementsAndFieldsAreExported()
        ' Element 40 is a shared parameter named Comments, and schedule 41 lists it as its only
        ' field through fields="40".
        Dim f = Open(<element id="40" class="SharedParameterElement" name="Comments"/>, <element id="41" class="ViewSchedule" name="Door Schedule" viewType="Schedule" scheduleCategory="OST_Doors" fields="40"/>)
        C(Of TabControl)(f, "TabControl1").SelectedIndex = 2
        C(Of RadioButton)(f, "RadioButtonScheduledParams").Checked = True
        C(Of ListBox)(f, "ListBoxSchedules").SelectedItem = "Door Schedule"
        ' The scheduled elements are taken before the export, and each press gets its own SaveAs
        ' path.
        Click(f, "UseScheduledElementsButton")
        Click(f, "ExportToExcelButton")
        ' Same layout as the selected-parameters export, but with the schedule's single Comments
        ' field.
        Assert.Equal("A5=ElementID C5=Comments A6=ElementID C6=Comments A7=30 C7=fire rated A8=31 C8=plain A9=32 C9=fire exit", Cells(SaveAs))
    End Sub

    <Fact> Sub PurgeDeletesTheCheckedKinds()
        ' Adds one element of each purgeable kind: a drafting view, a section view, a link type
        ' with its instance, a family whose type has no instance, and a group type.
        Dim f = Open(<element id="50" class="ViewDrafting" name="Detail 1" category="OST_Views" viewType="DraftingView"/>,
                     <element id="51" class="ViewSection" name="Section 1" category="OST_Views" viewType="Section"/>,
                     <element id="52" class="RevitLinkType" name="Site.rvt"/>, <element id="53" class="RevitLinkInstance" name="Site.rvt" type="52" category="OST_RvtLinks"/>,
                     <element id="54" class="Family" name="Old Chair" category="OST_Furniture"/>, <element id="55" class="FamilySymbol" name="Chair" category="OST_Furniture" family="54"/>,
                     <element id="56" class="GroupType" name="Group 1" category="OST_IOSModelGroups"/>)
        Dim l = C(Of CheckedListBox)(f, "PurgeItemsListBox")
        ' Exactly these five kinds are checked, and every other item in the list is unchecked.
        For i = 0 To l.Items.Count - 1 : l.SetItemChecked(i, {"Drafting Views", "All Section Views", "Revit Links", "Unused Families", "Unused Groups"}.Contains(l.Items(i))) : Next
        Click(f, "PurgeButton", 3)
        ' Of the ids asked about, 2, 20, 21 and 30 from the example model remain, and every added
        ' element 50 to 56 is gone.
        Assert.Equal("2 20 21 30", Present(2, 20, 21, 30, 50, 51, 52, 53, 54, 55, 56))
    End Sub

    <Fact> Sub SheetsWithRevisionsGoToExcel()
        ' The cloud's Workset param holds 101, the id of a workset whose name quotes sheet A101.
        ' That workset is the only tie between cloud 61 and sheet 60 in this model.
        Dim f = Open(<element id="1" class="ProjectInfo" category="OST_ProjectInformation" central="C:\Central\Tower.rvt">
                         <workset id="101" name='View "Sheet: A101 - First Floor"' kind="ViewWorkset"/></element>,
                     <element id="60" class="ViewSheet" category="OST_Sheets" name="First Floor"><param name="Sheet Number" bip="SHEET_NUMBER" type="String" value="A101"/></element>,
                     <element id="61" class="Element" category="OST_RevisionClouds" name="Revision Cloud">
                         <param name="Revision Number" type="String" value="1"/><param name="Workset" type="Integer" value="101"/></element>)
        Click(f, "ListOfRevisedSheetsButton", 3)
        ' EndsWith checks only the last row: revision 1 and the cloud's name, then sheet number,
        ' name and id 60 in columns F to H.
        Assert.EndsWith("A2=1 B2=Revision Cloud F2=A101 G2=First Floor H2=60", Cells(SaveAs))
    End Sub

    <Fact> Sub SavedPresetIsWrittenAndListed()
        Dim f = Open()
        C(Of RadioButton)(f, "OtherRadioButton").Checked = True
        C(Of ListBox)(f, "CategoryListBox").SelectedItem = "Doors"
        C(Of Button)(f, "AddCategoryToListButton").PerformClick()
        C(Of ComboBox)(f, "FilterByParamComboBox").Text = "Comments"
        C(Of ComboBox)(f, "FilterByCompareTypeComboBox").Text = "contains"
        ' The test never types the name Doors Filter. Answering only presses Save Preset in Manage
        ' Presets, and the assert expects the form to supply that name.
        Click(f, "SaveAsPresetButton")
        Dim ini = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "RFTools Files", "RFSettings.ini")
        ' After the key comes the tab-separated preset: name, category, two flags, filter
        ' parameter and compare type.
        Assert.Contains("[ParameterTransformerPreset:Doors Filter]=Doors Filter" & vbTab & "Doors" & vbTab & "True" & vbTab & "False" & vbTab & "Comments" & vbTab & "contains", File.ReadAllText(ini))
        Assert.Contains("Doors Filter", C(Of ComboBox)(f, "PresetsComboBox").Items.Cast(Of String))
    End Sub

    ' Contains: "Co" typed into the parameter box as keys (so the box's own completion runs) stays a fragment.
    <Fact> Sub ContainsChangesEveryParameterWithTheTypedFragment()
        ' Door 33 has just two params, and both names contain Co, so both should take the new
        ' value.
        Dim f = Open(<element id="33" class="FamilyInstance" name="36in" category="OST_Doors" level="1" type="21"><param name="Comments" value=""/><param name="Cost Code" value="C4"/></element>)
        C(Of RadioButton)(f, "RadioButton_entireproject").Checked = True
        C(Of RadioButton)(f, "PresetsRadioButton").Checked = True
        C(Of ComboBox)(f, "PresetsComboBox").Text = "All Items (Non-system)"
        C(Of RadioButton)(f, "RadioButton_contains").Checked = True
        C(Of RadioButton)(f, "RadioButton_InstanceOnly").Checked = True
        C(Of Control)(f, "textbox_value").Text = "N"
        ' textbox_ctrl is a private field of the ComboBox implementation, reached by reflection,
        ' and GetValue fails if it is absent.
        Dim box = GetType(ComboBox).GetField("textbox_ctrl", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(C(Of ComboBox)(f, "textbox_byname"))
        ' &H102 is WM_CHAR. Feeding each character through WndProc runs the same handling as real
        ' typing, so the box's completion gets the chance to act on the fragment.
        For Each ch In "Co" : box.GetType().GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(box, {Message.Create(box.Handle, &H102, New IntPtr(AscW(ch)), IntPtr.Zero)}) : Next
        ' Tab 1 holds button_runvaluechanger, and N is the value written to every parameter whose
        ' name contains the fragment.
        Click(f, "button_runvaluechanger", 1)
        Assert.Equal({"N", "N"}, {Doc.GetElement(New ElementId(33)).LookupParameter("Comments").AsString(), Doc.GetElement(New ElementId(33)).LookupParameter("Cost Code").AsString()})
    End Sub

    ''' <summary>
    ''' Turns on type itemizing and leaves only the 42in single door type highlighted. The two tests
    ''' below expect that to pick element 32 alone.
    ''' </summary>
    Shared Function PickType(f As Form) As Form
        C(Of CheckBox)(f, "ItemizeTypesCheckBox").Checked = True
        C(Of ListBox)(f, "ItemListBox").ClearSelected()
        C(Of ListBox)(f, "ItemListBox").SelectedItem = "[Doors]->Single Door: 42in"
        Return f
    End Function

    <Fact> Sub HighlightedItemsBecomeTheSelection()
        Click(PickType(Open()), "FilterWholeSelectionButton")
        Assert.Equal({32}, New UIApplication(Doc.Application).ActiveUIDocument.Selection.GetElementIds().Select(Function(i) i.IntegerValue))
    End Sub

    <Fact> Sub DeleteRemovesTheFilteredElements()
        Dim f = PickType(Open())
        Click(f, "FilterWholeSelectionButton")
        ' Delete acts on the selection left by the filter click before it, so only 32 is removed.
        Click(f, "DeleteElementsButton", 1)
        Assert.Equal("30 31", Present(30, 31, 32))
    End Sub

    <Fact> Sub StatisticsSumTheParameterOverTheHighlightedItems()
        Dim f = Open()
        ' Model changes need an open transaction. Type 21's Type Mark becomes 4 before the
        ' statistics run, and the assert expects three matching values summing to 8.
        Dim t As New Transaction(Doc, "x") : t.Start() : Doc.GetElement(New ElementId(21)).LookupParameter("Type Mark").Set("4") : t.Commit()
        C(Of Control)(f, "textbox_byname").Text = "Type Mark"
        Click(f, "ParamStatsButton", 1)
        ' The statistics appear in a message box, so they are read from its text in Said.
        Assert.Contains(Said, Function(x) x.Contains("Number of matching parameters: 3") AndAlso x.Contains("Sum of all found parameter values: 8"))
    End Sub

    ' A linked model's doors are filtered with the host's: the linked match is kept apart from the host selection.
    <Fact> Sub FilterReachesTheLinkedModel()
        ' The linked model is written as its own XML file. Its ids 20 and 21 repeat the host's,
        ' and its door 70 has Comments fire door.
        Dim arch = Path.Combine(Path.GetTempPath(), "arch-" & Guid.NewGuid().ToString("N") & ".xml")
        Call <model title="Arch.rvt" path="C:\Links\Arch.rvt"><element id="20" class="Family" name="Single Door" category="OST_Doors"/>
                 <element id="21" class="FamilySymbol" name="36in" category="OST_Doors" family="20"/>
                 <element id="70" class="FamilyInstance" name="36in" category="OST_Doors" type="21"><param name="Comments" value="fire door"/></element></model>.Save(arch)
        ' The link type's file attribute is the bare file name, and both model files are written
        ' to the temp directory.
        Dim f = Open(<element id="80" class="RevitLinkType" name="Arch.rvt" category="OST_RvtLinks" file=<%= Path.GetFileName(arch) %>/>,
                     <element id="81" class="RevitLinkInstance" name="Arch.rvt" category="OST_RvtLinks" type="80"/>)
        C(Of RadioButton)(f, "RadioButton_entireproject").Checked = True
        C(Of RadioButton)(f, "PresetsRadioButton").Checked = True
        C(Of ComboBox)(f, "PresetsComboBox").Text = "All Items (Non-system)"
        C(Of CheckBox)(f, "IncludeLinkedFilesCheckBox").Checked = True
        C(Of ComboBox)(f, "FilterByParamComboBox").Text = "Comments"
        C(Of ComboBox)(f, "FilterByCompareTypeComboBox").Text = "contains"
        C(Of Control)(f, "FilterByValueTextBox").Text = "fire"
        Click(f, "FilterSelectionButton")
        ' Host doors 30 and 32 also contain fire, but LinkedElementsToModify holds only the linked
        ' match 70.
        Assert.Equal({70}, f.LinkedElementsToModify.Cast(Of Element).Select(Function(x) x.Id.IntegerValue))
    End Sub

    <Fact> Sub PickedPresetFilters()
        Dim ini = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "RFTools Files", "RFSettings.ini")
        Directory.CreateDirectory(Path.GetDirectoryName(ini))
        Dim enc As Text.Encoding = Text.Encoding.UTF8 ' appended in the file's own encoding (other tools write UTF-16)
        ' ReadToEnd must come first, because CurrentEncoding reflects a byte order mark only after
        ' the reader has read.
        If File.Exists(ini) Then Using r As New StreamReader(ini, True) : r.ReadToEnd() : enc = r.CurrentEncoding : End Using
        ' This preset has two more fields than the saved one: the value exit and the scope
        ' Instance.
        File.AppendAllText(ini, vbCrLf & "[ParameterTransformerPreset:Exit Doors]=Exit Doors" & vbTab & "Doors" & vbTab & "True" & vbTab & "True" & vbTab & "Comments" & vbTab & "ends with" & vbTab & "exit" & vbTab & "Instance" & vbCrLf, enc)
        Dim f = Open()
        ' Picking a preset applies it at once, so the answering timer runs during the selection
        ' change.
        Using Answering() : C(Of ComboBox)(f, "PresetsComboBox").SelectedItem = "Exit Doors" : End Using
        Assert.Equal({"Doors"}, C(Of ListBox)(f, "CategoriesToUseListBox").Items.Cast(Of String))
        ' ends with exit on Comments leaves door 32 (fire exit) as the selection.
        Assert.Equal({32}, New UIApplication(Doc.Application).ActiveUIDocument.Selection.GetElementIds().Select(Function(i) i.IntegerValue))
    End Sub
End Class
