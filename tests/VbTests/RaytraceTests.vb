' Each test writes a host model and its linked model into a shared temp folder, runs one add-in
' command on the host file, and reloads the saved file into Saved so Points can read element
' positions. Run rebuilds both files on every call, so a second Run in a test starts again from
' the original positions. The extra argument scripts dialog answers and picks, and the returned
' output lines serve the message checks.
Imports System.IO
Imports System.Xml.Linq
Imports Xunit

' The ray cast tools, Free Move and RoomTagger, run from the host example: a room 40x30 ft walled
' in, a slab below and a ceiling at 9 ft, two fixtures at 4 ft, a space, and a linked model (placed 5 ft east)
' with two windows and a room.
Public Class RaytraceTests
    ''' <summary>
    ''' Shared by every test in the class; each Run overwrites arch.xml and the host file named
    ''' after the command.
    ''' </summary>
    Shared ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "ray-" & Guid.NewGuid().ToString("N"))
    Dim Saved As XElement

    ''' <summary>
    ''' Box corners are "x,y,z" in feet; the walls' inner faces lie on x=0, x=40, y=0 and y=30.
    ''' </summary>
    Shared Function Wall(id As Integer, min As String, max As String) As XElement
        Return <element id=<%= id %> class="Wall" name="Wall" category="OST_Walls" level="2"><box min=<%= min %> max=<%= max %>/></element>
    End Function

    ''' <summary>
    ''' An empty selection leaves nothing selected, and slab:=False drops floor 30 so nothing lies
    ''' below the fixtures.
    ''' </summary>
    Function Run(cls As String, extra As Object, Optional selection As String = "50 51", Optional slab As Boolean = True) As String
        Directory.CreateDirectory(Dir)
        Dim win = Function(id As Integer, p As String) <element id=<%= id %> class="FamilyInstance" category="OST_Windows" type="81" point=<%= p %>>
                                                           <param name="Height" type="Double" value="5"/><param name="Width" type="Double" value="3"/></element>
        Dim link = <model title="Arch.rvt" path="/proj/Arch.rvt">
                       <element id="12" class="View3D" name="{3D}" category="OST_Views"/>
                       <element id="80" class="Family" name="Fixed"/>
                       <element id="81" class="FamilySymbol" name="36x48" family="80" category="OST_Windows"/>
                       <%= win(82, "5,-0.2,3") %><%= win(83, "15,12,3") %>
                       <element id="85" class="Room" name="Office 101" category="OST_Rooms" point="15,15,0"/>
                   </model>
        ' Written first; the host finds it through link type 70's file attribute, and instance 71
        ' places it 5 ft east.
        link.Save(Path.Combine(Dir, "arch.xml"))
        Dim model = <model title="Host" path="/proj/Host.rvt" activeView="10" selection=<%= selection %>>
                        <element id="2" class="Level" name="Level 1" category="OST_Levels" elevation="0"/>
                        <element id="10" class="ViewPlan" name="Level 1" category="OST_Views" level="2"/>
                        <element id="12" class="View3D" name="{3D}" category="OST_Views"/>
                        <%= Wall(20, "0,-0.5,0", "40,0,10") %><%= Wall(21, "0,30,0", "40,30.5,10") %>
                        <%= Wall(22, "-0.5,0,0", "0,30,10") %><%= Wall(23, "40,0,0", "40.5,30,10") %>
                        <%= If(slab, <element id="30" class="Floor" category="OST_Floors"><box min="-1,-1,-1" max="41,31,0"/></element>, Nothing) %>
                        <element id="31" class="Ceiling" category="OST_Ceilings"><box min="0,0,9" max="40,30,9.1"/></element>
                        <element id="40" class="Family" name="Duplex"/>
                        <element id="41" class="FamilySymbol" name="Standard" family="40" category="OST_ElectricalFixtures"/>
                        <element id="50" class="FamilyInstance" category="OST_ElectricalFixtures" type="41" point="10,10,4"/>
                        <element id="51" class="FamilyInstance" category="OST_ElectricalFixtures" type="41" point="20,27,4"/>
                        <element id="60" class="Space" name="Office" category="OST_MEPSpaces" level="2" point="20,15,0"><box min="0,0,0" max="40,30,9"/></element>
                        <element id="70" class="RevitLinkType" name="Arch.rvt" path="/proj/Arch.rvt" file="arch.xml"/>
                        <element id="71" class="RevitLinkInstance" category="OST_RvtLinks" type="70" point="5,0,0"/>
                        <element id="90" class="Family" name="Window Energy Modeling - Instance"/>
                        <element id="91" class="FamilySymbol" name="Exterior - Vision" family="90" category="OST_Windows">
                            <instanceParam name="Height" type="Double" value="4"/><instanceParam name="Width" type="Double" value="3"/></element>
                        <dialog/><%= extra %>
                    </model>
        Dim file = Path.Combine(Dir, cls & ".xml")
        model.Save(file)
        Dim lines = RevitHost.Host.Run(file, "2014AddIns.dll", "Revit.GARRILOR." & cls)
        Saved = XElement.Load(file)
        Return String.Join(vbLf, lines)
    End Function

    Function Points(Optional cls As String = "FamilyInstance") As String
        ' Lists "id@point" for each element of the class in document order, skipping id 71, e.g.
        ' "50@10,10,4".
        Return String.Join(" ", Saved.<element>.Where(Function(e) e.@class = cls AndAlso CInt(e.@id) <> 71).Select(Function(e) e.@id & "@" & e.@point))
    End Function

    <Fact> Sub MoveDownAndUpToTheNearestSurface()
        Run("RaytraceMoveDown", <dialog button="OK"/>)
        ' The slab's top is z=0, so the fixtures drop from z=4; going up, they stop at the
        ' ceiling's underside, z=9.
        Assert.Equal("50@10,10,0 51@20,27,0", Points())
        Run("RaytraceMoveUp", <dialog button="OK"/>)
        Assert.Equal("50@10,10,9 51@20,27,9", Points())
    End Sub

    <Fact> Sub MoveDownWithNothingBelowRollsBack()
        Dim out = Run("RaytraceMoveDown", <dialog button="OK"/>, slab:=False)
        Assert.Contains("There was an error accessing a valid 3D view", out)
        Assert.Contains("model unchanged", out)
    End Sub

    <Fact> Sub MoveNeedsASelection()
        Assert.Contains("Select elements first.", Run("RaytraceMoveToClosestWall", Nothing, ""))
        Assert.Contains("model unchanged", Run("FreeMove", Nothing, ""))
    End Sub

    <Fact> Sub MoveToClosestWall()
        Run("RaytraceMoveToClosestWall", <dialog button="OK"/>)
        ' Fixture 51 at y=27 is 3 ft from the north face at y=30 and moves onto it.
        Assert.Equal("50@10,0,4 51@20,30,4", Points())
    End Sub

    <Fact> Sub ElementCreatorDirectionalAndPerimeter()
        Run("RaytraceElementCreatorSub", {<dialog/>, <dialog button="OK" set="DocumentListBox=Host.rvt;RadioButtonDirection=true;LeftCheckBox=false"/>}, "")
        ' Directional mode with the left side off puts one device mid-face on the north, south and
        ' east walls.
        Assert.Equal("50@10,10,4 51@20,27,4 92@20,30,1.5 93@20,0,1.5 94@40,15,1.5", Points())
        Run("RaytraceElementCreatorSub", {<dialog/>, <dialog button="OK" set="DocumentListBox=Host.rvt;TextBoxDeviceSpacing=15"/>}, "")
        ' Nine 15 ft steps fit the 140 ft perimeter, so nine new devices plus fixtures 50 and 51
        ' make 11.
        Assert.Equal(11, Saved.<element>.Count(Function(e) e.@class = "FamilyInstance"))
        ' Steps run from (0,0) along the south face to 15 and 30; the third, at 45 ft, is 5 ft up
        ' the east face.
        Assert.Contains("92@15,0,1.5 93@30,0,1.5 94@40,5,1.5", Points())
    End Sub

    <Fact> Sub CopyWindowsOfTheLinkOntoHostWallsWithinTolerance()
        Run("RaytraceCopyWindows", <dialog button="OK" set="ToleranceTextBox=1"/>)
        Dim made = Saved.<element>.Single(Function(e) e.@id = "92")
        ' Shifted 5 ft east, window 82 sits at (10,-0.2,3), within 1 ft of wall 20's face at y=0,
        ' and is copied onto it with the link's Height 5.
        Assert.Equal("10,0,3 20 5", made.@point & " " & made.@host & " " & made.<param>.First(Function(p) p.@name = "Height").@value)
        ' Window 83 lands at (20,12,3), at least 12 ft from every wall face, so nothing is made.
        Assert.False(Saved.<element>.Any(Function(e) e.@id = "93"))
    End Sub

    <Fact> Sub FreeMoveByTwoPicksAndCancelledPick()
        Run("FreeMove", {<pick kind="point" xyz="0,0,0"/>, <pick kind="point" xyz="3,4,7"/>})
        ' The picks span (3,4,7), but only x and y are applied, so both fixtures keep z=4.
        Assert.Equal("50@13,14,4 51@23,31,4", Points())
        Dim out = Run("FreeMove", {<pick kind="point" xyz="0,0,0"/>, <pick kind="cancel"/>})
        Assert.Contains("Result: Cancelled", out)
        Assert.Contains("model unchanged", out)
    End Sub

    <Fact> Sub RoomTaggerTagsTheLinkedRooms()
        Run("RoomTagger", <dialog button="OK" set="DocumentListBox=Arch.rvt"/>)
        ' Room 85 at (15,15,0) in the link is tagged at (20,15,0) after the 5 ft offset.
        Assert.Equal("92@20,15,0", Points("RoomTag"))
        Assert.Equal("85", Saved.<element>.Single(Function(e) e.@class = "RoomTag").@room)
    End Sub
End Class
