Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture

Partial Public Class ViewAndSheetCreatorWEditor
    Inherits System.Windows.Forms.Form

    Private Sub GenerateListArraysFromTemplate()
        If DoneInitializing = False Then
            Exit Sub
        End If
        ' The level set is read before the Try, so an error here is not caught by this method's
        ' handlers; the same set drives both the view and the sheet passes below.
        Dim AllLevels As ElementSet = GetElementSetFromCategory(BuiltInCategory.OST_Levels)
        Try
            Dim MyLevel As Level
            Dim LevelElement As Element
            Dim MyView As View
            MyView = MyDoc.ActiveView

            ' Clearing first makes each regeneration replace the view list rather than append to
            ' it.
            ViewsToCreateDataGrid.Rows.Clear()
            'First get the level on which the current view is
            MyLevel = MyDoc.GetElement(MyView.LevelId)
            ' When the active view has no level, the first element in the level set is used
            ' instead. That level's name only fills the second column of the per-project rows.
            If MyLevel Is Nothing Then
                For Each LevelElement In AllLevels
                    MyLevel = TryCast(LevelElement, Level)
                    Exit For
                Next
            End If
            Dim ViewIndex As Integer
            ' Each loop stops one short of the row count, so the grid's last row is skipped; in a
            ' grid that lets users add rows, that is the empty new-entry row.
            For ViewIndex = 0 To Me.ViewsPerProjectDataGrid.Rows.Count - 2
                Dim ViewNumberScheme As String = CStr(Me.ViewsPerProjectDataGrid.Rows(ViewIndex).Cells(0).Value)
                Dim ViewNamingScheme As String = MyLevel.Name
                Dim ViewTitleBlockName As String = CStr(Me.ViewsPerProjectDataGrid.Rows(ViewIndex).Cells(1).Value)
                Dim ViewTemplate As String = CStr(Me.ViewsPerProjectDataGrid.Rows(ViewIndex).Cells(2).Value)
                Dim OverridePrefix As String = CStr(Me.ViewsPerProjectDataGrid.Rows(ViewIndex).Cells(3).Value)
                Dim OverrideSuffix As String = CStr(Me.ViewsPerProjectDataGrid.Rows(ViewIndex).Cells(4).Value)
                Dim ViewNumberIncrement As String = CStr(Me.ViewsPerProjectDataGrid.Rows(ViewIndex).Cells(5).Value)
                Dim ReferenceSheetName As String = CStr(Me.ViewsPerProjectDataGrid.Rows(ViewIndex).Cells(6).Value)
                Dim MyViewGrid As String = CStr(Me.ViewsPerProjectDataGrid.Rows(ViewIndex).Cells(7).Value)
                Me.ViewsToCreateDataGrid.Rows.Add(ViewNumberScheme, ViewNamingScheme, ViewTitleBlockName, ViewTemplate, OverridePrefix, OverrideSuffix, ViewNumberIncrement, ReferenceSheetName, MyViewGrid)
            Next
            ' This inner Try lets a failure in the per-level view pass end only that pass, so the
            ' sheet list is still rebuilt.
            Try
                For Each LevelElement In AllLevels
                    MyLevel = TryCast(LevelElement, Level)
                    Dim MyLevelName As String = MyLevel.Name
                    Dim MatchingLevelFound As Boolean = False
                    For RowIndex As Integer = 0 To Me.LevelDataGrid.Rows.Count - 2
                        ' Matching is by exact level name. A level missing from the level grid
                        ' gets no per-level rows, and a name listed twice still counts once
                        ' because of Exit For.
                        If Me.LevelDataGrid.Rows(RowIndex).Cells(0).Value = MyLevelName Then
                            MatchingLevelFound = True
                            Exit For
                        End If
                    Next

                    If MatchingLevelFound Then

                        For ViewIndex = 0 To Me.ViewsPerLevelDataGrid.Rows.Count - 2

                            ' For a level named "Level 2" and a template cell "Floor Plan", the
                            ' name becomes "Level 2 - Floor Plan".
                            Dim ViewNamingScheme As String = MyLevel.Name & " - " & Me.ViewsPerLevelDataGrid.Rows(ViewIndex).Cells(0).Value
                            Dim ViewNumberScheme As String = MyLevel.Name
                            Dim ViewTitleBlockName As String = CStr(Me.ViewsPerLevelDataGrid.Rows(ViewIndex).Cells(1).Value)
                            Dim OverridePrefix As String = CStr(Me.ViewsPerLevelDataGrid.Rows(ViewIndex).Cells(2).Value)
                            Dim OverrideSuffix As String = CStr(Me.ViewsPerLevelDataGrid.Rows(ViewIndex).Cells(3).Value)
                            Dim ViewNumberIncrement As String = CStr(Me.ViewsPerLevelDataGrid.Rows(ViewIndex).Cells(4).Value)
                            Dim ReferenceSheetName As String = CStr(Me.ViewsPerLevelDataGrid.Rows(ViewIndex).Cells(5).Value)
                            Dim ViewTemplate As String = CStr(Me.ViewsPerLevelDataGrid.Rows(ViewIndex).Cells(6).Value)
                            Dim MyViewGrid As String = CStr(Me.ViewsPerLevelDataGrid.Rows(ViewIndex).Cells(7).Value)

                            Dim MyViewGridName As String = ""
                            ' A null cell compares equal to "" here, so the grid-name lookup only
                            ' runs when the template has grid text.
                            If MyViewGrid <> "" Then
                                ' The level's grid name is looked up again by name in the level
                                ' grid's second column. A blank entry falls back to "X".
                                For HoldIndex As Integer = 0 To Me.LevelDataGrid.Rows.Count - 2
                                    If MyLevelName = Me.LevelDataGrid.Rows(HoldIndex).Cells(0).Value Then
                                        MyViewGridName = CStr(Me.LevelDataGrid.Rows(HoldIndex).Cells(1).Value)
                                        Exit For
                                    End If
                                Next
                                If MyViewGridName = "" Then
                                    MyViewGridName = "X"
                                End If
                            End If
                            ' Example: template "A-#" on a level whose grid name is "3" gives
                            ' "A-3", or "A-X" if that grid name is blank. An empty template stays
                            ' empty, and the null check keeps Replace from being called on a null
                            ' cell.
                            If MyViewGrid IsNot Nothing Then
                                MyViewGrid = MyViewGrid.Replace("#", MyViewGridName)
                            End If
                            Me.ViewsToCreateDataGrid.Rows.Add(ViewNamingScheme, ViewNumberScheme, ViewTitleBlockName, OverridePrefix, OverrideSuffix, ViewNumberIncrement, ReferenceSheetName, ViewTemplate, MyViewGrid)
                        Next
                    End If
                Next
            Catch ex As Exception
            End Try
            'Now for SHEETS!!!
            Me.SheetsToCreateDataGrid.Rows.Clear()
            ' Per-project sheet rows are copied once, unchanged, into the first two columns.
            For ViewIndex = 0 To Me.SheetsPerProjectDataGrid.Rows.Count - 2
                Dim TitleBlockName As String = CStr(Me.SheetsPerProjectDataGrid.Rows(ViewIndex).Cells(0).Value)
                Dim SheetNumberProjectPrefix As String = CStr(Me.SheetsPerProjectDataGrid.Rows(ViewIndex).Cells(1).Value)
                Me.SheetsToCreateDataGrid.Rows.Add(TitleBlockName, SheetNumberProjectPrefix)
            Next
            For Each LevelElement In AllLevels
                MyLevel = TryCast(LevelElement, Level)
                Dim MyLevelName As String = MyLevel.Name
                Dim MatchingLevelFound As Boolean = False
                For RowIndex As Integer = 0 To Me.LevelDataGrid.Rows.Count - 2
                    If Me.LevelDataGrid.Rows(RowIndex).Cells(0).Value = MyLevelName Then
                        MatchingLevelFound = True
                        Exit For
                    End If
                Next

                ' This follows the same level-name match as the view pass, so only levels listed
                ' in the level grid produce sheets.
                If MatchingLevelFound Then
                    For SheetIndex As Integer = 0 To Me.SheetsPerLevelDataGrid.Rows.Count - 2
                        ' Unlike the view pass, the grid lookup and the "X" fallback always run,
                        ' because every sheet number template goes through the "#" replacement.
                        Dim MyLevelGridName As String = ""
                        For HoldIndex As Integer = 0 To Me.LevelDataGrid.Rows.Count - 2
                            If MyLevelName = Me.LevelDataGrid.Rows(HoldIndex).Cells(0).Value Then
                                MyLevelGridName = CStr(Me.LevelDataGrid.Rows(HoldIndex).Cells(1).Value)
                                Exit For
                            End If
                        Next
                        If MyLevelGridName = "" Then
                            MyLevelGridName = "X"
                        End If
                        Dim SheetNumberScheme As String = CStr(Me.SheetsPerLevelDataGrid.Rows(SheetIndex).Cells(0).Value)
                        Dim SheetNumber As String = If(SheetNumberScheme Is Nothing, SheetNumberScheme, SheetNumberScheme.Replace("#", MyLevelGridName))
                        ' The level name is upper-cased. For example, "Level 2" with "Floor Plan"
                        ' gives "LEVEL 2 - FLOOR PLAN".
                        Dim SheetName As String = UCase(MyLevel.Name) & " - " & Me.SheetsPerLevelDataGrid.Rows(SheetIndex).Cells(1).Value
                        Me.SheetsToCreateDataGrid.Rows.Add(SheetNumber, SheetName)
                    Next
                End If
            Next
            ' Both lists are sorted ascending on their first column, which mixes per-project and
            ' per-level rows together. Text values sort character by character, so "10" comes
            ' before "2".
            Me.ViewsToCreateDataGrid.Sort(Me.ViewsToCreateDataGrid.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
            Me.ViewsToCreateDataGrid.Refresh()
            Me.SheetsToCreateDataGrid.Sort(Me.SheetsToCreateDataGrid.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
            Me.SheetsToCreateDataGrid.Refresh()
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Only the two output lists are emptied. The template grids and the level grid keep their
    ''' rows, so generating again rebuilds from them.
    ''' </summary>
    Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearButton.Click
        SheetsToCreateDataGrid.Rows.Clear()
        ViewsToCreateDataGrid.Rows.Clear()
    End Sub
    Private Sub ManualRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManualRadioButton.CheckedChanged
        ' The clear button is visible only while manual mode is selected.
        ClearButton.Visible = ManualRadioButton.Checked
    End Sub
    Private Sub GenerateRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GenerateRadioButton.CheckedChanged
        ' CheckedChanged also fires when this button is unchecked, and this test makes the lists
        ' regenerate only when generate mode is turned on.
        If GenerateRadioButton.Checked Then
            GenerateListArraysFromTemplate()
        End If
    End Sub

    Private Sub CreateViewsCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateViewsCheckBox.CheckedChanged
        ' Placement on sheets, offsets, units and the view template lock all apply only to created
        ' views, so they are enabled only while view creation is ticked.
        PlaceViewOnSheetCheckBox.Enabled = CreateViewsCheckBox.Checked
        XOffsetTextBox.Enabled = CreateViewsCheckBox.Checked
        YOffsetTextBox.Enabled = CreateViewsCheckBox.Checked
        UnitsComboBox.Enabled = CreateViewsCheckBox.Checked
        XLabel.Enabled = CreateViewsCheckBox.Checked
        YLabel.Enabled = CreateViewsCheckBox.Checked
        LockViewTemplateCheckBox.Enabled = CreateViewsCheckBox.Checked
    End Sub
    Private Sub CreateSheetsCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateSheetsCheckBox.CheckedChanged
        ' The title block choice is enabled only while sheet creation is ticked.
        TitleBlockComboBox.Enabled = CreateSheetsCheckBox.Checked
        TitleblockLabel.Enabled = CreateSheetsCheckBox.Checked
    End Sub
    Private Sub CreateViewsSheetsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateViewsSheetsButton.Click
        ' This handler does no checks of its own before handing off to
        ' CreateViewsAndSheetsFromLists.
        CreateViewsAndSheetsFromLists()
    End Sub

End Class
