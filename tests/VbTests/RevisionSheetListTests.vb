' Export writes a Tower model with three sheets, a plan view carrying sheet A102's number and
' name, worksets named after a sheet or view, and the given revision clouds, then runs OtherTool2
' with three scripted dialogs. It opens the workbook the command saves in the user's documents
' folder and returns its used range, so the tests index rows and columns from 1 as Excel does.
' Each cloud's Workset value ties it to a sheet, directly or through the plan view.
Imports System.IO
Imports Xunit
Imports Excel = Microsoft.Office.Interop.Excel

' The revision sheet list (OtherTool2 -> CreateRevisionSheetList), run from the host example; the workbook it writes
' is read back through Excel's interface, as the add-ins read workbooks.
Public Class RevisionSheetListTests
    Shared Function Export(clouds As Object) As Object(,)
        Dim dir = Path.Combine(Path.GetTempPath(), "revisions-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim file = Path.Combine(dir, "Tower.xml")
        Dim model = <model title="Tower">
                        <element id="1" class="ProjectInfo" category="OST_ProjectInformation" central="C:\Central\Tower.rvt">
                            <workset id="101" name='View "Sheet: A101 - First Floor"' kind="UserWorkset"/>
                            <workset id="102" name='View "Floor Plan: Level 2"' kind="UserWorkset"/>
                            <workset id="103" name='View "Sheet: E-101 - Power - Level 1"' kind="UserWorkset"/>
                        </element>
                        <element id="10" class="ViewSheet" category="OST_Sheets" name="First Floor"><param name="Sheet Number" bip="SHEET_NUMBER" type="String" value="A101"/></element>
                        <element id="11" class="ViewSheet" category="OST_Sheets" name="Second Floor"><param name="Sheet Number" bip="SHEET_NUMBER" type="String" value="A102"/></element>
                        <element id="12" class="ViewSheet" category="OST_Sheets" name="Power - Level 1"><param name="Sheet Number" bip="SHEET_NUMBER" type="String" value="E-101"/></element>
                        <element id="20" class="ViewPlan" category="OST_Views" name="Level 2" viewType="FloorPlan">
                            <param name="Sheet Number" type="String" value="A102"/><param name="Sheet Name" type="String" value="Second Floor"/>
                        </element>
                        <%= clouds %>
                        <dialog/><dialog button="Save"/><dialog button="OK"/>
                    </model>
        model.Save(file)
        Dim output = RevitHost.Host.Run(file, "2014AddIns.dll", "Revit.GARRILOR.OtherTool2")
        ' A fixed path outside the temp folder, so each export overwrites the previous workbook.
        Dim saved = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "RFTools Files", "Revision Sheet List.xlsx")
        Assert.Contains(output, Function(l) l.StartsWith("dialog ""Finished Export"""))
        Dim book = New Excel.Application().Workbooks.Open(saved)
        ' UsedRange.Value is a 1-based two-dimensional array, so GetUpperBound(0) is the row
        ' count, header included.
        Dim values = CType(book.Worksheets("Sheet1").UsedRange.Value, Object(,))
        book.Close(False)
        Return values
    End Function

    Shared Function Cloud(id As Integer, number As String, workset As Integer) As XElement
        Return <element id=<%= id %> class="Element" category="OST_RevisionClouds" name="Revision Cloud">
                   <param name="Revision Number" type="String" value=<%= number %>/><param name="Revision Date" type="String" value="for bid"/>
                   <param name="Issued by" type="String" value="JD"/><param name="Issued to" type="String" value="Owner"/>
                   <param name="Workset" type="Integer" value=<%= workset %>/>
               </element>
    End Function

    <Fact>
    Public Sub OneRowPerRevisionOnEachSheet()
        ' Clouds 30 and 31 share revision 1 and sheet A101 and yield one row, and cloud 32 reaches
        ' sheet A102 through the plan view, so the header plus three rows gives an upper bound of
        ' 4.
        Dim rows = Export({Cloud(30, "1", 101), Cloud(31, "1", 101), Cloud(32, "2", 102), Cloud(33, "1", 103)})
        Assert.Equal(4, rows.GetUpperBound(0))
        Assert.Equal("Revision Number", rows(1, 1))
        ' Columns run revision number, cloud name, date, issued by, issued to, sheet number, sheet
        ' name and sheet element id.
        Assert.Equal({"1", "Revision Cloud", "for bid", "JD", "Owner", "A101", "First Floor", "10"}, Enumerable.Range(1, 8).Select(Function(c) CStr(rows(2, c))))
        ' Row 3 comes from the plan view: its Sheet Number A102 resolves to sheet element 11.
        Assert.Equal({"2", "A102", "Second Floor", "11"}, {CStr(rows(3, 1)), CStr(rows(3, 6)), CStr(rows(3, 7)), CStr(rows(3, 8))})
        Assert.Equal({"E-101", "Power - Level 1", "12"}, {CStr(rows(4, 6)), CStr(rows(4, 7)), CStr(rows(4, 8))}) ' dashes in the number and name
    End Sub

    <Fact>
    Public Sub NoRevisionCloudsLeavesTheHeaderAlone()
        Dim rows = Export(Nothing)
        ' With no clouds only the header row is written.
        Assert.Equal(1, rows.GetUpperBound(0))
        Assert.Equal("Sheet Element ID", rows(1, 8))
    End Sub
End Class
