' Tests that run 2014AddIns commands through the host example on XML model files and check the
' model, files and registry values the commands leave behind. Plan writes a two-level model; Run
' saves it under a per-command name, runs the named class with an optional message, and reloads
' the saved model into Saved. Box then reads a view's section box from Saved. The GeneralTools
' tests instead load the model in-process with Load and call its methods directly.
Imports System.IO
Imports System.Xml.Linq
Imports Autodesk.Revit.DB
Imports Microsoft.Win32
Imports Xunit

' The 2014AddIns (001) jobs, each run from the host example on a model file written here, and the
' GeneralTools rules they rest on.
Public Class AddInsTests
    ''' <summary>
    ''' A Shared, unique temp folder, so all tests in the class share it. The model path points
    ''' here, so files the commands name after the model also land here.
    ''' </summary>
    Shared ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "addins-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' This is the real user profile: the keynote-editor and Revit.ini tests overwrite files under
    ''' it.
    ''' </summary>
    Shared ReadOnly AppData As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
    ''' <summary>
    ''' xUnit makes a new instance for each test, so Saved only ever holds the current test's
    ''' result.
    ''' </summary>
    Dim Saved As XElement

    ' Two levels (0 and 12 ft), their plans (Level 1 active), a 3D view type, a wall and a desk.
    Shared Function Plan(Optional active As Integer = 10, Optional selection As String = Nothing, Optional extra As Object = Nothing) As XElement
        ' In VB XML literals an attribute whose value is Nothing is left out, so a default run has
        ' no selection. Also, the wall spans x 0..40 and the desk stands at (10,20), which is
        ' where the expected boxes come from.
        Return <model title="Tower" path=<%= Path.Combine(Dir, "Tower.rvt") %> activeView=<%= active %> selection=<%= selection %>>
                   <element id="1" class="ProjectInfo" category="OST_ProjectInformation" units="DUT_MILLIMETERS"/>
                   <element id="2" class="Level" name="Level 1" category="OST_Levels" elevation="0"/>
                   <element id="3" class="Level" name="Level 2" category="OST_Levels" elevation="12"/>
                   <element id="4" class="ElementType" name="Level Head" category="OST_Levels"/>
                   <element id="5" class="ViewFamilyType" name="3D View" viewFamily="ThreeDimensional"/>
                   <element id="10" class="ViewPlan" name="Level 1" category="OST_Views" viewType="FloorPlan" level="2"/>
                   <element id="11" class="ViewPlan" name="Level 2" category="OST_Views" viewType="FloorPlan" level="3"/>
                   <element id="12" class="View3D" name="{3D}" category="OST_Views" viewType="ThreeD"/>
                   <element id="20" class="Wall" name="Basic Wall" category="OST_Walls" level="2" curve="0,0,0 40,0,0"/>
                   <element id="40" class="Family" name="Desk"/>
                   <element id="41" class="FamilySymbol" name="1500x750" family="40" category="OST_Furniture"><param name="Width" type="Double" value="5"/></element>
                   <element id="42" class="FamilySymbol" name="1800x900" family="40" category="OST_Furniture"/>
                   <element id="21" class="FamilyInstance" name="1500x750" category="OST_Furniture" type="41" level="2" point="10,20,0">
                       <param name="Offset" type="Double" value="1.5"/><param name="Comments" type="String" value="near window"/>
                   </element>
                   <%= extra %>
               </model>
    End Function

    Function Run(model As XElement, cls As String, Optional message As String = "") As List(Of String)
        Directory.CreateDirectory(Dir)
        ' The command name and message together form the file name, so variants of one command
        ' never overwrite each other's model.
        Dim file = Path.Combine(Dir, cls & message & ".xml")
        model.Save(file)
        Dim lines = RevitHost.Host.Run(file, "2014AddIns.dll", "Revit.GARRILOR." & cls, message)
        ' The host writes the changed model back into the same file, and that is what Box reads.
        Saved = XElement.Load(file)
        Return lines
    End Function

    Function Box(viewName As String) As String
        ' SingleOrDefault throws if two names share the prefix. A missing view returns Nothing,
        ' which the LevelOnly test relies on.
        Dim v = Saved.<element>.SingleOrDefault(Function(e) If(e.@name, "").StartsWith(viewName))
        If v Is Nothing Then Return Nothing
        Return v.<sectionBox>.@min & " " & v.<sectionBox>.@max
    End Function

    <Fact> Public Sub AllLevelsMakesAViewPerLevelAroundTheActiveViewsElements()
        Run(Plan(), "Create3DViews")
        ' The element extents x 0..40 and y 0..20 are padded by 10, giving -10..50 and -10..30.
        ' The height runs from the level to the next one, 0..12; Level 2 has no next level and
        ' takes 12 more, so 12..24.
        Assert.Equal("-10,-10,0 50,30,12", Box("Level 1_Section Box_"))
        Assert.Equal("-10,-10,12 50,30,24", Box("Level 2_Section Box_"))
    End Sub

    <Fact> Public Sub AllLevelsTakesALinkedModelsExtents()
        Run(Plan(extra:=<element id="50" class="RevitLinkInstance" name="Site.rvt" category="OST_RvtLinks" point="0,0,0"><box min="-5,-6,0" max="70,80,30"/></element>), "Create3DViews")
        ' The link's box (-5..70, -6..80) replaces the padded element extents instead of joining
        ' them, while the top still stops at the next level, 12 rather than 30.
        Assert.Equal("-5,-6,0 70,80,12", Box("Level 1_Section Box_"))
    End Sub

    <Fact> Public Sub CurrentLevelEndsHalfAFootBelowTheNextLevel()
        Run(Plan(), "Create3DViews", "LevelOnly")
        ' The top is 12 - 0.5 = 11.5, and only the active level gets a view.
        Assert.Equal("-10,-10,0 50,30,11.5", Box("Level 1_Section Box_"))
        Assert.Null(Box("Level 2_"))
    End Sub

    <Fact> Public Sub CurrentLevelCeilingStartsSevenAndAHalfFeetUp()
        Run(Plan(), "Create3DViews", "Ceiling")
        ' The bottom is 0 + 7.5.
        Assert.Equal("-10,-10,7.5 50,30,11.5", Box("Level 1_RCP Section Box_"))
    End Sub

    <Fact> Public Sub SelectedItemsBoxesTheSelection()
        Run(Plan(selection:="20 21"), "Create3DViews", "SelectedItems")
        ' The selection box is not padded: x runs 0..40 from the wall, y runs 0..20 up to the
        ' desk, and z stays 0.
        Assert.Equal("0,0,0 40,20,0", Box("Custom_Section Box_"))
    End Sub

    <Fact> Public Sub DrawBoxTakesThePickedBoxAndTheLevelsHeight()
        Run(Plan(extra:=<pick kind="box" min="5,5,0" max="25,15,0"/>), "Create3DViews", "DrawBox")
        ' The picked rectangle gives x and y, and Level 1's 0..12 gives the height.
        Assert.Equal("5,5,0 25,15,12", Box("Custom_Section Box_"))
    End Sub

    <Fact> Public Sub ThreeDSectionsRefuseA3DView()
        ' View 12 is the {3D} view.
        Dim lines = Run(Plan(active:=12), "Create3DViews")
        Assert.Contains(lines, Function(l) l.Contains("Please activate a floor plan view"))
        Assert.Contains("model unchanged", lines)
    End Sub

    <Fact> Public Sub ZoomSelectionShowsTheSelectedElements()
        Assert.Contains("view zoomed to: 20 21", Run(Plan(selection:="20 21"), "ShowSelection"))
    End Sub

    <Fact> Public Sub OpenCadLinkStartsTheLinkedFile()
        Directory.CreateDirectory(Dir)
        Dim dwg = Path.Combine(Dir, "Site.dwg"), started = Path.Combine(Dir, "started")
        ' The "drawing" is a shell script, so starting the linked file runs it and it creates the
        ' marker file.
        File.WriteAllText(dwg, "#!/bin/sh" & vbLf & "touch '" & started & "'" & vbLf)
        Diagnostics.Process.Start("chmod", "+x " & dwg).WaitForExit()
        Dim cad = {<element id="30" class="CADLinkType" name="Site.dwg" path=<%= dwg %>/>,
                   <element id="31" class="ImportInstance" category="Site.dwg" type="30" point="0,0,0"/>}
        ' With nothing selected the command only prompts, so no process is started.
        Assert.Contains(Run(Plan(extra:=cad), "OpenSelectedLink"), Function(l) l.Contains("Select a linked AutoCAD element first"))
        Run(Plan(selection:="31", extra:=cad), "OpenSelectedLink")
        ' The process is started asynchronously, so the test polls for up to 50 × 100 ms = 5 s.
        For i = 1 To 50
            If File.Exists(started) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.True(File.Exists(started))
    End Sub

    <Fact> Public Sub ProjectFolderStartsExplorerOnTheModelsFolder()
        ' explorer.exe is not here: the Shell call's own "file not found".
        Assert.Contains(Run(Plan(), "OpenProjectFolder"), Function(l) l.StartsWith("Result: Failed") And l.Contains("FileNotFound"))
    End Sub

    Shared Function Keynotes() As String
        Dim f = Path.Combine(Dir, "Revit_Keynotes_Tower.txt")
        Dim text = File.ReadAllText(f)
        ' A first byte of 0xFF is the start of the UTF-16 little-endian byte-order mark. The file
        ' is deleted so the next test sees only what it wrote.
        Assert.Equal(&HFF, File.ReadAllBytes(f)(0)) ' UTF-16
        File.Delete(f)
        Return text
    End Function

    <Fact> Public Sub RefreshKeynoteDbSeedsTheKeynoteFileFromTheResource()
        Run(Plan(), "RefreshKeynoteDB")
        Assert.StartsWith("Division 01" & vbTab & "General Requirements", Keynotes())
    End Sub

    <Fact> Public Sub EditKeynotesPointsKeynoteManagerAtTheKeynoteFile()
        Dim ini = Path.Combine(AppData, "Keynote Manager", "Keynote Manager.ini")
        Directory.CreateDirectory(Path.GetDirectoryName(ini))
        ' The old LastUsed value must be replaced by the keynote file's full path, and the section
        ' line must be kept.
        File.WriteAllLines(ini, {"[Settings]", "LastUsed=old.txt"})
        Dim lines = Run(Plan(), "EditKeynotes")
        Assert.Contains("Division 01", Keynotes())
        Assert.Equal({"[Settings]", "LastUsed=" & Path.Combine(Dir, "Revit_Keynotes_Tower.txt")}, File.ReadAllLines(ini))
        Assert.Contains(lines, Function(l) l.Contains("Error: File not found."))
    End Sub

    Shared Function VbaWarnings(version As String, Optional clear As Boolean = False) As Object
        ' CreateSubKey opens the key or creates it. DeleteValue with False does not throw when the
        ' value is absent, and GetValue returns Nothing for an absent value.
        Dim key = Registry.CurrentUser.CreateSubKey("Software\Microsoft\Office\" & version & "\Access\Security")
        If clear Then key.DeleteValue("VBAWarnings", False)
        Return key.GetValue("VBAWarnings")
    End Function

    <Fact> Public Sub ReferenceDbClearsAccessWarningsThenLooksForTheDatabase()
        ' Each version's value is cleared first, so the 1 read afterwards can only have come from
        ' the command.
        Dim cleared = From v In {"12.0", "14.0", "15.0"} Select VbaWarnings(v, True)
        Assert.Equal({Nothing, Nothing, Nothing}, cleared.ToArray())
        Assert.Contains(Run(Plan(), "ReferenceDB"), Function(l) l.Contains("Could not find the reference database"))
        Assert.Equal(New Object() {1, 1, 1}, {VbaWarnings("12.0"), VbaWarnings("14.0"), VbaWarnings("15.0")})
    End Sub

    <Fact> Public Sub UpdateTrainingLooksForTheSurveyOnTheNetwork()
        Assert.Null(VbaWarnings("12.0", True))
        Assert.Contains(Run(Plan(), "TrainingSurvey"), Function(l) l.Contains("Unable to connect to network survey."))
        Assert.Equal(1, VbaWarnings("12.0"))
    End Sub

    <Fact> Public Sub SetRevitIniValuesWritesTheOfficeValuesIntoRevitIni()
        Dim ini = Path.Combine(AppData, "Autodesk", "Revit", "Autodesk Revit 2014", "Revit.ini")
        Directory.CreateDirectory(Path.GetDirectoryName(ini))
        ' The existing key is emptied in place, other keys keep their order, and missing keys are
        ' appended at the end.
        File.WriteAllLines(ini, {"[Directories]", "LookupTableLocation=C:\old", "Other=1"})
        Run(Plan(), "SetRevitIniValues")
        ' The office ini (a network share) is not here, so the keys take its empty values.
        Assert.Equal({"[Directories]", "LookupTableLocation=", "Other=1", "DataLibraryLocations=", "ImportLineweightsNameDWG="}, File.ReadAllLines(ini))
    End Sub

    Shared Function Load(Optional units As String = "DUT_MILLIMETERS") As Document
        Directory.CreateDirectory(Dir)
        Dim file = Path.Combine(Dir, "tools.xml")
        Dim m = Plan()
        ' Only the first element, ProjectInfo, carries the project units.
        m.<element>.First().@units = units
        m.Save(file)
        ' This loads the model into a Document within the test process, without the host, so
        ' GeneralTools can be called directly.
        Return StandIn.ModelFile.Load(file, New Autodesk.Revit.ApplicationServices.Application())
    End Function

    <Fact> Public Sub GeneralToolsLooksUpPropertiesAndParametersByName()
        Dim doc = Load(), desk = doc.GetElement(New ElementId(21)), g As New Revit.GARRILOR.GeneralTools
        Dim values = From k In {"type", "Family", "family and type", "category", "[category]->family-type", "comments", "Width", "elementid"}
                     Select g.GetParameterOrPropertyValue(desk, k, doc, "Either")
        ' "Either" also searches the type, which is where Width sits: 5 ft × 304.8 = 1524 mm.
        ' "comments" matches Comments regardless of case.
        Assert.Equal({"1500x750", "Desk", "Desk: 1500x750", "Furniture", "[Furniture]->Desk: 1500x750", "near window", "1524", "21"}, values)
    End Sub

    <Fact> Public Sub GeneralToolsConvertsFeetToAndFromProjectUnits()
        Dim doc = Load(), desk = doc.GetElement(New ElementId(21)), g As New Revit.GARRILOR.GeneralTools
        ' 1.5 ft × 304.8 = 457.2 mm; location.x is 10 ft, which is 3048 mm.
        Assert.Equal("457.2", g.GetParameterOrPropertyValue(desk, "Offset", doc, "Instance"))
        Assert.Equal("3048", g.GetParameterOrPropertyValue(desk, "location.x", doc, "Instance"))
        Using t As New Transaction(doc, "write")
            t.Start()
            ' An empty string means the write succeeded; 609.6 mm / 304.8 = 2.0 ft internally.
            Assert.Equal("", g.WriteElementParameters(desk, "Instance", True, "Offset", "609.6", t, doc))
            Assert.Equal(2.0, desk.get_Parameter("Offset").AsDouble(), 9)
            t.Commit()
        End Using
        doc = Load("DUT_DECIMAL_FEET")
        ' In decimal feet the internal value comes back unchanged.
        Assert.Equal("10", g.GetParameterOrPropertyValue(doc.GetElement(New ElementId(21)), "location.x", doc, "Instance"))
    End Sub

    <Fact> Public Sub GeneralToolsGetElementSetFromCategoryLeavesTypesOut()
        Dim doc = Load()
        Dim names = From e As Element In New Revit.GARRILOR.GeneralTools().GetElementSetFromCategory(doc, BuiltInCategory.OST_Levels) Select e.Name
        ' The ElementType "Level Head" (id 4) has the same category but is left out.
        Assert.Equal({"Level 1", "Level 2"}, names)
    End Sub
End Class
