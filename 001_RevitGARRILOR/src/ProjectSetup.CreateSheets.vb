Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Text.RegularExpressions
Imports System.IO


Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form


    'PICK FROM A MASTER EXCEL FILES THAT WILL DRIVE THE SHEET 
    Private Sub BrowseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BrowseButton.Click
        'GET RFTOOLS FILES FOLDER OR CREATE IT
        Dim MyAppDataDir As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        ' CreateDirectory does nothing when the folder already exists, so this line can run on
        ' every click.
        Dim MyUserDir As String = MyAppDataDir & "\RFTools Files\"

        My.Computer.FileSystem.CreateDirectory(MyUserDir)

        'PUT EXCEL FILE IN VIEW AND SHEET CREATOR FOLDER GET IT IF NOT THERE
        If Dir(MyFilePath) = "" Then
            ' The in-use case is told apart from other failures only by the exception text
            ' containing "cannot access". Every other failure shows the full exception.
            Try
                IO.File.WriteAllBytes(MyFilePath, My.Resources.Resources.View_And_Sheet_Creator_Data)
            Catch ex As System.Exception
                If ex.Message.Contains("cannot access") Then
                    MsgBox("Excel File is in use: '" & MyFilePath & "'." & vbCrLf & vbCrLf & "Please close the current Excel file before overwriting it.", , "File In Use")
                Else
                    MsgBox("Failed to create new Excel File: " & MyFilePath & " from template." & vbCrLf & "Error: " & ex.ToString())
                End If
            End Try
        End If

        'USER TO CHOOSE NEW Excel FILE
        Dim MyStartDir As String = MyUserDir

        ' The dialog opens in the user's folder with a default file name, which the domain check
        ' below may replace.
        Dim fd As OpenFileDialog = New OpenFileDialog()
        fd.InitialDirectory = MyStartDir
        fd.FileName = "View And Sheet Creator Data.xlsx"

        'USERS OF THIS DOMAIN HAVE THEIR OWN DATA FILE
        If System.Environment.UserDomainName.ToUpper.Contains("GARNETRA") Then
            ' The domain name is upper-cased before the check, so the match ignores case.
            fd.FileName = "View And Sheet Creator Data-GARNETRA.xlsx"
        Else
            fd.FileName = "View And Sheet Creator Data.xlsx"
        End If

        fd.Filter = "Excel files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*"
        Dim Result As DialogResult = fd.ShowDialog()

        If Result = DialogResult.OK Then
            ' Only an OK result loads anything. A cancelled dialog leaves the path, the combo box
            ' and the lists unchanged.
            Try
                DoneInitializing = False
                ' The path goes into the recent list before the spreadsheet is read, so a file
                ' that later fails to load still stays in the ini.
                UpdateIniWithLatestPath(fd.FileName, True)

                SelectedTemplateTextBox.Text = fd.FileName
                DoneInitializing = True

                ' MyFilePath takes the combo text, so the error message below shows the newly
                ' chosen path.
                MyFilePath = SelectedTemplateTextBox.Text

                SetTemplateArraysFromExcel(SelectedTemplateTextBox.Text)
                RefreshSheetListFromModifiedTemplate()
                RefreshViewListFromModifiedTemplate()

            Catch ex As Exception
                ' Covers failures in reading the spreadsheet and in both refreshes; the combo box
                ' keeps the new path.
                MsgBox("Cannot load Excel File: " & MyFilePath & vbCrLf & "Error: " & ex.ToString())
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Keeps a most-recent-first list of up to three spreadsheet paths in RFSettings.ini, under
    ''' keys ProjectSetupTemplatePath1 to 3. The new path goes first, followed by the old entries
    ''' that are non-empty and not already in the list. For example, with A, B, C stored and new
    ''' path B, it writes B, A, C. With new path D, the list is D, A, B, C; only D, A, B are
    ''' written, so C drops off. The combo box is then refilled from the ini.
    ''' </summary>
    Private Sub UpdateIniWithLatestPath(ByVal NewPath As String, ByVal SetValueToBox As Boolean)
        If NewPath Is Nothing Then Exit Sub
        ' A null or empty path leaves the ini and the combo box untouched.
        If NewPath = "" Then Exit Sub

        'WRITE NEWEST CHOICE IN TO INI FIRST SPOT
        'GET RFTOOLS FILES FOLDER OR CREATE IT - READ OR CREATE USER DATA
        Dim MyAppDataDir As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim MyUserDir As String = MyAppDataDir & "\RFTools Files\"
        My.Computer.FileSystem.CreateDirectory(MyUserDir)

        Dim ProjectSetupTemplatePath1 As String = ""
        Dim ProjectSetupTemplatePath2 As String = ""
        Dim ProjectSetupTemplatePath3 As String = ""
        Dim MyIniFullPath As String = MyUserDir & "RFSettings.ini"

        ' Any exception in here ends the method with no message, leaving the ini and the combo box
        ' as far as they got.
        Try

            'MAKE SURE TEMPLATE LIST IS RIGHT
            If IO.File.Exists(MyIniFullPath) = True Then
                ProjectSetupTemplatePath1 = FileRoutines.ReadValueFromIni("ProjectSetupTemplatePath1", MyIniFullPath)
                ProjectSetupTemplatePath2 = FileRoutines.ReadValueFromIni("ProjectSetupTemplatePath2", MyIniFullPath)
                ProjectSetupTemplatePath3 = FileRoutines.ReadValueFromIni("ProjectSetupTemplatePath3", MyIniFullPath)


                Dim NewTemplatePathList As List(Of String) = New List(Of String)

                NewTemplatePathList.Add(NewPath)

                'ADD OLDER PATHS AFTER THE NEWEST ONE
                If NewTemplatePathList.Contains(ProjectSetupTemplatePath1) = False And ProjectSetupTemplatePath1 <> "" Then
                    NewTemplatePathList.Add(ProjectSetupTemplatePath1)
                End If

                If NewTemplatePathList.Contains(ProjectSetupTemplatePath2) = False And ProjectSetupTemplatePath2 <> "" Then
                    NewTemplatePathList.Add(ProjectSetupTemplatePath2)
                End If

                If NewTemplatePathList.Contains(ProjectSetupTemplatePath3) = False And ProjectSetupTemplatePath3 <> "" Then
                    NewTemplatePathList.Add(ProjectSetupTemplatePath3)
                End If

                'NOW ADD THE PATHS IN THE LOAD ORDER FROM THE LIST GIVEN
                Dim ListCount As Integer = 1
                For Each TempPAth As String In NewTemplatePathList
                    ' Only the first three entries are written. Any fourth path is dropped and its
                    ' key is left as it was.
                    If ListCount > 3 Then Exit For

                    FileRoutines.WriteorCreateValueAndIni(MyIniFullPath, "ProjectSetupTemplatePath" & ListCount, TempPAth)

                    ListCount += 1
                Next

            Else
                'NOTHING EXISTS SO CREATE EM
                FileRoutines.WriteorCreateValueAndIni(MyIniFullPath, "ProjectSetupTemplatePath1", NewPath)
            End If

            'GET RECENT TEMPLATE PATHS LIST
            Dim TemplatePathList As List(Of String) = GetRecentTemplatesListFromIni()

            'POPULATE DROP DOWN
            SelectedTemplateTextBox.Items.Clear()
            ' The items come from a fresh read of the ini rather than from the local list, so the
            ' combo box shows what was actually stored.
            For Each TemplateName As String In TemplatePathList
                SelectedTemplateTextBox.Items.Add(TemplateName)
            Next

            'SET TEXT
            If SetValueToBox = True Then
                ' Callers that pass False keep whatever text the combo box already shows.
                SelectedTemplateTextBox.Text = NewPath
            End If

        Catch ex As Exception
        End Try


    End Sub



    'CREATE THE NEW SHEETS WITH THOSE VIEWS
    Private Sub CreateViewsSheetsButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CreateViewsSheetsButton.Click
        ' The sheet lists are refreshed after creation, whether or not any sheet failed.
        CreateSheetsFromLists()

        'RE RUN CODE TO GET SHEET / VIEW INFO AND REFRESH FORM
        RefreshCurrentSheetsLists()

    End Sub

    ''' <summary>
    ''' Reads number and name pairs from the grid and creates one sheet per pair inside a single
    ''' outer transaction. Each sheet gets its own subtransaction, so one failed sheet is rolled
    ''' back alone while the others stay. The title block is looked up again for each sheet. The
    ''' outer transaction is committed at the end even after errors, which makes every successful
    ''' sheet permanent.
    ''' </summary>
    Private Sub CreateSheetsFromLists()
        'UPDATE PROGRESS BAR
        ProgressBarBottom.Value = 0

        Dim trans As Transaction = New Transaction(MyDoc, "Create Sheets")

        trans.Start()
        Dim Cnt As Integer

        'COLLECT UP SHEETS TO CREATE
        NewSheetsToCreate = New List(Of SheetInfoToCreate)

        Try

            'POPULATE OBJECT LIST
            Dim Strct As SheetInfoToCreate
            ' The loop stops at Count - 2 to skip the grid's blank new row. A grid holding only
            ' that row gives an upper bound of -1, so no pairs are read.
            Try
                'SKIP THE GRID'S LAST (NEW) ROW
                For Cnt = 0 To (SheetsToCreateDataGrid.Rows.Count - 2)
                    ' Column 0 holds the sheet number and column 1 the sheet name.
                    Strct.Number = SheetsToCreateDataGrid.Rows(Cnt).Cells(0).Value
                    Strct.Name = SheetsToCreateDataGrid.Rows(Cnt).Cells(1).Value
                    NewSheetsToCreate.Add(Strct)
                Next
            Catch ex As Exception
                ' If a row fails to read, the pairs read before it are still created.
                MsgBox(ex.Message)
            End Try

            Dim ErrorSome As Boolean = False
            Dim ErrorSheets As String = ""
            ' These flags limit each title block warning to one message per run, not one per
            ' sheet.
            Dim WarnOnceSheet As Boolean = False
            Dim WarnOnceTitleBlock As Boolean = False
            Dim Strctr As Integer

            'SHOW PROGRESS
            ProgressBottomLabel.Text = "Creating Sheets ..."
            ' The maximum equals the pair count, and each pass adds one, so the bar is full when
            ' the loop ends.
            ProgressBarBottom.Maximum = NewSheetsToCreate.Count
            ProgressBottomLabel.Visible = True
            ProgressBarBottom.Visible = True
            ' The loop runs on the UI thread, so Refresh forces the label to repaint before the
            ' work begins.
            ProgressBottomLabel.Refresh()

            For Strctr = 0 To (NewSheetsToCreate.Count - 1)

                Dim FoundTitleBlock As Autodesk.Revit.DB.FamilySymbol = Nothing
                Dim ValidTitleBlock2 As String = TitleBlockComboBox.Text

                'GET ALL TITLE BLOCKS IN PROJECT
                Dim Collector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
                ' The category and class filters together return title block types (FamilySymbol),
                ' not placed title block instances.
                Dim filter_elements As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_TitleBlocks)
                Dim filter_element_symbols As ElementClassFilter = New ElementClassFilter(GetType(Autodesk.Revit.DB.FamilySymbol))

                Dim LogicalFilter As LogicalAndFilter = New LogicalAndFilter(filter_elements, filter_element_symbols)
                Dim AllTitleBlocks As ICollection(Of Element) = Collector.WherePasses(LogicalFilter).ToElements

                'STEP 1
                'TRY TO FIND MATCH
                'SEE IF COMBO BOX TITLE BLOCK NAME ONLY OR NAME AND FAMILY HAS A MATCH IN TITLEBLOCK LIST
                If String.IsNullOrEmpty(ValidTitleBlock2) = True Then

                Else
                    ' Matches the combo text, ignoring case, against "Family: Type". For example,
                    ' the text "a1 sheet: default" matches family "A1 Sheet" with type "Default".
                    ' The first match wins.
                    For Each SymbolTitleBlock As FamilySymbol In AllTitleBlocks
                        'HOW TO RETRIEVE THE FAMILY NAME AND THE TYPE NAME OF A REVIT SYMBOL OR INSTANCE

                        If UCase(ValidTitleBlock2) = UCase(SymbolTitleBlock.Family.Name & ": " & SymbolTitleBlock.Name) Then
                            'FOUND A MATCH
                            FoundTitleBlock = SymbolTitleBlock
                            Exit For
                        End If
                    Next
                End If

                'MATCH NOT FOUND SO GRAB THE FIRST ONE
                If FoundTitleBlock Is Nothing = True Then
                    'NO TITLEBLOCKS AVAILABLE - WARN ONE TIME
                    If (0 = AllTitleBlocks.Count) And WarnOnceTitleBlock = False Then
                        ' With no title blocks, FoundTitleBlock stays Nothing. A full sheet then
                        ' fails at FoundTitleBlock.Id, and its number is listed in the error
                        ' report, while placeholders are still created.
                        MsgBox("There are no title blocks found in the project.")
                        WarnOnceTitleBlock = True
                    End If

                    ' Falls back to the first title block returned. Both branches leave after that
                    ' first one, and the message appears only for the first sheet that needs the
                    ' fallback.
                    For Each SymbolTitleBlock As FamilySymbol In AllTitleBlocks
                        'TAKE THE FIRST ONE
                        FoundTitleBlock = SymbolTitleBlock

                        'NO TITLEBLOCK WAS LISTED
                        If WarnOnceSheet = True Then
                            Exit For
                        Else
                            'GIVEN INVALID NAME SO USING THE FIRST ONE
                            MsgBox("A Valid Titleblock Name was not listed.  Using project title block '" & SymbolTitleBlock.Name & "'.")
                            WarnOnceSheet = True
                        End If

                        Exit For
                    Next
                Else
                    'COOL WE FOUND A GOOD TITLEBLOCK
                End If

                'MAKE REVIT SPECIFIC TRANSACTIONS TO CAPTURE ERRORS
                Dim trans2 As SubTransaction = New SubTransaction(MyDoc)
                ' The subtransaction is nested in the outer transaction, so rolling it back
                ' removes only this sheet.
                trans2.Start()

                'CREATE A SHEET FROM EXACT TITLEBLOCK LISTED OR A PLACEHOLDER
                Try
                    Dim viewSheet1 As ViewSheet

                    ' Placeholders do not use the title block, so the lookup above has no effect
                    ' on them.
                    If PlaceHoldersOnlyCheckBox.Checked = True Then
                        'CREATE A PLACEHOLDER (subclass of ViewSheet)
                        viewSheet1 = Autodesk.Revit.DB.ViewSheet.CreatePlaceholder(MyDoc)

                    Else
                        viewSheet1 = Autodesk.Revit.DB.ViewSheet.Create(MyDoc, FoundTitleBlock.Id)
                    End If

                    'SET PARAMETERS OF SHEET
                    viewSheet1.Name = NewSheetsToCreate(Strctr).Name
                    ' If Revit rejects the name or number, for example a number already in use,
                    ' the catch rolls back, which also removes the sheet just created.
                    viewSheet1.SheetNumber = NewSheetsToCreate(Strctr).Number

                    trans2.Commit()

                Catch ex As Exception
                    ErrorSome = True

                    ' Each failed sheet adds a line with its number; sheets with no number add
                    ' only "Sheet ".
                    ErrorSheets &= vbCrLf & "Sheet " & NewSheetsToCreate(Strctr).Number

                    'ROLLBACK ON EXCEPTION
                    trans2.RollBack()
                End Try

                'UPDATE PROGRESS BEFORE NEXT LOOP
                ProgressBarBottom.Value += 1
                ProgressBarBottom.Refresh()

            Next

            If ErrorSome = True Then
                MsgBox("The following sheets were not created because they either already exist or not enough information was supplied: " & vbCrLf & ErrorSheets, , "Sheet Creation")
            End If


            ' Shown after every run, including runs where some sheets failed.
            MsgBox("Done creating new sheets.", , "Sheet Creation")
        Catch ex As Exception
            ' After an error here, the progress bar is still reset and the outer transaction still
            ' committed, keeping any sheets already created.
            MsgBox(ex.Message)
        End Try

        'CLEAN UP PROGRESS BAR
        ProgressBottomLabel.Text = "Idle..."
        ProgressBarBottom.Value = 0
        ProgressBottomLabel.Visible = False
        ProgressBarBottom.Visible = False

        ' Sheets committed in subtransactions become permanent only when this outer commit runs.
        trans.Commit()

    End Sub

End Class
