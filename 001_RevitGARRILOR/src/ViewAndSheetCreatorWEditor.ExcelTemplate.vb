Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Windows.Forms
Imports System.Threading
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class ViewAndSheetCreatorWEditor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the four template lists and grids from the workbook at ExcelPathToUse. It opens or
    ''' attaches through InitializeExcel, reads the sheet and view tables, then saves and closes the
    ''' book. Every failure ends in a message box, not an exception, so callers cannot tell whether
    ''' the load worked.
    ''' </summary>
    Private Sub SetTemplateArraysFromExcel(ByVal ExcelPathToUse As String)

        Try

            Dim RowToStartOn As Integer

            'First let's set up our ILists to hold the data
            ViewsPerLevel = New List(Of ViewInfoToCreate)
            ' All four lists and grids are emptied before Excel is touched. If opening the
            ' workbook fails, the form is left with empty templates, not stale ones.
            ViewsPerProject = New List(Of ViewInfoToCreate)
            SheetsPerLevel = New List(Of SheetInfoToCreate)
            SheetsPerProject = New List(Of SheetInfoToCreate)

            'Next lets clear the datagrids
            Me.ViewsPerLevelDataGrid.Visible = False
            Me.ViewsPerProjectDataGrid.Visible = False
            Me.SheetsPerLevelDataGrid.Visible = False
            Me.SheetsPerProjectDataGrid.Visible = False

            Me.ViewsPerLevelDataGrid.Rows.Clear()
            Me.ViewsPerProjectDataGrid.Rows.Clear()
            Me.SheetsPerLevelDataGrid.Rows.Clear()
            Me.SheetsPerProjectDataGrid.Rows.Clear()

            Me.ViewsPerLevelDataGrid.Visible = True
            Me.ViewsPerProjectDataGrid.Visible = True
            Me.SheetsPerLevelDataGrid.Visible = True
            Me.SheetsPerProjectDataGrid.Visible = True

            'Lets open a new excel file and get all the information from the template file
            InitializeExcel(ExcelPathToUse, True)

            Dim ThisSheet As Microsoft.Office.Interop.Excel.Worksheet = Nothing

            ' Uses the worksheet named Sheet2 if it exists, otherwise the first worksheet.
            ' Worksheets(1) is Excel's 1-based index.
            For Each sheet As Microsoft.Office.Interop.Excel.Worksheet In Me.mExcelWorkbook.Worksheets
                If sheet.Name = "Sheet2" Then
                    ThisSheet = sheet
                End If
            Next

            If ThisSheet Is Nothing Then
                ThisSheet = CType(mExcelWorkbook.Worksheets(1), Microsoft.Office.Interop.Excel.Worksheet)
            End If

            Dim Count As Integer = 0
            Dim NumInc As Integer = 0
            Dim InitialValue As Integer = 5
            ' Table data begins on row 3, so rows 1 and 2 are never read. For example, Count 0
            ' reads S3 and T3, and Count 1 reads S4 and T4.
            RowToStartOn = 2 + 1

            'We will start off with reading the sheet templates from the spreadsheet tables
            'SheetsPerProject is read from columns S and T, SheetsPerLevel from V and W
            'Then we will read in the views: ViewsPerProject from C to J, ViewsPerLevel from K to R

            Try

                'Get the Sheets Per Project
                While (Convert.ToString(ThisSheet.Range("S" & (Count + RowToStartOn)).Value()) <> "")
                    ' Each loop stops at the first row whose key column (S, V, C or K) is empty,
                    ' so any rows below a blank one are ignored. The row is added to the list and
                    ' to the grid together, which keeps their indexes aligned.
                    Dim SheetToProjectType As SheetInfoToCreate
                    SheetToProjectType.Number = ThisSheet.Range("S" & (Count + RowToStartOn)).Value
                    SheetToProjectType.Name = ThisSheet.Range("T" & (Count + RowToStartOn)).Value
                    'Import the information back into the datagrid
                    SheetsPerProject.Add(SheetToProjectType)
                    Me.SheetsPerProjectDataGrid.Rows.Add(SheetToProjectType.Number, SheetToProjectType.Name)
                    Count = Count + 1
                End While

                'Get the Sheets Per Level
                Count = 0
                ' Count was reset above, so this table is also read from row 3 down. The project
                ' and level tables can therefore have different lengths.
                While (Convert.ToString(ThisSheet.Range("V" & (Count + RowToStartOn)).Value()) <> "")
                    Dim SheetToLevelType As SheetInfoToCreate
                    SheetToLevelType.Number = ThisSheet.Range("V" & (Count + RowToStartOn)).Value
                    SheetToLevelType.Name = ThisSheet.Range("W" & (Count + RowToStartOn)).Value
                    'Import the information back into the datagrid
                    SheetsPerLevel.Add(SheetToLevelType)
                    Me.SheetsPerLevelDataGrid.Rows.Add(SheetToLevelType.Number, SheetToLevelType.Name)
                    Count = Count + 1
                End While

            Catch ex As Exception

                ' This Try covers only the sheet tables. A failure here still lets the view tables
                ' below be read, and rows added before the failure are kept.
                MsgBox("Unable to load templates using Microsoft Excel.  You will be unable to load or save templates until this is resolved.  Verify that Microsoft Excel is installed or contact support if you continue to receive this error." & vbCrLf & vbCrLf & "Error: " & ex.Message, MsgBoxStyle.OkOnly, "Microsoft Excel Missing")

            End Try

            ' The view reading has its own Try, separate from the sheet reading. Its errors show
            ' the same message, and rows already added stay in the grids.
            Try
                'Now pull the views into the datagrids

                'Get the Views Per Project
                Count = 0

                While (ThisSheet.Range("C" & (Count + RowToStartOn)).Value() <> "")
                    Dim ProjectView As ViewInfoToCreate
                    ' The eight cells C through J are read in the same order as the eight Rows.Add
                    ' arguments below. The grid's column order must match that order, or values
                    ' land in the wrong columns.
                    ProjectView.Name = ThisSheet.Range("C" & (Count + RowToStartOn)).Value
                    ProjectView.SubDisciplineOverride = ThisSheet.Range("D" & (Count + RowToStartOn)).Value
                    ProjectView.ViewTemplateName1 = ThisSheet.Range("E" & (Count + RowToStartOn)).Value
                    ProjectView.ViewTemplateName2 = ThisSheet.Range("F" & (Count + RowToStartOn)).Value
                    ProjectView.ViewTemplateName3 = ThisSheet.Range("G" & (Count + RowToStartOn)).Value
                    ProjectView.ViewTemplateName4 = ThisSheet.Range("H" & (Count + RowToStartOn)).Value
                    ProjectView.ViewType = ThisSheet.Range("I" & (Count + RowToStartOn)).Value
                    ProjectView.PlaceOnSheetNum = ThisSheet.Range("J" & (Count + RowToStartOn)).Value

                    'Project these to the list array
                    ViewsPerProject.Add(ProjectView)
                    Me.ViewsPerProjectDataGrid.Rows.Add(ProjectView.Name, ProjectView.SubDisciplineOverride, ProjectView.ViewTemplateName1, ProjectView.ViewTemplateName2, ProjectView.ViewTemplateName3, ProjectView.ViewTemplateName4, ProjectView.ViewType, ProjectView.PlaceOnSheetNum)

                    'Go to the next row
                    Count = Count + 1
                End While

                'Get the Views Per Level
                Count = 0
                While (ThisSheet.Range("K" & (Count + RowToStartOn)).Value() <> "")
                    Dim ProjectView As ViewInfoToCreate
                    ' Same layout as the project views, shifted to columns K through R.
                    ProjectView.Name = ThisSheet.Range("K" & (Count + RowToStartOn)).Value
                    ProjectView.SubDisciplineOverride = ThisSheet.Range("L" & (Count + RowToStartOn)).Value
                    ProjectView.ViewTemplateName1 = ThisSheet.Range("M" & (Count + RowToStartOn)).Value
                    ProjectView.ViewTemplateName2 = ThisSheet.Range("N" & (Count + RowToStartOn)).Value
                    ProjectView.ViewTemplateName3 = ThisSheet.Range("O" & (Count + RowToStartOn)).Value
                    ProjectView.ViewTemplateName4 = ThisSheet.Range("P" & (Count + RowToStartOn)).Value
                    ProjectView.ViewType = ThisSheet.Range("Q" & (Count + RowToStartOn)).Value
                    ProjectView.PlaceOnSheetNum = ThisSheet.Range("R" & (Count + RowToStartOn)).Value

                    'Project these to the list array
                    ViewsPerLevel.Add(ProjectView)
                    Me.ViewsPerLevelDataGrid.Rows.Add(ProjectView.Name, ProjectView.SubDisciplineOverride, ProjectView.ViewTemplateName1, ProjectView.ViewTemplateName2, ProjectView.ViewTemplateName3, ProjectView.ViewTemplateName4, ProjectView.ViewType, ProjectView.PlaceOnSheetNum)

                    'Go to the next row
                    Count = Count + 1
                End While
            Catch ex As Exception
                MsgBox("Unable to load templates using Microsoft Excel.  You will be unable to load or save templates until this is resolved.  Verify that Microsoft Excel is installed or contact support if you continue to receive this error." & vbCrLf & vbCrLf & "Error: " & ex.Message, MsgBoxStyle.OkOnly, "Microsoft Excel Missing")
            End Try

            'Save and close the excel book
            mExcelWorkbook.Save()

            'Make the book visible
            Me.mExcelApplication.ScreenUpdating = True
            ' ScreenUpdating goes back on here because InitializeExcel turned it off. The window
            ' is made visible again before the workbook is closed.
            mExcelWorkbook.Windows(1).Visible = True

            mExcelWorkbook.Close()
            mExcelWorkbook = Nothing

            ' Excel is quit only when no other workbooks remain open. An Excel session the user
            ' was already working in is therefore left running.
            If mExcelApplication.Workbooks.Count = 0 Then
                mExcelApplication.Quit()
                mExcelApplication = Nothing
            End If

            ' Returns focus to this form after Excel has been shown.
            Me.Activate()

        Catch ex As Exception
            MsgBox("Unable to load templates using Microsoft Excel.  You will be unable to load or save templates until this is resolved.  Verify that Microsoft Excel is installed or contact support if you continue to receive this error." & vbCrLf & vbCrLf & "Error: " & ex.Message, MsgBoxStyle.OkOnly, "Microsoft Excel Missing")
            Try
                If mExcelWorkbook IsNot Nothing Then
                    Me.mExcelApplication.ScreenUpdating = True
                    mExcelWorkbook.Close()
                    mExcelWorkbook = Nothing
                End If
                If mExcelApplication IsNot Nothing AndAlso mExcelApplication.Workbooks.Count = 0 Then
                    mExcelApplication.Quit()
                    mExcelApplication = Nothing
                End If
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Reports True only when opening the file for exclusive read/write access throws an
    ''' IOException, such as when another process has it open. Other exceptions, such as access
    ''' denied, are not caught here and reach the caller.
    ''' </summary>
    Protected Overridable Function IsFileLocked(ByVal [file] As FileInfo) As Boolean
        Dim stream As FileStream = Nothing
        Try
            ' FileShare.None makes the open fail if any other handle to the file exists. The
            ' stream is closed in the Finally block, so the check itself leaves no lock behind.
            stream = [file].Open(FileMode.Open, FileAccess.ReadWrite, FileShare.None)
        Catch ex As IOException
            Return True
        Finally
            If stream IsNot Nothing Then
                stream.Close()
            End If
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Opens strXlsFile into mExcelApplication and mExcelWorkbook, then retries until Excel accepts
    ''' calls. VisibleMode controls only the workbook window; the Excel application itself is always
    ''' made visible.
    ''' </summary>
    Private Sub InitializeExcel(ByVal strXlsFile As String, ByVal VisibleMode As Boolean)
        If (File.Exists(strXlsFile)) Then

            ' A locked file is taken to be open already. The code attaches to that running
            ' workbook through its path moniker and gets the Application from the workbook's
            ' Parent.
            Dim f As New System.IO.FileInfo(strXlsFile)
            Dim IsLocked As Boolean = False
            Dim NewExcel As Excel.Application = Nothing

            Try
                IsLocked = IsFileLocked(f)
                If IsLocked = True Then
                    Me.mExcelWorkbook = CType(Marshal.BindToMoniker(strXlsFile), Excel.Workbook)
                    Me.mExcelApplication = CType(Me.mExcelWorkbook.Parent, Excel.Application)
                Else
                    NewExcel = CType(Activator.CreateInstance(Type.GetTypeFromCLSID(New Guid("00024500-0000-0000-C000-000000000046"))), Excel.Application)
                    Me.mExcelApplication = NewExcel
                    Me.mExcelWorkbook = Me.mExcelApplication.Workbooks.Open(strXlsFile)
                End If

            Catch ex As Exception
                ' If attaching or opening fails, it tries once more with a new Excel instance. An
                ' error on this second attempt is not caught here and reaches the caller.
                If NewExcel IsNot Nothing Then
                    NewExcel.Quit()
                    Marshal.ReleaseComObject(NewExcel)
                    Me.mExcelApplication = Nothing
                End If
                Me.mExcelApplication = CType(Activator.CreateInstance(Type.GetTypeFromCLSID(New Guid("00024500-0000-0000-C000-000000000046"))), Excel.Application)
                Me.mExcelWorkbook = Me.mExcelApplication.Workbooks.Open(strXlsFile)
            End Try

        Else
            ' On a missing file it returns with both Excel fields unchanged.
            MsgBox("Could not locate file: " & strXlsFile, MsgBoxStyle.OkOnly, "Missing File")
            Return
        End If

        Dim InitialCount As Boolean = False
        ' COM calls into Excel can fail while it is still starting or while a dialog is open. The
        ' first failure waits 2.5 seconds and retries silently. Later failures ask the user: OK
        ' retries with no limit, and Cancel returns with the workbook still open but
        ' mExcelWorksheet set to Nothing.
        Do
            Try

                Me.mExcelWorkbook.Activate()
                Me.mExcelApplication.Visible = True
                Me.mExcelWorkbook.Windows(1).Visible = VisibleMode
                ' Screen updating stays off for the cell reads that follow.
                ' SetTemplateArraysFromExcel turns it back on before closing the workbook.
                Me.mExcelApplication.ScreenUpdating = False

            Catch ex As Exception
                If InitialCount = False Then
                    InitialCount = True
                    System.Threading.Thread.Sleep(2500)
                    Continue Do
                Else
                    Dim dr As DialogResult = MessageBox.Show("Unable to communicate with Excel worksheet.  Verify that any Excel dialog boxes are closed or manually open the excel file then click OK to continue." & vbCrLf & vbCrLf & "Error result: " & ex.Message, "Excel Not Ready", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                    If (dr = DialogResult.OK) Then
                        Continue Do
                    Else
                        Me.mExcelWorksheet = Nothing
                        Return
                    End If
                End If
            End Try
            ' This line is reached only when all four calls above succeed.
            Exit Do
        Loop

        Me.mExcelWorksheet = Nothing
        For Each tempWorksheet As Microsoft.Office.Interop.Excel.Worksheet In Me.mExcelWorkbook.Worksheets
            If tempWorksheet.Name = "Sheet1" Then
                Me.mExcelWorksheet = tempWorksheet
            End If
        Next

        ' Falls back to the first worksheet when none is named Sheet1. The For Each loop exits
        ' after its first item.
        If (Me.mExcelWorksheet Is Nothing) Then
            For Each tempWorksheet As Microsoft.Office.Interop.Excel.Worksheet In Me.mExcelWorkbook.Worksheets
                Me.mExcelWorksheet = tempWorksheet
                Exit For
            Next
        End If

    End Sub

    ''' <summary>
    ''' Returns the model elements in CategoryToFilter as an ElementSet, or an empty set if there
    ''' are none. It combines the category filter with an inverted ElementType class filter; True
    ''' means inverted, which excludes types and keeps only instances. Each result is then checked
    ''' again by comparing its category's IntegerValue with the BuiltInCategory value.
    ''' </summary>
    Public Function GetElementSetFromCategory(ByVal CategoryToFilter As Autodesk.Revit.DB.BuiltInCategory) As Autodesk.Revit.DB.ElementSet
        'Set up all the elements of the project with a given category:
        'Required for level and finish floor collecting
        Dim FlrElmSet As New Autodesk.Revit.DB.ElementSet
        Dim elem As Autodesk.Revit.DB.Element
        FlrElmSet.Clear()
        Dim FCollector As New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
        Dim CategoryFilter As Autodesk.Revit.DB.ElementCategoryFilter = New Autodesk.Revit.DB.ElementCategoryFilter(CategoryToFilter)
        Dim ClassFilter As Autodesk.Revit.DB.ElementClassFilter = New Autodesk.Revit.DB.ElementClassFilter(GetType(Autodesk.Revit.DB.ElementType), True)
        Dim Filter As Autodesk.Revit.DB.LogicalAndFilter = New Autodesk.Revit.DB.LogicalAndFilter(CategoryFilter, ClassFilter)
        Dim TempCollection As System.Collections.Generic.ICollection(Of Autodesk.Revit.DB.Element) = FCollector.WherePasses(Filter).ToElements

        For Each elem In TempCollection
            If elem.Category.Id.IntegerValue = CategoryToFilter Then
                FlrElmSet.Insert(elem)
            End If
        Next

        Return FlrElmSet
    End Function

    ''' <summary>
    ''' Checked enables the template tab control and shows the save, reload and open-Excel controls
    ''' with their labels. Unchecked disables the tabs and hides those controls, so the grids stay
    ''' visible but cannot be edited.
    ''' </summary>
    Private Sub TemplateEditToggle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TemplateEditToggle.CheckedChanged
        If Me.TemplateEditToggle.Checked = True Then
            Me.ViewSheetsTemplateTabControl.Enabled = True
            Me.SaveToTemplateButton.Visible = True
            Me.ReloadTemplateButton.Visible = True
            Me.Sheet2Label.Visible = True
            Me.ResetLabel.Visible = True
            Me.OpenExcelSheet2.Visible = True
        Else
            Me.ViewSheetsTemplateTabControl.Enabled = False
            Me.SaveToTemplateButton.Visible = False
            Me.ReloadTemplateButton.Visible = False
            Me.Sheet2Label.Visible = False
            Me.ResetLabel.Visible = False
            Me.OpenExcelSheet2.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Runs every time the second tab (index 1) is selected. So while Generate is checked, the
    ''' lists are regenerated on each visit to that tab, not just the first.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        If Me.TabControl1.SelectedIndex = 1 Then
            If Me.GenerateRadioButton.Checked = True Then
                'Update array just in case which generates the information list data here
                GenerateListArraysFromTemplate()
            End If
        End If
    End Sub
End Class
