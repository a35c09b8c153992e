' Drives the PSched2 form directly on documents loaded by StandIn.ModelFile.Load. Tests set its
' controls and press its buttons as a user would, and reach private members by reflection where no
' control does. Project builds the fixture: family Lamp carrying shared parameter Lamp Load,
' family Downlight carrying neither shared parameter, instances 20 and 21 selected, and as active
' view a lighting schedule whose fields are the two shared parameter elements. FromSPFile opens
' the form with a generated shared parameter file as source, so its selected grid starts with
' Circuit Note and Lamp Load. The shared fields Pick, Said and Text outlive each test, so tests
' that set Text set it back to Nothing.
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Xunit

' Parameter Scheduler (PSched2) jobs through the form's own controls and methods, on a project with two
' lighting families, one of which lacks the schedule's shared parameters.
Public Class ParamSchedulerTests
    ''' <summary>
    ''' G1 and G2 identify Circuit Note and Lamp Load in the model, in the generated shared
    ''' parameter file and in the asserts, so all three uses must stay in step.
    ''' </summary>
    Const G1 = "0c4f7a10-1111-4c1e-9d55-3e6a2c7f0a01", G2 = "0c4f7a10-2222-4c1e-9d55-3e6a2c7f0a02"

    Shared Function Project() As Document
        ' Each call writes a new temp file and makes a new Application, so tests never share a
        ' document.
        Dim file = Path.GetTempFileName()
        ' Selection 20 21 holds one instance of each family; Lamp's family parameter Lamp Load has
        ' formula 30 * 2, which the gathering test reads back.
        Dim model = <model title="Offices" activeView="40" selection="20 21">
                        <element id="2" class="Level" name="Level 1" category="OST_Levels"/>
                        <element id="10" class="Family" name="Lamp">
                            <familyParameter name="Lamp Load" datatype="Integer" instance="true" guid=<%= G2 %> formula="30 * 2"/>
                        </element>
                        <element id="11" class="FamilySymbol" name="60W" family="10" category="OST_LightingFixtures"/>
                        <element id="12" class="Family" name="Downlight"/>
                        <element id="13" class="FamilySymbol" name="Small" family="12" category="OST_LightingFixtures"/>
                        <element id="20" class="FamilyInstance" name="60W" category="OST_LightingFixtures" type="11">
                            <param name="Circuit Note" type="String" value="A1" shared="true" guid=<%= G1 %>/>
                            <param name="Lamp Load" type="String" value="60" shared="true" guid=<%= G2 %>/>
                        </element>
                        <element id="21" class="FamilyInstance" name="Small" category="OST_LightingFixtures" type="13"/>
                        <element id="30" class="SharedParameterElement" name="Circuit Note" guid=<%= G1 %>/>
                        <element id="31" class="SharedParameterElement" name="Lamp Load" guid=<%= G2 %>/>
                        <element id="40" class="ViewSchedule" name="Lighting Fixture Schedule" viewType="Schedule" scheduleCategory="OST_LightingFixtures" fields="30 31"/>
                    </model>
        model.Save(file)
        Return StandIn.ModelFile.Load(file, New Autodesk.Revit.ApplicationServices.Application())
    End Function

    Shared Function Find(Of T As Control)(f As Form, name As String) As T
        ' Searches nested controls (second argument True) and takes the first hit; when nothing
        ' matches, indexing the empty array throws, and a control of another type fails the cast.
        Return CType(f.Controls.Find(name, True)(0), T)
    End Function

    <Fact> Public Sub ReviewListsMissingParametersAndFixAddsTheRestToTheFamily()
        Dim doc = Project()
        Dim f As New Revit.GARRILOR.PSched2(New ExternalCommandData(New UIApplication(doc.Application)))
        f.Show()   ' the active view is a schedule: the form opens on the review tab with it chosen
        Dim grid = Find(Of DataGridView)(f, "ProjectReviewParamenterDataGridView")
        ' Two rows: Downlight lacks both of the schedule's shared parameters, while Lamp has them.
        Assert.Equal(2, grid.Rows.Count)
        Assert.True(grid.Rows.Cast(Of DataGridViewRow).All(Function(r) CStr(r.Cells(2).Value) = "Downlight"))
        grid.ClearSelection()
        grid.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = "Lamp Load").Selected = True
        ' Removing Lamp Load from the missing list leaves Circuit Note as the only one Fix adds.
        Find(Of Button)(f, "RemoveParamFromMissingListButton").PerformClick()
        Assert.Equal(1, grid.Rows.Count)
        Find(Of Button)(f, "FixMissingParametersButton").PerformClick()
        Dim downlight = doc.GetElement(New ElementId(21))
        ' Circuit Note now exists on instance 21 with the schedule field's GUID, while Lamp Load
        ' is still absent.
        Assert.Equal(G1, downlight.LookupParameter("Circuit Note").GUID.ToString())
        Assert.Null(downlight.LookupParameter("Lamp Load"))
        Assert.Equal(1, grid.Rows.Count)   ' reviewed again: only the removed one is still missing
        Assert.True(Find(Of Label)(f, "FoundMissingLabel").Visible)
        f.Close()
    End Sub

    <Fact> Public Sub CancelSetsTheFlagTheLoopsPoll()
        Dim f As New Revit.GARRILOR.PSched2(New ExternalCommandData(New UIApplication(Project().Application)))
        f.Show()
        Dim cancel = Find(Of Button)(f, "ProgressCancelButton")
        cancel.Visible = True   ' as during a folder run
        cancel.PerformClick()
        ' HasCancelled is private, so it is read by reflection after the click.
        Assert.True(CBool(GetType(Revit.GARRILOR.PSched2).GetField("HasCancelled", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
        f.Close()
    End Sub

    <Fact> Public Sub SharedParameterFileIsWrittenReadBackAndGuidsReplaced()
        Dim doc = Project()
        Dim app = doc.Application
        Dim f As New Revit.GARRILOR.PSched2(New ExternalCommandData(New UIApplication(app)))
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".txt")
        ' The three Shared helpers chain: file, then group Electrical, then definition Voltage,
        ' each created when absent.
        Dim defFile = Revit.GARRILOR.PSched2.CreateOrAppendSharedParamsFile(app, file)
        Dim grp = Revit.GARRILOR.PSched2.GetOrCreateSharedParamsGroup(defFile, "Electrical")
        Dim def As ExternalDefinition = Revit.GARRILOR.PSched2.GetOrCreateSharedParamDefinition(grp, ParameterType.ElectricalPotential, "Voltage", True)
        ' GUIDPair is a nested structure, so it is held boxed as ValueType; FieldInfo.SetValue on
        ' an unboxed copy would be lost, but here it changes the very object added to the list.
        Dim pairType = GetType(Revit.GARRILOR.PSched2).GetNestedType("GUIDPair", BindingFlags.Public Or BindingFlags.NonPublic)
        Dim pair As ValueType = CType(Activator.CreateInstance(pairType), ValueType)
        pairType.GetField("GUIDToFind").SetValue(pair, def.GUID.ToString())
        pairType.GetField("GUIDNew").SetValue(pair, G1)
        ' The private method expects a List(Of GUIDPair), so the list type is built with
        ' MakeGenericType and Add is called late-bound.
        Dim pairs = Activator.CreateInstance(GetType(List(Of )).MakeGenericType(pairType))
        pairs.Add(pair)
        ' The private method rewrites the file so that Voltage's GUID becomes G1, and its Boolean
        ' result must be True.
        Assert.True(CBool(GetType(Revit.GARRILOR.PSched2).GetMethod("ReplaceGUIsForSharedParameters", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {file, pairs})))
        Dim again = app.OpenSharedParameterFile()
        Dim read As ExternalDefinition = again.Groups("Electrical").Definitions("Voltage")
        Assert.Equal(G1, read.GUID.ToString())
        Assert.Equal(ParameterType.ElectricalPotential, read.ParameterType)
    End Sub
    ' Answers the modal dialogs a job opens: a category picker gets Pick checked and OK, anything else is closed.
    ' A dialog with a combo box (template name, file name) gets Text typed and its OK/Save button.
    Shared Pick As String = "Lighting Fixtures", Said As New List(Of String), Text As String
    ''' <summary>
    ''' Ticks run on the UI thread while a clicked button's modal dialog pumps messages, so each
    ''' tick sees the dialogs the job opened; ToList takes a snapshot of OpenForms before answering
    ''' changes it.
    ''' </summary>
    Shared Function Answering() As Timer
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               ' Only visible modal forms are handled, and each caption is logged
                               ' to Said for the asserts.
                               For Each d As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal AndAlso x.Visible).ToList()
                                   Said.Add(d.Text)
                                   If TypeOf d Is Revit.GARRILOR.CategorySelector Then
                                       Dim l = d.Controls.OfType(Of CheckedListBox).First()
                                       ' IndexOf gives -1 when Pick is not listed, and
                                       ' SetItemChecked then throws.
                                       l.SetItemChecked(l.Items.IndexOf(Pick), True)
                                       ' The first Button among the picker's direct controls is
                                       ' pressed to confirm.
                                       d.Controls.OfType(Of Button).First().PerformClick()
                                   ElseIf Text IsNot Nothing AndAlso All(d).OfType(Of ComboBox).Any() Then
                                       ' The editable combo (DropDown style) receives the typed
                                       ' name or path.
                                       All(d).OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = Text
                                       ' Save and Open are matched with and without the ampersand
                                       ' mnemonic; First throws if no such button exists.
                                       All(d).OfType(Of Button).First(Function(b) {"OK", "Save", "&Save", "Open", "&Open"}.Contains(b.Text)).PerformClick()
                                   Else
                                       ' Any other modal form is closed unanswered.
                                       d.Close()
                                   End If
                               Next
                           End Sub
        t.Start()
        ' Returned so callers dispose it with Using, which stops the answering once the button's
        ' click has returned.
        Return t
    End Function

    Shared Function All(c As Control) As IEnumerable(Of Control)
        ' Depth-first: each control, then all its descendants, recursively.
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(All(x)))
    End Function

    Shared Function Invoke(f As Object, name As String, ParamArray args() As Object) As Object
        ' Public and non-public instance methods are looked up by name alone, so an overloaded
        ' name would make GetMethod throw an ambiguity error.
        Return f.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Public).Invoke(f, args)
    End Function

    Shared Function SPFile() As String
        Dim file = Path.GetTempFileName()
        ' Minimal shared parameter file: a META row, group 1 Electrical, and PARAM rows G1 Circuit
        ' Note TEXT and G2 Lamp Load INTEGER, both in group 1 and visible, with an empty data
        ' category.
        IO.File.WriteAllText(file, "# This is a Revit shared parameter file." & vbCrLf & "*META" & vbTab & "VERSION" & vbTab & "MINVERSION" & vbCrLf & "META" & vbTab & "2" & vbTab & "1" & vbCrLf &
            "*GROUP" & vbTab & "ID" & vbTab & "NAME" & vbCrLf & "GROUP" & vbTab & "1" & vbTab & "Electrical" & vbCrLf &
            "*PARAM" & vbTab & "GUID" & vbTab & "NAME" & vbTab & "DATATYPE" & vbTab & "DATACATEGORY" & vbTab & "GROUP" & vbTab & "VISIBLE" & vbCrLf &
            "PARAM" & vbTab & G1 & vbTab & "Circuit Note" & vbTab & "TEXT" & vbTab & vbTab & "1" & vbTab & "1" & vbCrLf &
            "PARAM" & vbTab & G2 & vbTab & "Lamp Load" & vbTab & "INTEGER" & vbTab & vbTab & "1" & vbTab & "1" & vbCrLf)
        Return file
    End Function

    ' The form on a document, with the shared parameter file as source and its parameters in the selected grid.
    Shared Function FromSPFile(doc As Document) As Revit.GARRILOR.PSched2
        Dim f As New Revit.GARRILOR.PSched2(New ExternalCommandData(New UIApplication(doc.Application)))
        f.Show()
        ' Tab 0 holds the source options; it is chosen before the path is typed and the file
        ' source selected.
        Find(Of TabControl)(f, "TabControl1").SelectedIndex = 0
        Find(Of ComboBox)(f, "SPFilePathBox").Text = SPFile()
        Find(Of RadioButton)(f, "SPFileRadioButton").Checked = True
        ' Add to List loads the file's two parameters into SelectedParamsDataGrid.
        Find(Of Button)(f, "AddToListButton").PerformClick()
        Return f
    End Function

    Shared Sub Edit(f As Form, row As Integer, col As Integer, value As String)
        Dim grid = Find(Of DataGridView)(f, "SelectedParamsDataGrid")
        ' Setting Value in code raises no end-edit event, so the cell is made current and the
        ' handler is invoked by hand.
        grid.Rows(row).Cells(col).Value = value
        grid.CurrentCell = grid.Rows(row).Cells(col)
        Invoke(f, "SelectedParamsDataGrid_CellEndEdit", grid, Nothing)
    End Sub

    <Fact> Public Sub SharedParametersAreAddedToAFamilyWithKindGroupFormulaAndValues()
        ' The .rfa extension is appended to a unique temp name.
        Dim file = Path.GetTempFileName() & ".rfa"
        Call <model title="Lamp.rfa" family="true" activeView="2"><element id="1" class="Family" name="Lamp">
                 <familyType name="60W"/><familyType name="100W"/></element><element id="2" class="View" name="Ref. Level"/></model>.Save(file)
        Dim doc = StandIn.ModelFile.Load(file, New Autodesk.Revit.ApplicationServices.Application())
        ' Flagged as a family document, so Apply adds family parameters, as the asserts below
        ' check.
        doc.IsFamilyDocument = True
        Dim f = FromSPFile(doc)
        Dim grid = Find(Of DataGridView)(f, "SelectedParamsDataGrid")
        Assert.Equal(2, grid.Rows.Count)
        Dim note = grid.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = "Circuit Note").Index
        ' Circuit Note gets Type in column 1, ELECTRICAL in column 2 and A1 in column 10, expected
        ' back as a type parameter in PG_AELECTRICAL with A1 in every family type.
        Edit(f, note, 1, "Type") : Edit(f, note, 2, "ELECTRICAL") : Edit(f, note, 10, "A1")
        ' With two rows, 1 - note is the other row, Lamp Load, whose column 11 gets the formula 20
        ' * 3.
        Edit(f, 1 - note, 11, "20 * 3")
        Using Answering()
            Find(Of Button)(f, "ApplySelectedParametersButton").PerformClick()
        End Using
        Dim fm = doc.FamilyManager
        Assert.False(fm.Parameter("Circuit Note").IsInstance)
        Assert.Equal(BuiltInParameterGroup.PG_AELECTRICAL, fm.Parameter("Circuit Note").Definition.ParameterGroup)
        Assert.True(fm.Types.Cast(Of FamilyType).All(Function(t) t.AsString(fm.Parameter("Circuit Note")) = "A1"))
        Assert.Equal("20 * 3", fm.Parameter("Lamp Load").Formula)
        ' Lamp Load keeps G2, so it was added as the shared parameter and not as a new family
        ' parameter.
        Assert.Equal(G2, fm.Parameter("Lamp Load").GUID.ToString())
        f.Close()
    End Sub
    <Fact> Public Sub SharedParametersAreAddedToTheSelectedElementsFamilies()
        Dim doc = Project()
        Dim f = FromSPFile(doc)
        ' Only instance 21, of family Downlight, is selected after the form has opened.
        Call New UIApplication(doc.Application).ActiveUIDocument.Selection.SetElementIds({New ElementId(21)})
        Using Answering()
            Find(Of Button)(f, "AddToSelectedElementsButton").PerformClick()
        End Using
        Assert.Equal(G2, doc.GetElement(New ElementId(21)).LookupParameter("Lamp Load").GUID.ToString())
        ' Family 12 is opened with EditFamily to check that Circuit Note reached its family
        ' document.
        Assert.NotNull(doc.EditFamily(doc.GetElement(New ElementId(12))).FamilyManager.Parameter("Circuit Note"))
        f.Close()
    End Sub

    <Fact> Public Sub SharedParametersAreBoundToTheCategoriesPicked()
        Dim doc = Project()
        Dim f = FromSPFile(doc)
        ' On a project document, Apply opens the category picker, where Answering checks Lighting
        ' Fixtures; the logged caption shows the picker appeared.
        Using Answering()
            Find(Of Button)(f, "ApplySelectedParametersButton").PerformClick()
        End Using
        ' Two bindings: one for each shared parameter in the grid.
        Assert.Equal(2, doc.ParameterBindings.Size)
        Assert.Contains("Select Categories: All Parameters", Said)
        Assert.Equal(G2, doc.GetElement(New ElementId(21)).LookupParameter("Lamp Load").GUID.ToString())
        f.Close()
    End Sub

    <Fact> Public Sub SelectedParametersAreExportedToASharedParameterFile()
        Dim doc = Project()
        Dim f = FromSPFile(doc)
        ' While set, this path is typed by Answering into the export file dialog.
        Text = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".txt")
        Using Answering()
            Find(Of Button)(f, "ExportToFileButton").PerformClick()
        End Using
        Dim written = IO.File.ReadAllText(Text)
        ' Reset so that dialogs in later tests are closed rather than filled.
        Text = Nothing
        Assert.Contains(G1 & vbTab & "Circuit Note", written)
        Assert.Contains(G2 & vbTab & "Lamp Load" & vbTab & "INTEGER", written)
        f.Close()
    End Sub

    <Fact> Public Sub ATemplateIsSavedAndReadBack()
        Dim doc = Project()
        Dim f = FromSPFile(doc)
        ' The template name Lighting is typed into the name dialog.
        Text = "Lighting"
        Using Answering()
            Find(Of Button)(f, "SaveTemplateButton").PerformClick()
            Find(Of RadioButton)(f, "ScheduleTemplatesRadioButton").Checked = True
        End Using
        Text = Nothing
        ' A second form on the same document must list the template, so it was stored outside the
        ' first form.
        Dim g As New Revit.GARRILOR.PSched2(New ExternalCommandData(New UIApplication(doc.Application)))
        g.Show()
        Find(Of RadioButton)(g, "ScheduleTemplatesRadioButton").Checked = True
        Find(Of ListBox)(g, "ScheduleTypeListBox").SelectedItem = "Lighting"
        ' Column 0 holds the name and column 2 the GUID.
        Dim names = Find(Of DataGridView)(g, "SPListDataGrid").Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value) & "|" & CStr(r.Cells(2).Value))
        Assert.Equal({"Circuit Note|" & G1, "Lamp Load|" & G2}, names.ToArray())
        f.Close() : g.Close()
    End Sub
    Shared Function Column(f As Form, i As Integer) As String()
        ' Joins the name and column i with =, one string per row.
        Return Find(Of DataGridView)(f, "SPListDataGrid").Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value) & "=" & CStr(r.Cells(i).Value)).ToArray()
    End Function

    <Fact> Public Sub ParametersAreGatheredFromSelectedElementsWithFormulasAndValues()
        Dim doc = Project()
        Dim f As New Revit.GARRILOR.PSched2(New ExternalCommandData(New UIApplication(doc.Application)))
        f.Show()
        Find(Of TabControl)(f, "TabControl1").SelectedIndex = 0
        Find(Of RadioButton)(f, "CurrentDocumentRadioButton").Checked = True
        Find(Of RadioButton)(f, "SelectedElemsRadioButton").Checked = True
        Find(Of CheckBox)(f, "ExtractValuesCheckBox").Checked = True
        ' Values come from instance 20, the only one carrying the parameters: A1 and 60.
        Assert.Equal({"Circuit Note=A1", "Lamp Load=60"}, Column(f, 3))
        Find(Of CheckBox)(f, "ExtractFormulasCheckBox").Checked = True
        ' With formulas on, Lamp Load shows its family formula 30 * 2 and its value column turns
        ' empty; Circuit Note has no formula.
        Assert.Equal({"Circuit Note=", "Lamp Load=30 * 2"}, Column(f, 4))
        Assert.Equal({"Circuit Note=A1", "Lamp Load="}, Column(f, 3))
        Dim families = Find(Of ListBox)(f, "SelectedFamiliesListBox")
        families.SetSelected(families.FindString("Lamp"), False)   ' Downlight alone: no shared parameters
        Assert.Empty(Column(f, 0))
        Find(Of Button)(f, "SetSelectedFamiliesButton").PerformClick()
        ' Set Selected Families selects the instances of the families still chosen, which leaves
        ' only 21.
        Assert.Equal({21}, doc.SelectedIds.Select(Function(i) i.IntegerValue))
        f.Close()
    End Sub

    <Fact> Public Sub ParametersAreGatheredFromSchedulesAndTheirElementsSelected()
        Dim doc = Project()
        Dim f As New Revit.GARRILOR.PSched2(New ExternalCommandData(New UIApplication(doc.Application)))
        f.Show()
        ' Selection moves to level 2, so any later selection of fixtures can only come from the
        ' schedule.
        Call New UIApplication(doc.Application).ActiveUIDocument.Selection.SetElementIds({New ElementId(2)})
        Find(Of TabControl)(f, "TabControl1").SelectedIndex = 0
        Find(Of RadioButton)(f, "CurrentDocumentRadioButton").Checked = True
        Find(Of RadioButton)(f, "ScheduledParamsRadioButton").Checked = True
        ' Scheduled parameters are the schedule's fields 30 and 31; column 2 holds their GUIDs.
        Assert.Equal({"Circuit Note=" & G1, "Lamp Load=" & G2}, Column(f, 2))
        Find(Of Button)(f, "SetScheduledElementsButton").PerformClick()
        ' Both fixtures belong to the lighting schedule's category, so both end up selected.
        Assert.Equal({20, 21}, doc.SelectedIds.Select(Function(i) i.IntegerValue).OrderBy(Function(i) i))
        f.Close()
    End Sub

    <Fact> Public Sub CancelStopsAFolderRun()
        Dim folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        ' Forty small families make the run long enough for the cancel to land part-way through.
        For i = 1 To 40
            Call <model title="F.rfa" family="true"><element id="1" class="Family" name=<%= "F" & i %>><familyType name="T"/></element></model>.Save(Path.Combine(folder, "F" & i & ".rfa"))
        Next
        Dim f = FromSPFile(Project())
        Dim cancel = Find(Of Button)(f, "ProgressCancelButton")
        ' A 1 ms timer presses cancel as soon as the button becomes visible during the run.
        Dim clicker As New Timer With {.Interval = 1}
        AddHandler clicker.Tick, Sub() If cancel.Visible Then cancel.PerformClick()
        ' While set, a path inside the folder is typed by Answering into the folder dialog.
        Text = Path.Combine(folder, "x.rfa")
        ' Cleared so the Cancelled check sees only captions from this run.
        Said.Clear()
        Using Answering()
            clicker.Start()
            Find(Of Button)(f, "ProcessFolderOfFamiliesButton").PerformClick()
            ' The clicker is disposed once the click returns; Answering stops at End Using.
            clicker.Dispose()
        End Using
        Text = Nothing
        Assert.Contains("Cancelled", Said)
        ' Files that gained Circuit Note were processed before the cancel, and their count must
        ' fall between 1 and 39 of the 40.
        Dim done = Directory.GetFiles(folder).Count(Function(x) IO.File.ReadAllText(x).Contains("Circuit Note"))
        Assert.InRange(done, 1, 39)
        f.Close()
    End Sub
End Class
