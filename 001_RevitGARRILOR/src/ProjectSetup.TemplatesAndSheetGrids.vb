Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.DB.Analysis
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports Autodesk.Revit.UI.Selection

Imports System.Math
Imports Excel = Microsoft.Office.Interop.Excel


Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

#Region "Load Templates from Excel"

    ''' <summary>
    ''' Rebuilds the template list from the model's view templates, opens the workbook, and fills
    ''' the four template grids from fixed column blocks starting at row 3. It then saves and closes
    ''' the workbook and quits Excel only if no other workbook is still open. The sheet and view
    ''' sections have separate Try blocks, so a failure in one still lets the other load. The outer
    ''' Catch covers the model query, opening the workbook, and closing it.
    ''' </summary>
    Private Sub SetTemplateArraysFromExcel(ExcelPathToUse As String)
        Try
            ' Cleared rather than reallocated, so model templates and spreadsheet templates end up
            ' in one list with no leftovers from an earlier load.
            CurrentListOfViewTemplates.Clear()

            'Add the view templates of the model
            Dim viewCollector As New FilteredElementCollector(MyDoc)
            ' Collects every element in the Views category and keeps only those that are View
            ' objects with IsTemplate set. Only their names are stored.
            Dim viewFilter As New ElementCategoryFilter(BuiltInCategory.OST_Views)
            Dim views As ICollection(Of Element)

            views = viewCollector.WherePasses(viewFilter).ToElements()
            For Each e As Element In views
                If TypeOf e Is View Then
                    Dim v1 As View = TryCast(e, View)
                    If v1.IsTemplate Then
                        CurrentListOfViewTemplates.Add(v1.Name)
                    End If
                End If
            Next

            '... Views by Type
            ViewsPerLevel = New List(Of ViewInfoToCreate)
            ViewsPerProject = New List(Of ViewInfoToCreate)
            SheetsPerLevel = New List(Of SheetInfoToCreate)
            SheetsPerProject = New List(Of SheetInfoToCreate)

            ' The grids are hidden while emptied. DoneInitializing is False during Rows.Clear so
            ' the CellEnter handlers skip their BeginEdit call.
            ViewsPerLevelDataGrid.Visible = False
            ViewsPerProjectDataGrid.Visible = False
            SheetsPerLevelDataGrid.Visible = False
            SheetsPerProjectDataGrid.Visible = False

            DoneInitializing = False
            ViewsPerLevelDataGrid.Rows.Clear()
            ViewsPerProjectDataGrid.Rows.Clear()
            SheetsPerLevelDataGrid.Rows.Clear()
            SheetsPerProjectDataGrid.Rows.Clear()

            ViewsPerLevelDataGrid.Visible = True
            ViewsPerProjectDataGrid.Visible = True
            SheetsPerLevelDataGrid.Visible = True
            SheetsPerProjectDataGrid.Visible = True

            Dim FilePathToUse As String = ExcelPathToUse
            ' Everything below uses mExcelWorkbook and mExcelApplication directly, so this call
            ' must leave both set. If it does not, the outer Catch reports the failure.
            InitializeExcel(FilePathToUse, True, Excel.XlWindowState.xlMinimized)

            '... Worksheets
            Dim WS As Excel.Worksheet
            For Each WS In mExcelWorkbook.Worksheets
                If WS.Name = "Sheet2" Then
                    mExcelWorksheet = WS 'is Sheet2
                End If
            Next


            ' A For Each with an immediate Exit For takes the first worksheet in the workbook when
            ' no worksheet has been chosen yet.
            If mExcelWorksheet Is Nothing Then
                'Make sure mExcelWorksheet IS SET; this is used commonly throughout
                Dim ws1 As Excel.Worksheet
                For Each ws1 In mExcelWorkbook.Worksheets
                    mExcelWorksheet = ws1
                    Exit For
                Next
            End If

            Dim IndexRowIncrement As Integer = 0
            Dim i As Integer = 0
            Dim ExcelROffset As Integer = 5
            ' Spreadsheet row = i + StartRow, so the first data row read is 3. Rows 1 and 2 are
            ' never read as data.
            Dim StartRow As Integer = 3
            ' Progress tag shown in the error message. "1.n" means project sheet row n failed and
            ' "2.n" means level sheet row n failed. For example, a failure on the third
            ' level-sheet row (i = 2, spreadsheet row 5) reports "2.2".
            Dim ExcelError As String = "0.0"

            '--------------------------------------------------------------
            Dim VTS1 As New ViewInfoToCreate 'View Templates and Types to Create
            Dim STS1 As SheetInfoToCreate 'Sheets to Create

            '--------------------------------------------------------------
            'SHEETS Project
            'S=Number, T=Name

            Try
                ' Reads pairs from columns S and T until the first blank S cell. CStr of an empty
                ' cell's Nothing value compares equal to "", so any rows after a gap in column S
                ' are never read.
                Do Until CStr(mExcelWorksheet.Range("S" & i + StartRow).Value()) = ""
                    ExcelError = "1." & i.ToString
                    STS1.Number = mExcelWorksheet.Range("S" & i + StartRow).Value()
                    STS1.Name = mExcelWorksheet.Range("T" & i + StartRow).Value()

                    Me.SheetsPerProject.Add(STS1)

                    ' The same number and name go both to SheetsPerProject and to a visible grid
                    ' row. The grid copy is what RefreshSheetListFromModifiedTemplate later reads.
                    Me.SheetsPerProjectDataGrid.Rows.Add(STS1.Number, STS1.Name)

                    i += 1
                Loop

                'SHEETS Levels
                'V=Number, W=Name

                ExcelError = "2.00"
                ' i restarts at 0 so the level sheet block (columns V and W) also begins at
                ' spreadsheet row 3.
                i = 0
                Do Until CStr(mExcelWorksheet.Range("V" & i + StartRow).Value()) = ""
                    ExcelError = "2." & i.ToString
                    STS1.Number = mExcelWorksheet.Range("V" & i + StartRow).Value
                    STS1.Name = mExcelWorksheet.Range("W" & i + StartRow).Value

                    Me.SheetsPerLevel.Add(STS1)

                    Me.SheetsPerLevelDataGrid.Rows.Add(STS1.Number, STS1.Name)

                    i += 1
                Loop

            Catch ex As Exception
                ' Reports the failing row through ExcelError and leaves whatever rows were already
                ' added in place. Loading then continues with the view blocks.
                MsgBox("Unable to load templates using Microsoft Excel.  You will be unable to load or save templates until this is resolved.  Use the 'Reset to Preset...' button to verify that your template is not currupted or verify that Microsoft Excel is installed.  Contact support if you continue to receive this error.  Error ID:" & ExcelError & vbNewLine & vbNewLine & "Error: " & ex.Message, vbOKOnly, "Microsoft Excel Missing")

            End Try

            Try
                '--------------------------------------------------------------
                'VIEWS Per Project
                'C=Name, D=SubName, E=A New, F=B New, G=C New, H=D New, I=Type, J=On Sheet #

                i = 0
                ' Per-project views: one row per spreadsheet row until column C is blank. Columns
                ' C to J map in order to grid columns 0 to 7.
                Do Until CStr(mExcelWorksheet.Range("C" & i + StartRow).Value()) = ""
                    VTS1.Name = mExcelWorksheet.Range("C" & i + StartRow).Value()
                    VTS1.SubDisciplineOverride = mExcelWorksheet.Range("D" & i + StartRow).Value()
                    VTS1.ViewTemplateName1 = mExcelWorksheet.Range("E" & i + StartRow).Value()
                    VTS1.ViewTemplateName2 = mExcelWorksheet.Range("F" & i + StartRow).Value()
                    VTS1.ViewTemplateName3 = mExcelWorksheet.Range("G" & i + StartRow).Value()
                    VTS1.ViewTemplateName4 = mExcelWorksheet.Range("H" & i + StartRow).Value()
                    VTS1.ViewType = mExcelWorksheet.Range("I" & i + StartRow).Value()
                    VTS1.PlaceOnSheetNum = mExcelWorksheet.Range("J" & i + StartRow).Value()

                    ' Template names from this row are merged into CurrentListOfViewTemplates
                    ' before the row is added to the grid. A combo cell whose value is not among
                    ' its column's Items raises a DataGridView data error.
                    Me.ViewsPerProject.Add(VTS1)

                    'Add templates minus duplicates to combobox
                    If (Not (VTS1.ViewTemplateName1 Is Nothing)) AndAlso Not CurrentListOfViewTemplates.Contains(VTS1.ViewTemplateName1) Then
                        ' Empty cells come back as Nothing and are skipped. Contains keeps each
                        ' name listed once, whether it came from the model or from an earlier row.
                        CurrentListOfViewTemplates.Add(VTS1.ViewTemplateName1)
                    End If
                    If (Not (VTS1.ViewTemplateName2 Is Nothing)) AndAlso Not CurrentListOfViewTemplates.Contains(VTS1.ViewTemplateName2) Then
                        CurrentListOfViewTemplates.Add(VTS1.ViewTemplateName2)
                    End If
                    If (Not (VTS1.ViewTemplateName3 Is Nothing)) AndAlso Not CurrentListOfViewTemplates.Contains(VTS1.ViewTemplateName3) Then
                        CurrentListOfViewTemplates.Add(VTS1.ViewTemplateName3)
                    End If
                    If (Not (VTS1.ViewTemplateName4 Is Nothing)) AndAlso Not CurrentListOfViewTemplates.Contains(VTS1.ViewTemplateName4) Then
                        CurrentListOfViewTemplates.Add(VTS1.ViewTemplateName4)
                    End If

                    'VIEWS PER PROJECT
                    Dim view_template_column2 As DataGridViewComboBoxColumn = TryCast(Me.ViewsPerProjectDataGrid.Columns(2), DataGridViewComboBoxColumn)
                    ' The choices are rebuilt from scratch on every spreadsheet row, with a blank
                    ' entry first so a cell can be left empty. Only grid columns 2, 3 and 4 are
                    ' treated as combo columns here, and the TryCast skips any that are not.
                    If view_template_column2 IsNot Nothing Then
                        view_template_column2.Items.Clear()
                        view_template_column2.Items.Add("")
                        For Each s As String In CurrentListOfViewTemplates
                            view_template_column2.Items.Add(s)
                        Next
                    End If

                    Dim view_template_column3 As DataGridViewComboBoxColumn = TryCast(Me.ViewsPerProjectDataGrid.Columns(3), DataGridViewComboBoxColumn)
                    If view_template_column3 IsNot Nothing Then
                        view_template_column3.Items.Clear()
                        view_template_column3.Items.Add("")
                        For Each s As String In CurrentListOfViewTemplates
                            view_template_column3.Items.Add(s)
                        Next
                    End If

                    Dim view_template_column4 As DataGridViewComboBoxColumn = TryCast(Me.ViewsPerProjectDataGrid.Columns(4), DataGridViewComboBoxColumn)
                    If view_template_column4 IsNot Nothing Then
                        view_template_column4.Items.Clear()
                        view_template_column4.Items.Add("")
                        For Each s As String In CurrentListOfViewTemplates
                            view_template_column4.Items.Add(s)
                        Next
                    End If

                    ' Argument order must match the grid's column order: name, sub-discipline,
                    ' four template names, view type, sheet number.
                    Me.ViewsPerProjectDataGrid.Rows.Add(VTS1.Name, _
                                                        VTS1.SubDisciplineOverride, _
                                                        VTS1.ViewTemplateName1, _
                                                        VTS1.ViewTemplateName2, _
                                                        VTS1.ViewTemplateName3, _
                                                        VTS1.ViewTemplateName4, _
                                                        VTS1.ViewType, _
                                                        VTS1.PlaceOnSheetNum)

                    ' Advancing i moves to the next spreadsheet row. The loop ends at the first
                    ' blank cell in the name column.
                    i += 1
                Loop

                '--------------------------------------------------------------
                'VIEWS Per LEVEL
                'K=Name, L=SubName, M=A New, N=B New, O=C New, P=D New, Q=Type, R=On Sheet #

                i = 0
                ' Per-level views use the same layout shifted eight columns right (K to R) and go
                ' into ViewsPerLevel and its grid.
                Do Until CStr(mExcelWorksheet.Range("K" & i + StartRow).Value()) = ""
                    VTS1.Name = mExcelWorksheet.Range("K" & i + StartRow).Value()
                    VTS1.SubDisciplineOverride = mExcelWorksheet.Range("L" & i + StartRow).Value()
                    VTS1.ViewTemplateName1 = mExcelWorksheet.Range("M" & i + StartRow).Value()
                    VTS1.ViewTemplateName2 = mExcelWorksheet.Range("N" & i + StartRow).Value()
                    VTS1.ViewTemplateName3 = mExcelWorksheet.Range("O" & i + StartRow).Value()
                    VTS1.ViewTemplateName4 = mExcelWorksheet.Range("P" & i + StartRow).Value()
                    VTS1.ViewType = mExcelWorksheet.Range("Q" & i + StartRow).Value()
                    VTS1.PlaceOnSheetNum = mExcelWorksheet.Range("R" & i + StartRow).Value()

                    Me.ViewsPerLevel.Add(VTS1)

                    'Add templates minus duplicates to combobox
                    If (Not (VTS1.ViewTemplateName1 Is Nothing)) AndAlso Not CurrentListOfViewTemplates.Contains(VTS1.ViewTemplateName1) Then
                        ' Same de-duplicating merge as the per-project block, so templates used
                        ' only by level views also become combo choices.
                        CurrentListOfViewTemplates.Add(VTS1.ViewTemplateName1)
                    End If
                    If (Not (VTS1.ViewTemplateName2 Is Nothing)) AndAlso Not CurrentListOfViewTemplates.Contains(VTS1.ViewTemplateName2) Then
                        CurrentListOfViewTemplates.Add(VTS1.ViewTemplateName2)
                    End If
                    If (Not (VTS1.ViewTemplateName3 Is Nothing)) AndAlso Not CurrentListOfViewTemplates.Contains(VTS1.ViewTemplateName3) Then
                        CurrentListOfViewTemplates.Add(VTS1.ViewTemplateName3)
                    End If
                    If (Not (VTS1.ViewTemplateName4 Is Nothing)) AndAlso Not CurrentListOfViewTemplates.Contains(VTS1.ViewTemplateName4) Then
                        CurrentListOfViewTemplates.Add(VTS1.ViewTemplateName4)
                    End If

                    ' Rebuilt on each row for the per-level grid's columns 2 to 4, so their
                    ' choices always include every name merged so far.
                    Dim view_template_column2 As DataGridViewComboBoxColumn = TryCast(Me.ViewsPerLevelDataGrid.Columns(2), DataGridViewComboBoxColumn)
                    If view_template_column2 IsNot Nothing Then
                        view_template_column2.Items.Clear()
                        view_template_column2.Items.Add("")
                        For Each s As String In CurrentListOfViewTemplates
                            view_template_column2.Items.Add(s)
                        Next
                    End If
                    Dim view_template_column3 As DataGridViewComboBoxColumn = TryCast(Me.ViewsPerLevelDataGrid.Columns(3), DataGridViewComboBoxColumn)
                    If view_template_column3 IsNot Nothing Then
                        view_template_column3.Items.Clear()
                        view_template_column3.Items.Add("")
                        For Each s As String In CurrentListOfViewTemplates
                            view_template_column3.Items.Add(s)
                        Next
                    End If
                    Dim view_template_column4 As DataGridViewComboBoxColumn = TryCast(Me.ViewsPerLevelDataGrid.Columns(4), DataGridViewComboBoxColumn)
                    If view_template_column4 IsNot Nothing Then
                        view_template_column4.Items.Clear()
                        view_template_column4.Items.Add("")
                        For Each s As String In CurrentListOfViewTemplates
                            view_template_column4.Items.Add(s)
                        Next
                    End If

                    ' Same column order as the per-project grid.
                    Me.ViewsPerLevelDataGrid.Rows.Add(VTS1.Name, _
                                                      VTS1.SubDisciplineOverride, _
                                                      VTS1.ViewTemplateName1, _
                                                      VTS1.ViewTemplateName2, _
                                                      VTS1.ViewTemplateName3, _
                                                      VTS1.ViewTemplateName4, _
                                                      VTS1.ViewType, _
                                                      VTS1.PlaceOnSheetNum)

                    i += 1
                Loop

                'Update Add View and Sheet ComboBoxes
                Dim view_template_column As DataGridViewComboBoxColumn = TryCast(Me.ViewsToCreateDataGrid.Columns(3), DataGridViewComboBoxColumn)
                If view_template_column IsNot Nothing Then
                    view_template_column.Items.Clear()
                    view_template_column.Items.Add("")
                    For Each s As String In CurrentListOfViewTemplates
                        view_template_column.Items.Add(s)
                    Next
                End If


                Dim view_template_column2b As DataGridViewComboBoxColumn = TryCast(Me.ViewsToCreateDataGrid.Columns(4), DataGridViewComboBoxColumn)
                If view_template_column2b IsNot Nothing Then
                    view_template_column2b.Items.Clear()
                    view_template_column2b.Items.Add("")
                    For Each s As String In CurrentListOfViewTemplates
                        view_template_column2b.Items.Add(s)
                    Next
                End If

                Dim view_template_column6 As DataGridViewComboBoxColumn = TryCast(Me.ViewsToCreateDataGrid.Columns(5), DataGridViewComboBoxColumn)
                If view_template_column6 IsNot Nothing Then
                    view_template_column6.Items.Clear()
                    view_template_column6.Items.Add("")
                    For Each s As String In CurrentListOfViewTemplates
                        view_template_column6.Items.Add(s)
                    Next
                End If


            Catch ex As Exception
                ' Raised by a failure in either view block. Rows already added stay in the grids,
                ' and the workbook is still saved and closed below.
                MsgBox("Unable to load templates using Microsoft Excel.  You will be unable to load or save templates until this is resolved.  Verify that Microsoft Excel is installed or contact support if you continue to receive this error." & vbNewLine & vbNewLine & "Error: " & ex.Message, vbOKOnly, "Microsoft Excel Missing")
            End Try


            ' The workbook is saved before closing. Screen updating and window visibility are
            ' restored first, so the workbook is left visible in Excel for later sessions.
            mExcelWorkbook.Save()
            mExcelApplication.ScreenUpdating = True

            For Each objwindow As Microsoft.Office.Interop.Excel.Window In mExcelWorkbook.Windows
                objwindow.Visible = True
            Next

            mExcelWorkbook.Close()
            mExcelWorkbook = Nothing

            ' Excel is quit only when this load left no other workbook open. Otherwise the running
            ' instance is kept for the other open workbooks.
            If mExcelApplication.Workbooks.Count = 0 Then

                mExcelApplication.Quit()
                mExcelApplication = Nothing

            End If

            ' Brings the form back to the front after Excel had the focus.
            Activate()

        Catch ex As Exception
            ' Catches failures outside the two inner blocks, such as the model query, opening the
            ' workbook, or saving and closing it. Excel may then be left running.
            MsgBox("Unable to load templates using Microsoft Excel.  You will be unable to load or save templates until this is resolved.  Verify that Microsoft Excel is installed or contact support if you continue to receive this error." & vbNewLine & vbNewLine & "Error: " & ex.Message, vbOKOnly, "Microsoft Excel Missing")
        End Try
        DoneInitializing = True

    End Sub

#End Region


#Region "-Level Data Grid"

    Private Sub LevelDataGrid_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles LevelDataGrid.CellEndEdit
    End Sub

    ''' <summary>
    ''' When exactly one cell is selected and no whole row is, editing starts immediately with the
    ''' cell's text selected, so typing replaces the value. It does nothing while DoneInitializing
    ''' is False.
    ''' </summary>
    Private Sub LevelDataGrid_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles LevelDataGrid.CellEnter
        'Amend to allow return key to navigate down rows.
        If Not Me.DoneInitializing Then Exit Sub
        If LevelDataGrid.SelectedRows.Count = 0 And LevelDataGrid.SelectedCells.Count = 1 Then
            Me.LevelDataGrid.BeginEdit(True)
        End If
    End Sub

    ''' <summary>
    ''' Clicking a row header commits any open edit and returns focus to the grid so the row
    ''' selection takes effect.
    ''' </summary>
    Private Sub LevelDataGrid_RowHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles LevelDataGrid.RowHeaderMouseClick
        LevelDataGrid.EndEdit()
        LevelDataGrid.Focus()
    End Sub

#End Region

#Region "-Sheets Per Level Data Grid"


    ''' <summary>
    ''' Same immediate-edit behaviour as the level grid, for the per-level sheet templates.
    ''' </summary>
    Private Sub SheetsPerLevelDataGrid_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles SheetsPerLevelDataGrid.CellEnter
        If Not Me.DoneInitializing Then Exit Sub
        If SheetsPerLevelDataGrid.SelectedRows.Count = 0 And SheetsPerLevelDataGrid.SelectedCells.Count = 1 Then
            Me.SheetsPerLevelDataGrid.BeginEdit(True)
        End If
    End Sub

    ''' <summary>
    ''' Commits the pending edit before the row is selected, so the edited value is in the cell when
    ''' the sheet list is rebuilt from it.
    ''' </summary>
    Private Sub SheetsPerLevelDataGrid_RowHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles SheetsPerLevelDataGrid.RowHeaderMouseClick
        SheetsPerLevelDataGrid.EndEdit()
        SheetsPerLevelDataGrid.Focus()
    End Sub

#End Region

#Region "-Sheets Per Project Data Grid"


    ''' <summary>
    ''' Same immediate-edit behaviour for the per-project sheet templates.
    ''' </summary>
    Private Sub SheetsPerProjectDataGrid_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
        Handles SheetsPerProjectDataGrid.CellEnter
        'Amend to allow return key to navigate down rows.
        If Not Me.DoneInitializing Then Exit Sub
        If SheetsPerProjectDataGrid.SelectedRows.Count = 0 And SheetsPerProjectDataGrid.SelectedCells.Count = 1 Then
            Me.SheetsPerProjectDataGrid.BeginEdit(True)
        End If
    End Sub

    ''' <summary>
    ''' Commits the open edit and refocuses the per-project sheet grid.
    ''' </summary>
    Private Sub SheetsPerProjectDataGrid_RowHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) _
        Handles SheetsPerProjectDataGrid.RowHeaderMouseClick
        SheetsPerProjectDataGrid.EndEdit()
        SheetsPerProjectDataGrid.Focus()
    End Sub

#End Region

#Region "-Sheets to Create Data Grid"
    ''' <summary>
    ''' Same immediate-edit behaviour for the generated sheet list, so its rows can be adjusted by
    ''' hand.
    ''' </summary>
    Private Sub SheetsToCreateDataGrid_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
        Handles SheetsToCreateDataGrid.CellEnter
        'Amend to allow return key to navigate down rows.
        If Not Me.DoneInitializing Then Exit Sub
        If SheetsToCreateDataGrid.SelectedRows.Count = 0 And _
           SheetsToCreateDataGrid.SelectedCells.Count = 1 Then
            Me.SheetsToCreateDataGrid.BeginEdit(True)
        End If
    End Sub

    ''' <summary>
    ''' Only commits the edit. Unlike the other grids, focus is not moved back.
    ''' </summary>
    Private Sub SheetsToCreateDataGrid_RowHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) _
        Handles SheetsToCreateDataGrid.RowHeaderMouseClick
        SheetsToCreateDataGrid.EndEdit()
    End Sub

#End Region


    ''' <summary>
    ''' Regenerates SheetsToCreateDataGrid from the current template grids: every per-project sheet
    ''' once, then every per-level sheet once for each model level listed in LevelDataGrid. It then
    ''' sorts the result by sheet number. Nothing runs while initializing or when manual input is
    ''' selected, so rows typed by hand are never overwritten.
    ''' </summary>
    Private Sub RefreshSheetListFromModifiedTemplate()
        If Not Me.DoneInitializing Or Me.ManualInputSheetsRadioButton.Checked = True Then Exit Sub
        Dim aLevelElement As Element
        Dim LevelColl As ElementSet
        Dim myGenTools As New GeneralTools
        ' All level elements of the model, gathered through GeneralTools.
        LevelColl = myGenTools.GetElementSetFromCategory(MyDoc, BuiltInCategory.OST_Levels)

        Dim aLevel As Level
        Dim iSheetsPerProject As Integer
        Dim activeView As View
        Dim tSheetNumber As String
        Dim tSheetName As String
        Dim zTemplateLevelName As String
        Dim iLevelSearch As Integer
        Dim zSettingIn As Boolean
        Dim iSheetsPerLevel As Integer
        Dim MarkerValue As String
        Dim zTname As String
        Dim xx2 As String
        Dim zNumberforSheet As String
        Dim iLevelNumbers As Integer
        Dim ZLevelIfError As String

        Try
            activeView = MyDoc.ActiveView

            ' The flag is dropped while the rows are cleared so SheetsToCreateDataGrid_CellEnter
            ' does not begin an edit on a row being removed.
            DoneInitializing = False
            Me.SheetsToCreateDataGrid.Rows.Clear()
            DoneInitializing = True

            'Update per project first
            For iSheetsPerProject = 0 To Me.SheetsPerProjectDataGrid.Rows.Count - 2
                tSheetNumber = Me.SheetsPerProjectDataGrid.Rows(iSheetsPerProject).Cells(0).Value
                tSheetName = Me.SheetsPerProjectDataGrid.Rows(iSheetsPerProject).Cells(1).Value
                Me.SheetsToCreateDataGrid.Rows.Add(tSheetNumber, tSheetName)
            Next

            For Each aLevelElement In LevelColl
                ' Levels are matched by name only. Column 0 of LevelDataGrid holds level names and
                ' column 1 holds each level's marker.
                aLevel = TryCast(aLevelElement, Level)

                'Loop through each sheet to find "#" and replace it with the level's marker.
                zTemplateLevelName = aLevel.Name

                ' A level whose name is not in LevelDataGrid gets no per-level sheets at all.
                zSettingIn = False
                For iLevelSearch = 0 To LevelDataGrid.Rows.Count - 1
                    If LevelDataGrid.Rows(iLevelSearch).Cells(0).Value = zTemplateLevelName Then
                        zSettingIn = True
                        Exit For
                    End If
                Next

                'FOR EACH LEVEL Loop FOR EACH SHEET
                If zSettingIn = True Then
                    For iSheetsPerLevel = 0 To Me.SheetsPerLevelDataGrid.Rows.Count - 2
                        MarkerValue = ""
                        ' Looks up the same level's marker once per sheet template. The first
                        ' matching row wins, so a name listed twice uses its first marker.
                        For iLevelNumbers = 0 To Me.LevelDataGrid.Rows.Count - 1
                            If zTemplateLevelName = LevelDataGrid.Rows(iLevelNumbers).Cells(0).Value Then
                                MarkerValue = LevelDataGrid.Rows(iLevelNumbers).Cells(1).Value
                                Exit For
                            End If
                        Next
                        ' A missing or blank marker becomes "X", so every "#" is still replaced
                        ' and numbers stay distinct from the raw template.
                        If MarkerValue = "" Then
                            MarkerValue = "X"
                        End If

                        zTname = Me.SheetsPerLevelDataGrid.Rows(iSheetsPerLevel).Cells(0).Value()
                        ' Every "#" in the template number is replaced by the marker. For example,
                        ' template "A1#0" with marker "2" gives "A120", and with no marker it
                        ' gives "A1X0".
                        zNumberforSheet = zTname.Replace("#", MarkerValue)

                        ' Sheet name = upper-cased level name, " - ", template name. For example,
                        ' level "Level 2" and template "Floor Plan" give "LEVEL 2 - Floor Plan".
                        xx2 = UCase(aLevel.Name) & " - " & Me.SheetsPerLevelDataGrid.Rows(iSheetsPerLevel).Cells(1).Value()
                        Me.SheetsToCreateDataGrid.Rows.Add(zNumberforSheet, xx2)
                    Next
                End If
            Next

            ' Sorts ascending on the number column after project and level rows are mixed. The
            ' numbers are text, so "A10" sorts before "A2".
            Me.SheetsToCreateDataGrid.Sort(Me.SheetsToCreateDataGrid.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
            Me.SheetsToCreateDataGrid.Refresh()

        Catch ex As Exception
            ' Any exception ends the rebuild with no message. The grid keeps whatever rows were
            ' added before the failure, and they are unsorted if the failure came before the Sort
            ' call.
            ZLevelIfError = ""
        End Try
    End Sub


End Class
