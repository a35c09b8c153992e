' Tests the project setup form and its view, sheet and room tools in two ways. Some tests write a
' model with scripted dialog entries, run the command through the host, and assert the output
' lines and the rewritten file. Others load a generated model through Open, build the form, and
' reach its private control fields and handlers by reflection through Ctl and Run. Open's Closer
' timer closes each visible modal form every 200 ms, or hands it to Answer when that is set, and
' Dispose releases the timer.
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Xunit

' Project Setup from the host example: the link's rooms become spaces, title blocks come from the link.
Public Class ProjectSetupTests
    Implements IDisposable
    ''' <summary>
    ''' Shared, so every test in a run writes into one directory, and each file name inside carries
    ''' its own GUID.
    ''' </summary>
    Shared ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "ps-" & Guid.NewGuid().ToString("N"))

    <Fact> Public Sub LinkSetupCopiesTitleBlocksAndMakesNamedSpacesFromLinkedRooms()
        Directory.CreateDirectory(Dir)
        Dim arch = Path.Combine(Dir, "arch.xml")
        ' The linked model has room 101 Office at 5,5,0 with a box from 0 to 10 on each axis,
        ' project name Tower, and title block type E1 placed on sheet 50.
        Call <model title="Arch.rvt" path="C:\P\Arch.rvt">
                 <element id="2" class="Level" name="L1" category="OST_Levels" elevation="0"/>
                 <element id="20" class="Room" category="OST_Rooms" level="2" point="5,5,0"><box min="0,0,0" max="10,10,10"/>
                     <param name="Number" type="String" bip="ROOM_NUMBER" value="101"/><param name="Name" type="String" bip="ROOM_NAME" value="Office"/></element>
                 <element id="3" class="ProjectInfo" category="OST_ProjectInformation"><param name="Project Name" type="String" value="Tower"/></element>
                 <element id="40" class="Family" name="Arch TB"/>
                 <element id="41" class="FamilySymbol" name="E1" family="40" category="OST_TitleBlocks"/>
                 <element id="50" class="ViewSheet" name="S" category="OST_Sheets"/>
                 <element id="51" class="FamilyInstance" category="OST_TitleBlocks" type="41" owner="50"/>
             </model>.Save(arch)
        Dim host = Path.Combine(Dir, "host.xml")
        ' The host links it through type 40 with Room Bounding 0 and places the instance at 100
        ' along X. Each dialog element scripts one dialog in turn, and the empty ones carry no
        ' settings or button.
        Call <model title="Mech" path="C:\P\Mech.rvt">
                 <element id="2" class="Level" name="Level 1" category="OST_Levels" elevation="0"/>
                 <element id="3" class="ProjectInfo" category="OST_ProjectInformation"><param name="Project Name" type="String" value="Mech"/></element>
                 <element id="40" class="RevitLinkType" name="Arch.rvt" category="OST_RvtLinks" file="arch.xml">
                     <param name="Room Bounding" type="Integer" bip="WALL_ATTR_ROOM_BOUNDING" value="0"/></element>
                 <element id="41" class="RevitLinkInstance" name="Arch.rvt : 1" category="OST_RvtLinks" type="40" point="100,0,0"/>
                 <dialog/>
                 <dialog set="IsRoomBoundingComboBox=True" button="BatchCopyFromLinkedButton"/>
                 <dialog/>
                 <dialog set="CopyLinkedRoomsRadio=true" button="CreateSpacesButton"/>
                 <dialog/>
             </model>.Save(host)
        Dim lines = RevitHost.Host.Run(host, "2014AddIns.dll", "Revit.GARRILOR.CreateViewsAndSheets", "DLRUD")
        ' The copied title block arrives as a new FamilySymbol with id 42.
        Assert.Contains("added: FamilySymbol 42 ""E1""", lines)
        ' IsRoomBoundingComboBox=True changes the link type's Room Bounding from 0 to 1.
        Assert.Contains("changed: RevitLinkType 40 ""Arch.rvt"" parameter Room Bounding: 0 -> 1", lines)
        Dim space = XElement.Load(host).<element>.Single(Function(e) e.@class = "Space")
        Assert.Contains("changed: ProjectInfo 3 """" parameter Project Name: Mech -> Tower", lines)   ' replaced, not a second one
        Assert.Equal("Office", space.@name)
        ' The room point 5,5,0 moved by the instance's 100 along X gives the space point 105,5,0.
        Assert.Equal("105,5,0", space.@point)
        ' Refresh Space Names looks the space's host point up in the link moved by 100 feet.
        Dim again = XElement.Load(host)
        Dim name = Function(m As XElement) m.<element>.Single(Function(e) e.@class = "Space").<param>.Single(Function(p) p.@name = "Name")
        ' Both the Name param and the element name become X, so only the refresh from the linked
        ' room can bring back Office.
        name(again).@value = "X" : name(again).Parent.@name = "X"
        ' The first run's dialog entries are dropped, so the second run scripts only the refresh
        ' button.
        again.<dialog>.Remove()
        again.Add(<dialog/>, <dialog button="UpdateSpaceNamesButton"/>, <dialog/>)
        again.Save(host)
        RevitHost.Host.Run(host, "2014AddIns.dll", "Revit.GARRILOR.CreateViewsAndSheets", "DLRUD")
        Assert.Equal("Office", name(XElement.Load(host)).@value)
    End Sub

    ' A model with two levels, plan/ceiling/drafting view types and a title block; the form on it, dialogs closed as they come.
    Function Open(ByRef doc As Document, Optional more As String = "") As Revit.GARRILOR.ProjectSetup
        ' The document comes back through ByRef doc because the return value is the form. Each
        ' call writes a new model file with a fresh GUID name.
        Directory.CreateDirectory(Dir)
        Dim file = Path.Combine(Dir, Guid.NewGuid().ToString("N") & ".xml")
        ' Plan 10 on Level 1 is the active view with phase New. Levels sit at elevations 0 and 12,
        ' with floor, ceiling and drafting view family types and title block E1 of family TB, and
        ' more goes just before the closing tag.
        IO.File.WriteAllText(file, "<model title='Mech' activeView='10'><element id='8' class='Phase' name='New'/><element id='10' class='ViewPlan' name='Level 1' category='OST_Views' level='2' viewType='FloorPlan'><param name='Phase' type='ElementId' bip='VIEW_PHASE' value='8'/></element>" &
            "<element id='2' class='Level' name='Level 1' category='OST_Levels' elevation='0'/><element id='3' class='Level' name='Level 2' category='OST_Levels' elevation='12'/>" &
            "<element id='5' class='ViewFamilyType' name='FP' viewFamily='FloorPlan'/><element id='6' class='ViewFamilyType' name='CP' viewFamily='CeilingPlan'/><element id='7' class='ViewFamilyType' name='D' viewFamily='Drafting'/>" &
            "<element id='40' class='Family' name='TB'/><element id='41' class='FamilySymbol' name='E1' family='40' category='OST_TitleBlocks'/>" & more & "</model>")
        Dim app As New Autodesk.Revit.ApplicationServices.Application()
        doc = StandIn.ModelFile.Load(file, app)
        ' Created once per test instance, so a second Open in the same test reuses it. It reads
        ' Answer on every tick, so a test can swap the answer between steps.
        If Closer Is Nothing Then
            Closer = New Timer With {.Interval = 200}
            ' ToList takes a snapshot of the open forms before any of them is closed.
            AddHandler Closer.Tick, Sub() Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal AndAlso x.Visible).ToList().ForEach(Sub(d) If Answer Is Nothing Then d.Close() Else Answer(d))
            Closer.Start()
        End If
        Return New Revit.GARRILOR.ProjectSetup(New ExternalCommandData(New UIApplication(app)))
    End Function
    ''' <summary>
    ''' An instance field, and xUnit builds a new class instance for each test, so each test gets
    ''' its own timer, released in Dispose.
    ''' </summary>
    Dim Closer As Timer
    Dim Answer As Action(Of Form)   ' when set, it answers each dialog instead of closing it
    ' Presses the dialog's button of that text (Mono's message boxes included), else closes it.
    Shared Sub Press(d As Form, text As String)
        ' Only the dialog's direct child buttons are searched, and the & mnemonic marker is
        ' removed before comparing.
        Dim b = d.Controls.OfType(Of Button)().FirstOrDefault(Function(x) x.Text.Replace("&", "") = text)
        If b Is Nothing Then d.Close() Else b.PerformClick()
    End Sub
    ''' <summary>
    ''' Disposing the WinForms timer stops its ticks, so no leftover timer closes dialogs after the
    ''' test.
    ''' </summary>
    Sub Dispose() Implements IDisposable.Dispose
        If Closer IsNot Nothing Then Closer.Dispose()
    End Sub
    ''' <summary>
    ''' Reads the private instance field named _ plus the control name. It returns Object, so
    ''' callers use late binding for Checked, Rows or Text.
    ''' </summary>
    Shared Function Ctl(f As Object, name As String) As Object
        Return f.GetType().GetField("_" & name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
    End Function
    ''' <summary>
    ''' The argument list is chosen by parameter count: none for 0, False for 1, and Nothing with
    ''' EventArgs.Empty for 2, as event handlers take. For example, Button9_Click has two parameters
    ''' and gets (Nothing, EventArgs.Empty). A method with three or more parameters makes the array
    ''' index throw.
    ''' </summary>
    Shared Sub Run(f As Object, name As String)
        Dim m = f.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance)
        m.Invoke(f, New Object()() {Nothing, New Object() {False}, New Object() {Nothing, EventArgs.Empty}}(m.GetParameters().Length))
    End Sub
    ''' <summary>
    ''' Names of every element of exactly class t, in collector order, so callers sort before
    ''' comparing sequences.
    ''' </summary>
    Shared Function Named(doc As Document, t As Type) As List(Of String)
        Return New FilteredElementCollector(doc).OfClass(t).ToElements().Select(Function(e) e.Name).ToList()
    End Function

    <Fact> Public Sub TemplateAndLevelMapperMakeSheetsAndViewsPlacedOnThem()
        Dim doc As Document = Nothing
        Dim f = Open(doc)
        Run(f, "InitializeSheetAndViewTemplateGridsIfNotSet")   ' as the CREATE SHEETS tab does: the template workbook is written and read
        Ctl(f, "LinkSheetListRadioButton").Checked = True
        Ctl(f, "PlaceViewOnSheetCheckBox").Checked = True
        Run(f, "CreateViewsSheetsButton_Click")
        Run(f, "Button9_Click")
        Dim sheets = New FilteredElementCollector(doc).OfClass(GetType(ViewSheet)).Cast(Of ViewSheet)().ToList()
        ' Three sheets are expected, compared after sorting, where M001 comes before M11 and M12.
        Assert.Equal({"M001", "M11", "M12"}, sheets.Select(Function(s) s.SheetNumber).OrderBy(Function(s) s))
        Assert.Contains("LEVEL 2 - MECHANICAL PLAN", sheets.Select(Function(s) s.Name))
        Assert.Contains("Level 2 - MECHANICAL CEILING", Named(doc, GetType(ViewPlan)))
        Assert.Contains("MECHANICAL LEGEND", Named(doc, GetType(ViewDrafting)))
        Dim m12 = sheets.Single(Function(s) s.SheetNumber = "M12")
        ' Single throws unless M12 has exactly one viewport, and that viewport must show the Level
        ' 2 plan.
        Assert.Equal("Level 2 - MECHANICAL PLAN", doc.GetElement(CType(doc.GetElement(m12.GetAllViewports().Single()), Viewport).ViewId).Name)
    End Sub

    <Fact> Public Sub ManageSheetsApplyRenamesTheSheet()
        Dim doc As Document = Nothing
        ' Sheet 60 is the model's only sheet, so it fills row 0, and column 2 is the name the
        ' assert reads back.
        Dim f = Open(doc, "<element id='60' class='ViewSheet' name='OLD' category='OST_Sheets' number='M1'/>")
        Run(f, "RefreshCurrentSheetsLists")
        Ctl(f, "ManageSheetsDataGridView").Rows(0).Cells(2).Value = "NEW"
        Run(f, "ManageSheetsApplyChangesButton_Click")
        Assert.Equal("NEW", doc.GetElement(New ElementId(60)).Name)
    End Sub

    ''' <summary>
    ''' Floor plan 11 named P on level 2, whose View Name param also reads P.
    ''' </summary>
    Const Plan = "<element id='11' class='ViewPlan' name='P' category='OST_Views' level='2' viewType='FloorPlan'><param name='View Name' type='String' bip='VIEW_NAME' value='P'/></element>"

    <Fact> Public Sub ManageViewsApplyRenamesThenDuplicateAndDelete()
        Dim doc As Document = Nothing
        Dim f = Open(doc, Plan)
        Run(f, "RefreshProjectViewsLists")
        Dim g As DataGridView = Ctl(f, "ManageViewsDataGridView")
        ' Column 1 of the views grid holds the view name, so the P row is found by text.
        Dim row = g.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(1).Value) = "P")
        row.Cells(1).Value = "Q"
        Run(f, "ManageViewsApplyChangesButton_Click")
        Assert.Equal("Q", doc.GetElement(New ElementId(11)).Name)
        ' The duplicate step shows a dialog, and Answer presses its Duplicate button where Closer
        ' alone would just close it.
        Answer = Sub(d) Press(d, "Duplicate")
        g.ClearSelection()
        g.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(1).Value) = "Q").Cells(1).Selected = True
        Run(f, "ManageViewsDuplicateButton_Click")
        Assert.Contains("Q_Copy", Named(doc, GetType(ViewPlan)))
        ' Deleting asks for confirmation, which is answered Yes.
        Answer = Sub(d) Press(d, "Yes")
        g.ClearSelection()
        g.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(1).Value) = "Q").Cells(1).Selected = True
        Run(f, "ManageViewsDeleteButton_Click")
        ' Q is gone while its copy and the original Level 1 plan stay.
        Assert.Equal({"Level 1", "Q_Copy"}, Named(doc, GetType(ViewPlan)).OrderBy(Function(n) n))
    End Sub

    <Fact> Public Sub ManageViewsAppliesTemplateAndSheetsConvertPlaceholder()
        Dim doc As Document = Nothing
        ' Element 12 is the view template T with scale 96.
        Dim f = Open(doc, Plan & "<element id='12' class='ViewPlan' name='T' category='OST_Views' template='true' scale='96'/>")
        Run(f, "RefreshProjectViewsLists")
        Dim g As DataGridView = Ctl(f, "ManageViewsDataGridView")
        g.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(1).Value) = "P").Cells(1).Selected = True
        ' Picks T in the template selector and confirms, and closes any other dialog.
        Answer = Sub(d)
                     Dim t = TryCast(d, Revit.GARRILOR.ViewTemplateSelectorForm)
                     If t IsNot Nothing Then t.ViewTemplateListBox.SelectedItem = "T" : t.OKButton.PerformClick() Else d.Close()
                 End Sub
        Run(f, "ManageViewsApplyTemplateButton_Click")
        ' Applying T carries its scale 96 over to plan 11.
        Assert.Equal(96, CType(doc.GetElement(New ElementId(11)), ViewPlan).Scale)
        ' The placeholder is made through the API inside a transaction, and as the only sheet it
        ' fills row 0 below.
        Dim t2 As New Transaction(doc, "p") : t2.Start() : Dim ph = ViewSheet.CreatePlaceholder(doc) : t2.Commit()
        Run(f, "RefreshCurrentSheetsLists")
        Ctl(f, "ManageSheetsDataGridView").Rows(0).Cells(1).Selected = True
        Run(f, "ManageSheetsConvertPlaceholderButton_Click")
        Assert.False(ph.IsPlaceholder)
        Ctl(f, "ManageSheetsDataGridView").Rows(0).Cells(4).Value = "False"   ' Appears In Sheet List
        Run(f, "ManageSheetsApplyChangesButton_Click")
        ' Clearing Appears In Sheet List leaves SHEET_SCHEDULED at 0.
        Assert.Equal(0, ph.Parameter(BuiltInParameter.SHEET_SCHEDULED).AsInteger())
    End Sub

    ' Through the host as a user runs it: the grids are shown, so their CellEnter edits run while they are filled.
    Function Host(dialogs As XElement()) As String
        ' Unlike Open, this model gives view 10 a Scope Box param of -1, adds scope boxes North
        ' and South, and puts an empty dialog entry ahead of the given ones.
        Directory.CreateDirectory(Dir)
        Dim file = Path.Combine(Dir, Guid.NewGuid().ToString("N") & ".xml")
        Call <model title="Mech" activeView="10"><element id="8" class="Phase" name="New"/>
                 <element id="2" class="Level" name="Level 1" category="OST_Levels" elevation="0"/>
                 <element id="10" class="ViewPlan" name="Level 1" category="OST_Views" level="2" viewType="FloorPlan"><param name="Phase" type="ElementId" bip="VIEW_PHASE" value="8"/>
                     <param name="Scope Box" type="ElementId" bip="VIEWER_VOLUME_OF_INTEREST_CROP" value="-1"/></element>
                 <element id="5" class="ViewFamilyType" name="FP" viewFamily="FloorPlan"/><element id="6" class="ViewFamilyType" name="CP" viewFamily="CeilingPlan"/>
                 <element id="7" class="ViewFamilyType" name="D" viewFamily="Drafting"/><element id="40" class="Family" name="TB"/><element id="41" class="FamilySymbol" name="E1" family="40" category="OST_TitleBlocks"/>
                 <element id="30" class="Element" name="North" category="OST_VolumeOfInterest"/><element id="31" class="Element" name="South" category="OST_VolumeOfInterest"/>
                 <dialog/><%= dialogs %>
             </model>.Save(file)
        ' The lines are joined with line feeds so asserts can match across consecutive output
        ' lines.
        Return String.Join(vbLf, RevitHost.Host.Run(file, "2014AddIns.dll", "Revit.GARRILOR.CreateViewsAndSheets", "DLRUD"))
    End Function

    <Fact> Public Sub CreateViewsFromReloadedTemplateMakesItsFirstRows()
        ' Reload runs on TabPage3 with the link-views list chosen, the next entry is empty, and
        ' Button9 then creates the views.
        Dim lines = Host({<dialog set="TabControl1=TabPage3;LinkViewsListRadioButton=true" button="ReloadViewsTemplateFromExcelButton"/>, <dialog/>, <dialog button="Button9"/>})
        Assert.Matches("view made: ViewDrafting \d+ ""MECHANICAL LEGEND""", lines)   ' the per-project template's first row
        Assert.Contains("""Level 1 - MECHANICAL PLAN""", lines)   ' the per-level template's first row
        ' No view may be named Level 1 - with nothing after the dash.
        Assert.DoesNotContain("""Level 1 - """, lines)
    End Sub

    <Fact> Public Sub DependentViewsFromTickedScopeBoxes()
        ' The value North|South ticks both scope boxes in the checked list.
        Dim lines = Host({<dialog set="TabControl1=TabPage4;CreateDependentsFromScopeRadioButton=true;ProjectScopeBoxesCheckedListBox=North|South" button="CreateDependentsFromScopeBoxButton"/>})
        ' The two dependents of Level 1 appear on consecutive lines, North before South.
        Assert.Contains("view made: ViewPlan 42 ""Level 1 - North""" & vbLf & "view made: ViewPlan 43 ""Level 1 - South""", lines)
    End Sub

    <Fact> Public Sub DependentViewsRemoved()
        Dim doc As Document = Nothing
        ' Plan 12 is a dependent of 11 through primary='11'.
        Dim f = Open(doc, Plan & "<element id='12' class='ViewPlan' name='P - North' category='OST_Views' level='2' viewType='FloorPlan' primary='11'/>")
        Run(f, "RefreshProjectViewsLists")
        Dim g As DataGridView = Ctl(f, "SelectParentViewsDataGridView")
        g.ClearSelection()
        ' Column 0 of the parent grid holds the view name, and P's whole row is selected.
        g.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(0).Value) = "P").Selected = True
        Run(f, "RemoveDependentsButton_Click")
        ' Only the dependent P - North is removed, and both parents stay.
        Assert.Equal({"Level 1", "P"}, Named(doc, GetType(ViewPlan)).OrderBy(Function(n) n))
    End Sub

    <Fact> Public Sub UnplacedRoomsThroughExcelAreCreated()
        Dim doc As Document = Nothing
        Dim f = Open(doc)
        Dim g As DataGridView = Ctl(f, "UnplacedRoomsDataGrid")
        ' Two unplaced rooms are entered in the grid, then written to the workbook by the Excel
        ' button.
        g.Rows.Add("101", "Lobby")
        g.Rows.Add("102", "Office")
        Run(f, "EditRoomsInExcelButton_Click")
        ' The workbook is opened through Excel COM interop, so this test needs Excel installed.
        Dim xl As New Microsoft.Office.Interop.Excel.Application()
        Dim wb = xl.Workbooks.Open(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "RFTools Files", "RoomsToCreate.xlsx"))
        ' B3 is taken as the second room's name cell, so 102 becomes Corridor.
        wb.Worksheets(1).Range("B3").Value = "Corridor"
        wb.Save() : wb.Close()
        ' The grid is cleared so the rooms created can come only from the reloaded workbook.
        g.Rows.Clear()
        Run(f, "ReloadRoomsFromExcelButton_Click")
        Run(f, "CreateUnplacedRoomsButton_Click")
        Dim rooms = New FilteredElementCollector(doc).OfClass(GetType(Autodesk.Revit.DB.Architecture.Room)).Cast(Of Autodesk.Revit.DB.Architecture.Room)()
        Assert.Equal({"101 Lobby", "102 Corridor"}, rooms.Select(Function(r) r.Number & " " & r.Name).OrderBy(Function(n) n))
    End Sub

    ' The older editor, made as its button does but not shown: its Load opens Excel through a COM class id, which aborts mono.
    <Fact> Public Sub OlderEditorCreatesSheetsAndViewsFromItsLists()
        Dim doc As Document = Nothing
        ' Open is called only to build the model and start Closer; its form is discarded.
        Open(doc)
        Dim f As New Revit.GARRILOR.ViewAndSheetCreatorWEditor(New ExternalCommandData(New UIApplication(doc.Application)))
        Run(f, "SetupLevelMapper")
        Ctl(f, "TitleBlockComboBox").Text = "TB: E1"
        Ctl(f, "CreateSheetsCheckBox").Checked = True
        Ctl(f, "CreateViewsCheckBox").Checked = True
        CType(Ctl(f, "SheetsToCreateDataGrid"), DataGridView).Rows.Add("M2", "LEVEL 2 PLAN")
        ' The row's first, second, eighth and ninth cells give the name L2 CEILING, Level 2,
        ' Ceiling and the sheet M2 added above.
        CType(Ctl(f, "ViewsToCreateDataGrid"), DataGridView).Rows.Add("L2 CEILING", "Level 2", "", "", "", "", "", "Ceiling", "M2")
        Run(f, "CreateViewsSheetsButton_Click")
        Assert.Equal("LEVEL 2 PLAN", New FilteredElementCollector(doc).OfClass(GetType(ViewSheet)).Cast(Of ViewSheet)().Single(Function(v) v.SheetNumber = "M2").Name)
        Assert.Contains("L2 CEILING", Named(doc, GetType(ViewPlan)))
    End Sub

    <Fact> Public Sub ManageSheetsFindReplaceThenApplyRenames()
        Dim doc As Document = Nothing
        Dim f = Open(doc, "<element id='60' class='ViewSheet' name='FLOOR 1 PLAN' category='OST_Sheets' number='M1'/>")
        Run(f, "RefreshCurrentSheetsLists")
        ' The replace acts on the selected name cell. floor matches FLOOR ignoring case, so FLOOR
        ' 1 PLAN becomes Level 1 PLAN once applied.
        Ctl(f, "ManageSheetsDataGridView").Rows(0).Cells(1).Selected = True
        Ctl(f, "ManageSheetsFindTextBox").Text = "floor"
        Ctl(f, "ManageSheetsReplaceTextBox").Text = "Level"
        Run(f, "ManageSheetsReplaceButton_Click")
        Run(f, "ManageSheetsApplyChangesButton_Click")
        Assert.Equal("Level 1 PLAN", doc.GetElement(New ElementId(60)).Name)
    End Sub

    <Fact> Public Sub ManageViewsTagsHostRoomsInSelectedView()
        Dim doc As Document = Nothing
        ' Adds room 20 at 5,6,0 on level 2 and the room tag type 43 of family RT.
        Dim f = Open(doc, Plan & "<element id='20' class='Room' category='OST_Rooms' level='2' point='5,6,0'/>" &
                     "<element id='42' class='Family' name='RT'/><element id='43' class='FamilySymbol' name='Std' family='42' category='OST_RoomTags'/>")
        Run(f, "RefreshProjectViewsLists")
        CType(Ctl(f, "ManageViewsDataGridView"), DataGridView).Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(1).Value) = "P").Cells(1).Selected = True
        Answer = Sub(d)
                     ' The tag options dialog is set to tag host rooms and confirmed, and any
                     ' other dialog is closed.
                     If TypeOf d Is Revit.GARRILOR.RoomTagOptions Then Ctl(d, "TagHostRoomsRadioButton").Checked = True : Ctl(d, "OKButton").PerformClick() Else d.Close()
                 End Sub
        Run(f, "ManageViewsTagRoomsButton_Click")
        Dim tag = New FilteredElementCollector(doc).OfClass(GetType(Autodesk.Revit.DB.Architecture.RoomTag)).Cast(Of Autodesk.Revit.DB.Architecture.RoomTag)().Single()
        ' The tag must sit in view 11, tag room 20 and use type 43.
        Assert.Equal(11, tag.OwnerViewId.IntegerValue)
        Assert.Equal(20, tag.Room.Id.IntegerValue)
        Assert.Equal(43, tag.GetTypeId().IntegerValue)
    End Sub

    <Fact> Public Sub ManageViewsExcelRoundTripThenApplyRenames()
        Dim doc As Document = Nothing
        Dim f = Open(doc, Plan)
        Run(f, "RefreshProjectViewsLists")
        Run(f, "ManageViewsEditInExcelButton_Click")
        ' The form keeps its open workbook in the private field mExcelWorkbook, so the test edits
        ' that same workbook instead of opening the file again.
        Dim wb = CType(f.GetType().GetField("mExcelWorkbook", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), Microsoft.Office.Interop.Excel.Workbook)
        Dim ws = wb.Worksheets(1)
        Dim r = 2
        ' Rows are scanned from 2 until column A holds view id 11.
        While CStr(ws.Range("A" & r).Value) <> "11" : r += 1 : End While
        Assert.Equal("P", CStr(ws.Range("B" & r).Value))
        ws.Range("B" & r).Value = "P2"   ' as the user edits and saves the open workbook
        wb.Save()
        ' The reload reads the saved workbook back into the grid before the changes are applied.
        Run(f, "ManageViewsReloadExcelButton_Click")
        Run(f, "ManageViewsApplyChangesButton_Click")
        Assert.Equal("P2", doc.GetElement(New ElementId(11)).Name)
    End Sub

End Class
