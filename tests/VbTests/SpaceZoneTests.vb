' Run copies the named files and the model from Models into a fresh temp folder and makes it the
' current directory for the command. For commands ending in "2" it first lays down the ini, the
' parameter workbook and the shared parameter file. It then runs the command, reloads the model
' and appends the output lines as an out child, so tests read both elements and messages from one
' XElement. Sp and P query spaces and parameter values, and the last test calls the unit
' conversions directly.
Imports System.IO
Imports System.Xml.Linq
Imports Xunit

' Space And Zone Tools, Families, AHU wizard and the family parameter fixer, from the host example on the
' model files in Models/ (a project linking an architect's model with two rooms).
Public Class SpaceZoneTests
    ''' <summary>
    ''' Resolved from the test binaries' folder: one level up, then tests/VbTests/Models.
    ''' </summary>
    Shared ReadOnly Models As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "tests", "VbTests", "Models")

    ''' <summary>
    ''' The trailing "x" is dropped by GetDirectoryName, leaving the Shared Parameters folder in the
    ''' platform's own path form.
    ''' </summary>
    Shared ReadOnly Share As String = Path.GetDirectoryName(Path.GetFullPath("\\fileserver3.example\Revit\Tools\Shared Parameters\x"))

    ' Runs a command on a copy of the model file(s) in a fresh working folder (where Mono looks for C:\ paths).
    Shared Function Run(model As String, cls As String, ParamArray files() As String) As XElement
        Dim dir = Path.Combine(Path.GetTempPath(), "sz-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        ' File.Copy does not overwrite, so a model also listed in files would throw.
        For Each f In files.Concat({model})
            File.Copy(Path.Combine(Models, f), Path.Combine(dir, f))
        Next
        Dim cwd = Environment.CurrentDirectory
        Environment.CurrentDirectory = dir
        Try
            If cls.EndsWith("2") Then ' FamilyParamScheduler2: its ini, and the parameter writer workbook on the "share"
                Directory.CreateDirectory("C:/Revit/Common/ProcessedFamilies")
                ' The .rfa paths are concatenated with no separator before one CRLF, so with no
                ' .rfa files the ini holds only a line break.
                File.WriteAllText("C:/Revit/Common/FamilyPath.ini", String.Concat(files.Where(Function(f) f.EndsWith(".rfa")).Select(Function(f) Path.Combine(dir, f))) & vbCrLf)
                Dim xl As New Microsoft.Office.Interop.Excel.Application
                Dim wb = xl.Workbooks.Add()
                wb.Worksheets(1).Name = "ScheduleList"
                For Each row In {"3;Fans;Airflow |G|;Mechanical;Type", "4;Fans;Tag |G|;Identity Data;Instance", "5;Pumps;Head |G|;Plumbing;Type"}
                    Dim c = row.Split(";"c)
                    For i = 1 To 4
                        ' Chr(65 + i) gives columns B to E, and c(0) is the row, so
                        ' "3;Fans;Airflow |G|;Mechanical;Type" fills B3 to E3.
                        wb.Worksheets(1).Range(Chr(65 + i) & c(0)).Value = c(i)
                    Next
                Next
                ' The share stands where Mono maps \\fileserver3.example (/fileserver3.example); removed after the run.
                Directory.CreateDirectory(Share)
                wb.SaveAs(Path.Combine(Share, "Shared Parameter Writer.xlsm"))
                wb.Close(False)
                ' VB strings have no escapes, so "\t" and "\n" stay two-character text until the
                ' Replace calls when the file is written.
                Dim spf = "*GROUP\tID\tNAME\nGROUP\t1\tG\n*PARAM\tGUID\tNAME\tDATATYPE\tDATACATEGORY\tGROUP\tVISIBLE\n"
                For Each d In {"Airflow |G|;HVAC_AIRFLOW", "Tag |G|;TEXT", "ScheduleType |G|;TEXT", "Voltage |G|;ELECTRICAL_POTENTIAL", "Number Of Poles |G|;NUMBER_OF_POLES", "Apparent Load |G|;ELECTRICAL_APPARENT_POWER", "Load Is Motor |G|;YESNO"}
                    ' Each definition becomes name and data type, with an empty data category and
                    ' 1 for group and visible; the GUID is new on every run.
                    spf &= "PARAM\t" & Guid.NewGuid().ToString() & "\t" & d.Replace(";", "\t") & "\t\t1\t1\n"
                Next
                File.WriteAllText(Path.Combine(Share, "_COMPANY MASTER.txt"), spf.Replace("\t", vbTab).Replace("\n", vbCrLf))
            End If
            Dim lines = RevitHost.Host.Run(Path.Combine(dir, model), "2014AddIns.dll", "Revit.GARRILOR." & cls)
            Dim x = XElement.Load(Path.Combine(dir, model))
            x.Add(New XElement("out", String.Join(vbLf, lines)))
            Return x
        Finally
            Environment.CurrentDirectory = cwd
            ' Removes the folder three levels above Share, the root of the whole tree created for
            ' the share.
            If Directory.Exists(Share) Then Directory.Delete(Path.GetDirectoryName(Path.GetDirectoryName(Path.GetDirectoryName(Share))), True)
        End Try
    End Function

    Shared Function Sp(x As XElement) As IEnumerable(Of XElement)
        Return x.Elements("element").Where(Function(e) e.@class = "Space")
    End Function
    Shared Function P(e As XElement, name As String) As String
        ' Returns Nothing when the element has no param of that name.
        Return e.Elements("param").Where(Function(q) q.@name = name).Select(Function(q) q.@value).FirstOrDefault()
    End Function

    <Fact>
    Public Sub AutoSpacesLevelIdsNumbersAndZones()
        Dim x = Run("Spaces.xml", "SpaceAndZoneTools", "SpacesArch.xml")
        Dim spaces = Sp(x).ToList()
        Assert.Equal(2, spaces.Count)
        Assert.Equal({"L01", "L02"}, spaces.Select(Function(s) P(s, "Energy Level ID")))
        Assert.Equal({"L01", "L02"}, spaces.Select(Function(s) P(s, "Number")))
        Assert.Equal("100,0,0", spaces(0).<box>.@min)
        Dim zones = x.Elements("element").Where(Function(e) e.@class = "Zone").ToList()
        Assert.Equal({"L01", "L02"}, zones.Select(Function(z) P(z, "Name")))
        ' Each zone's spaces attribute holds the single id of its level's space.
        Assert.Equal(spaces(1).@id, zones(1).@spaces)
    End Sub

    <Fact>
    Public Sub SpacesCopiedFromLinkedRooms()
        Dim x = Run("SpacesCopy.xml", "SpaceAndZoneTools", "SpacesArch.xml")
        Dim spaces = Sp(x).ToList()
        Assert.Equal({"Office", "Lab"}, spaces.Select(Function(s) s.@name))
        Assert.Equal({"101", "201"}, spaces.Select(Function(s) P(s, "Number")))
        Assert.Equal("105,5,0", spaces(0).@point)
        Assert.Equal("0.5", spaces(0).@baseOffset)
    End Sub

    <Fact>
    Public Sub FamiliesFolderMissingAndAHUCreatorMissing()
        ' The AHU wizard's failure reaches the output as the host's report of a
        ' FileNotFoundException, not as an exception in the test.
        Assert.Contains("Cannot locate family folder on network drive.", Run("Spaces.xml", "FamilyLoadForm", "SpacesArch.xml").<out>.Value)
        Assert.Contains("the command threw FileNotFoundException", Run("Spaces.xml", "AHUWizard", "SpacesArch.xml").<out>.Value)
    End Sub

    <Fact>
    Public Sub FamilyParameterFixerAddsScheduleTypeParameters()
        ' No .rfa is copied here, so the ini holds only a line break.
        Dim x = Run("FamilyFixer.xml", "FamilyParamScheduler2")
        Dim fam = x.Elements("element").First(Function(e) e.@class = "Family")
        Dim params = fam.Elements("familyParameter").ToDictionary(Function(f) f.@name)
        ' Type or Instance in column E is expected to set instance, and Mechanical in column D to
        ' give the PG_MECHANICAL group.
        Assert.Equal("false", params("Airflow |G|").@instance)
        Assert.Equal("true", params("Tag |G|").@instance)
        Assert.Equal("PG_MECHANICAL", params("Airflow |G|").@group)
        Assert.Equal("Fans", fam.<familyType>.<value>.First(Function(v) v.@name = "ScheduleType |G|").@value)
        ' The Voltage parameter's associated attribute must start with the connector element's id
        ' and a colon.
        Assert.StartsWith(x.Elements("element").First(Function(e) e.@class = "ConnectorElement").@id & ":", params("Voltage |G|").@associated)
        Assert.Contains("Done Setting Parameters", x.<out>.Value)
        ' The ini names a family file: its copy is opened, set and loaded over the project's family of that name.
        x = Run("FanProject.xml", "FamilyParamScheduler2", "Fan.rfa")
        Assert.Contains("Airflow |G|", x.Elements("element").First(Function(e) e.@class = "Family").<familyParameter>.Select(Function(f) f.@name))
    End Sub

    <Fact>
    Public Sub UnitConversionsRoundTrip()
        For Each u In {Autodesk.Revit.DB.DisplayUnitType.DUT_MILLIMETERS, Autodesk.Revit.DB.DisplayUnitType.DUT_METERS, Autodesk.Revit.DB.DisplayUnitType.DUT_DECIMAL_FEET, Autodesk.Revit.DB.DisplayUnitType.DUT_FEET_FRACTIONAL_INCHES}
            ' Each unit must round-trip 2.5 to nine decimal places.
            Assert.Equal(2.5, Revit.GARRILOR.PowerSuite.ConvertToAPI(Revit.GARRILOR.PowerSuite.ConvertFromAPI(u, 2.5), u), 9)
        Next
        ' 2.5 ft is 2.5 × 304.8 = 762 mm.
        Assert.Equal(762.0, Revit.GARRILOR.PowerSuite.ConvertFromAPI(Autodesk.Revit.DB.DisplayUnitType.DUT_MILLIMETERS, 2.5), 9)
    End Sub
End Class
