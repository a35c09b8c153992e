' Tests the PLink parameter linker in two ways. In one, the host runs Revit.GARRILOR.PLinker with
' message RFProjects on a saved model carrying scripted picks and dialog answers. In the other,
' the PLink form is built directly on a loaded Document and its private handlers are invoked by
' reflection. Model writes Arch.xml, Host.xml and the maps file into the instance's temp folder;
' the maps file always begins with the two ParameterMap lines of set Default, followed by the
' caller's text. Open sets Doc, which SetValue and the form assertions then use, so Open must come
' first.
Imports System.IO
Imports System.Reflection
Imports System.Xml.Linq
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Revit.GARRILOR
Imports Xunit

' Parameter Linker: links made from the host example, pushes, Auto-Sync and the maps file.
Public Class PLinkTests
    ''' <summary>
    ''' Instance fields: xUnit creates a new class instance per test, so each test gets its own
    ''' folder and maps file.
    ''' </summary>
    ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "plink-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' The suffix Host matches the title of the host model that Model writes.
    ''' </summary>
    ReadOnly Maps As String = Path.Combine(Dir, "ParameterLinkerMaps_Host.txt")
    Const SetLines As String = "ParameterMap" & vbTab & "Default" & vbTab & "Number" & vbTab & "Room Number" & vbTab & vbTab & vbTab & vbTab & vbLf &
                               "ParameterMap" & vbTab & "Default" & vbTab & "Occupancy" & vbTab & "Occupancy" & vbTab & vbTab & vbTab & vbTab & vbLf
    Dim Doc As Document

    ' Rooms 100/101 link to spaces 200/201 (set "Default": Number -> Room Number, Occupancy); Arch.rvt is linked.
    Function Model(mapsText As String, ParamArray script As XElement()) As String
        Directory.CreateDirectory(Dir)
        ' Written as UTF-16 (Encoding.Unicode); the later append in the save test uses the same
        ' encoding so the file stays in one encoding.
        File.WriteAllText(Maps, SetLines & mapsText, Text.Encoding.Unicode)
        ' The linked model is a separate small XML holding room 10, saved beside Host.xml, which
        ' names it in the link type's file attribute.
        Call <model title="Arch.rvt" path="/x/Arch.rvt"><element id="10" class="Room" name="Store" category="OST_Rooms"/></model>.Save(Path.Combine(Dir, "Arch.xml"))
        Dim xml = Path.Combine(Dir, "Host.xml")
        ' Room 100 differs from space 200 (empty values) while room 101 already agrees with space
        ' 201 (102, Lab), giving the discrepancy test one mismatch and one match; script elements
        ' follow the empty dialog in the order given.
        Call <model title="Host" path=<%= Path.Combine(Dir, "Host.rvt") %>>
                 <element id="1" class="ProjectInfo" category="OST_ProjectInformation"/>
                 <element id="100" class="Room" name="Office" category="OST_Rooms"><param name="Number" type="String" value="101"/><param name="Occupancy" type="String" value="Office"/></element>
                 <element id="101" class="Room" name="Lab" category="OST_Rooms"><param name="Number" type="String" value="102"/><param name="Occupancy" type="String" value="Lab"/></element>
                 <element id="200" class="Space" name="S1" category="OST_MEPSpaces"><param name="Room Number" type="String" value=""/><param name="Occupancy" type="String" value=""/></element>
                 <element id="201" class="Space" name="S2" category="OST_MEPSpaces"><param name="Room Number" type="String" value="102"/><param name="Occupancy" type="String" value="Lab"/></element>
                 <element id="300" class="RevitLinkType" name="Arch.rvt" category="OST_RvtLinks" file="Arch.xml"/>
                 <element id="301" class="RevitLinkInstance" name="Arch.rvt" category="OST_RvtLinks" type="300"/>
                 <dialog/><%= script %>
             </model>.Save(xml)
        Return xml
    End Function
    Shared Function Link(src As Integer, dst As Integer) As String
        ' One ElementMap line: name, id, file and set slot for the source, then the same four for
        ' the target, ending in LF; callers TrimEnd it before searching the file.
        Return String.Join(vbTab, "ElementMap", "stand-in-" & src, src, "Host.rvt", "Default-[Element1]", "stand-in-" & dst, dst, "Host.rvt", "Default-[Element2]") & vbLf
    End Function
    Function Run(xml As String) As List(Of String)
        Return RevitHost.Host.Run(xml, "2014AddIns.dll", "Revit.GARRILOR.PLinker", "RFProjects")
    End Function
    Function Param(xml As String, id As Integer, name As String) As String
        ' Reloads the file on each call, so it sees what the host last saved; Single throws if the
        ' element or parameter is missing or repeated.
        Return XElement.Load(xml).<element>.Single(Function(e) e.@id = id.ToString).<param>.Single(Function(p) p.@name = name).@value
    End Function

    ' The PLink window on the model, outside the host; Click answers the message boxes a handler opens.
    Function Open(xml As String) As PLink
        ' Each call makes a new Application, and the loaded Document is kept in Doc for SetValue
        ' and the asserts.
        Dim app As New Autodesk.Revit.ApplicationServices.Application()
        Doc = StandIn.ModelFile.Load(xml, app)
        ' The form is constructed but never shown; its handlers are called directly.
        Return New PLink(New ExternalCommandData(New UIApplication(app)), "RFProjects")
    End Function
    Shared Sub Click(f As PLink, handler As String)
        ' A Windows Forms timer ticks on the UI thread, and a modal box keeps pumping messages, so
        ' every 200 ms the tick closes open modal forms and the handler can return; Using stops it
        ' afterwards.
        Using t As New System.Windows.Forms.Timer With {.Interval = 200}
            AddHandler t.Tick, Sub() System.Windows.Forms.Application.OpenForms.Cast(Of System.Windows.Forms.Form)().Where(Function(x) x.Modal).ToList().ForEach(Sub(x) x.Close())
            t.Start()
            ' Handlers are private instance methods looked up by name and called with a Nothing
            ' sender; a misspelt name makes GetMethod return Nothing and the Invoke fail.
            GetType(PLink).GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {Nothing, EventArgs.Empty})
        End Using
    End Sub
    Sub SetValue(id As Integer, name As String, value As String)
        ' Revit only allows parameter changes inside an open transaction, so the edit is wrapped
        ' and committed.
        Dim t As New Transaction(Doc, "edit")
        t.Start()
        Doc.GetElement(New ElementId(id)).LookupParameter(name).Set(value)
        t.Commit()
    End Sub
    Shared Function Grid(f As PLink) As Object ' the links grid (DataGridView)
        ' The grid property is not public, so it is read by reflection and returned as Object;
        ' callers reach Rows and ClearSelection by late binding.
        Return GetType(PLink).GetProperty("ElementMapsDataGrid", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
    End Function

    <Fact> Public Sub PickedLinkIsSavedAndUpdateAllPushesItsValues()
        ' The two Select buttons take the two picks in order, making room 100 the first element
        ' and space 200 the second; Add then saves the pair and Update All pushes values.
        Dim xml = Model("", <pick kind="object" id="100"/>, <pick kind="object" id="200"/>, <dialog button="SelectFirstElementButton"/>,
                         <dialog button="SelectSecondElementButton"/>, <dialog button="AddPairAndAssignSetButton"/>, <dialog button="UpdateAllElementMapsButton"/>)
        Run(xml)
        Assert.Contains(Link(100, 200).TrimEnd(), File.ReadAllText(Maps))
        ' After Update All, the space holds room 100's Number under Room Number, and its Occupancy
        ' too.
        Assert.Equal("101", Param(xml, 200, "Room Number"))
        Assert.Equal("Office", Param(xml, 200, "Occupancy"))
    End Sub

    <Fact> Public Sub LinkByElementIdToALinkedModelsElement()
        ' The first element is given by the typed id 101, and the second is picked inside link
        ' instance 301 as element 10, so the target side of the saved line names Arch.rvt.
        Run(Model("", <pick kind="object" id="301" linked="10"/>, <dialog button="Specify1ByIDButton"/>, <dialog set="TextBox=101"/>,
                  <dialog button="SelectSecondElementButton" set="PickedLinkedElements2CheckBox=true"/>, <dialog button="AddPairAndAssignSetButton"/>))
        ' Only the fields up to the target file are compared.
        Assert.Contains(String.Join(vbTab, "ElementMap", "stand-in-101", "101", "Host.rvt", "Default-[Element1]", "stand-in-10", "10", "Arch.rvt"), File.ReadAllText(Maps))
    End Sub

    <Fact> Public Sub SavedRuleLinksElementsWithMatchingValues()
        ' The rule compares Rooms' Number with Spaces' Room Number under rule name R and set
        ' Default: room 101 (Number 102) matches space 201 (Room Number 102), while room 100
        ' (Number 101) matches nothing.
        Dim rule = String.Join(vbTab, "MatchElementsRule", "Host.rvt", "Rooms", "", "", "Number", "Equals", "Host.rvt", "Spaces", "", "", "Room Number", "R", "Default", "")
        Dim xml = Model(rule & vbLf, <dialog/>, <dialog button="UpdateAllElementMapsButton"/>)
        Run(xml)
        Assert.Contains(Link(101, 201).TrimEnd(), File.ReadAllText(Maps))
        Assert.Equal("", Param(xml, 200, "Occupancy")) ' no match for room 101's number
    End Sub

    <Fact> Public Sub DiscrepanciesExpandAndSelectedLinksArePushed()
        ' Both pairs are linked: 100→200 has differing values and 101→201 already agrees.
        Dim f = Open(Model(Link(100, 200) & Link(101, 201)))
        Click(f, "ExpandDiscrepanciesButton_Click")
        ' Only ElementMap rows are kept; column 0 holds the row kind, column 3 an element id, and
        ' column 1 the marker compared below.
        Dim rows = CType(Grid(f).Rows, IEnumerable).Cast(Of Object)().Where(Function(r) r.Cells(0).Value.ToString = "ElementMap").ToList()
        ' Sorted so grid order does not matter: the mismatched room 100 is marked - and the
        ' matching room 101 +.
        Assert.Equal({"100 -", "101 +"}, rows.Select(Function(r) r.Cells(3).Value & " " & r.Cells(1).Value).OrderBy(Function(s) s))
        ' Room 101 is changed so that pushing its link would alter space 201; with only row 100
        ' selected, 201 must stay Lab.
        SetValue(101, "Occupancy", "Chem")
        Grid(f).ClearSelection()
        rows.First(Function(r) r.Cells(3).Value.ToString = "100").Selected = True
        Click(f, "UpdateSelectedElementsButton_Click")
        Assert.Equal("Office", Doc.GetElement(New ElementId(200)).LookupParameter("Occupancy").AsString())
        Assert.Equal("Lab", Doc.GetElement(New ElementId(201)).LookupParameter("Occupancy").AsString())
    End Sub

    <Fact> Public Sub AutoSyncPushesASourceChangeUntilTurnedOff()
        Dim f = Open(Model(Link(100, 200)))
        ' The first click turns Auto-Sync on; the committed edit in SetValue then reaches space
        ' 200 with no further click.
        Click(f, "ToggleAutoUpdatesButton_Click")
        SetValue(100, "Occupancy", "Meeting")
        Assert.Equal("Meeting", Doc.GetElement(New ElementId(200)).LookupParameter("Occupancy").AsString())
        ' The second click turns it off, so the next edit must leave Meeting in place.
        Click(f, "ToggleAutoUpdatesButton_Click")
        SetValue(100, "Occupancy", "Storage")
        Assert.Equal("Meeting", Doc.GetElement(New ElementId(200)).LookupParameter("Occupancy").AsString())
    End Sub

    <Fact> Public Sub SavingMergesOtherUsersLinksAndKeepsOwnNewRuleOnce()
        Dim f = Open(Model(Link(100, 200)))
        ' The delegate reads the three private lists afresh on each call and passes them to
        ' WriteTextFileFromMaps.
        Dim save = Sub() f.WriteTextFileFromMaps(GetField(Of List(Of PLink.ElementMap))(f, "AllElementMaps"), GetField(Of List(Of PLink.ParameterMap))(f, "AllParameterMaps"), GetField(Of List(Of PLink.MatchElementsRule))(f, "AllMatchElementRules"))
        GetField(Of List(Of PLink.MatchElementsRule))(f, "AllMatchElementRules").Add(New PLink.MatchElementsRule With {.RuleName = "R"}) ' as Import Rules does
        save()
        ' The wait puts the outside append more than a second after the first save.
        Threading.Thread.Sleep(1100) ' another user adds a link meanwhile
        File.AppendAllText(Maps, Link(101, 201), Text.Encoding.Unicode)
        ' The second save must keep the appended 101→201 link and must not write rule R again or
        ' duplicate the ParameterMap lines, giving the counts 2, 1 and 2 checked below.
        save()
        Dim lines = File.ReadAllLines(Maps)
        Assert.Equal(2, lines.Count(Function(l) l.StartsWith("ElementMap")))
        Assert.Equal(1, lines.Count(Function(l) l.StartsWith("MatchElementsRule")))
        Assert.Equal(2, lines.Count(Function(l) l.StartsWith("ParameterMap")))
    End Sub
    Shared Function GetField(Of T)(f As PLink, name As String) As T
        ' A wrong field name makes GetField return Nothing, so GetValue throws here.
        Return CType(GetType(PLink).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), T)
    End Function
End Class
