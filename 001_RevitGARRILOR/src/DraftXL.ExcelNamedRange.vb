Option Explicit On

Imports Microsoft.Office.Interop
Imports System
Imports System.Runtime.InteropServices.Marshal

Partial Public Class DraftXL
    Inherits System.Windows.Forms.Form

    Private Function GetDrawingCommandsFromExcelNamedRange(CurrentDraftXLProjectFile As DraftXLProjectFile) As List(Of DrawingCommand)

        Dim listOfDrawingCommands As New List(Of DrawingCommand)

        Dim ExcelNamedRange As Excel.Range

        Dim Source As String
        Dim Range As String

        ' An empty range shows a prompt and returns the empty list created above.
        If CurrentDraftXLProjectFile.Range <> "" Then

            Range = CurrentDraftXLProjectFile.Range

            If Range <> "" Then

                'Check if file exists
                If System.IO.File.Exists(CurrentDraftXLProjectFile.Source) Then

                    Source = CurrentDraftXLProjectFile.Source

                    InitializeExcel(Source, True)

                    Dim iExcelWorksheetIndex As Integer
                    ' The loop walks Names by zero-based position through Cast and
                    ' ElementAtOrDefault. The first name equal to Range wins, so when names are
                    ' duplicated only the first match is used.
                    For iExcelRangeIndex As Integer = 0 To mExcelWorkbook.Names.Count - 1
                        Dim oExcelName As Object = mExcelWorkbook.Names.Cast(Of Object)().ElementAtOrDefault(iExcelRangeIndex)
                        If oExcelName.Name = Range Then
                            'Get the index of the worksheet containing the named range
                            iExcelWorksheetIndex = oExcelName.RefersToRange.Worksheet.index
                            'If found the range, get the range of cells within the worksheet at that index
                            ExcelNamedRange = mExcelWorkbook.Worksheets(iExcelWorksheetIndex).Range(oExcelName.RefersTo)
                        End If
                        Try
                            ReleaseComObject(oExcelName)
                        Catch ex As Exception
                        End Try
                        If ExcelNamedRange IsNot Nothing Then Exit For
                    Next

                    ' When no name matched, an error is shown, screen updating and window
                    ' visibility are still restored, and Nothing is returned so nothing is drawn.
                    If ExcelNamedRange Is Nothing Then
                        MsgBox("Error reading range " & Range)
                        listOfDrawingCommands = Nothing
                    Else
                        listOfDrawingCommands = GetDrawingCommandsFromExcelRange(ExcelNamedRange)
                    End If

                    mExcelApplication.ScreenUpdating = True

                    Dim oExcelWindow As Excel.Window

                    For Each oExcelWindow In mExcelWorkbook.Windows
                        oExcelWindow.Visible = True
                        Try
                            ReleaseComObject(oExcelWindow)
                        Catch ex As Exception
                        End Try
                    Next

                    'Release
                    Try
                        ' Each window is released inside the loop above. Any error from
                        ' releasing is swallowed.
                        ReleaseComObject(ExcelNamedRange)
                    Catch ex As Exception
                    End Try

                End If


            End If
        Else
            MsgBox("Please select a named range to export.")
        End If


        Return listOfDrawingCommands


    End Function

End Class
