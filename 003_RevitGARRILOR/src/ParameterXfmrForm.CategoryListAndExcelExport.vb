Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Microsoft.Office.Interop.Excel

Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the category list from GetListofCategoriesAndSubcategories. An empty filter box
    ''' shows every entry. Otherwise the list keeps entries that contain the filter text, ignoring
    ''' case, so "DOOR" matches "Doors".
    ''' </summary>
    Private Sub RefreshCategoryList()
        Dim categorylist As New List(Of String)
        categorylist = GetListofCategoriesAndSubcategories()

        Dim mylist As List(Of String) = categorylist
        Dim F() As String = Nothing
        If TextBoxCategoryFilter.Text = "" Then
            CategoryListBox.Items.Clear()
            CategoryListBox.Items.AddRange(mylist.ToArray)
        Else
            CategoryListBox.Items.Clear()
            Dim c As Integer = 0
            For Each itemx As String In mylist
                If itemx.ToLower.Contains(TextBoxCategoryFilter.Text.ToLower) Then
                    ' Grows the array by one slot per match, so F always has exactly c entries
                    ' after each pass.
                    ReDim Preserve F(c)
                    F(c) = itemx
                    c = c + 1
                End If
            Next
            ' F stays Nothing when no entry matched, which leaves the list empty.
            If F IsNot Nothing Then
                CategoryListBox.Items.AddRange(F)
            End If
            ' Only the filtered branch selects the first match. The unfiltered list is left with
            ' no selection.
            If CategoryListBox.Items.Count > 0 Then
                CategoryListBox.SetSelected(0, True)
            End If
        End If


    End Sub

    Private Sub DisciplineComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DisciplineComboBox.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Toggling type itemization changes how the item list is built, so the list is rebuilt at once
    ''' through RefreshItemList.
    ''' </summary>
    Private Sub ItemizeTypesCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ItemizeTypesCheckBox.CheckedChanged
        RefreshItemList()
    End Sub


    ''' <summary>
    ''' Returns the type of an element by trying FamilyInstance, Floor, Group and Wall in that
    ''' order. Any other kind of element gives Nothing, so callers must handle a missing type. For
    ''' example, a Floor returns its FloorType.
    ''' </summary>
    Public Function GetSymbolRef(ByVal elem As Element) As ElementType
        Dim famInst = TryCast(elem, FamilyInstance)
        If (Not (famInst) Is Nothing) Then
            Return famInst.Symbol
        End If
        Dim flr = TryCast(elem, Autodesk.Revit.DB.Floor)
        If (Not (flr) Is Nothing) Then
            Return flr.FloorType
        End If
        Dim grp = TryCast(elem, Group)
        If (Not (grp) Is Nothing) Then
            Return grp.GroupType
        End If
        Dim wll = TryCast(elem, Wall)
        If (Not (wll) Is Nothing) Then
            Return wll.WallType
        End If


        Return Nothing
    End Function

    ''' <summary>
    ''' Narrows the Revit selection to elements whose family-and-type string is selected in
    ''' ItemListBox. When linked files are included, a matching element from a document other than
    ''' the active model goes into LinkedElementsToModify instead of the Revit selection. The item
    ''' list is then refreshed through the "selected items only" option.
    ''' </summary>
    Private Sub FilterWholeSelectionButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FilterWholeSelectionButton.Click
        Dim MyCentralPath As String 'holds central path for active document.
        Dim MyLinkCentralPath As String 'holds central path for linked document.
        Dim LinkPath As String 'holds path for link
        Dim ActivePath As String 'holds path for active file.

        'Find the central path for the active document.
        If (MyDoc.GetWorksharingCentralModelPath IsNot Nothing) Then
            MyCentralPath = ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath)
        End If
        'Revit 2014 checkfor error of returning nothing instead of empty string for a non-workshared file.
        If MyCentralPath = Nothing Then
            MyCentralPath = MyDoc.PathName
        End If

        LinkedElementsToModify.Clear()

        MyApp = RevitData.Application
        MyDoc = MyApp.ActiveUIDocument.Document
        Dim MySelection As UIDocument = MyApp.ActiveUIDocument
        ' Starts from an empty set that replaces the whole Revit selection later, so elements that
        ' don't match are dropped from the selection.
        Dim MySelectedElements As Selection.SelElementSet = Selection.SelElementSet.Create()
        ' The selection change runs inside this transaction, which is committed once the loop
        ' ends.
        Dim trans As Transaction = New Transaction(MyDoc, "Parameter Xfmr")
        trans.Start()
        Dim MyTallyCheck As Integer = 0
        Dim MyStringArray(0 To 10000) As String '10001 elements is enough for the filter whole project option. Reduce to allow debugging regions.
        Dim mystringcounter As Integer = 0
        For Each currentElement In ElementsToModify
            Dim MyString As String = GetFamilyNameAndTypeString(currentElement, MyDoc)
            ' Matches on the same family-and-type string that fills ItemListBox.
            If ItemListBox.SelectedItems.Contains(MyString) Then
                If IncludeLinkedFilesCheckBox.Checked Then
                    'Figure out if linked or not.
                    MyLinkCentralPath = Nothing
                    If (currentElement.Document.GetWorksharingCentralModelPath IsNot Nothing) Then
                        MyLinkCentralPath = ModelPathUtils.ConvertModelPathToUserVisiblePath(currentElement.Document.GetWorksharingCentralModelPath)
                    End If
                    LinkPath = currentElement.Document.PathName

                    'Revit 2014 checkfor error of returning nothing instead of empty string for a non-workshared file.
                    If MyLinkCentralPath = Nothing Then
                        ActivePath = LinkPath
                    Else
                        ActivePath = MyLinkCentralPath
                    End If
                    'check to see if central paths are the same
                    If Not (ActivePath = MyCentralPath) Then
                        LinkedElementsToModify.Insert(currentElement)
                        ' Skips adding to the Revit selection, so linked elements only appear in
                        ' LinkedElementsToModify.
                        Continue For
                    End If
                End If
                MySelectedElements.Add(currentElement)
            End If
        Next
        MySelection.Selection.Elements = MySelectedElements
        trans.Commit()

        ' Setting Checked to a value it already has raises no change event, so RefreshItemList is
        ' called directly in that case.
        If RadioButton_selecteditemsonly.Checked = False Then
            RadioButton_selecteditemsonly.Checked = True
        Else
            RefreshItemList()
        End If
        MsgBox("Done filtering selection.", , "Selection Filter")
        Exit Sub

    End Sub

    ''' <summary>
    ''' Switching options raises CheckedChanged on both the option losing its check and the one
    ''' gaining it. The Checked test means RunRadioRefresh runs once per switch.
    ''' </summary>
    Private Sub RadioButtonSelectedParams_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonSelectedParams.CheckedChanged
        'check the group first, so that only one event handler does the work.
        If RadioButtonSelectedParams.Checked = True Then
            RunRadioRefresh()
        End If
    End Sub

    Private Sub RadioButtonScheduledParams_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonScheduledParams.CheckedChanged
        'check the group first, so that only one event handler does the work.
        If RadioButtonScheduledParams.Checked = True Then
            RunRadioRefresh()
        End If
    End Sub

    Private Sub RadioButtonExistingTemplate_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonExistingTemplate.CheckedChanged
        'check the group first, so that only one event handler does the work.
        If RadioButtonExistingTemplate.Checked = True Then
            RunRadioRefresh()
        End If
    End Sub

    Private Sub EditExistingButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditExistingButton.Click
        SetupTemplateExisting()
    End Sub

    ''' <summary>
    ''' Adds the double-clicked parameter to the export list unless it is already there, so the list
    ''' never holds duplicates.
    ''' </summary>
    Private Sub ListBoxParams_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBoxParams.DoubleClick
        Dim index As Integer

        If ListBoxParams.SelectedItem IsNot Nothing Then
            If Not ListBoxParamsToExport.Items.Contains(ListBoxParams.SelectedItem) Then
                index = ListBoxParamsToExport.Items.Add(ListBoxParams.SelectedItem)
            End If
        End If

        'Enable or disable member data validation checkbox.  It is only applicable when "Type" is selected.
        If ListBoxParamsToExport.Items.Contains("Type") = True Or ListBoxParamsToExport.Items.Contains("View.VisualStyle") Then
            EnableDataValidationCheckbox.Enabled = True
            EnableDataValidationCheckbox.Visible = True
        Else
            EnableDataValidationCheckbox.Enabled = False
            EnableDataValidationCheckbox.Visible = False
        End If
        Exit Sub
    End Sub

    Private Sub AddToListButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddToListButton.Click
        Dim MyItem As String
        Dim index As Integer

        ' Only the presence of a selection is tested here. The loop then adds every selected
        ' parameter that is missing, in list order.
        If ListBoxParams.SelectedItem IsNot Nothing Then
            For Each MyItem In ListBoxParams.SelectedItems
                If ListBoxParamsToExport.Items.Contains(MyItem) Then
                Else
                    index = ListBoxParamsToExport.Items.Add(MyItem)
                End If
            Next
        End If

        'Enable or disable member data validation checkbox.  It is only applicable when "Type" is selected.
        If ListBoxParamsToExport.Items.Contains("Type") = True Or ListBoxParamsToExport.Items.Contains("View.VisualStyle") Then
            EnableDataValidationCheckbox.Enabled = True
            EnableDataValidationCheckbox.Visible = True
        Else
            EnableDataValidationCheckbox.Enabled = False
            EnableDataValidationCheckbox.Visible = False
        End If
        Exit Sub
    End Sub

    ''' <summary>
    ''' After removal the same index is selected again, so repeated clicks delete consecutive
    ''' entries. For example, removing index 2 of 4 selects the entry that moved up from index 3.
    ''' When the last entry is removed, index equals Count and nothing is selected.
    ''' </summary>
    Private Sub RemoveFromListButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveFromListButton.Click
        Dim index As Integer
        If ListBoxParamsToExport.SelectedItem IsNot Nothing Then
            index = ListBoxParamsToExport.SelectedIndex
            ListBoxParamsToExport.Items.Remove(ListBoxParamsToExport.SelectedItem)

            If index < ListBoxParamsToExport.Items.Count Then
                ListBoxParamsToExport.SetSelected(index, True)
            End If
        End If
        'Enable or disable member data validation checkbox.  It is only applicable when "Type" is selected.
        If ListBoxParamsToExport.Items.Contains("Type") = True Or ListBoxParamsToExport.Items.Contains("View.VisualStyle") Then
            EnableDataValidationCheckbox.Enabled = True
            EnableDataValidationCheckbox.Visible = True
        Else
            EnableDataValidationCheckbox.Enabled = False
            EnableDataValidationCheckbox.Visible = False
        End If
        Exit Sub
    End Sub

    ''' <summary>
    ''' The check against 1 covers both no selection (-1) and the top entry. For example, index 3 is
    ''' removed, reinserted at 2 and reselected, so it stays selected as it moves.
    ''' </summary>
    Private Sub MoveUpButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveUpButton.Click
        Dim MyIndex As Integer
        Dim myitem As String
        MyIndex = ListBoxParamsToExport.SelectedIndex
        myitem = ListBoxParamsToExport.SelectedItem
        If MyIndex < 1 Then Exit Sub
        ListBoxParamsToExport.Items.RemoveAt(MyIndex)
        ListBoxParamsToExport.Items.Insert(MyIndex - 1, myitem)
        ListBoxParamsToExport.SetSelected(MyIndex - 1, True)
    End Sub

    ''' <summary>
    ''' Stops when nothing is selected or the entry is already last. Otherwise it swaps the entry
    ''' with the next one and keeps it selected.
    ''' </summary>
    Private Sub MoveDownButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveDownButton.Click
        Dim MyIndex As Integer
        Dim myitem As String
        MyIndex = ListBoxParamsToExport.SelectedIndex
        myitem = ListBoxParamsToExport.SelectedItem
        If MyIndex = -1 Or MyIndex = ListBoxParamsToExport.Items.Count - 1 Then Exit Sub
        ListBoxParamsToExport.Items.RemoveAt(MyIndex)
        ListBoxParamsToExport.Items.Insert(MyIndex + 1, myitem)
        ListBoxParamsToExport.SetSelected(MyIndex + 1, True)
    End Sub

    ''' <summary>
    ''' Checks the inputs, picks a save location, and builds a template unless an existing file is
    ''' chosen. It then opens the workbook and writes headers to row 6 and element values from A7.
    ''' Finally it redefines the ParameterValueList name and Table1 to fit the new rows, saves, and
    ''' reports any per-element errors.
    ''' </summary>
    Private Sub ExportToExcelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportToExcelButton.Click
        Dim MyCentralPath As String 'holds central path for active document.
        Dim ActivePath As String 'holds path for active file.
        Dim Activefolderpath As String
        Dim Filefolderpath As String
        Dim Defaultfolderpath As String
        Dim MyStartingChar As Integer
        Dim i As Integer

        FinishedLabel.Visible = False
        Me.DebugID = "RFT1"

        'check to see if there were any parameters selected.
        If RadioButtonSelectedParams.Checked = True And ListBoxParamsToExport.Items.Count = 0 Then
            MsgBox("No parameters selected for export.", , "Select Parameters for Export")
            Exit Sub
        End If

        If RadioButtonScheduledParams.Checked = True And ListBoxParamsToExport.Items.Count = 0 Then
            MsgBox("No schedule selected for parameter export.", , "Select Scheduled Parameters for Export")
            Exit Sub
        End If

        ' Stops before the progress bar or the Cancel button is shown when there is nothing to
        ' export.
        If ElementsToModify.Size = 0 Then
            MsgBox("No elements selected for export." & vbCrLf & vbCrLf &
                   "Select elements in Revit or use the 'Filter' tab to create a selection set.", , "Select Elements for Export")
            Exit Sub
        End If


        Me.ExcelCancelButton.Visible() = True
        HasCancelled = False
        Me.ProgressBar1.Visible = True
        'allow the user to save a file once excel is closed.
        Dim saveFileDialog1 As New System.Windows.Forms.SaveFileDialog()

        'get the MyDoc personal information
        Dim specialmydoc As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)


        'check for a specific RFTools Files folder in the user's MyDoc
        Dim defaultfilepath As String = specialmydoc & "\RFTools Files\"
        ' CreateDirectory does nothing when the folder already exists, so this runs on every
        ' export.
        My.Computer.FileSystem.CreateDirectory(defaultfilepath)

        If UseProjectPathCheckBox.Checked = True Then
            'Find the central path for the active document.
            If (MyDoc.GetWorksharingCentralModelPath IsNot Nothing) Then
                MyCentralPath = ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath)
            End If
            'Revit 2014 checkfor error of returning nothing instead of empty string for a non-workshared file.
            ActivePath = MyDoc.PathName
            ' A non-workshared model falls back to its local path. In Visual Basic an empty
            ' central path also counts as Nothing.
            If MyCentralPath = Nothing Then
                Defaultfolderpath = ActivePath
            Else
                Defaultfolderpath = MyCentralPath
            End If


            ' Finds the position of the last slash or backslash, since each later separator
            ' overwrites MyStartingChar. For "C:\Proj\Model.rvt" it ends at 8, giving the folder
            ' "C:\Proj\".
            For i = 1 To Len(Defaultfolderpath)
                If (Mid(Defaultfolderpath, i, 1) = "\") Or (Mid(Defaultfolderpath, i, 1) = "/") Then
                    MyStartingChar = i
                End If
            Next i


            Activefolderpath = ""
            Dim MyFileName As String
            MyFileName = ""
            ' MyStartingChar stays 0 when the path has no separator, for example an empty path.
            ' The export then falls back to the personal RFTools folder.
            If MyStartingChar > 0 Then
                Activefolderpath = Mid(Defaultfolderpath, 1, MyStartingChar)
            Else
                Activefolderpath = defaultfilepath
            End If


            ' A failure to create the subfolder is ignored. The Directory.Exists test decides
            ' whether the subfolder or the project folder is offered.
            Filefolderpath = Activefolderpath & "Excel Exports\"

            Try
                My.Computer.FileSystem.CreateDirectory(Filefolderpath)
            Catch ex As Exception
            End Try

            If Directory.Exists(Filefolderpath) Then Activefolderpath = Filefolderpath

        Else
            Activefolderpath = defaultfilepath
        End If

        'decide on a file name!
        If RadioButtonScheduledParams.Checked = True And ListBoxSchedules.SelectedItem IsNot Nothing Then
            saveFileDialog1.FileName = ListBoxSchedules.SelectedItem.ToString & ".xlsx"
        Else
            saveFileDialog1.FileName = "XLParameterWriterData.xlsx"
        End If

        saveFileDialog1.InitialDirectory = Activefolderpath
        saveFileDialog1.Filter = "Excel files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*"
        Dim DialogResult As System.Windows.Forms.DialogResult = saveFileDialog1.ShowDialog()

        If DialogResult = System.Windows.Forms.DialogResult.OK Then
            'check file output name.
            MyFilePath = saveFileDialog1.FileName
            Dim Myflag As Boolean = False
            ' Every option except an existing file first builds the workbook from the parameter
            ' choices. A False result stops the export, and the file check that follows requires a
            ' file at MyFilePath.
            If RadioButtonExistingFile.Checked = False Then
                Myflag = SetupTemplateFromParameters()
                If Myflag = False Then Exit Sub
            End If

            If File.Exists(MyFilePath) = False Then
                MsgBox("File not found: " & MyFilePath, , "File Not Found")
                Exit Sub
            End If

            Me.DebugID = "RFT2"
            'open the excel document.
            If RadioButtonExistingFile.Checked = True Then InitializeExcel(MyFilePath, True, XlWindowState.xlMinimized)
            If Me.mExcelWorksheet Is Nothing Then
                MsgBox("Process Cancelled.", , "Excel Initialization Failed")
                Exit Sub
            End If

            Me.DebugID = "RFT3"
            ReadXLToArray(False)
            Try
                ' Row 6 is the header row. A failure to write either header is ignored, and the
                ' export goes on.
                mExcelWorksheet.Range("A" & 6).Value = Me.ParameterNameToMatch1
                mExcelWorksheet.Range("B" & 6).Value = Me.ParameterNameToMatch2
            Catch ex As Exception
            End Try

            'WRITE THE PARAMETER LIST TO THE XL FILE!!!
            If RadioButtonExistingFile.Checked = True Then
                Dim i2 As Integer = 0
                Dim MyRange As String
                Try
                    MyRange = ColumnLetter(i2 + 3)
                    For Each MyString As String In Me.ParameterNamesToWrite
                        mExcelWorksheet.Range(MyRange & 6).Value = MyString
                        i2 = i2 + 1
                        MyRange = ColumnLetter(i2 + 3)
                    Next
                Catch ex As Exception
                End Try

            End If

            Try
                mExcelApplication.WindowState = Microsoft.Office.Interop.Excel.XlWindowState.xlMinimized
            Catch ex As Exception
            End Try

            Activate() 'brings the form to the front.

            'determine starting row to begin dumping.
            'Find the end of the table.
            Try
                'open the excel spreadsheet to first line.
                If (Dir(MyFilePath) <> "") Then
                Else
                    MsgBox("Failed to find Excel File: " & _
                           MyFilePath & "." & vbCrLf & _
                           "Try using the View/Edit button first.")
                    Exit Sub
                End If
                Dim MyParamXL As String = ""
                Dim ErrCode As String = ""
                Dim MyTypeSheetXL As String = ""
                Dim MyParamRow As String = ""

                Me.ProgressBar1.Maximum = Me.ElementsToModify.Size
                Me.ProgressBar1.Value = 0
                Me.Refresh()

                Dim j As Integer = 0

                '2014 compatibile.
                mExcelApplication.DisplayAlerts = False
                Dim myrng As Microsoft.Office.Interop.Excel.Range = Nothing
                Dim MyWorksheetLoc As Integer = 0

                'do not know the name of this sheet!
                For Each xlName As Name In mExcelWorkbook.Names
                    If xlName.Name = "ParameterValueList" Then
                        MyWorksheetLoc = xlName.RefersToRange.Worksheet.Index
                        myrng = CType(mExcelWorkbook.Worksheets(MyWorksheetLoc).Range(xlName.RefersTo), Microsoft.Office.Interop.Excel.Range)
                        Exit For
                    End If
                Next
                If myrng IsNot Nothing Then myrng.ClearContents()

                'Collect all elements of category sheet in the model.
                Dim MyFilteredElementCollector As New FilteredElementCollector(MyDoc)
                Dim Myfilter As New ElementCategoryFilter(BuiltInCategory.OST_Sheets)
                Dim myfilter2 As New ElementClassFilter(GetType(ElementType), True)
                Dim andfilterset As New LogicalAndFilter(Myfilter, myfilter2)
                ' The True argument inverts the class filter, so the result holds sheet-category
                ' elements that are not ElementType, which are the sheets themselves.
                GlobalSheetElementResult = MyFilteredElementCollector.WherePasses(andfilterset).ToElements


                ' Shapes the array with one row per element and two match columns plus one column
                ' per parameter. The filled array then comes from
                ' TransferElementSetToParameterArray.
                ReDim Me.MyTransferArray(0 To ElementsToModify.Size - 1, 0 To ParameterNamesToWrite.Length + 1)
                MyTransferArray = TransferElementSetToParameterArray(ElementsToModify)


                Dim MyElementCounter As Integer = 0
                ' In one-per-type mode the rows are counted from the top until the first row whose
                ' column 0 is Nothing. For example, if rows 0 to 7 are filled and row 8 is empty,
                ' 8 rows are written. If no row is empty, every row is counted.
                If ExportOneInstancePerTypeCheckBox.Checked = True Then
                    'only write the first occurence of each type based on the criteria we selected.
                    For i = 0 To Me.MyTransferArray.GetLength(0) - 1
                        If MyTransferArray(i, 0) Is Nothing Then Exit For
                        MyElementCounter = MyElementCounter + 1
                    Next
                Else
                    MyElementCounter = ElementsToModify.Size
                End If


                Dim MyTypeRange As Microsoft.Office.Interop.Excel.Range
                ' Starts the data just below the row 6 headers. Assigning the two-dimensional
                ' array to the resized range writes the whole block in one call. The range is only
                ' MyElementCounter rows tall, so array rows past that count are not written.
                MyTypeRange = mExcelWorksheet.Range("A7") 'start with the second row.  E.g. "A7" )
                MyTypeRange = MyTypeRange.Resize(MyElementCounter, Me.ParameterNamesToWrite.Length + 2)
                MyTypeRange.Value = MyTransferArray

                If Me.HasCancelled = True Then
                    MsgBox("User Cancelled.", , "User Cancelled")
                    Me.HasCancelled = False
                End If

                'SUCCESSFUL completion.  Populate dropdown values.
                Try

                    ' The name is deleted and added again so it covers exactly the new data. It
                    ' spans from A7 to the last parameter column on row MyElementCounter + 6, so
                    ' 10 elements end on row 16.
                    For Each xlName As Name In mExcelWorkbook.Names
                        If xlName.Name = "ParameterValueList" Then
                            xlName.Delete()
                            Exit For
                        End If
                    Next

                    Dim MyColumnString As String = ColumnLetter(Me.ParameterNamesToWrite.Length + 2)

                    mExcelWorkbook.Names.Add( _
                    Name:="ParameterValueList", _
                    RefersTo:=mExcelWorksheet.Range("A7:" & MyColumnString & CStr(MyElementCounter + 6)), _
                    Visible:=True)

                    'Resize the existing table to fit the exported rows.
                    Dim myListobject As Microsoft.Office.Interop.Excel.ListObject

                    For Each myListobject In mExcelWorksheet.ListObjects
                        If myListobject.Name = "Table1" Then
                            ' The table starts one row higher than the named range so that it
                            ' includes the header row 6.
                            myListobject.Resize(mExcelWorksheet.Range("A6" & ":" & MyColumnString & CStr(MyElementCounter + 6)))
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try


                Try
                    mExcelApplication.WindowState = Microsoft.Office.Interop.Excel.XlWindowState.xlMaximized
                Catch ex As Exception
                End Try


                ' Makes the first workbook window visible. If that fails, it tries every window of
                ' the workbook, and any second failure is ignored.
                Try
                    mExcelWorkbook.Windows(1).Visible = True
                Catch ex As Exception
                    Try
                        For Each xlWindow As Window In mExcelWorkbook.Windows
                            xlWindow.Visible = True
                        Next
                    Catch ex2 As Exception
                    End Try
                End Try


                Try
                    mExcelApplication.ScreenUpdating = True
                Catch ex As Exception
                End Try

                ' The workbook is saved before the error list and the window switch, so the data
                ' is kept even if those steps fail.
                Me.mExcelWorkbook.Save()
                Me.ProgressBar1.Visible = False
                Me.ExcelCancelButton.Visible = False

                Me.ProgressBar1.Value = 0
                Me.ProgCurrent = 0
                Me.Refresh()

                Try
                    ' Each collected per-element error becomes one line in the list dialog.
                    If InstanceErrorsList.Count > 0 Then
                        Dim MyDialogBox1 As New SelectedCircuits(RevitData)
                        For Each errorstring As String In InstanceErrorsList
                            MyDialogBox1.CircuitsListBox.Items.Add(errorstring)
                        Next
                        MyDialogBox1.ShowDialog()
                    End If
                Catch ex As Exception
                    MsgBox("Unable to display list of errors.")
                End Try
                FinishedLabel.Visible = True

                ' The Excel window is found by the file name in its title and, when there is
                ' one, brought to the front.
                Dim MyFileInfo As New FileInfo(MyFilePath)
                Dim MyHwnd As IntPtr = FindWindowByTitle(MyFileInfo.Name)
                If MyHwnd <> IntPtr.Zero Then SetForegroundWindow(MyHwnd)

            Catch ex As Exception
                MsgBox("Failed to write to Excel file: " & MyFilePath & vbCrLf & "Error: " & ex.ToString)
                Try
                    mExcelApplication.ScreenUpdating = True
                Catch ex2 As Exception
                End Try
                Me.mExcelWorkbook.Save()
            End Try

        End If
        ' Runs after both a completed export and a cancelled save dialog. The early Exit Sub paths
        ' inside the dialog branch skip it.
        Me.ExcelCancelButton.Visible() = False
        Me.ProgressBar1.Visible = False

    End Sub


End Class
