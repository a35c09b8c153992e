Imports System.Globalization

''' <summary>
''' Writes DraftXL's drawing commands as an AutoCAD 2000 (AC1015) text DXF, in inches: each function returns
''' the group-code/value lines of one part (header and tables, a cell, a line, a text, the end of the file).
''' The number passed last is the entity's handle (written in hex).
''' </summary>
Module DXF2KFunctions

    ''' <summary>ACI colours of the thin (Excel thin border) and thick (medium/thick border) lines.</summary>
    Public Const CADMediumLineColor As String = "3"
    Public Const CADThickLineColor As String = "1"

    Private Function N(ByVal d As Double) As String
        Return d.ToString("0.0#########", CultureInfo.InvariantCulture)
    End Function

    Private Function DxfEntity(ByVal Kind As String, ByVal Handle As Long, ByVal Layer As String, ByVal Color As String) As List(Of String)
        If Layer = "" Then Layer = "0"
        Return New List(Of String) From {"0", Kind, "5", Hex(Handle + &H100), "100", "AcDbEntity", "8", Layer, "62", Color}
    End Function

    Public Function StartDXF2KFile() As List(Of String)
        Return New List(Of String) From {
            "0", "SECTION", "2", "HEADER",
            "9", "$ACADVER", "1", "AC1015",
            "9", "$DWGCODEPAGE", "3", "ANSI_1252",
            "9", "$INSUNITS", "70", "1",
            "9", "$HANDSEED", "5", "FFFFFF",
            "0", "ENDSEC",
            "0", "SECTION", "2", "TABLES",
            "0", "TABLE", "2", "LTYPE", "5", "5", "100", "AcDbSymbolTable", "70", "1",
            "0", "LTYPE", "5", "14", "100", "AcDbSymbolTableRecord", "100", "AcDbLinetypeTableRecord",
            "2", "CONTINUOUS", "70", "0", "3", "Solid line", "72", "65", "73", "0", "40", "0.0",
            "0", "ENDTAB",
            "0", "TABLE", "2", "LAYER", "5", "2", "100", "AcDbSymbolTable", "70", "1",
            "0", "LAYER", "5", "10", "100", "AcDbSymbolTableRecord", "100", "AcDbLayerTableRecord",
            "2", "0", "70", "0", "62", "7", "6", "CONTINUOUS",
            "0", "ENDTAB",
            "0", "ENDSEC",
            "0", "SECTION", "2", "ENTITIES"}
    End Function

    Public Function EndDXF2KFile() As List(Of String)
        Return New List(Of String) From {"0", "ENDSEC", "0", "EOF"}
    End Function

    ''' <summary>A filled cell (X, bottom Y, height, width) as a SOLID in the fill colour (an ACI number; light
    ''' grey 254 when none is given).</summary>
    Public Function DxfCell2K(ByVal X As Double, ByVal Y As Double, ByVal Height As Double, ByVal Width As Double, ByVal FillColor As String,
                              ByVal LineColor As String, ByVal LineStyle As Integer, ByVal Font As Integer, ByVal Transparency As Integer,
                              ByVal Rotation As Integer, ByVal Handle As Long) As List(Of String)
        Dim Color As Integer
        If Not Integer.TryParse(FillColor, Color) Then Color = 254
        Dim L = DxfEntity("SOLID", Handle, "0", Color.ToString)
        L.AddRange({"100", "AcDbTrace",
                    "10", N(X), "20", N(Y), "30", "0.0", "11", N(X + Width), "21", N(Y), "31", "0.0",
                    "12", N(X), "22", N(Y + Height), "32", "0.0", "13", N(X + Width), "23", N(Y + Height), "33", "0.0"})
        Return L
    End Function

    Public Function DXF2KLine(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal Color As String,
                              ByVal Layer As String, ByVal Handle As Long) As List(Of String)
        Dim L = DxfEntity("LINE", Handle, Layer, Color)
        L.AddRange({"100", "AcDbLine", "10", N(X1), "20", N(Y1), "30", "0.0", "11", N(X2), "21", N(Y2), "31", "0.0"})
        Return L
    End Function

    ''' <summary>An MTEXT, its arguments as DraftXL's MText commands hold them (DraftXL.ExcelRange.vb): text size, box width,
    ''' attachment 1-9 (top/middle/bottom by left/centre/right, as DXF numbers them) and orientation in degrees.</summary>
    Public Function DXF2KMText(ByVal X As Double, ByVal Y As Double, ByVal TextSize As Double, ByVal BoxWidth As Double,
                               ByVal Attachment As Integer, ByVal Orientation As Double, ByVal Text As String, ByVal Handle As Long) As List(Of String)
        Dim L = DxfEntity("MTEXT", Handle, "0", "256")
        L.AddRange({"100", "AcDbMText", "10", N(X), "20", N(Y), "30", "0.0", "40", N(TextSize), "41", N(BoxWidth),
                    "71", CStr(If(Attachment >= 1 And Attachment <= 9, Attachment, 1)), "72", "1"})
        ' Text over 250 characters goes in 3-groups of 250, the rest in the 1-group.
        Do While Text.Length > 250
            L.AddRange({"3", Text.Substring(0, 250)})
            Text = Text.Substring(250)
        Loop
        L.AddRange({"1", Text, "50", N(Orientation * Math.PI / 180)})
        Return L
    End Function

End Module
