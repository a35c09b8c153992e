Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Xunit

' Issue 9: Parameter Scheduler (PSched2) jobs through the form's own controls and methods, on a project with two
' lighting families, one of which lacks the schedule's shared parameters.
Public Class ParamSchedulerTests
    Const G1 = "0c4f7a10-1111-4c1e-9d55-3e6a2c7f0a01", G2 = "0c4f7a10-2222-4c1e-9d55-3e6a2c7f0a02"

    Shared Function Project() As Document
        Dim file = Path.GetTempFileName()
        Dim model = <model title="Offices" activeView="40" selection="20 21">
                        <element id="2" class="Level" name="Level 1" category="OST_Levels"/>
                        <element id="10" class="Family" name="Lamp"/>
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
        Return CType(f.Controls.Find(name, True)(0), T)
    End Function

    <Fact> Public Sub ReviewListsMissingParametersAndFixAddsTheRestToTheFamily()
        Dim doc = Project()
        Dim f As New Revit.GARRILOR.PSched2(New ExternalCommandData(New UIApplication(doc.Application)))
        f.Show()   ' the active view is a schedule: the form opens on the review tab with it chosen
        Dim grid = Find(Of DataGridView)(f, "ProjectReviewParamenterDataGridView")
        Assert.Equal(2, grid.Rows.Count)
        Assert.True(grid.Rows.Cast(Of DataGridViewRow).All(Function(r) CStr(r.Cells(2).Value) = "Downlight"))
        grid.ClearSelection()
        grid.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = "Lamp Load").Selected = True
        Find(Of Button)(f, "RemoveParamFromMissingListButton").PerformClick()
        Assert.Equal(1, grid.Rows.Count)
        Find(Of Button)(f, "FixMissingParametersButton").PerformClick()
        Dim downlight = doc.GetElement(New ElementId(21))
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
        Assert.True(CBool(GetType(Revit.GARRILOR.PSched2).GetField("HasCancelled", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
        f.Close()
    End Sub

    <Fact> Public Sub SharedParameterFileIsWrittenReadBackAndGuidsReplaced()
        Dim doc = Project()
        Dim app = doc.Application
        Dim f As New Revit.GARRILOR.PSched2(New ExternalCommandData(New UIApplication(app)))
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".txt")
        Dim defFile = Revit.GARRILOR.PSched2.CreateOrAppendSharedParamsFile(app, file)
        Dim grp = Revit.GARRILOR.PSched2.GetOrCreateSharedParamsGroup(defFile, "Electrical")
        Dim def As ExternalDefinition = Revit.GARRILOR.PSched2.GetOrCreateSharedParamDefinition(grp, ParameterType.ElectricalPotential, "Voltage", True)
        Dim pairType = GetType(Revit.GARRILOR.PSched2).GetNestedType("GUIDPair", BindingFlags.Public Or BindingFlags.NonPublic)
        Dim pair As ValueType = CType(Activator.CreateInstance(pairType), ValueType)
        pairType.GetField("GUIDToFind").SetValue(pair, def.GUID.ToString())
        pairType.GetField("GUIDNew").SetValue(pair, G1)
        Dim pairs = Activator.CreateInstance(GetType(List(Of )).MakeGenericType(pairType))
        pairs.Add(pair)
        Assert.True(CBool(GetType(Revit.GARRILOR.PSched2).GetMethod("ReplaceGUIsForSharedParameters", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {file, pairs})))
        Dim again = app.OpenSharedParameterFile()
        Dim read As ExternalDefinition = again.Groups("Electrical").Definitions("Voltage")
        Assert.Equal(G1, read.GUID.ToString())
        Assert.Equal(ParameterType.ElectricalPotential, read.ParameterType)
    End Sub
End Class
