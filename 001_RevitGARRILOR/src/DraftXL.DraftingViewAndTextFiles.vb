Imports System.Diagnostics
Imports System.Text
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

Partial Public Class DraftXL
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Scans running processes in enumeration order and returns the main window handle of the first
    ''' one whose main window title contains Title; Nothing for an IntPtr result is IntPtr.Zero,
    ''' which signals that no match was found.
    ''' </summary>
    Function FindWindowByTitle(ByVal Title As String) As IntPtr
        Dim Proc As Process
        For Each Proc In Process.GetProcesses
            If Proc.MainWindowTitle.Contains(Title) Then
                Dim Handle As IntPtr = Proc.MainWindowHandle
                Return Handle
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Revit only allows element creation, view scale changes and overrides inside an open
    ''' transaction, so callers must start one first. Text notes are all placed before any cell or
    ''' line, so the two passes share one progress count. A Nothing view makes the whole method a
    ''' no-op.
    ''' </summary>
    Private Sub CreateDraftingViewFromDrawingCommands(ByVal MyDrawingCommandsList As List(Of DrawingCommand), ByVal CurrentView As Autodesk.Revit.DB.View, ByVal MyDoc As Autodesk.Revit.DB.Document, ByVal MyUIDoc As Autodesk.Revit.UI.UIDocument)

        ' Cleared here so the flag reflects only this run.
        GotSmallLineError = False

        If CurrentView IsNot Nothing Then

            Dim TempScale As Double
            Try
                TempScale = CDbl(Me.ViewScaleFactorTextBox.Text)
            Catch ex As Exception
                TempScale = 1
            End Try

            ' CInt rounds the parsed scale to the nearest integer, with halves going to the even
            ' neighbour, so "48.5" becomes 48 and "96.4" becomes 96.
            CurrentView.Scale = CInt(TempScale)
            ' The maximum is the count of all commands, but only MText, Rectangle and Line
            ' commands advance the bar, so other type names keep it from reaching the end.
            ProgressBar1.Maximum = MyDrawingCommandsList.Count
            ProgressLabel.Text = "Drafting in Revit view..." & CurrentView.Name
            Me.Refresh()

            ProgressBar1.Value = 0

            'Handle Text Commands
            For Each DraftingCommand As DrawingCommand In MyDrawingCommandsList
                If DraftingCommand.TypeName = "MText" Then
                    ProgressBar1.Value += 1
                    ' Repainting and pumping messages every 10th text note, and every 20th cell or
                    ' line below, keeps the form responsive and lets a cancel click set
                    ' HasCancelled without slowing every command.
                    If ProgressBar1.Value Mod 10 = 0 Then
                        Me.Refresh()
                        System.Windows.Forms.Application.DoEvents()
                    End If
                    If HasCancelled = True Then
                        MsgBox("User Cancelled.", 0, "User Cancelled")
                        ' Exit For only ends the text pass; the cell-and-line pass below checks
                        ' the flag again at its first Rectangle or Line command, shows the message
                        ' a second time and leaves the method.
                        Exit For
                    End If
                    Try
                        ' Coordinates and width arrive in inches and are divided by 12 for Revit's
                        ' feet, so an Input1 of "30" places the note at U = 2.5 feet. Text size
                        ' and height are passed on unscaled.
                        Dim U As Double = CDbl(DraftingCommand.Input1) / 12
                        Dim L As Double = CDbl(DraftingCommand.Input2) / 12
                        Dim TextSize As Double = CDbl(DraftingCommand.Input3)
                        Dim TextNoteWidth As Double = (CDbl(DraftingCommand.Input4) / 12)
                        Dim DrawingScale As Integer = CInt(DraftingCommand.Input5)
                        Dim TextNoteHeight As Double = CDbl(DraftingCommand.Input6)
                        Dim TextNoteText As String = DraftingCommand.Input7
                        ' Inputs 8 to 11 go straight to GetOrSetTextTypeID along with the text
                        ' size, which supplies the text note type for this note.
                        Dim TextNoteTypeID As ElementId = GetOrSetTextTypeID(TextSize, DraftingCommand.Input8, DraftingCommand.Input9, DraftingCommand.Input10, DraftingCommand.Input11, MyDoc)
                        Dim XYZpoint As XYZ
                        XYZpoint = New XYZ(U, L, 0)
                        DrawTextOnView(XYZpoint, TextNoteWidth, DrawingScale, TextNoteHeight, TextNoteText, CurrentView, MyDoc, TextNoteTypeID)
                    Catch ex As Exception
                        ' A bad number or a Revit error on one note is reported and that note is
                        ' skipped; the loop goes on with the next command.
                        TaskDialog.Show("Text Error", ex.Message)
                    End Try
                End If
            Next DraftingCommand

            'Handle Cell Commands
            For Each DraftingCommand As DrawingCommand In MyDrawingCommandsList
                ' Cells and lines share this loop, so they are drawn interleaved in the order they
                ' appear in the file.
                If DraftingCommand.TypeName = "Rectangle" Then
                    ProgressBar1.Value += 1
                    If ProgressBar1.Value Mod 20 = 0 Then
                        Me.Refresh()
                        System.Windows.Forms.Application.DoEvents()
                    End If
                    If HasCancelled = True Then
                        MsgBox("User Cancelled.", 0, "User Cancelled")
                        Exit Sub
                    End If
                    Try
                        'Revit Model file in Feet, whereas our revit plans are drawn in inches.
                        Dim U As Double = CDbl(DraftingCommand.Input1) / 12
                        Dim L As Double = CDbl(DraftingCommand.Input2) / 12

                        ' Input5 and Input6 are not read for cells; height and width come from
                        ' Input3 and Input4.
                        Dim cellHeight As Double = CDbl(DraftingCommand.Input3) / 12
                        Dim cellWidth As Double = CDbl(DraftingCommand.Input4) / 12
                        Dim Border As Integer = CInt(DraftingCommand.Input7)
                        Dim LineStyle As Integer = CInt(DraftingCommand.Input8)
                        Dim BackgroungColor As Integer = CInt(DraftingCommand.Input9)
                        Dim TextColor As Integer = CInt(DraftingCommand.Input10)
                        DrawCellOnView(U, L, cellHeight, cellWidth, Border, LineStyle, BackgroungColor, TextColor, CurrentView, MyDoc)
                        ' The comparison is exact and case-sensitive, so only the string "True"
                        ' adds the hidden background region.
                        If DraftingCommand.Input11 = "True" Then
                            'Set Hidden to Background
                            Dim MyColl2 As FilteredElementCollector = New FilteredElementCollector(MyDoc)
                            MyColl2.OfClass(GetType(FilledRegionType))
                            ' Only the first filled region type named "Invisible Lines" is used
                            ' because of the Exit For below; if the document has none, the cell is
                            ' drawn without a background region.
                            Dim Regions = (From RegionType As FilledRegionType In MyColl2 Where RegionType.Name = "Invisible Lines" Select RegionType)
                            For Each R As FilledRegionType In Regions
                                Dim ID As ElementId
                                Dim Curves As New List(Of CurveLoop)
                                ' Five points with the last equal to the first give a closed
                                ' rectangle whose top-left corner is (U, L), extending right by
                                ' cellWidth and down by cellHeight. For U=1, L=2, width 0.5 and
                                ' height 0.25, the corners are (1,2), (1.5,2), (1.5,1.75) and
                                ' (1,1.75).
                                Dim arPnts(4) As XYZ
                                arPnts(0) = New XYZ((U), L, 0)
                                arPnts(1) = New XYZ((U) + cellWidth, L, 0)
                                arPnts(2) = New XYZ((U) + cellWidth, L - cellHeight, 0)
                                arPnts(3) = New XYZ((U), L - cellHeight, 0)
                                arPnts(4) = New XYZ((U), L, 0)
                                Dim m_PolyCurveLoop = New CurveLoop()
                                Dim ctr As Integer = 0
                                ' The loop runs for ctr 0 through 3, making four edges from
                                ' consecutive points, which closes the loop back at arPnts(0).
                                Do
                                    Dim MyCurve As Line = Line.CreateBound(arPnts(ctr), arPnts(ctr + 1))
                                    m_PolyCurveLoop.Append(MyCurve)
                                    ctr = ctr + 1
                                Loop While ctr <= 3
                                Curves.Add(m_PolyCurveLoop)
                                ' The region is created in the document's active view, not in
                                ' CurrentView.
                                ID = MyDoc.ActiveView.Id

                                Dim NewFilledRegion As FilledRegion = FilledRegion.Create(MyDoc, R.Id, ID, Curves)
                                Dim OverrideSettings As OverrideGraphicSettings
                                OverrideSettings = New OverrideGraphicSettings
                                ' The region is halftoned in the active view and sent behind other
                                ' detail elements there, so the cell's own lines and text draw
                                ' over it.
                                OverrideSettings.SetHalftone(True)
                                MyDoc.ActiveView.SetElementOverrides(NewFilledRegion.Id, OverrideSettings)
                                DetailElementOrderUtils.SendToBack(MyDoc, MyDoc.ActiveView, NewFilledRegion.Id)
                                Exit For
                            Next R
                        End If
                    Catch ex As Exception
                        ' Failures whose message contains "too small" are only recorded in
                        ' GotSmallLineError; every other cell failure is shown and the cell is
                        ' skipped.
                        If ex.Message.Contains("too small") = True Then
                            GotSmallLineError = True
                        Else
                            TaskDialog.Show("Cell Error", ex.Message)
                        End If
                    End Try
                End If

                'Handle Line Commands
                If DraftingCommand.TypeName = "Line" Then
                    ' Line commands are checked for cancel and handled in a Try block the same
                    ' way as cells, so one bad line is reported and skipped.
                    ProgressBar1.Value += 1
                    If ProgressBar1.Value Mod 20 = 0 Then
                        Me.Refresh()
                        System.Windows.Forms.Application.DoEvents()
                    End If
                    If HasCancelled = True Then
                        MsgBox("User Cancelled.", 0, "User Cancelled")
                        Exit Sub
                    End If
                    Try
                        ' Start point (Input1, Input2) and end point (Input3, Input4) are converted
                        ' from inches to feet the same way as cells.
                        Dim U As Double = CDbl(DraftingCommand.Input1) / 12
                        Dim L As Double = CDbl(DraftingCommand.Input2) / 12

                        Dim u2 As Double = CDbl(DraftingCommand.Input3) / 12
                        Dim L2 As Double = CDbl(DraftingCommand.Input4) / 12

                        Dim LineStyle As Integer = CInt(DraftingCommand.Input7)

                        ' Style 1 draws with "Normal" and style 2 with "Thick"; any other value
                        ' silently draws nothing.
                        If LineStyle = 1 Then
                            DrawLineOnView(New XYZ(U, L, 0), New XYZ(u2, L2, 0), "Normal", CurrentView, MyDoc)
                        ElseIf LineStyle = 2 Then
                            DrawLineOnView(New XYZ(U, L, 0), New XYZ(u2, L2, 0), "Thick", CurrentView, MyDoc)
                        End If
                    Catch ex As Exception
                        If ex.Message.Contains("too small") = True Then
                            GotSmallLineError = True
                        Else
                            TaskDialog.Show("Line Error", ex.Message)
                        End If
                    End Try
                End If
            Next DraftingCommand

        End If

    End Sub

    ''' <summary>
    ''' When the file is missing, a dialog is shown and the function ends without a Return, so it
    ''' yields Nothing rather than an empty list, and callers must check for that.
    ''' </summary>
    Private Function GetDrawingCommandsFromTxt(ByVal MyFileName As String) As List(Of DrawingCommand)

        Dim MyDrawingCommandsList As New List(Of DrawingCommand)

        'Does History File still exist wherre we expect?
        If System.IO.File.Exists(MyFileName) = False Then
            'Put up a dialog telling them they don't have a history.
            TaskDialog.Show("Missing File", "Unable to find file: " & MyFileName)
        Else
            Dim tmpListOfStrings As List(Of String)
            tmpListOfStrings = New List(Of String)
            Dim DraftingCommandEntry As String()
            Dim FullyParsedDrawingCommand As DrawingCommand
            Dim TabSeparators(0) As Char
            TabSeparators(0) = vbTab
            Dim MyCount As Integer
            ' ReadAllLines sits outside the Try blocks, so an unreadable file throws to the
            ' caller.
            Dim MyLines As Array = IO.File.ReadAllLines(MyFileName)
            tmpListOfStrings.AddRange(MyLines)
            Try
                For MyCount = 0 To tmpListOfStrings.Count - 1
                    Try
                        ' Blank or whitespace-only lines are skipped but still counted, so the
                        ' reported line number MyCount + 1 matches the line in the file.
                        If tmpListOfStrings(MyCount).Trim = "" Then
                            Continue For
                        Else
                            ' Each line needs at least 16 tab-separated fields, indexes 0 to 15; a
                            ' shorter line throws on the first missing index and is reported and
                            ' skipped, while extra fields are ignored.
                            DraftingCommandEntry = tmpListOfStrings(MyCount).Split(TabSeparators)
                            FullyParsedDrawingCommand.TypeName = DraftingCommandEntry(0)
                            FullyParsedDrawingCommand.Input1 = DraftingCommandEntry(1)
                            FullyParsedDrawingCommand.Input2 = DraftingCommandEntry(2)
                            FullyParsedDrawingCommand.Input3 = DraftingCommandEntry(3)
                            FullyParsedDrawingCommand.Input4 = DraftingCommandEntry(4)
                            FullyParsedDrawingCommand.Input5 = DraftingCommandEntry(5)
                            FullyParsedDrawingCommand.Input6 = DraftingCommandEntry(6)
                            FullyParsedDrawingCommand.Input7 = DraftingCommandEntry(7)
                            FullyParsedDrawingCommand.Input8 = DraftingCommandEntry(8)
                            FullyParsedDrawingCommand.Input9 = DraftingCommandEntry(9)
                            FullyParsedDrawingCommand.Input10 = DraftingCommandEntry(10)
                            FullyParsedDrawingCommand.Input11 = DraftingCommandEntry(11)
                            FullyParsedDrawingCommand.Input12 = DraftingCommandEntry(12)
                            FullyParsedDrawingCommand.Input13 = DraftingCommandEntry(13)
                            FullyParsedDrawingCommand.Input14 = DraftingCommandEntry(14)
                            FullyParsedDrawingCommand.Input15 = DraftingCommandEntry(15)
                            ' The same variable is filled for every line, and every one of its 16
                            ' fields is overwritten before each Add.
                            MyDrawingCommandsList.Add(FullyParsedDrawingCommand)
                        End If
                    Catch ex As Exception
                        TaskDialog.Show("Read Error", "Error reading line " & MyCount + 1 & " of file: " & MyFileName & " .  This line will be skipped." & vbCrLf & vbCrLf & "Contents of entry with error: " & tmpListOfStrings(MyCount) & vbCrLf & vbCrLf & ex.Message)
                    End Try
                Next MyCount
            Catch ex As Exception
                MsgBox(ex.Message, 0, "Read Error")
            End Try
            Return MyDrawingCommandsList
        End If
    End Function

    ''' <summary>
    ''' A missing file is not reported here; the function returns Nothing without any dialog.
    ''' </summary>
    Private Function GetDraftXLProjectFilesFromTxt(ByVal MyFileName As String) As List(Of DraftXLProjectFile)
        Dim MyDraftXLProjectFileList As New List(Of DraftXLProjectFile)
        'Does History File still exist wherre we expect?
        If System.IO.File.Exists(MyFileName) = False Then
        Else
            Dim tmpListOfStrings As List(Of String)
            tmpListOfStrings = New List(Of String)
            Dim MyDraftXLProjectFile As String()
            Dim FullyParsedDrawingCommand As DraftXLProjectFile
            Dim TabSeparators(0) As Char
            TabSeparators(0) = vbTab
            Dim MyCount As Integer
            Dim MyLines As Array = IO.File.ReadAllLines(MyFileName)
            tmpListOfStrings.AddRange(MyLines)
            Try
                For MyCount = 0 To tmpListOfStrings.Count - 1
                    Try
                        If tmpListOfStrings(MyCount).Trim = "" Then
                            Continue For
                        Else
                            ' Each line needs at least four fields (Source, Range, RevitView,
                            ' CADFile); a shorter line is reported and skipped.
                            MyDraftXLProjectFile = tmpListOfStrings(MyCount).Split(TabSeparators)
                            FullyParsedDrawingCommand.Source = MyDraftXLProjectFile(0)
                            FullyParsedDrawingCommand.Range = MyDraftXLProjectFile(1)
                            FullyParsedDrawingCommand.RevitView = MyDraftXLProjectFile(2)
                            FullyParsedDrawingCommand.CADFile = MyDraftXLProjectFile(3)
                            ' The fifth field is optional, so a line without a date is kept with
                            ' an empty DateUpdated.
                            Try
                                FullyParsedDrawingCommand.DateUpdated = MyDraftXLProjectFile(4)
                            Catch ex As Exception
                                FullyParsedDrawingCommand.DateUpdated = ""
                            End Try
                            MyDraftXLProjectFileList.Add(FullyParsedDrawingCommand)
                        End If
                    Catch ex As Exception
                        TaskDialog.Show("Read Error", "Error reading line " & MyCount + 1 & " of file: " & MyFileName & " .  This line will be skipped." & vbCrLf & vbCrLf & "Contents of entry with error: " & tmpListOfStrings(MyCount) & vbCrLf & vbCrLf & ex.Message)
                    End Try
                Next MyCount
            Catch ex As Exception
                MsgBox(ex.Message, 0, "Read Error")
            End Try
            Return MyDraftXLProjectFileList
        End If
    End Function

    ''' <summary>
    ''' History entries are keyed by their first four tab-separated fields: the first existing line
    ''' with the same key is replaced by LineToWrite, and otherwise LineToWrite is appended. A
    ''' missing file is created holding only the new line. All writes use Unicode (UTF-16) encoding.
    ''' </summary>
    Private Sub AddOrReplaceLineInTextFile(ByVal MyFileName As String, ByVal LineToWrite As String)
        Dim tmpListOfStrings As New List(Of String)
        'Does File Exist?
        If System.IO.File.Exists(MyFileName) = True Then
            Dim MyLines As Array = IO.File.ReadAllLines(MyFileName)
            tmpListOfStrings.AddRange(MyLines)
            Try
                Dim TabSeparators(0) As Char
                TabSeparators(0) = vbTab

                Dim found As Boolean
                Dim ctr As Integer
                Dim ExistingParts() As String
                Dim NewParts() As String
                found = False
                For ctr = 0 To tmpListOfStrings.Count - 1
                    Try
                        If tmpListOfStrings(ctr).Trim = "" Then
                            Continue For
                        Else
                            ExistingParts = tmpListOfStrings(ctr).Split(TabSeparators)
                            ' LineToWrite must itself have at least four fields, or every
                            ' comparison throws and each existing line is reported as unreadable.
                            NewParts = LineToWrite.Split(TabSeparators)
                            ' Only the first matching line is replaced; any later lines with the
                            ' same key stay as they are.
                            If ExistingParts(0) = NewParts(0) And ExistingParts(1) = NewParts(1) _
                            And ExistingParts(2) = NewParts(2) And ExistingParts(3) = NewParts(3) Then
                                tmpListOfStrings(ctr) = LineToWrite
                                found = True
                                Exit For
                            End If
                        End If
                    Catch ex As Exception
                        TaskDialog.Show("Read Error", "Error reading line " & ctr + 1 & " of file: " & MyFileName & " .  This line will be skipped." & vbCrLf & vbCrLf & "Contents of entry with error: " & tmpListOfStrings(ctr) & vbCrLf & vbCrLf & ex.Message)
                    End Try
                Next ctr
                If found = False Then
                    'Add entry at bottom
                    tmpListOfStrings.Insert(tmpListOfStrings.Count, LineToWrite)
                End If

                ' ToArray yields a String array, which implements IEnumerable(Of String), so the
                ' TryCast below succeeds.
                MyLines = tmpListOfStrings.ToArray
                Try
                    Dim MyList As IEnumerable(Of String)
                    MyList = TryCast(MyLines, IEnumerable(Of String))
                    System.IO.File.WriteAllLines(MyFileName, MyList, Encoding.Unicode)
                Catch ex As Exception
                    'Folder itself probably read only
                    Dim MyAltLocation As String
                    Try
                        ' On a failed write, the same update is retried at the local history path.
                        ' The inequality check stops the recursion when that path is the one that
                        ' just failed.
                        MyAltLocation = GetLocalDraftXLFilePath()
                        If MyAltLocation <> MyFileName Then
                            AddOrReplaceLineInTextFile(MyAltLocation, LineToWrite)
                        End If
                    Catch ex3 As Exception

                    End Try
                    ' If GetLocalDraftXLFilePath threw, MyAltLocation is still Nothing and the
                    ' message shows no backup path.
                    MsgBox("Unable to Write History File for this Project to " & MyFileName & ".  Folder may be read-only." & vbCrLf & vbCrLf & "Making backup history file: " & MyAltLocation, 0, "Unable to Write History File")
                End Try
            Catch ex As Exception
                MsgBox(ex.Message, 0, "Read Error")
            End Try
        Else
            ' With no existing file there is nothing to match, so the file is written with this
            ' single line.
            tmpListOfStrings.Add(LineToWrite)
            Dim MyLines As Array = tmpListOfStrings.ToArray
            Try
                Dim MyList As IEnumerable(Of String)
                MyList = TryCast(MyLines, IEnumerable(Of String))
                System.IO.File.WriteAllLines(MyFileName, MyList, Encoding.Unicode)
            Catch ex As Exception
                Dim MyAltLocation As String
                Try
                    MyAltLocation = GetLocalDraftXLFilePath()
                    If MyAltLocation <> MyFileName Then
                        AddOrReplaceLineInTextFile(MyAltLocation, LineToWrite)
                    End If
                Catch ex3 As Exception

                End Try
                MsgBox("Unable to Write History File for this Project to " & MyFileName & ".  Folder may be read-only." & vbCrLf & vbCrLf & "Making backup history file: " & MyAltLocation, 0, "Unable to Write History File")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Removes the first line whose first four fields match those of LineToWrite. Lines that cannot
    ''' be split that far are skipped silently, and a missing file leaves nothing to change. Unlike
    ''' AddOrReplaceLineInTextFile, a failed write is only reported, with no fallback location.
    ''' </summary>
    Private Sub RemoveLineInTextFile(ByVal MyFileName As String, ByVal LineToWrite As String)
        Dim tmpListOfStrings As New List(Of String)
        'Does File Exist?
        If System.IO.File.Exists(MyFileName) = True Then
            Dim MyLines As Array = IO.File.ReadAllLines(MyFileName)
            tmpListOfStrings.AddRange(MyLines)
            Try
                Dim TabSeparators(0) As Char
                TabSeparators(0) = vbTab

                Dim ctr As Integer
                Dim ExistingParts() As String
                Dim NewParts() As String
                For ctr = 0 To tmpListOfStrings.Count - 1
                    Try
                        If tmpListOfStrings(ctr).Trim = "" Then
                            Continue For
                        Else
                            ExistingParts = tmpListOfStrings(ctr).Split(TabSeparators)
                            NewParts = LineToWrite.Split(TabSeparators)
                            If ExistingParts(0) = NewParts(0) And ExistingParts(1) = NewParts(1) _
                            And ExistingParts(2) = NewParts(2) And ExistingParts(3) = NewParts(3) Then
                                ' Remove deletes the first string equal to this line. Any earlier
                                ' identical line would already have matched the key, so this is
                                ' the line just found.
                                tmpListOfStrings.Remove(tmpListOfStrings(ctr))
                                Exit For
                            End If
                        End If
                    Catch ex As Exception
                        'Do Nothing
                    End Try
                Next ctr

                MyLines = tmpListOfStrings.ToArray
                Dim MyList As IEnumerable(Of String)
                MyList = TryCast(MyLines, IEnumerable(Of String))
                ' The whole file is rewritten in Unicode even when no line matched.
                System.IO.File.WriteAllLines(MyFileName, MyList, Encoding.Unicode)
            Catch ex As Exception
                MsgBox(ex.Message, 0, "Write Error")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns the id of the text type named "Imported_ArialNarrow", creating it by duplicating an
    ''' existing text type when needed. Duplicating changes the document, so an open transaction is
    ''' required. If there are no text types, or every duplication fails, the loop ends without a
    ''' Return and the function yields Nothing.
    ''' </summary>
    Private Function GetDefaultTextTypeID(ByVal MyDoc As Document) As ElementId
        'Get one text type for deciding what to do for the row.
        Dim MyColl12 As FilteredElementCollector = New FilteredElementCollector(MyDoc)
        MyColl12.OfClass(GetType(Autodesk.Revit.DB.TextNoteType))
        Dim MyIDs As ICollection(Of ElementId) = MyColl12.ToElementIds
        Dim DefaultTextTypeID As ElementId
        For Each TnID As Autodesk.Revit.DB.ElementId In MyIDs
            Dim TT As Autodesk.Revit.DB.TextNoteType
            ' The collector holds only TextNoteType elements, so this TryCast does not return
            ' Nothing.
            TT = TryCast(MyDoc.GetElement(TnID), Autodesk.Revit.DB.TextNoteType)
            ' Only the current type's name is tested. If the first type is not the target, it is
            ' duplicated under the target name at once.
            If TT.Name = "Imported_ArialNarrow" Then
                DefaultTextTypeID = TT.Id
                Return DefaultTextTypeID
            Else
                Try
                    Dim NewTextNoteType As Autodesk.Revit.DB.Element
                    ' If duplication throws, the exception is swallowed and the next type is
                    ' tried; the loop therefore keeps going until one duplication succeeds or it
                    ' reaches the existing "Imported_ArialNarrow" type.
                    NewTextNoteType = TT.Duplicate("Imported_ArialNarrow")
                    Dim NewTT As Autodesk.Revit.DB.TextNoteType
                    NewTT = TryCast(NewTextNoteType, Autodesk.Revit.DB.TextNoteType)
                    If NewTT IsNot Nothing Then
                        ' The new type is set by parameter name to the Arial Narrow font, a fixed
                        ' text size and a Background value of 1 before its id is returned.
                        NewTT.Parameter("Text Font").Set("Arial Narrow")
                        NewTT.Parameter("Text Size").Set(0.009114583333333334)
                        NewTT.Parameter("Background").Set(1)
                        DefaultTextTypeID = NewTT.Id
                        Return DefaultTextTypeID
                    End If
                Catch ex As Exception

                End Try
            End If
        Next TnID
    End Function

End Class
