Option Explicit On
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Math
Imports Microsoft.Office.Interop.Excel

Partial Public Class DraftXL
    Inherits System.Windows.Forms.Form

#Region "Read Excel Columns and Rows Directly"

    ''' <summary>
    ''' Walks the given range row by row and column by column, and returns a list of DrawingCommand
    ''' values in that order. Each visible cell can give an optional "Rectangle" for its fill, up to
    ''' four "Line" edges for its borders and an "MText" for its text. Coordinates start at X0 = 0
    ''' and Y0 = 8, grow to the right and go downward (Y decreasing), with sizes scaled by the
    ''' values in the form's text boxes. Hidden rows and columns take no space. When the user
    ''' cancels, the commands built so far are returned.
    ''' </summary>
    Private Function GetDrawingCommandsFromExcelRange( _
    ByVal XLRange As Microsoft.Office.Interop.Excel.Range) As _
    List(Of DrawingCommand)

        Try
            ' Minimising Excel can fail through COM. The exception is swallowed because it only
            ' affects which window is in front.
            mExcelApplication.WindowState = XlWindowState.xlMinimized
        Catch ex As Exception
            'It's OK
        End Try
        Activate()

        ' Commands are appended in cell order, so each cell's rectangle comes before its lines and
        ' its lines come before its text.
        Dim OutputDrawingCommands As New List(Of DrawingCommand)

        Dim Row As Long
        Dim Col As Long
        Dim X0 As Double
        Dim Y0 As Double
        Dim YScale As Double
        Dim XScale As Double
        Dim XROWS As Integer
        Dim XCOLS As Integer
        Dim StartCellRow As Long
        Dim StartCellColumn As Long

        Dim XLCell As Object
        Dim TempXLCell As Object
        Dim XLBorder As Object
        Dim RowHeight As Integer
        Dim CalculatedHeight As Double
        Dim CalculatedtextBoxWidth As Double

        Dim CellWidth As Double

        Dim FontSizes As Double
        Dim FontSize As Double

        Dim XLREGULARFONTRATIO As Double

        Dim WindowHandle As IntPtr

        Dim Orientation As Double
        Dim HorizontalAlignment As Integer
        Dim BoldStatus As String

        Dim CellColor As Integer

        Dim CellText As String
        Dim TextBoxWidth As Double
        Dim TextBoxHeight As Double
        Dim TopLineStyle As Integer
        Dim TopLineWeight As Integer
        Dim TopEdgeLineStyle As Integer
        Dim RightLineStyle As Integer
        Dim RightLineWeight As Integer
        Dim RightEdgeLineStyle As Integer
        Dim BottomLineStyle As Integer
        Dim BottomLineWeight As Integer
        Dim BottomEdgeLineStyle As Integer
        Dim LeftLineStyle As Integer
        Dim LeftLineWeight As Integer
        Dim LeftEdgeLineStyle As Integer
        Dim IsMerged As Boolean
        Dim CellStringArray() As String
        Dim CellString As String
        Dim NewAlignment As Integer
        Dim XOffset As Double
        Dim FontName As String
        Dim ItalicStatus As String
        Dim UnderlineStatus As String
        Dim ScaledMTextWidth As Double
        Dim ScaledMTextHeight As Double
        Dim OffsetColumns As Integer

        Dim Text As String
        Dim MergeWidth As Double
        Dim YOffset1 As Double
        Dim CorrectedMergeWidth As Double
        Dim ColumnBoxWidth As Double
        Dim CellRowHeight As Integer

        Dim TempXLRange As Microsoft.Office.Interop.Excel.Range
        ' One structure variable is filled and added for every command. Every field is reassigned
        ' each time, so no value carries over from the previous command.
        Dim TempDrawingCommand As DrawingCommand

        Dim StartRow, StartColumn, StartbottomRow, CellColumns, MergeColumn, CellRows As Integer

        ' These are the sizes of the range itself. Row and Col below are 1-based positions inside
        ' the range, not sheet positions.
        XROWS = XLRange.Rows.Count
        XCOLS = XLRange.Columns.Count
        ' Subtracting one turns sheet row and column numbers into range-relative ones. For a range
        ' starting at sheet row 5, StartCellRow is 4, so a merge area at sheet row 7 lines up with
        ' Row 3.
        StartCellRow = XLRange.Row - 1
        StartCellColumn = XLRange.Column - 1

        ' Sets the text height for the base font. In mm mode the numerator is the height itself;
        ' otherwise it is numerator / denominator, e.g. 3 / 32 = 0.09375.
        Try
            If InchesVsMmComboBox.Text = "mm" Then
                XLREGULARFONTRATIO = CDbl(FontSizeNumeratorBox.Text)
            Else
                XLREGULARFONTRATIO = CDbl(FontSizeNumeratorBox.Text) / _
                        CDbl(FontDenominatorTextBox.Text)
            End If
        Catch ex As Exception
            ' Used when either box can't be converted to a number.
            XLREGULARFONTRATIO = 0.09375
        End Try

        Try
            ' Base Excel font size that every cell's font size is measured against.
            FontSizes = CDbl(ExcelFontSizeTextBox.Text)
        Catch ex As Exception
            FontSizes = 11
        End Try

        Try
            ' View scale factor; it multiplies the provisional FontSize and divides MergeWidth.
            YOffset1 = CDbl(ViewScaleFactorTextBox.Text)
        Catch ex As Exception
            YOffset1 = 1.0
        End Try

        ' 2.38125 is 0.09375 × 25.4, so both branches divide by the same fallback height, each in
        ' its own unit. In inches, with ratio 0.09375, base size 11 and scale 1: 11 / 11 × 0.09375
        ' / 0.09375 × 1 = 1. This FontSize only feeds XScale and YScale; it is replaced for every
        ' cell further down.
        If InchesVsMmComboBox.Text = "mm" Then
            FontSize = 11 / FontSizes * XLREGULARFONTRATIO / _
                    2.38125 * YOffset1
        Else
            FontSize = 11 / FontSizes * XLREGULARFONTRATIO / _
                    0.09375 * YOffset1
        End If

        Try
            ' Horizontal scale applied to every column width. If the box can't be parsed it falls
            ' back to plain 1, not 1 × FontSize.
            XScale = CDbl(CellWidthScaleTextBox.Text) * FontSize

        Catch ex As Exception
            XScale = 1
        End Try

        Try
            ' Vertical scale applied to every row height, with the same fallback rule.
            YScale = CDbl(CellHeightTextBox.Text) * FontSize

        Catch ex As Exception
            YScale = 1
        End Try

        Try
            ' Multiplier for every MText width: 2% extra, divided by the view scale factor. For
            ' example, a box value of 1 with scale 2 gives 0.51.
            MergeWidth = 1.02 * _
                    CDbl(TextBoxWidthTextBox.Text) / _
                    YOffset1

        Catch ex As Exception
            MergeWidth = 1.02 / YOffset1

        End Try

        ' Top of the drawing; each row moves Y0 down by its own scaled height.
        Y0 = 8

        Try
            ' The window is looked up by its title. Any failure here is ignored, so the conversion
            ' still runs if no such window is found.
            WindowHandle = FindWindowByTitle("Autodesk Revit")

            SetForegroundWindow(WindowHandle)
            Activate()

        Catch ex As Exception

        End Try

        'Now, get the angle, cell position, and cell color

        ProgressBar1.Maximum = XROWS
        ' mExcelWorkbook is a form field, so a workbook must already be open when this runs.
        ProgressLabel.Text = "Creating drawing commands from Excel file..." + mExcelWorkbook.Name
        Row = 1
        ' Outer loop over range rows. Row is also advanced inside the hidden-row skip below, so
        ' one pass of this loop can consume several rows.
        While Row <= XROWS
            ProgressBar1.Value = Row
            'And it's also important NOT to update with
            'EVERY SINGLE CELL, since updating takes time
            'And slows down the routine...


            If Row Mod 10 = 0 Then
                ' Repainting and pumping messages every tenth row keeps the form responsive. It is
                ' also what lets a click on cancel set HasCancelled between rows.
                Refresh()
                System.Windows.Forms.Application.DoEvents()
            End If

            If HasCancelled = True Then
                ' After this exit the partial list is still released and returned at the end.
                MsgBox("User Cancelled.", MsgBoxStyle.OkOnly, "User Cancelled")
                Exit While
            End If

            'Scroll down to a non-hidden line
            Dim XLCellHidden As Boolean
            ' Skips hidden rows, so RowHeight ends up as the height of the first visible row at or
            ' after Row. Storing it in an Integer rounds fractional point heights, e.g. 14.4
            ' becomes 14.
            Do

                XLCell = XLRange.Cells(Row, 1)
                RowHeight = XLCell.Height

                XLCellHidden = XLCell.EntireRow.Hidden
                ' Each COM cell reference is dropped as soon as it has been read, here and
                ' throughout the method.
                XLCell = Nothing
                If XLCellHidden = True Then
                    Row = Row + 1
                End If
            Loop While XLCellHidden = True And Row <= XROWS
            If Row > XROWS Then Exit While
            ' Converts the row height in points to drawing units: a 15-point row gives 15 / 100 ×
            ' 1.12 = 0.168, times YScale. The height is read from column 1 and used for every cell
            ' of the row.
            CalculatedHeight = RowHeight / 100 * 1.12 * YScale


            Col = 1
            X0 = 0
            ' Inner loop over the columns of the current row. X0 is the left edge of the current
            ' cell.
            While Col <= XCOLS
FindVisibleColumn:
                ' Width and hidden state are read from row 1 because they are the same for the
                ' whole column. A hidden column advances Col and jumps back here, so it adds
                ' nothing to X0.
                XLCell = XLRange.Cells(1, Col)
                CellWidth = XLCell.ColumnWidth
                Dim XLCellColumnHidden As Boolean = XLCell.EntireColumn.Hidden
                XLCell = Nothing
                'And look for the next nonhidden column
                If XLCellColumnHidden = True Then
                    Col = Col + 1
                    If Col > XCOLS Then Exit While
                    XLCellColumnHidden = True
                End If
                If XLCellColumnHidden = True Then GoTo FindVisibleColumn

                ' Converts an Excel column width to drawing units: the default 8.43 gives (8.43 ×
                ' 0.07248 + 0.0625) × 0.83 ≈ 0.559, times XScale. The same formula is used for
                ' merged and overflow columns below, so all widths stay consistent.
                CalculatedtextBoxWidth = (CellWidth * 0.07248 + 0.0625) * 0.83 * _
                        XScale

                XLCell = XLRange.Cells(Row, Col)

                Try
                    ' From here on FontSize is the cell's font size relative to the base size. A
                    ' 22-point cell with base 11 gives 2, which scales the MText height.
                    FontSize = XLCell.Font.size / FontSizes
                Catch ex As Exception
                    FontSize = 1
                End Try

                'Read attributes of cell that has something in it
                'ORIENTATION 'Default = 0

                CellString = ""
                ' Alignment is packed into one code from 1 to 9. Horizontal gives 1 left, 2
                ' centre, 3 right; vertical adds 0 for top, 3 for centre and 6 for bottom. A
                ' right-aligned, vertically centred cell gives 3 + 3 = 6. Alignments that match
                ' none of the tests, such as General, keep the left and top defaults.
                HorizontalAlignment = 1 'Default
                ' Every Rectangle and Line command is sent this style name.
                Dim VerticalLineStyle As String = "Continuous"
                Orientation = 0

                Const SINGLEBOX As Integer = 0
                Const INVISIBLEBOX As Integer = -4142

                If XLCell.HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter Then HorizontalAlignment = 2
                If XLCell.HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft Then HorizontalAlignment = 1
                If XLCell.HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight Then HorizontalAlignment = 3
                If XLCell.VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter Then HorizontalAlignment = HorizontalAlignment + 3
                If XLCell.VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlTop Then HorizontalAlignment = HorizontalAlignment + 0
                If XLCell.VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlBottom Then HorizontalAlignment = HorizontalAlignment + 6

                ' Rotation in degrees: upward is 90 and downward is -90. Horizontal and stacked
                ' vertical text are drawn unrotated, and any other numeric angle is used as it is.
                If XLCell.Orientation = Microsoft.Office.Interop.Excel.XlOrientation.xlUpward Then
                    Orientation = 90
                ElseIf XLCell.Orientation = Microsoft.Office.Interop.Excel.XlOrientation.xlDownward Then
                    Orientation = -90
                ElseIf XLCell.Orientation = Microsoft.Office.Interop.Excel.XlOrientation.xlHorizontal Then
                    Orientation = 0
                ElseIf XLCell.Orientation = Microsoft.Office.Interop.Excel.XlOrientation.xlVertical Then
                    Orientation = 0
                ElseIf XLCell.Orientation > (-360) And XLCell.Orientation < 360 Then
                    Orientation = XLCell.Orientation
                Else
                    Orientation = 0
                End If

                ' Text holds the cell's displayed, formatted value, so numbers arrive as they
                ' appear in the sheet.
                CellText = XLCell.Text

                'Draw Cell Boxes
                TopLineStyle = SINGLEBOX
                ' Border codes for the lines: 0 draws nothing, 1 is a thin line, and 2 is for
                ' medium or thick borders.
                BottomLineStyle = SINGLEBOX
                LeftLineStyle = SINGLEBOX
                RightLineStyle = SINGLEBOX

                'Read the borders of the cell
                XLBorder = XLCell.Borders(XlBordersIndex.xlEdgeTop)
                ' Any line style other than INVISIBLEBOX counts as a border; only the weight
                ' decides between 1 and 2.
                If XLBorder.LineStyle <> INVISIBLEBOX Then
                    TopLineStyle = 1
                    If XLBorder.Weight = XlBorderWeight.xlMedium Or _
                        XLBorder.Weight = XlBorderWeight.xlThick Then
                        TopLineStyle = 2
                    End If
                End If
                XLBorder = Nothing

                XLBorder = XLCell.Borders(XlBordersIndex.xlEdgeRight)
                If XLBorder.LineStyle <> INVISIBLEBOX Then
                    RightLineStyle = 1
                    If XLBorder.Weight = XlBorderWeight.xlMedium Or _
                        XLBorder.Weight = XlBorderWeight.xlThick Then
                        RightLineStyle = 2
                    End If
                End If
                XLBorder = Nothing

                XLBorder = XLCell.Borders(XlBordersIndex.xlEdgeBottom)
                If XLBorder.LineStyle <> INVISIBLEBOX Then
                    BottomLineStyle = 1
                    If XLBorder.Weight = XlBorderWeight.xlMedium Or _
                        XLBorder.Weight = XlBorderWeight.xlThick Then
                        BottomLineStyle = 2
                    End If
                End If
                XLBorder = Nothing

                XLBorder = XLCell.Borders(XlBordersIndex.xlEdgeLeft)
                If XLBorder.LineStyle <> INVISIBLEBOX Then
                    LeftLineStyle = 1
                    If XLBorder.Weight = XlBorderWeight.xlMedium Or _
                        XLBorder.Weight = XlBorderWeight.xlThick Then
                        LeftLineStyle = 2
                    End If
                End If
                XLBorder = Nothing

                ' Read before the merge handling, so a merged area uses its first cell's fill.
                CellColor = XLCell.Interior.Color
                ' Starts with one cell's size; the merge code below may grow both values to cover
                ' the whole merge area.
                TextBoxWidth = CalculatedtextBoxWidth
                TextBoxHeight = CalculatedHeight
                '---------------------------------------------------------------------
                IsMerged = False
                ' Only the top-left cell of a merge area draws the box for the whole area. It is
                ' found by comparing the merge start with the range-relative Row and Col. Every
                ' other cell in the area is flagged IsMerged and draws no fill and no lines.
                If XLCell.MergeCells Then
                    If XLCell.MergeArea.Row - StartCellRow = Row And _
                            XLCell.MergeArea.Column - StartCellColumn = Col Then

                        ' StartColumn holds the number of merged columns and StartbottomRow the
                        ' number of merged rows. StartRow is the merge area's sheet row.
                        StartColumn = XLCell.MergeArea.Columns.Count
                        StartRow = XLCell.MergeArea.Row
                        StartbottomRow = XLCell.MergeArea.Rows.Count
                        Dim XLRangeXLBorder As Object = _
                                XLCell.MergeArea.Borders(XlBordersIndex.xlEdgeTop)
                        Dim TempLineStyle As Object = XLRangeXLBorder.LineStyle
                        Dim TempLineStyleWeight As Object = XLRangeXLBorder.weight

                        TopLineStyle = SINGLEBOX
                        ' The merge area's outer top edge sets the starting code. The loop below
                        ' then checks the top edge of each cell in the area's first row and clears
                        ' the code to 0 if any of them differs. Two thin cells and one unbordered
                        ' cell therefore give no top line at all.
                        If Not IsDBNull(TempLineStyle) AndAlso Not IsDBNull(TempLineStyleWeight) AndAlso _
                                XLRangeXLBorder.LineStyle <> INVISIBLEBOX Then
                            TopLineStyle = 1
                            If XLRangeXLBorder.Weight = XlBorderWeight.xlMedium Or _
                                XLRangeXLBorder.Weight = XlBorderWeight.xlThick Then
                                TopLineStyle = 2
                            End If
                        End If
                        XLRangeXLBorder = Nothing
                        For Each TempXLRange In XLCell.MergeArea
                            If TempXLRange.Row = XLCell.MergeArea.Row Then
                                TopEdgeLineStyle = TempXLRange.Borders(XlBordersIndex.xlEdgeTop). _
                                        LineStyle
                                TopLineWeight = 0
                                If TopEdgeLineStyle <> INVISIBLEBOX Then
                                    TopLineWeight = 1
                                    If TempXLRange.Borders(XlBordersIndex.xlEdgeTop). _
                                        Weight = XlBorderWeight.xlMedium Or _
                                        TempXLRange.Borders(XlBordersIndex.xlEdgeTop). _
                                        Weight = XlBorderWeight.xlThick Then
                                        TopLineWeight = 2
                                    End If
                                End If
                                If TopLineWeight <> TopLineStyle Then
                                    TopLineStyle = SINGLEBOX
                                End If

                            End If
                        Next

                        ' Same check for the bottom edge, against the cells in the area's last row
                        ' (first row + row count - 1).
                        XLRangeXLBorder = XLCell.MergeArea.Borders(XlBordersIndex.xlEdgeBottom)
                        Dim TempLineStyle2 As Object = XLRangeXLBorder.LineStyle
                        Dim TempLineStyleWeight2 As Object = XLRangeXLBorder.weight

                        BottomLineStyle = 0
                        If Not IsDBNull(TempLineStyle2) AndAlso Not IsDBNull(TempLineStyleWeight2) AndAlso _
                                XLRangeXLBorder.LineStyle <> INVISIBLEBOX Then
                            BottomLineStyle = 1
                            If XLRangeXLBorder.Weight = XlBorderWeight.xlMedium Or _
                                XLRangeXLBorder.Weight = XlBorderWeight.xlThick Then
                                BottomLineStyle = 2
                            End If
                        End If
                        XLRangeXLBorder = Nothing
                        For Each TempXLRange In XLCell.MergeArea
                            If TempXLRange.Row = XLCell.MergeArea.Row + _
                                    XLCell.MergeArea.Rows.Count - 1 Then
                                BottomEdgeLineStyle = TempXLRange.Borders(XlBordersIndex.xlEdgeBottom). _
                                            LineStyle
                                BottomLineWeight = 0
                                If BottomEdgeLineStyle <> INVISIBLEBOX Then
                                    BottomLineWeight = 1
                                    If TempXLRange.Borders(XlBordersIndex.xlEdgeBottom). _
                                        Weight = XlBorderWeight.xlMedium Or _
                                        TempXLRange.Borders(XlBordersIndex.xlEdgeBottom). _
                                        Weight = XlBorderWeight.xlThick Then
                                        BottomLineWeight = 2
                                    End If
                                End If
                                If BottomLineWeight <> BottomLineStyle Then
                                    BottomLineStyle = SINGLEBOX
                                End If

                            End If
                        Next

                        ' Same check for the left edge, against the cells in the area's first
                        ' column.
                        XLRangeXLBorder = XLCell.MergeArea.Borders(XlBordersIndex.xlEdgeLeft)

                        LeftLineStyle = 0
                        If XLRangeXLBorder.LineStyle <> INVISIBLEBOX Then
                            LeftLineStyle = 1
                            If XLRangeXLBorder.Weight = XlBorderWeight.xlMedium Or _
                                XLRangeXLBorder.Weight = XlBorderWeight.xlThick Then
                                LeftLineStyle = 2
                            End If
                        End If
                        XLRangeXLBorder = Nothing
                        For Each TempXLRange In XLCell.MergeArea
                            If TempXLRange.Column = XLCell.MergeArea.Column Then
                                LeftEdgeLineStyle = TempXLRange.Borders(XlBordersIndex.xlEdgeLeft). _
                                            LineStyle
                                LeftLineWeight = 0
                                If LeftEdgeLineStyle <> INVISIBLEBOX Then
                                    LeftLineWeight = 1
                                    If TempXLRange.Borders(XlBordersIndex.xlEdgeLeft). _
                                        Weight = XlBorderWeight.xlMedium Or _
                                        TempXLRange.Borders(XlBordersIndex.xlEdgeLeft). _
                                        Weight = XlBorderWeight.xlThick Then
                                        LeftLineWeight = 2
                                    End If
                                End If
                                If LeftLineWeight <> LeftLineStyle Then
                                    LeftLineStyle = SINGLEBOX
                                End If
                            End If
                        Next

                        ' Same check for the right edge, against the cells in the area's last
                        ' column.
                        XLRangeXLBorder = XLCell.MergeArea.Borders(XlBordersIndex.xlEdgeRight)

                        RightLineStyle = 0
                        If XLRangeXLBorder.LineStyle <> INVISIBLEBOX Then
                            RightLineStyle = 1
                            If XLRangeXLBorder.Weight = XlBorderWeight.xlMedium Or _
                                XLRangeXLBorder.Weight = XlBorderWeight.xlThick Then
                                RightLineStyle = 2
                            End If
                        End If
                        XLRangeXLBorder = Nothing
                        For Each TempXLRange In XLCell.MergeArea
                            If TempXLRange.Column = XLCell.MergeArea.Column + _
                                    XLCell.MergeArea.Columns.Count - 1 Then
                                RightEdgeLineStyle = TempXLRange.Borders(XlBordersIndex.xlEdgeRight). _
                                            LineStyle
                                RightLineWeight = 0
                                If RightEdgeLineStyle <> INVISIBLEBOX Then
                                    RightLineWeight = 1
                                    If TempXLRange.Borders(XlBordersIndex.xlEdgeRight). _
                                        Weight = XlBorderWeight.xlMedium Or _
                                        TempXLRange.Borders(XlBordersIndex.xlEdgeRight). _
                                        Weight = XlBorderWeight.xlThick Then
                                        RightLineWeight = 2
                                    End If
                                End If
                                If RightLineWeight <> RightLineStyle Then
                                    RightLineStyle = SINGLEBOX
                                End If

                            End If
                        Next

                        '---------------------------------------------------------------------
                        For MergeColumn = 1 To StartColumn - 1
                            ' Widens the box by each further merged column, using the single-cell
                            ' width formula; a 3-column merge adds two column widths. Any row
                            ' gives the right width, since column width is the same down a column.
                            TempXLCell = XLRange.Cells(StartRow, Col + MergeColumn)
                            ColumnBoxWidth = (TempXLCell.ColumnWidth * 0.07248 + 0.0625) * 0.83 * _
                                    XScale
                            TextBoxWidth = TextBoxWidth + ColumnBoxWidth
                            TempXLCell = Nothing
                        Next

                        CellColumns = XLCell.MergeArea.Column
                        ' Makes the box taller by each further merged row's height, using the
                        ' row-height formula. For a 2-row merge of 15-point rows this adds 0.168 ×
                        ' YScale.
                        For CellRows = 1 To XLCell.MergeArea.Rows.Count - 1
                            TempXLCell = XLRange.Cells(Row + CellRows, CellColumns)
                            CellRowHeight = TempXLCell.Height
                            TextBoxHeight = TextBoxHeight + CellRowHeight / 100 * 1.12 * YScale
                            TempXLCell = Nothing
                        Next
                    Else
                        'Skip doing boxes
                        'since they'll already be in the cell
                        IsMerged = True
                    End If
                End If


                ' Left edge of the text, before the alignment offset is added.
                ScaledMTextWidth = X0

                ' Rotated text runs along the cell height, so its available width is the box
                ' height less a 0.0625 margin.
                If (Orientation = 90) Or (Orientation = -90) Then
                    CorrectedMergeWidth = TextBoxHeight - 0.0625
                Else
                    ' CalcX0 is the width the text may use, starting with this single column.
                    Dim CalcX0 As Double = CalculatedtextBoxWidth

                    ' Unwrapped, non-empty text may spill into empty neighbours. Left- and
                    ' centre-aligned text claims empty cells to the right, and right- and
                    ' centre-aligned text claims empty cells to the left. Each scan stops at the
                    ' first cell that shows text.
                    If XLCell.WrapText <> True And XLCell.Text <> "" Then
                        'In order to make sure the Cell should be treated
                        'properly, first check to make sure that the cell
                        'Has text.

                        'ADD CALCULATEDTEXTBOXWIDTH to 
                        'EACH CELL to the right that is empty!...

                        'Look to the right (for MULTI-ROW TEXT)
                        If _
                        (HorizontalAlignment = 1) Or _
                        (HorizontalAlignment = 4) Or _
                        (HorizontalAlignment = 7) Or _
                        (HorizontalAlignment = 2) Or _
                        (HorizontalAlignment = 5) Or _
                        (HorizontalAlignment = 8) Then

                            ' For example, text in a 0.559-wide cell with two empty cells to its
                            ' right, followed by a filled one, gets CalcX0 = 3 × 0.559 when the
                            ' widths are equal.
                            For OffsetColumns = Col + 1 To XCOLS
                                TempXLCell = XLRange.Cells(Row, OffsetColumns)
                                If Not TempXLCell.Text = "" Then Exit For
                                CalcX0 = CalcX0 + _
                                    (TempXLCell.ColumnWidth * 0.07248 + 0.0625) * 0.83 * _
                                    XScale
                                TempXLCell = Nothing
                            Next
                        End If

                        'Look to the left (for MULTI-ROW TEXT)
                        If _
                        (HorizontalAlignment = 3) Or _
                        (HorizontalAlignment = 6) Or _
                        (HorizontalAlignment = 9) Or _
                        (HorizontalAlignment = 2) Or _
                        (HorizontalAlignment = 5) Or _
                        (HorizontalAlignment = 8) Then

                            ' Scans leftward from Col - 1 down to column 1 of the range.
                            For OffsetColumns = 1 To Col - 1
                                TempXLCell = XLRange.Cells(Row, Col - OffsetColumns)
                                If Not TempXLCell.Text = "" Then Exit For
                                CalcX0 = CalcX0 + _
                                    (TempXLCell.ColumnWidth * 0.07248 + 0.0625) * 0.83 * _
                                    XScale
                                TempXLCell = Nothing
                            Next
                        End If

                    End If

                    'Ensure That the StartingPoint is Correct
                    If CalcX0 > TextBoxWidth Then
                        ' The larger of the overflow width and the (possibly merged) box width
                        ' wins, less a 0.0625 margin. A merged box is therefore never narrowed by
                        ' a shorter overflow.
                        CorrectedMergeWidth = CalcX0 - 0.0625
                    Else
                        CorrectedMergeWidth = TextBoxWidth - 0.0625
                    End If

                End If

                'Now draw the boxes, lines, and MText

                If Not CellColor = 16777215 And _
                    Not IsMerged = True Then
                    ' A fill rectangle is emitted for any fill colour other than 16777215, and
                    ' only by cells that draw their own box. Input1 to Input4 are the top-left
                    ' corner, the height and the width.
                    TempDrawingCommand.TypeName = "Rectangle"
                    TempDrawingCommand.Input1 = CStr(X0)
                    TempDrawingCommand.Input2 = CStr(Y0)
                    TempDrawingCommand.Input3 = CStr(TextBoxHeight)
                    TempDrawingCommand.Input4 = CStr(TextBoxWidth)
                    TempDrawingCommand.Input5 = CellString
                    TempDrawingCommand.Input6 = VerticalLineStyle
                    TempDrawingCommand.Input7 = "0"
                    TempDrawingCommand.Input8 = "0"
                    TempDrawingCommand.Input9 = "0"
                    TempDrawingCommand.Input10 = "0"
                    TempDrawingCommand.Input11 = "True"
                    TempDrawingCommand.Input12 = ""
                    TempDrawingCommand.Input13 = ""
                    TempDrawingCommand.Input14 = ""
                    TempDrawingCommand.Input15 = ""

                    OutputDrawingCommands.Add(TempDrawingCommand)
                End If

                'And draw boxes where appropriate

                If Not IsMerged = True Then
                    ' Each non-zero edge code becomes one Line command, with the code carried in
                    ' Input7. The top edge runs along Y0 from X0 to X0 + width.
                    If Not TopLineStyle = 0 Then

                        TempDrawingCommand.TypeName = "Line"
                        TempDrawingCommand.Input1 = CStr(X0)
                        TempDrawingCommand.Input2 = CStr(Y0)
                        TempDrawingCommand.Input3 = CStr(X0 + TextBoxWidth)
                        TempDrawingCommand.Input4 = CStr(Y0)
                        TempDrawingCommand.Input5 = CellString
                        TempDrawingCommand.Input6 = VerticalLineStyle
                        TempDrawingCommand.Input7 = TopLineStyle
                        TempDrawingCommand.Input8 = ""
                        TempDrawingCommand.Input9 = ""
                        TempDrawingCommand.Input10 = ""
                        TempDrawingCommand.Input11 = ""
                        TempDrawingCommand.Input12 = ""
                        TempDrawingCommand.Input13 = ""
                        TempDrawingCommand.Input14 = ""
                        TempDrawingCommand.Input15 = ""
                        OutputDrawingCommands.Add(TempDrawingCommand)
                    End If


                    ' Right edge, running from the top down to Y0 - height.
                    If Not RightLineStyle = 0 Then

                        TempDrawingCommand.TypeName = "Line"
                        TempDrawingCommand.Input1 = CStr(X0 + TextBoxWidth)
                        TempDrawingCommand.Input2 = CStr(Y0)
                        TempDrawingCommand.Input3 = CStr(X0 + TextBoxWidth)
                        TempDrawingCommand.Input4 = CStr(Y0 - TextBoxHeight)
                        TempDrawingCommand.Input5 = CellString
                        TempDrawingCommand.Input6 = VerticalLineStyle
                        TempDrawingCommand.Input7 = RightLineStyle
                        TempDrawingCommand.Input8 = ""
                        TempDrawingCommand.Input9 = ""
                        TempDrawingCommand.Input10 = ""
                        TempDrawingCommand.Input11 = ""
                        TempDrawingCommand.Input12 = ""
                        TempDrawingCommand.Input13 = ""
                        TempDrawingCommand.Input14 = ""
                        TempDrawingCommand.Input15 = ""

                        OutputDrawingCommands.Add(TempDrawingCommand)
                    End If

                    ' Bottom edge, along Y0 - height.
                    If Not BottomLineStyle = 0 Then

                        TempDrawingCommand.TypeName = "Line"
                        TempDrawingCommand.Input1 = CStr(X0)
                        TempDrawingCommand.Input2 = CStr(Y0 - TextBoxHeight)
                        TempDrawingCommand.Input3 = CStr(X0 + TextBoxWidth)
                        TempDrawingCommand.Input4 = CStr(Y0 - TextBoxHeight)
                        TempDrawingCommand.Input5 = CellString
                        TempDrawingCommand.Input6 = VerticalLineStyle
                        TempDrawingCommand.Input7 = BottomLineStyle
                        TempDrawingCommand.Input8 = ""
                        TempDrawingCommand.Input9 = ""
                        TempDrawingCommand.Input10 = ""
                        TempDrawingCommand.Input11 = ""
                        TempDrawingCommand.Input12 = ""
                        TempDrawingCommand.Input13 = ""
                        TempDrawingCommand.Input14 = ""
                        TempDrawingCommand.Input15 = ""

                        OutputDrawingCommands.Add(TempDrawingCommand)


                    End If

                    ' Left edge, at X0 from the top down to Y0 - height.
                    If Not LeftLineStyle = 0 Then

                        TempDrawingCommand.TypeName = "Line"
                        TempDrawingCommand.Input1 = CStr(X0)
                        TempDrawingCommand.Input2 = CStr(Y0)
                        TempDrawingCommand.Input3 = CStr(X0)
                        TempDrawingCommand.Input4 = CStr(Y0 - TextBoxHeight)
                        TempDrawingCommand.Input5 = CellString
                        TempDrawingCommand.Input6 = VerticalLineStyle
                        TempDrawingCommand.Input7 = LeftLineStyle
                        TempDrawingCommand.Input8 = ""
                        TempDrawingCommand.Input9 = ""
                        TempDrawingCommand.Input10 = ""
                        TempDrawingCommand.Input11 = ""
                        TempDrawingCommand.Input12 = ""
                        TempDrawingCommand.Input13 = ""
                        TempDrawingCommand.Input14 = ""
                        TempDrawingCommand.Input15 = ""

                        OutputDrawingCommands.Add(TempDrawingCommand)


                    End If

                    TempDrawingCommand = Nothing
                End If

                'Create a StringArray

                ReDim Preserve CellStringArray(1)

                Text = CellText
                NewAlignment = 0

                ' Empty cells stop here. They still get their box and fill, and X0 still advances
                ' at NextColumn.
                If CellText = "" Then GoTo NextColumn
                Try
                    ' Each font read is guarded on its own, so a failure gives Arial or "False"
                    ' instead of stopping the whole conversion. The flags are passed on as the
                    ' strings "True" or "False".
                    FontName = XLCell.Font.Name
                Catch ex As Exception
                    FontName = "Arial"
                End Try
                Try
                    If XLCell.Font.Bold = True Then
                        BoldStatus = "True"
                    Else
                        BoldStatus = "False"
                    End If
                Catch ex As Exception
                    BoldStatus = "False"
                End Try

                Try
                    If XLCell.Font.Italic = True Then
                        ItalicStatus = "True"
                    Else
                        ItalicStatus = "False"
                    End If
                Catch ex As Exception
                    ItalicStatus = "False"
                End Try

                Try
                    ' Any underline style other than none is reported as underlined.
                    If XLCell.Font.UnderLine = XlUnderlineStyle.xlUnderlineStyleNone _
                        Then
                        UnderlineStatus = "False"
                    Else
                        UnderlineStatus = "True"
                    End If
                Catch ex As Exception
                    UnderlineStatus = "False"
                End Try

                ' ScaledMTextWidth and ScaledMTextHeight become the text insertion point: X0 and
                ' Y0 plus an offset chosen by the alignment code.
                ScaledMTextHeight = Y0

                'Offset to avoid lines

                'Use the Default...
                XOffset = 0.046875
                ' Insets keep text off the cell lines: 0.046875 × XScale from the left or right
                ' edge, and 0.015625 × YScale vertically.
                Const YOffset As Double = 0.015625 'Default at 0.015625 for 9 PT.

                ' X is X0 + inset for left, X0 + width / 2 for centre, or X0 + width - inset for
                ' right. Y is Y0 + YOffset × YScale for top, Y0 - height / 2 for middle, or Y0 -
                ' height + 2 × YOffset × YScale for bottom. Code 5 with X0 = 1, width 0.56, Y0 = 8
                ' and height 0.168 gives (1.28, 7.916).
                If HorizontalAlignment = 1 Then

                    ScaledMTextWidth = ScaledMTextWidth + XOffset * XScale
                    ScaledMTextHeight = ScaledMTextHeight + YOffset * YScale
                ElseIf HorizontalAlignment = 2 Then

                    ScaledMTextWidth = ScaledMTextWidth + TextBoxWidth / 2

                    ScaledMTextHeight = ScaledMTextHeight + YOffset * YScale

                ElseIf HorizontalAlignment = 3 Then
                    ScaledMTextWidth = ScaledMTextWidth + _
                    TextBoxWidth - XOffset * XScale

                    ScaledMTextHeight = ScaledMTextHeight + YOffset * YScale
                ElseIf HorizontalAlignment = 4 Then
                    ScaledMTextWidth = ScaledMTextWidth + XOffset * XScale

                    ScaledMTextHeight = ScaledMTextHeight - TextBoxHeight / 2

                ElseIf HorizontalAlignment = 5 Then
                    ScaledMTextWidth = ScaledMTextWidth + TextBoxWidth / 2

                    ScaledMTextHeight = ScaledMTextHeight - TextBoxHeight / 2

                ElseIf HorizontalAlignment = 6 Then
                    ScaledMTextWidth = ScaledMTextWidth + _
                    TextBoxWidth - XOffset * XScale

                    ScaledMTextHeight = ScaledMTextHeight - TextBoxHeight / 2

                ElseIf HorizontalAlignment = 7 Then

                    ScaledMTextWidth = ScaledMTextWidth + XOffset * XScale

                    ScaledMTextHeight = ScaledMTextHeight - TextBoxHeight + _
                    YOffset * 2 * YScale


                ElseIf HorizontalAlignment = 8 Then
                    ScaledMTextWidth = ScaledMTextWidth + TextBoxWidth / 2

                    ScaledMTextHeight = ScaledMTextHeight - TextBoxHeight + _
                        YOffset * 2 * YScale

                ElseIf HorizontalAlignment = 9 Then
                    ScaledMTextWidth = ScaledMTextWidth + _
                       TextBoxWidth - XOffset * XScale

                    ScaledMTextHeight = ScaledMTextHeight - TextBoxHeight + _
                        YOffset * 2 * YScale
                End If

                ' Upward text has its alignment grid rotated to match: left/top (1) becomes 3,
                ' left/bottom (7) becomes 1, and centred (5) stays. The anchor also moves up by 2
                ' × YOffset × YScale.
                If Orientation = 90 Then
                    ScaledMTextHeight = ScaledMTextHeight + _
                        YOffset * 2 * YScale
                    'And change alignment accordingly
                    If HorizontalAlignment = 1 Then
                        HorizontalAlignment = 3
                    ElseIf HorizontalAlignment = 2 Then
                        HorizontalAlignment = 6
                    ElseIf HorizontalAlignment = 3 Then
                        HorizontalAlignment = 9
                    ElseIf HorizontalAlignment = 4 Then
                        HorizontalAlignment = 2
                    ElseIf HorizontalAlignment = 5 Then
                        HorizontalAlignment = 5
                    ElseIf HorizontalAlignment = 6 Then
                        HorizontalAlignment = 8
                    ElseIf HorizontalAlignment = 7 Then
                        HorizontalAlignment = 1
                    ElseIf HorizontalAlignment = 8 Then
                        HorizontalAlignment = 4
                    ElseIf HorizontalAlignment = 9 Then
                        HorizontalAlignment = 7
                    End If
                End If
                ' Downward text uses the opposite rotation: 1 becomes 7 and 3 becomes 1, and the
                ' anchor moves down by the same amount. Any other angle keeps its code.
                If Orientation = -90 Then
                    ScaledMTextHeight = ScaledMTextHeight - _
                        YOffset * 2 * YScale
                    'And change alignment accordingly
                    If HorizontalAlignment = 1 Then
                        HorizontalAlignment = 7
                    ElseIf HorizontalAlignment = 2 Then
                        HorizontalAlignment = 4
                    ElseIf HorizontalAlignment = 3 Then
                        HorizontalAlignment = 1
                    ElseIf HorizontalAlignment = 4 Then
                        HorizontalAlignment = 8
                    ElseIf HorizontalAlignment = 5 Then
                        HorizontalAlignment = 5
                    ElseIf HorizontalAlignment = 6 Then
                        HorizontalAlignment = 2
                    ElseIf HorizontalAlignment = 7 Then
                        HorizontalAlignment = 9
                    ElseIf HorizontalAlignment = 8 Then
                        HorizontalAlignment = 6
                    ElseIf HorizontalAlignment = 9 Then
                        HorizontalAlignment = 3
                    End If
                End If

                'Draw MText
                TempDrawingCommand = New DrawingCommand
                TempDrawingCommand.TypeName = "MText"
                TempDrawingCommand.Input1 = CStr(ScaledMTextWidth)
                TempDrawingCommand.Input2 = CStr(ScaledMTextHeight)
                ' Text height is the base ratio times the cell's relative font size, and width is
                ' the available width times MergeWidth. Input5 carries the possibly remapped
                ' alignment code and Input6 the angle.
                TempDrawingCommand.Input3 = CStr(XLREGULARFONTRATIO * FontSize)
                TempDrawingCommand.Input4 = CStr(CorrectedMergeWidth * MergeWidth)
                TempDrawingCommand.Input5 = CStr(HorizontalAlignment)
                TempDrawingCommand.Input6 = CStr(Orientation)
                TempDrawingCommand.Input7 = CellText
                TempDrawingCommand.Input8 = BoldStatus
                TempDrawingCommand.Input9 = ItalicStatus
                TempDrawingCommand.Input10 = UnderlineStatus
                TempDrawingCommand.Input11 = FontName
                TempDrawingCommand.Input12 = ""
                TempDrawingCommand.Input13 = ""
                TempDrawingCommand.Input14 = ""
                TempDrawingCommand.Input15 = ""

                OutputDrawingCommands.Add(TempDrawingCommand)

                'And move to the next column
NextColumn:
                ' X0 advances by only one visible column, even for a merged top-left cell. The
                ' covered cells still come next in the loop and draw no box of their own.
                X0 = X0 + CalculatedtextBoxWidth

                XLCell = Nothing

                'Look for next column and change X0 accordingly
                Col = Col + 1

            End While 'THIS CLOSES THE SECOND NEXT CLAUSE
            ' After the last column, moves to the next row, and Y0 then drops by this row's
            ' height.
            Row = Row + 1

            'And add in Y0 for every row
            Y0 = Y0 - CalculatedHeight
        End While 'This closes the first next clause.

        ' Once the range wrapper is released, the caller's XLRange reference may no longer be
        ' usable after this returns. A failure here is ignored.
        Try
            'Release com object for excel
            System.Runtime.InteropServices.Marshal. _
                ReleaseComObject(XLRange)

        Catch ex As Exception
        End Try


        ' Returns the list even when the loop ended through cancellation.
        Return OutputDrawingCommands

    End Function

#End Region


End Class
