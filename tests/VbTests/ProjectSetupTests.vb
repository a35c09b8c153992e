Imports System.IO
Imports System.Xml.Linq
Imports Xunit

' Project Setup (issue 12) from the host example: the link's rooms become spaces, title blocks come from the link.
Public Class ProjectSetupTests
    Shared ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "ps-" & Guid.NewGuid().ToString("N"))

    <Fact> Public Sub LinkSetupCopiesTitleBlocksAndMakesNamedSpacesFromLinkedRooms()
        Directory.CreateDirectory(Dir)
        Dim arch = Path.Combine(Dir, "arch.xml")
        Call <model title="Arch.rvt" path="C:\P\Arch.rvt">
                 <element id="2" class="Level" name="L1" category="OST_Levels" elevation="0"/>
                 <element id="20" class="Room" category="OST_Rooms" level="2" point="5,5,0"><box min="0,0,0" max="10,10,10"/>
                     <param name="Number" type="String" bip="ROOM_NUMBER" value="101"/><param name="Name" type="String" bip="ROOM_NAME" value="Office"/></element>
                 <element id="40" class="Family" name="Arch TB"/>
                 <element id="41" class="FamilySymbol" name="E1" family="40" category="OST_TitleBlocks"/>
                 <element id="50" class="ViewSheet" name="S" category="OST_Sheets"/>
                 <element id="51" class="FamilyInstance" category="OST_TitleBlocks" type="41" owner="50"/>
             </model>.Save(arch)
        Dim host = Path.Combine(Dir, "host.xml")
        Call <model title="Mech" path="C:\P\Mech.rvt">
                 <element id="2" class="Level" name="Level 1" category="OST_Levels" elevation="0"/>
                 <element id="40" class="RevitLinkType" name="Arch.rvt" category="OST_RvtLinks" model=<%= arch %>>
                     <param name="Room Bounding" type="Integer" bip="WALL_ATTR_ROOM_BOUNDING" value="0"/></element>
                 <element id="41" class="RevitLinkInstance" category="OST_RvtLinks" type="40" point="100,0,0"/>
                 <dialog/>
                 <dialog set="IsRoomBoundingComboBox=True" button="BatchCopyFromLinkedButton"/>
                 <dialog/>
                 <dialog set="CopyLinkedRoomsRadio=true" button="CreateSpacesButton"/>
                 <dialog/>
             </model>.Save(host)
        Dim lines = RevitHost.Host.Run(host, "2014AddIns.dll", "Revit.GARRILOR.CreateViewsAndSheets", "DLRUD")
        Assert.Contains("added: FamilySymbol 42 ""E1""", lines)
        Assert.Contains("changed: RevitLinkType 40 ""Arch.rvt"" parameter Room Bounding: 0 -> 1", lines)
        Dim space = XElement.Load(host).<element>.Single(Function(e) e.@class = "Space")
        Assert.Equal("Office", space.@name)
        Assert.Equal("105,5,0", space.@point)
    End Sub
End Class
