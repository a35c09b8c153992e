' Builds a throwaway workbook and an XML model in a fresh temp folder, runs the DXL command on
' that model through RevitHost.Host.Run, and checks what the command wrote into the model, beside
' it, or into the settings ini. Setup must run before Run. It writes Book.xlsx and model.xml, and
' it puts the caller's dialog answers after the leading empty dialog, with {dir} replaced by the
' temp folder so file paths in the answers reach the workbook. The settings test alone works
' outside that folder, on the ini under the user's documents.
Imports System.IO
Imports System.Xml.Linq
Imports ClosedXML.Excel
Imports Xunit

' DraftXL (DXL, message "DLRUD") from the host example (the first <dialog/> answers the ribbon's box) on a workbook written here: B2:D2 merged title (14 pt,
' bold, medium border round B2:D5), B3:D5 cells of 11 pt text with thin borders, C4 filled; named range Table1.
Public Class DraftXLTests
    Shared Function Setup(dialogs As String) As String
        ' The GUID in "N" format (32 hex digits, no dashes) makes the folder unique per call, so
        ' outputs such as out.dxf and the history file never clash between tests.
        Dim dir = Path.Combine(Path.GetTempPath(), "dxl" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Using wb As New XLWorkbook()
            Dim ws = wb.AddWorksheet("Sheet1")
            ' The value is set on the merged range, so the text lands in B2, its top-left cell,
            ' which is why only B2 gets the 14 pt bold font.
            ws.Range("B2:D2").Merge().Value = "Schedule"
            ws.Cell("B2").Style.Font.SetFontSize(14).Font.SetBold(True)
            ' Each of the nine body cells holds its own address as text (B3, C3 … D5); with the
            ' merged title that makes the ten text notes and ten MTEXT entities the tests count.
            For Each c In ws.Range("B3:D5").Cells()
                c.Value = c.Address.ColumnLetter & c.Address.RowNumber
                c.Style.Border.SetOutsideBorder(XLBorderStyleValues.Thin)
            Next
            ' Applied after the loop, so this medium outline replaces the thin style on the outer
            ' edges; the tests expect both Wide Lines and Thin Lines.
            ws.Range("B2:D5").Style.Border.SetOutsideBorder(XLBorderStyleValues.Medium)
            ws.Cell("C4").Style.Fill.SetBackgroundColor(XLColor.Yellow)
            ' The name spans title and body; the view test expects the drafting view to be called
            ' workbook name, underscore, range name: Book_Table1.
            wb.NamedRanges.Add("Table1", ws.Range("B2:D5"))
            wb.SaveAs(Path.Combine(dir, "Book.xlsx"))
        End Using
        ' The model's path puts Project.rvt in the same temp folder from which the view test reads
        ' the history file.
        Dim model = Path.Combine(dir, "model.xml")
        File.WriteAllText(model, "<model title='Project' path='" & dir & "/Project.rvt' activeView='2'>" &
            "<element id='1' class='ProjectInfo' category='OST_ProjectInformation' name='Project Information'/>" &
            "<element id='2' class='ViewPlan' name='Level 1' category='OST_Views' viewType='FloorPlan'/>" &
            "<element id='3' class='GraphicsStyle' name='Thin Lines' category='OST_Lines'/>" &
            "<element id='4' class='GraphicsStyle' name='Wide Lines' category='OST_Lines'/>" &
            "<element id='5' class='TextNoteType' name='3/32 Arial'><param name='Text Font' type='String' value='Arial'/>" &
            "<param name='Text Size' type='Double' value='0.0078125'/><param name='Background' type='Integer' value='0'/>" &
            "<param name='Bold' type='Integer' value='0'/><param name='Italic' type='Integer' value='0'/><param name='Underline' type='Integer' value='0'/></element>" &
            "<element id='6' class='FilledRegionType' name='Invisible Lines'/><dialog/>" & dialogs.Replace("{dir}", dir) & "</model>")
        Return model
    End Function

    Shared Function Run(model As String) As List(Of String)
        ' Runs class Revit.GARRILOR.DXL from 2014AddIns.dll with message "DLRUD" and returns the
        ' host's output lines; tests reload the model file afterwards to see what was written.
        Return RevitHost.Host.Run(model, "2014AddIns.dll", "Revit.GARRILOR.DXL", "DLRUD")
    End Function

    <Fact>
    Public Sub NamedRangeToDraftingView()
        ' Only the workbook path is typed, and the results below show the named range Table1 drawn
        ' into a new drafting view.
        Dim model = Setup("<dialog set='ExcelFileNameTextBox={dir}/Book.xlsx' button='Process File'/>")
        Dim out = String.Join(vbLf, Run(model))
        Dim x = XElement.Load(model)
        Dim view = x.Elements("element").Single(Function(e) e.@class = "ViewDrafting")
        Assert.Equal("Book_Table1", view.@name)
        ' Detail lines belong to the view when their owner attribute equals the view's id.
        Dim lines = x.Elements("element").Where(Function(e) e.@class = "DetailLine" AndAlso e.@owner = view.@id).ToList()
        Assert.Contains(lines, Function(l) l.@lineStyle = "Wide Lines")
        Assert.Contains(lines, Function(l) l.@lineStyle = "Thin Lines")
        Dim notes = x.Elements("element").Where(Function(e) e.@class = "TextNote").ToList()
        Assert.Equal(10, notes.Count)
        ' The Schedule note's type attribute holds the id of its text note type, whose name must
        ' carry (Bold) because B2 was bold.
        Dim title = x.Elements("element").Single(Function(e) e.@id = notes.Single(Function(n) n.@text = "Schedule").@type)
        Assert.Contains("(Bold)", title.@name)
        Assert.Contains(x.Elements("element"), Function(e) e.@class = "FilledRegion")
        ' The history file logs each converted range as range name, tab, view name.
        Dim history = File.ReadAllText(Path.Combine(Path.GetDirectoryName(model), "DraftXLProjectFiles_Project.txt"))
        Assert.Contains("Table1" & vbTab & "Book_Table1", history)
    End Sub

    <Fact>
    Public Sub PlainRangeToDxf()
        ' SpecifyRangeRadioButton with B2 and D5 selects the cells by address instead of by name;
        ' the view output is switched off and a DXF path given instead.
        Dim model = Setup("<dialog set='ExcelFileNameTextBox={dir}/Book.xlsx;SpecifyRangeRadioButton=true;TopLeftCellTextBox=B2;" &
                          "BottomRightCellTextbox=D5;SaveAsRevitViewCheckBox=false;SaveAsDXFCheckbox=true;DXFFilePathTextBox={dir}/out.dxf' button='Process File'/>" &
                          "")
        Run(model)
        ' Written in the header's code page (ANSI_1252): no byte-order mark before the first group code.
        Assert.Equal(AscW("0"c), CInt(File.ReadAllBytes(Path.Combine(Path.GetDirectoryName(model), "out.dxf"))(0)))
        ' The DXF read back as group-code / value pairs.
        Dim v = File.ReadAllLines(Path.Combine(Path.GetDirectoryName(model), "out.dxf"))
        ' Lines are paired two at a time, code then value; codes are trimmed because DXF pads
        ' them, and an odd trailing line is dropped by the integer division.
        Dim pairs = Enumerable.Range(0, v.Length \ 2).Select(Function(i) Tuple.Create(v(2 * i).Trim(), v(2 * i + 1))).ToList()
        ' The pair after the one holding $ACADVER carries the header's format string.
        Assert.Equal("AC1015", pairs(pairs.FindIndex(Function(p) p.Item2 = "$ACADVER") + 1).Item2)
        Assert.Equal("EOF", pairs.Last().Item2)
        ' Code 0 opens every entity and section marker, so this list holds entity names together
        ' with SECTION, ENDSEC and EOF.
        Dim ents = pairs.Where(Function(p) p.Item1 = "0").Select(Function(p) p.Item2).ToList()
        Assert.Contains("LINE", ents)
        Assert.Equal(10, ents.Where(Function(e) e = "MTEXT").Count())
        ' Code 1 carries MTEXT content; the bold title must contain the |b1| font flag and end
        ' with Schedule and the closing brace.
        Assert.Contains(pairs, Function(p) p.Item1 = "1" AndAlso p.Item2.Contains("|b1|") AndAlso p.Item2.EndsWith("Schedule}"))
        ' Code 62 pairs are colour numbers; both 1 and 3 must appear somewhere in the file.
        Assert.Contains(pairs, Function(p) p.Item1 = "62" AndAlso p.Item2 = "1")
        Assert.Contains(pairs, Function(p) p.Item1 = "62" AndAlso p.Item2 = "3")
    End Sub

    <Fact>
    Public Sub SettingsSavedAndRestored()
        ' This ini is shared by every run on the machine, so the test saves and then restores
        ' defaults to leave it as it found it.
        Dim ini = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "RFTools Files", "RFSettings.ini")
        Run(Setup("<dialog set='TabControl1=Options;ExcelFontSizeTextBox=10;ViewScaleFactorTextBox=48' button='Save Settings as Default'/>"))
        ' The saved line is tab-separated; 10 first and 48 last are the two values typed into the
        ' boxes.
        Assert.Contains("[DraftXLSettings]=10" & vbTab & "3" & vbTab & "32" & vbTab & "inches" & vbTab & "1" & vbTab & "1" & vbTab & "1" & vbTab & "48", File.ReadAllText(ini))
        ' A second fresh model and run presses Restore Defaults, after which the line must no
        ' longer start with font size 10.
        Run(Setup("<dialog set='TabControl1=Options' button='Restore Defaults'/>"))
        Assert.DoesNotContain("[DraftXLSettings]=10", File.ReadAllText(ini))
    End Sub
End Class
