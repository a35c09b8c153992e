Imports System.Windows.Controls
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports System.IO
Imports System.Drawing
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic


''' <summary>
''' Form that drives the whole tool. It holds the active Revit document and one Excel workbook at a
''' time, turns the workbook's list tab into arrays of sheet and view rows, and creates those
''' elements inside one Revit transaction. The buttons open the list for editing, regenerate the
''' list from the template tab per level, or regenerate and build in one step. Every path reads or
''' writes the same fixed workbook in My Documents unless the user picks another file.
''' </summary>
Public Class SheetAndViewCreatorForm
    ''' <summary>
    ''' Command data passed in by Revit; the application, UI document and document fields below are
    ''' all taken from it once, in the constructor.
    ''' </summary>
    Dim revit As ExternalCommandData
    Dim MyApp As UIApplication
    Dim MyUIDoc As UIDocument
    ''' <summary>
    ''' The document that was active when the form was built. Every collector, transaction and
    ''' creation call in the form targets it, even if the user switches documents while the form is
    ''' open.
    ''' </summary>
    Dim MyDoc As Document
    Dim docs As DocumentSet
    Dim SelectedElements As ElementSet

    ''' <summary>
    ''' Full path of the default workbook. It is set once in the constructor and used as the write
    ''' target for the embedded template and as the fixed file for the automatic path.
    ''' </summary>
    Dim MyFilePath As String
    ''' <summary>
    ''' The field starts as Nothing; InitializeExcel sets it to the Application that owns the
    ''' bound workbook.
    ''' </summary>
    Dim mExcelApplication As Excel.Application
    ''' <summary>
    ''' Workbook and worksheet last bound by InitializeExcel. They stay set between button clicks,
    ''' so later methods see whatever the previous call opened.
    ''' </summary>
    Dim mExcelWorkbook As Excel.Workbook
    Dim mExcelWorksheet As Excel.Worksheet
    ''' <summary>
    ''' Rows read from the list tab. They are form fields, so they persist across runs; each read
    ''' restarts at index 0 and resizes the arrays with ReDim Preserve to the row count found.
    ''' </summary>
    Dim NewSheetsToCreate() As SheetInfoToCreate
    Dim NewViewsToCreate() As ViewInfoToCreate

    ''' <summary>
    ''' Pairs a Revit level name with the short ID shown in the grid; only Form_Load fills values of
    ''' this type.
    ''' </summary>
    Structure LevelMap
        Property LevelName As String
        Property LevelID As String
    End Structure

    ''' <summary>
    ''' Takes the document from the active UI document at construction time and prepares the default
    ''' data path. CreateDirectory returns quietly when the folder already exists, so opening the
    ''' form again is harmless.
    ''' </summary>
    Public Sub New(ByVal RevitData As ExternalCommandData)
        revit = RevitData
        InitializeComponent()
        MyApp = revit.Application
        MyUIDoc = MyApp.ActiveUIDocument
        MyDoc = MyApp.ActiveUIDocument.Document
        Dim MyDocPath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim FullMyScheduleFolderPath As String = MyDocPath & "\RFTools Files\"
        My.Computer.FileSystem.CreateDirectory(FullMyScheduleFolderPath)
        ' The default workbook always has this fixed name inside a fixed subfolder of My
        ' Documents.
        MyFilePath = FullMyScheduleFolderPath & "View And Sheet Creator Data.xlsx"
    End Sub

    Private Sub CreateViewsSheetsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateViewsSheetsButton.Click
        ' False means ask for the workbook and honour all three creation check boxes;
        ' AutoCreateViewsButton passes True instead.
        CreateViewsAndSheetsFromExcel(False)
    End Sub

    ''' <summary>
    ''' Reads sheet rows (columns K and L) and view rows (columns A to I) from row 5 of the first
    ''' worksheet. It then creates sheets, views, template settings, parameters and viewport
    ''' placements inside one transaction that is committed at the end. CreateOnlyViews skips the
    ''' file dialog, reads the default workbook and never creates sheets; view creation and
    ''' placement still follow their check boxes.
    ''' </summary>
    Private Sub CreateViewsAndSheetsFromExcel(ByVal CreateOnlyViews As Boolean)
        ' The bar counts rows, first over sheets and then, after a reset, over views.
        ViewSheetProgressBar.Value = 0
        ViewSheetProgressBar.Visible = True
        ViewSheetProgressLabel.Visible = True

        Dim TitleBlockSymbolsList As FamilySymbolSet
        Dim CurrentViewToCreate As Autodesk.Revit.DB.View = Nothing
        Dim CurrentViewFamilyType As ViewFamilyType = Nothing
        ' All work of a run happens in this one transaction. Per-sheet sub-transactions let a
        ' single failure roll back alone, while the two early exits below roll back everything
        ' created so far in the run.
        Dim TestTransaction As New Transaction(MyDoc, "View and Sheet Creator")
        Dim MyDocPath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim FullMyScheduleFolderPath As String = MyDocPath & "\RFTools Files\"
        My.Computer.FileSystem.CreateDirectory(FullMyScheduleFolderPath)
        Dim fds As FamilySymbolSet = New FamilySymbolSet
        ' The transaction starts before the dialog, so a cancelled dialog still reaches the Commit
        ' at the end with nothing changed.
        TestTransaction.Start()

        Dim strCenteralServerPath As String
        Dim strModellPath As String
        Dim CentralModelPath As ModelPath = MyDoc.GetWorksharingCentralModelPath
        If CentralModelPath IsNot Nothing Then
            strCenteralServerPath = CentralModelPath.CentralServerPath
        End If
        strModellPath = MyDoc.PathName

        Dim ofile As OpenFileDialog = New OpenFileDialog()
        Dim result As DialogResult
        ' Only the interactive path shows the dialog. With CreateOnlyViews, result keeps its
        ' default value, so the next test passes on its second operand alone.
        If CreateOnlyViews = False Then

            Dim MyDir As String
            MyDir = FullMyScheduleFolderPath
            ofile.FileName = "View And Sheet Creator Data.xlsx"
            ofile.InitialDirectory = MyDir
            ofile.Filter = "Excel files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*"

            result = ofile.ShowDialog()
        End If
        If result = DialogResult.OK Or CreateOnlyViews = True Then

            Try
                Dim mExcelFile As String
                If CreateOnlyViews Then
                    mExcelFile = FullMyScheduleFolderPath & "View And Sheet Creator Data.xlsx"

                Else
                    mExcelFile = ofile.FileName
                End If

                ' Binds the file in a visible Excel window. The worksheet chosen there is replaced
                ' on the next lines by the first worksheet, which is where the list must be.
                InitializeExcel(mExcelFile, True)
                Dim RowOffset As Integer
                mExcelWorksheet = mExcelWorkbook.Worksheets(1)
                RowOffset = 0
                Dim NumberOfSheets As Integer = 0
                NewSheetsToCreate = New SheetInfoToCreate() {}
                ' Data rows start at row 5; row 4 holds the headers, one of which is checked next.
                Dim StartingRowOffset As Integer = 5

                ' Header check: cell K4 must read exactly SheetNumber. Otherwise the run is rolled
                ' back before any element is created.
                If mExcelWorksheet.Range("K4").Value <> "SheetNumber" Then
                    MsgBox("The selected file appears to be incompatible.", , "File Compatibility Check")
                    TestTransaction.RollBack()
                    Exit Sub
                End If

                Try
                    'loop through excel table for sheets
                    While mExcelWorksheet.Range("K" & NumberOfSheets + StartingRowOffset).Value <> ""
                        ' An empty cell reads as Nothing, which VB's late-bound comparison treats
                        ' as an empty string, so the While above stops at the first blank K cell.
                        ' For example, values in K5 to K7 and a blank K8 give three sheets.
                        ReDim Preserve NewSheetsToCreate(NumberOfSheets)
                        NewSheetsToCreate(NumberOfSheets).Number = mExcelWorksheet.Range("K" & NumberOfSheets + StartingRowOffset).Value
                        NewSheetsToCreate(NumberOfSheets).Name = mExcelWorksheet.Range("L" & NumberOfSheets + StartingRowOffset).Value
                        NumberOfSheets = NumberOfSheets + 1
                    End While
                Catch ex As Exception
                    ' A read error stops the sheet scan but keeps the rows already read, and
                    ' processing continues with them.
                    MsgBox(ex.Message)
                End Try

                'loop through excel table for views
                Dim NumberOfViews As Integer = 0
                NewViewsToCreate = New ViewInfoToCreate() {}
                Try
                    While mExcelWorksheet.Range("A" & NumberOfViews + StartingRowOffset).Value <> ""
                        ReDim Preserve NewViewsToCreate(NumberOfViews)
                        NewViewsToCreate(NumberOfViews).Name = mExcelWorksheet.Range("A" & NumberOfViews + StartingRowOffset).Value
                        NewViewsToCreate(NumberOfViews).LevelName = mExcelWorksheet.Range("B" & NumberOfViews + StartingRowOffset).Value
                        NewViewsToCreate(NumberOfViews).SubDisciplineOverride = mExcelWorksheet.Range("C" & NumberOfViews + StartingRowOffset).Value
                        NewViewsToCreate(NumberOfViews).ViewTemplateName1 = mExcelWorksheet.Range("D" & NumberOfViews + StartingRowOffset).Value
                        NewViewsToCreate(NumberOfViews).ViewTemplateName2 = mExcelWorksheet.Range("E" & NumberOfViews + StartingRowOffset).Value
                        NewViewsToCreate(NumberOfViews).ViewTemplateName3 = mExcelWorksheet.Range("F" & NumberOfViews + StartingRowOffset).Value
                        NewViewsToCreate(NumberOfViews).ViewTemplateName4 = mExcelWorksheet.Range("G" & NumberOfViews + StartingRowOffset).Value
                        NewViewsToCreate(NumberOfViews).ViewType = mExcelWorksheet.Range("H" & NumberOfViews + StartingRowOffset).Value
                        NewViewsToCreate(NumberOfViews).PlaceOnSheetNum = mExcelWorksheet.Range("I" & NumberOfViews + StartingRowOffset).Value
                        NumberOfViews = NumberOfViews + 1
                    End While
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try

                ' Failure flags and lists collect per-row errors, so one summary message per kind
                ' appears after all rows have been tried.
                Dim FailedSheet As Boolean = False
                Dim FailedView As Boolean = False
                Dim FailedSheetList As String = ""
                Dim FailedViewList As String = ""
                ' These two flags make the missing and defaulted title block messages appear at
                ' most once per run, not once per sheet.
                Dim TitleBlockNotFound As Boolean = False
                Dim TitleBlockDefaulted As Boolean = False
                'Loop through the new sheets and create them
                If CreateSheetsCheckBox.Checked = True And CreateOnlyViews = False Then
                    ViewSheetProgressLabel.Text = "Creating Sheets ..."
                    ViewSheetProgressBar.Maximum = NewSheetsToCreate.Length
                    For i = 0 To NewSheetsToCreate.Length - 1
                        Dim UseThisTitleBlock As FamilySymbol = Nothing
                        ' The combo text must match a title block written as 'Family: Type', the
                        ' same format Form_Load fills it with. The comparison is case-insensitive
                        ' through UCase.
                        Dim TitleBlockNameStringForExcel As String = TitleBlockComboBox.Text
                        'find titleblock by name and assign it
                        TitleBlockSymbolsList = MyDoc.TitleBlocks
                        If String.IsNullOrEmpty(TitleBlockNameStringForExcel) Then

                        Else
                            For Each CandidateTitleBlock As FamilySymbol In TitleBlockSymbolsList
                                If UCase(TitleBlockNameStringForExcel) = UCase(CandidateTitleBlock.Family.Name & ": " & CandidateTitleBlock.Name) Then
                                    UseThisTitleBlock = CandidateTitleBlock
                                    Exit For
                                End If
                            Next
                        End If
                        ' Fallback when no name matched: take the first title block in the project
                        ' and show a one-time notice. If the project has none, the warning appears
                        ' once and UseThisTitleBlock stays Nothing.
                        If UseThisTitleBlock Is Nothing Then

                            If TitleBlockSymbolsList.Size = 0 And TitleBlockNotFound = False Then
                                MsgBox("There are no title blocks found in the project.")
                                TitleBlockNotFound = True
                            End If
                            For Each AnyTitleBlock As FamilySymbol In TitleBlockSymbolsList
                                UseThisTitleBlock = AnyTitleBlock
                                If TitleBlockDefaulted = False Then
                                    MsgBox("A Valid Titleblock Name was not listed.  Using project title block '" & AnyTitleBlock.Name & "'.")
                                    TitleBlockDefaulted = True
                                End If
                                Exit For
                            Next

                        End If
                        ' Each sheet gets its own sub-transaction, so a failure rolls back only
                        ' that sheet and the loop goes on to the next row.
                        Dim TransSheet As SubTransaction = New SubTransaction(MyDoc)
                        TransSheet.Start()
                        Try
                            Dim NewSheet As Autodesk.Revit.DB.ViewSheet
                            'create the new sheet
                            NewSheet = MyDoc.Create.NewViewSheet(UseThisTitleBlock)
                            ' Name and number come straight from columns L and K. If Revit rejects
                            ' either, for example a sheet number already in use, the Catch records
                            ' the number and rolls that sheet back.
                            NewSheet.Name = NewSheetsToCreate(i).Name
                            NewSheet.SheetNumber = NewSheetsToCreate(i).Number
                            TransSheet.Commit()
                        Catch ex As Exception
                            FailedSheet = True
                            FailedSheetList = FailedSheetList & ControlChars.CrLf & "Sheet " & NewSheetsToCreate(i).Number
                            TransSheet.RollBack()
                        End Try
                        ' Refresh repaints the form so the bar moves while the loop keeps the UI
                        ' thread busy.
                        ViewSheetProgressBar.Value = ViewSheetProgressBar.Value + 1
                        Me.Refresh()
                    Next

                End If

                ' Views are created whenever this box is ticked, on both the interactive and the
                ' automatic path.
                If CreateViewsCheckBox.Checked = True Then
                    ViewSheetProgressBar.Value = 0
                    ViewSheetProgressLabel.Text = "Creating Views ..."
                    ViewSheetProgressBar.Maximum = NewViewsToCreate.Length
                    Me.Refresh()
                    For i = 0 To NewViewsToCreate.Length - 1
                        Dim NewViewName As String = NewViewsToCreate(i).Name
                        Dim LevelName As String = NewViewsToCreate(i).LevelName
                        Dim ViewTemplateNameToUse1 As String = NewViewsToCreate(i).ViewTemplateName1
                        Dim ViewTemplateNameToUse2 As String = NewViewsToCreate(i).ViewTemplateName2
                        Dim ViewTemplateNameToUse3 As String = NewViewsToCreate(i).ViewTemplateName3
                        Dim ViewTemplateNameToUse4 As String = NewViewsToCreate(i).ViewTemplateName4
                        Dim SubDisciplineValueToUse As String = NewViewsToCreate(i).SubDisciplineOverride
                        ' Per-row values are copied to locals. Empty Excel cells arrive as
                        ' Nothing, which the <> "" tests below treat as empty, so a blank template
                        ' column skips that template.
                        Dim PlaceOnSheetNumberToUse As String = NewViewsToCreate(i).PlaceOnSheetNum
                        'find associated level
                        Dim LevelToAppyToView As Level = Nothing
                        Dim FilteredElementCollectorLevel = New FilteredElementCollector(MyDoc)
                        Dim LevelFilter2 As New FilteredElementCollector(MyDoc)
                        Dim CurrentLevelFilter = New Autodesk.Revit.DB.ElementCategoryFilter(BuiltInCategory.OST_Levels)
                        ' Level lookup by name, case-insensitive, first match wins; for example, a
                        ' row naming 'level 2' matches the Revit level 'Level 2'.
                        Dim CurrentLevelsList As ICollection(Of Autodesk.Revit.DB.Element) = LevelFilter2.WherePasses(CurrentLevelFilter).ToElements()

                        For Each CurrentLevel As Element In CurrentLevelsList
                            If TypeOf CurrentLevel Is Level Then
                                Dim LevelObj As Level = TryCast(CurrentLevel, Level)
                                If UCase(LevelObj.Name) = UCase(LevelName) Then
                                    LevelToAppyToView = LevelObj
                                    Exit For
                                End If
                            End If
                        Next

                        ' A missing level aborts the whole run and rolls back every sheet and view
                        ' already created in it. This check runs for drafting rows too, so they
                        ' also need a real level name.
                        If LevelToAppyToView Is Nothing Then
                            MsgBox("Somewhere in the excel file you must have some views that are scheduled to be created on a level called '" & LevelName & "'.  This level name cannot be found in your current project.  Check that your Excel file level names match existing level names and run the tool again.")
                            TestTransaction.RollBack()
                            Exit Sub
                        End If
                        'find viewfamilytype
                        Dim ViewFamilyTypeVariableThatShouldGetFilled As ViewFamilyType = Nothing
                        ' Picks the first ViewFamilyType, in collector order, whose family fits
                        ' the row's type text. The text tests are exact and case-sensitive:
                        ' 'Ceiling' and 'Drafting' select their families, and any other value,
                        ' including 'ceiling' or an empty cell, selects the floor plan family.
                        Dim FilteredElementCollectorViewType = New FilteredElementCollector(MyDoc)
                        Dim AllViewFamilyTypes As ICollection(Of Autodesk.Revit.DB.Element) = FilteredElementCollectorViewType.OfClass(GetType(ViewFamilyType)).ToElements()
                        For Each thisViewFamType In AllViewFamilyTypes
                            Dim MatchingViewFamilyType As ViewFamilyType
                            MatchingViewFamilyType = TryCast(thisViewFamType, ViewFamilyType)
                            If Not MatchingViewFamilyType Is Nothing Then

                                'Test for Ceiling Plan
                                If MatchingViewFamilyType.ViewFamily = 111 And NewViewsToCreate(i).ViewType = "Ceiling" Then
                                    ViewFamilyTypeVariableThatShouldGetFilled = MatchingViewFamilyType
                                    Exit For
                                End If

                                'Test for Drafting
                                If MatchingViewFamilyType.ViewFamily = 108 And NewViewsToCreate(i).ViewType = "Drafting" Then
                                    ViewFamilyTypeVariableThatShouldGetFilled = MatchingViewFamilyType
                                    Exit For
                                End If

                                'test for regular floor plan (exclude drafting)
                                If MatchingViewFamilyType.ViewFamily = 109 And NewViewsToCreate(i).ViewType <> "Drafting" And NewViewsToCreate(i).ViewType <> "Ceiling" Then
                                    ViewFamilyTypeVariableThatShouldGetFilled = MatchingViewFamilyType
                                    Exit For
                                End If

                            End If
                        Next

                        ' Any exception from here on, such as a duplicate view name, a missing
                        ' view family type or an unreadable offset, lands in the Catch below. That
                        ' Catch only records the view name; elements already created for this row
                        ' stay in the transaction.
                        Try
                            ' Drafting views are not tied to a level; every other type becomes a
                            ' plan on the level found above.
                            If NewViewsToCreate(i).ViewType = "Drafting" Then
                                CurrentViewToCreate = MyDoc.Create.NewViewDrafting
                                CurrentViewToCreate.Name = NewViewName
                            Else
                                CurrentViewToCreate = ViewPlan.Create(MyDoc, ViewFamilyTypeVariableThatShouldGetFilled.Id, LevelToAppyToView.Id)
                                CurrentViewToCreate.Name = NewViewName
                            End If

                            'Apply View Template
                            If ViewTemplateNameToUse1 <> "" Then

                                If LockViewTemplateCheckBox.Checked = True Then
                                    ApplyViewTemplateToView(CurrentViewToCreate, ViewTemplateNameToUse1, True)
                                Else
                                    ApplyViewTemplateToView(CurrentViewToCreate, ViewTemplateNameToUse1, False)
                                End If
                            End If
                            If ViewTemplateNameToUse2 <> "" Then

                                ApplyViewTemplateToView(CurrentViewToCreate, ViewTemplateNameToUse2, False)
                            End If
                            If ViewTemplateNameToUse3 <> "" Then

                                ApplyViewTemplateToView(CurrentViewToCreate, ViewTemplateNameToUse3, False)
                            End If
                            If ViewTemplateNameToUse4 <> "" Then

                                ApplyViewTemplateToView(CurrentViewToCreate, ViewTemplateNameToUse4, False)
                            End If

                            'Assign Sub Discipline and underlay
                            'Get list of Sub-Discipline Parameter values
                            Dim ParamIter As ParameterSetIterator = CurrentViewToCreate.Parameters.GetEnumerator
                            While ParamIter.MoveNext
                                Dim CurrentParam As Parameter = ParamIter.Current
                                If CurrentParam.Definition.Name = "Sub-Discipline" Then
                                    ' Sub-Discipline gets the text from column C, even when that
                                    ' cell is empty.
                                    CurrentParam.Set(SubDisciplineValueToUse)
                                End If
                                If CurrentParam.Definition.Name = "Underlay" Then
                                    ' An ElementId of -1 is Revit's invalid id, so setting it
                                    ' clears the view's underlay.
                                    Dim ThisElementID As ElementId = New ElementId(-1)
                                    CurrentParam.Set(ThisElementID)
                                End If

                            End While
                            ' Placement: find the sheet whose number matches column I,
                            ' case-insensitive, create a viewport at the sheet origin, then move
                            ' it by a computed vector. A row whose sheet number matches no sheet
                            ' keeps its view, but the view is not placed and not reported.
                            If PlaceViewOnSheetCheckBox.Checked = True Then
                                'get the sheet to place the view on
                                Dim FilteredElementCategorySheet = New FilteredElementCollector(MyDoc)
                                Dim CategoryFilterSheet = New Autodesk.Revit.DB.ElementCategoryFilter(BuiltInCategory.OST_Sheets)
                                ' The inverted class filter drops element types, so only sheet
                                ' instances pass; GetElementSetFromCategory uses the same pattern.
                                Dim TypeFilterSheet As ElementClassFilter = New ElementClassFilter(GetType(Autodesk.Revit.DB.ElementType), True)
                                Dim andFilter2 As LogicalAndFilter = New LogicalAndFilter(CategoryFilterSheet, TypeFilterSheet)
                                Dim SetOfElements As ICollection(Of Autodesk.Revit.DB.Element) = FilteredElementCategorySheet.WherePasses(andFilter2).ToElements()
                                For Each TitleBlock As Element In SetOfElements
                                    'check sheet number here
                                    Dim SheetToInsertView As ViewSheet = TryCast(TitleBlock, ViewSheet)
                                    If SheetToInsertView Is Nothing Then

                                    Else
                                        If UCase(SheetToInsertView.SheetNumber) = UCase(PlaceOnSheetNumberToUse) Then
                                            Dim vp As Viewport = Nothing
                                            Dim ptIns As XYZ = New XYZ(0, 0, 0)

                                            ' The viewport is created at the origin first because
                                            ' its box outline, which the offset needs, is only
                                            ' known after creation.
                                            vp = Viewport.Create(MyDoc, SheetToInsertView.Id, CurrentViewToCreate.Id, ptIns)
                                            'check upper right corner of sheet (where normal text block is placed
                                            'check if there is a title already in the upper right
                                            Dim SheetMaxU As Double
                                            Dim SheetMinV As Double
                                            ' Sheet extents in sheet coordinates: Max.U is the
                                            ' right edge and Min.V the bottom edge, which together
                                            ' form the lower-right anchor.
                                            SheetMaxU = SheetToInsertView.Outline.Max.U
                                            SheetMinV = SheetToInsertView.Outline.Min.V

                                            'Check if text already exists

                                            Dim TransactionCheckIfViewsOnSheet As SubTransaction = New SubTransaction(MyDoc)
                                            ' Inside this sub-transaction every viewport on the
                                            ' sheet, the new one included, is deleted so the
                                            ' outline can be read again without them. The rollback
                                            ' restores all of them, and only the re-read SheetMaxU
                                            ' and SheetMinV are kept.
                                            If TransactionCheckIfViewsOnSheet.Start = TransactionStatus.Started Then
                                                'delete all viewports

                                                For Each VieportID As Autodesk.Revit.DB.ElementId In SheetToInsertView.GetAllViewports
                                                    MyDoc.Delete(VieportID)
                                                Next

                                                'redoing code since regions may override
                                                Dim SheetMinU As Double
                                                SheetMinU = SheetToInsertView.Outline.Min.U
                                                Dim SheetMaxV As Double
                                                SheetMaxV = SheetToInsertView.Outline.Min.V

                                                SheetMaxU = SheetToInsertView.Outline.Max.U
                                                SheetMinV = SheetToInsertView.Outline.Min.V

                                                TransactionCheckIfViewsOnSheet.RollBack()
                                            End If
                                            Dim CurrentVCenter As XYZ
                                            ' Center, width and height of the viewport as placed
                                            ' at the origin, all in sheet feet.
                                            CurrentVCenter = (vp.GetBoxOutline.MaximumPoint + vp.GetBoxOutline.MinimumPoint) / 2
                                            Dim CurrentViewPortWidth As Double
                                            Dim CurrentViewPortHeight As Double
                                            CurrentViewPortWidth = vp.GetBoxOutline.MaximumPoint.X - vp.GetBoxOutline.MinimumPoint.X
                                            CurrentViewPortHeight = vp.GetBoxOutline.MaximumPoint.Y - vp.GetBoxOutline.MinimumPoint.Y
                                            Dim xDist As Double
                                            ' Offsets are read again on every placement; text that
                                            ' CDbl cannot parse throws, and the view is then
                                            ' reported as failed.
                                            xDist = CDbl(XOffsetTextBox.Text)
                                            Dim yDist As Double
                                            yDist = CDbl(YOffsetTextBox.Text)

                                            ' MoveElement takes a translation, so these are
                                            ' distances to move, chosen so the viewport's right
                                            ' edge ends xDist left of SheetMaxU and its bottom
                                            ' edge ends yDist above SheetMinV. Example: SheetMaxU
                                            ' 2.75, SheetMinV 0, box from (-0.5,-0.3) to
                                            ' (0.5,0.3), offsets 0.6 and 0.2. Then X = 2.75 - 0 -
                                            ' 0.5 - 0.6 = 1.65 and Y = 0 - 0 + 0.3 + 0.2 = 0.5, so
                                            ' the right edge lands at 2.15 and the bottom edge at
                                            ' 0.2.
                                            Dim NewXCenterPoint As Double = SheetMaxU - CurrentVCenter.X - (CurrentViewPortWidth / 2) - xDist
                                            Dim NewYCenterPoint As Double = SheetMinV - CurrentVCenter.Y + (CurrentViewPortHeight / 2) + yDist

                                            Dim vPt As XYZ = New XYZ(NewXCenterPoint, NewYCenterPoint, 0)
                                            ElementTransformUtils.MoveElement(MyDoc, vp.Id, vPt)


                                            ' Only the first sheet with a matching number receives
                                            ' the view.
                                            Exit For
                                        End If
                                    End If

                                Next

                            End If

                        Catch ex As Exception
                            FailedView = True
                            FailedViewList = FailedViewList & ControlChars.CrLf & NewViewsToCreate(i).Name
                        End Try

                        ViewSheetProgressBar.Value = ViewSheetProgressBar.Value + 1
                        Me.Refresh()
                    Next
                End If

                ' Summary messages come only after every row has been tried. The transaction is
                ' still committed afterwards, so everything that succeeded is kept.
                If FailedView = True Then
                    MsgBox("The following views were not created because they either already exist, the level name was incorrect, or not enough information was supplied: " & ControlChars.CrLf & FailedViewList, , "View Creation")
                End If
                If FailedSheet = True Then
                    MsgBox("The following sheets were not created because they either already exist or not enough information was supplied: " & ControlChars.CrLf & FailedSheetList, , "Sheet Creation")
                End If

                MsgBox("Done creating new sheets/views.", , "Sheet and View Creation")


            Catch ex As Exception
                ' Any error outside the per-row handlers, such as a failed bind to the workbook,
                ' shows its message and falls through to the Commit below.
                MsgBox(ex.Message)
            End Try

        End If

        ViewSheetProgressBar.Visible = False
        ViewSheetProgressLabel.Visible = False
        ' Commits whatever succeeded; the two early exits return before this line, after their own
        ' rollback.
        TestTransaction.Commit()
    End Sub


    ''' <summary>
    ''' Finds a view template by exact, case-sensitive name among all views and applies it to the
    ''' given view; when no template matches, the view is left as it is, with no notice. LockToView
    ''' sets the view's template id, so the template keeps controlling the view. Otherwise
    ''' ApplyViewTemplateParameters copies the template's settings once and leaves the view free.
    ''' </summary>
    Private Sub ApplyViewTemplateToView(ByVal CurrentViewToProcess As Autodesk.Revit.DB.View, ByVal TemplateName As String, ByVal LockToView As Boolean)
        'Check View Template list to see if I have that view template and get the ID for it.
        Dim ViewTemplateElementId As Autodesk.Revit.DB.View = Nothing
        Dim ViewFilterView = New FilteredElementCollector(MyDoc)
        Dim ViewCategoryFilter = New Autodesk.Revit.DB.ElementCategoryFilter(BuiltInCategory.OST_Views)
        Dim ViewsList As ICollection(Of Autodesk.Revit.DB.Element) = ViewFilterView.WherePasses(ViewCategoryFilter).ToElements()

        For Each ExistingView As Element In ViewsList
            If TypeOf ExistingView Is Autodesk.Revit.DB.View Then
                Dim ExisitingViewObj As Autodesk.Revit.DB.View = TryCast(ExistingView, Autodesk.Revit.DB.View)
                ' There is no Exit For, so if several templates share the name, the last one in
                ' collector order is used.
                If ExisitingViewObj.IsTemplate AndAlso ExisitingViewObj.Name = TemplateName Then
                    ViewTemplateElementId = ExisitingViewObj
                End If
            End If
        Next


        If Not ViewTemplateElementId Is Nothing Then
            If LockToView Then
                'apply view template
                CurrentViewToProcess.ViewTemplateId = ViewTemplateElementId.Id
            Else
                CurrentViewToProcess.ApplyViewTemplateParameters(ViewTemplateElementId)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Fills the title block combo with 'Family: Type' strings, and fills the level grid with one
    ''' row per level and a derived Level ID that the user can edit before generating lists.
    ''' </summary>
    Private Sub SheetAndViewCreatorForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim fds As FamilySymbolSet = New FamilySymbolSet
        Dim TitleBlockList() As String
        Dim i As Integer = 0
        fds = MyDoc.TitleBlocks
        ' ReDim Preserve grows the array by one per symbol. With no title blocks the array stays
        ' Nothing, which the test below uses to show the warning.
        For Each fs As Autodesk.Revit.DB.FamilySymbol In fds
            ReDim Preserve TitleBlockList(i)
            TitleBlockList(i) = fs.Family.Name & ": " & fs.Name
            i = i + 1
        Next

        TitleBlockComboBox.Items.Clear()
        If TitleBlockList Is Nothing Then
            MsgBox("There are no Titleblocks loaded in the project.  Sheet creator tools will not function properly without a Titleblock.  Please load a Titleblock into the project before creating sheets.", , "Missing Titleblock")
        Else
            TitleBlockComboBox.Items.AddRange(TitleBlockList)
            ' The combo is sorted, so index 0 is the alphabetically first title block, not the
            ' first one found.
            TitleBlockComboBox.SelectedIndex = 0
        End If


        Dim FullElementSet As ElementSet
        FullElementSet = GetElementSetFromCategory(BuiltInCategory.OST_Levels)
        Dim LevelsList(0) As LevelMap
        Dim LevelCounter As Integer = 0
        For Each TempLevel As Element In FullElementSet
            Dim LevelNumber As String
            Try
                If InStr(TempLevel.Name, "first") <> 0 Then
                    LevelNumber = "1"
                ElseIf InStr(TempLevel.Name, "second") <> 0 Then
                    LevelNumber = "2"
                ElseIf InStr(TempLevel.Name, "third") <> 0 Then
                    LevelNumber = "3"
                ElseIf InStr(TempLevel.Name, "fourth") <> 0 Then
                    LevelNumber = "4"
                ElseIf InStr(TempLevel.Name, "fifth") <> 0 Then
                    LevelNumber = "5"
                ElseIf InStr(TempLevel.Name, "sixth") <> 0 Then
                    LevelNumber = "6"
                ElseIf InStr(TempLevel.Name, "seventh") <> 0 Then
                    LevelNumber = "7"
                ElseIf InStr(TempLevel.Name, "eighth") <> 0 Then
                    LevelNumber = "8"
                ElseIf InStr(TempLevel.Name, "ninth") <> 0 Then
                    LevelNumber = "9"
                ElseIf InStr(TempLevel.Name, "tenth") <> 0 Then
                    LevelNumber = "10"
                End If
                ' The Level ID is the upper-cased name with 'LEVEL' removed and then trimmed. For
                ' example, 'Level 2' gives '2' and 'Roof' gives 'ROOF'; a level named just 'Level'
                ' gives an empty string, which becomes 'X'.
                LevelNumber = Trim(UCase(TempLevel.Name).Replace("LEVEL", ""))
                If LevelNumber = "" Then
                    LevelNumber = "X"
                End If
            Catch ex As Exception
                LevelNumber = "X"
            End Try
            ReDim Preserve LevelsList(LevelCounter)
            LevelsList(LevelCounter).LevelName = TempLevel.Name
            LevelsList(LevelCounter).LevelID = LevelNumber

            ' Column 0 holds the name (read-only) and column 1 the editable ID; SetUpExcelFile
            ' looks IDs up by exact name in this grid.
            DataGridView1.Rows.Add(TempLevel.Name, LevelNumber)

            LevelCounter = LevelCounter + 1
        Next

        DataGridView1.Refresh()
    End Sub

    ''' <summary>
    ''' Given a category, it will return all elements of that category
    ''' </summary>
    ''' <param name="CategoryToFilter"></param>
    ''' <returns>ElementSet</returns>
    Public Function GetElementSetFromCategory(ByVal CategoryToFilter As Autodesk.Revit.DB.BuiltInCategory) As ElementSet
        ' Returns the non-type elements of one category. The category filter is combined with an
        ' inverted ElementType class filter, and the loop keeps only elements whose category id
        ' equals the requested built-in category value.
        Dim ListOfElements As ElementSet = New ElementSet
        Dim tElem As Autodesk.Revit.DB.Element
        ListOfElements.Clear()
        Dim collector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
        Dim CategoryFilter2 = New Autodesk.Revit.DB.ElementCategoryFilter(CategoryToFilter)
        Dim TypeFilter2 As ElementClassFilter = New ElementClassFilter(GetType(Autodesk.Revit.DB.ElementType), True)
        Dim andFilter2 As LogicalAndFilter = New LogicalAndFilter(CategoryFilter2, TypeFilter2)
        Dim list2 As ICollection(Of Autodesk.Revit.DB.Element) = collector.WherePasses(andFilter2).ToElements()

        For Each tElem In list2
            If tElem.Category.Id.IntegerValue = CategoryToFilter Then
                ListOfElements.Insert(tElem)
            End If
        Next
        Return ListOfElements
    End Function

    ''' <summary>
    ''' Makes sure the default workbook exists, then lets the user pick any workbook and opens it in
    ''' its associated program for manual editing.
    ''' </summary>
    Private Sub EditTemplatButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditTemplatButton.Click
        Dim MyDocPath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim FullMyScheduleFolderPath As String = MyDocPath & "\RFTools Files\"
        My.Computer.FileSystem.CreateDirectory(FullMyScheduleFolderPath)
        'Does the Excel file already exist in the final directory?
        If Dir(MyFilePath) <> "" Then
            'If so, skip writing the file to avoid permissions error.
        Else
            'Try to create the Schedule_Data.xlsx file
            Try
                ' The file is written only when it is missing, so an existing, possibly edited
                ' workbook is never overwritten here.
                File.WriteAllBytes(MyFilePath, My.Resources.View_And_Sheet_Creator_Data)
            Catch ex As System.Exception
                'Failed to create the Master Schedule File.  Let the user know
                If ex.Message.Contains("cannot access") Then
                    'Find out why it cannot access the file.  Perhaps it is already open by this or another user?
                    MsgBox("Excel File is in use: '" & MyFilePath & "'." & vbCrLf & vbCrLf & "Please close the current Excel file before overwriting it.", , "File In Use")
                Else
                    MsgBox("Failed to create new Excel File: " & MyFilePath & " from template." & vbCrLf & "Error: " & ex.ToString)
                End If
            End Try
        End If

        Dim MyDir As String
        MyDir = FullMyScheduleFolderPath
        Dim ofile As OpenFileDialog = New OpenFileDialog()
        ofile.InitialDirectory = MyDir
        ofile.FileName = "View And Sheet Creator Data.xlsx"
        ofile.Filter = "Excel files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*"
        ' Process.Start with UseShellExecute opens the file with whatever program Windows
        ' associates with its extension; the form does not wait for it to close.
        Dim result As DialogResult = ofile.ShowDialog()
        If result = DialogResult.OK Then
            Try
                Dim info As System.Diagnostics.ProcessStartInfo
                info = New System.Diagnostics.ProcessStartInfo()
                info.UseShellExecute = True
                info.FileName = ofile.FileName
                System.Diagnostics.Process.Start(info)

            Catch ex As System.Exception
                'Failed to open the Excel file.  Let the user know
                MsgBox("Cannot load Excel File: " & MyFilePath & vbCrLf & "Error: " & ex.ToString)
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Regenerates the list tab from the template tab. Standard first overwrites the default
    ''' workbook with the embedded template; Saved lets the user pick a workbook whose own template
    ''' tab is used.
    ''' </summary>
    Private Sub CreateTemplateButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateTemplateButton.Click
        Dim FilePathToUse As String
        Dim MyDocPath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim FullMyScheduleFolderPath As String = MyDocPath & "\RFTools Files\"
        My.Computer.FileSystem.CreateDirectory(FullMyScheduleFolderPath)
        If StandardTemplateRadio.Checked = True Then

            Try
                ' Overwrites unconditionally, discarding any edits in the default workbook. If the
                ' write fails, for example because Excel has the file open, the message is shown
                ' and SetUpExcelFile still runs on the existing file.
                File.WriteAllBytes(MyFilePath, My.Resources.View_And_Sheet_Creator_Data)
            Catch ex As System.Exception
                'Failed to create the Master Schedule File.  Let the user know
                If ex.Message.Contains("cannot access") Then
                    'Find out why it cannot access the file.  Perhaps it is already open by this or another user?
                    MsgBox("Excel File is in use: '" & MyFilePath & "'." & vbCrLf & vbCrLf & "Please close the current Excel file before overwriting it.", , "File In Use")
                Else
                    MsgBox("Failed to create new Excel File: " & MyFilePath & " from template." & vbCrLf & "Error: " & ex.ToString)
                End If
            End Try

            FilePathToUse = MyFilePath
        Else
            'choose template
            Dim MyDir As String
            MyDir = FullMyScheduleFolderPath
            Dim ofile As OpenFileDialog = New OpenFileDialog()
            ofile.InitialDirectory = MyDir
            ofile.FileName = "View And Sheet Creator Data.xlsx"
            ofile.Filter = "Excel files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*"

            Dim result As DialogResult = ofile.ShowDialog()
            If result = DialogResult.OK Then
                FilePathToUse = ofile.FileName

            Else
                ' Cancelling the dialog leaves without touching any workbook.
                Exit Sub
            End If

        End If

        ' Writes the list into the chosen workbook and saves it; the confirmation below appears
        ' even if SetUpExcelFile reported an error.
        SetUpExcelFile(FilePathToUse)

        MsgBox("Finished creating lists", , "Generate Lists")

    End Sub

    ''' <summary>
    ''' Rebuilds the list tab (Sheet1) from the template tab (Sheet2, else the first worksheet).
    ''' Template rows start at row 3 and list rows at row 5. Sheets come first: fixed rows from S:T,
    ''' then per-level rows from V:W. Views follow: fixed rows from C:I, then per-level rows from
    ''' K:Q. The workbook is saved at the end and left open in Excel.
    ''' </summary>
    Private Sub SetUpExcelFile(ByVal ExcelPathToUse As String)
        Dim ViewSheet As Excel.Worksheet
        Dim DeleteRange As Excel.Range
        Try
            Dim XLFile As String
            XLFile = ExcelPathToUse
            InitializeExcel(XLFile, True)

            ' Sheet1 is the tab that CreateViewsAndSheetsFromExcel later reads as its first
            ' worksheet. If Sheet1 is absent, the worksheet already chosen by InitializeExcel is
            ' kept.
            For Each workbookSheet As Excel.Worksheet In mExcelWorkbook.Worksheets
                If workbookSheet.Name = "Sheet1" Then
                    mExcelWorksheet = workbookSheet

                End If
            Next
            If mExcelWorksheet Is Nothing Then
                For Each workbookSheet As Excel.Worksheet In mExcelWorkbook.Worksheets
                    mExcelWorksheet = workbookSheet
                    Exit For
                Next
            End If
            For Each workbookSheet As Excel.Worksheet In mExcelWorkbook.Worksheets
                If workbookSheet.Name = "Sheet2" Then
                    ViewSheet = workbookSheet

                End If
            Next
            If ViewSheet Is Nothing Then
                ViewSheet = mExcelWorkbook.Worksheets(1)
            End If
            Dim RangeIndex As Integer
            ' The old list is cleared by deleting the cells of the workbook names ViewList and
            ' SheetList. A workbook without those names keeps its old rows, and the new rows are
            ' written over them.
            For Each wbName As Excel.Name In mExcelWorkbook.Names
                If wbName.Name = "ViewList" Then
                    RangeIndex = wbName.RefersToRange.Worksheet.Index
                    DeleteRange = mExcelWorkbook.Worksheets(RangeIndex).Range(wbName.RefersTo)
                    Exit For
                End If
            Next
            If Not DeleteRange Is Nothing Then
                DeleteRange.Select()
                DeleteRange.Delete()
                mExcelWorksheet.Range("A5").Select()
            End If

            DeleteRange = Nothing
            For Each wbName As Excel.Name In mExcelWorkbook.Names
                If wbName.Name = "SheetList" Then
                    RangeIndex = wbName.RefersToRange.Worksheet.Index
                    DeleteRange = mExcelWorkbook.Worksheets(RangeIndex).Range(wbName.RefersTo)
                    Exit For
                End If
            Next
            If Not DeleteRange Is Nothing Then
                DeleteRange.Select()
                DeleteRange.Delete()
                mExcelWorksheet.Range("A5").Select()
            End If

            Dim NumberOfSheetsOnList As Integer = 0
            Dim NumberOfSheetsCreated As Integer = 0
            Dim RowOffset As Integer = 5
            ' Template rows start at row 3 and list rows at row 5; the counters below move
            ' independently, one per side.
            Dim StartingRowFromRevitTool As Integer = 3

            ''Add New Sheet Names
            Dim RevitLevelsList As ElementSet
            ' Levels come from GeneralTools, not from this form's method of the same name.
            Dim GetRevitSheetNumbers As New GeneralTools
            RevitLevelsList = GetRevitSheetNumbers.GetElementSetFromCategory(MyDoc, BuiltInCategory.OST_Levels)
            Try

                'loop through excel table for sheets
                While ViewSheet.Range("S" & NumberOfSheetsCreated + StartingRowFromRevitTool).Value <> ""
                    ' Fixed sheets: each S/T pair on the template tab becomes one K/L row on the
                    ' list, written once regardless of levels.
                    mExcelWorksheet.Range("K" & NumberOfSheetsOnList + RowOffset).Value = ViewSheet.Range("S" & NumberOfSheetsCreated + StartingRowFromRevitTool).Value
                    mExcelWorksheet.Range("L" & NumberOfSheetsOnList + RowOffset).Value = ViewSheet.Range("T" & NumberOfSheetsCreated + StartingRowFromRevitTool).Value

                    NumberOfSheetsOnList = NumberOfSheetsOnList + 1
                    NumberOfSheetsCreated = NumberOfSheetsCreated + 1
                End While


                'Loop though levels and create new views


                Dim ActiveView As Autodesk.Revit.DB.View
                ActiveView = MyDoc.ActiveView


                ' Errors in the per-level loop are shown in a message; a failure keeps the rows
                ' written so far and skips the rest.
                Try
                    Dim LevelName As String
                    Dim LevelNumberString As String
                    Dim NumberOfViewsCreated As Integer
                    For Each Lev As Element In RevitLevelsList
                        Dim LevelObj As Level = TryCast(Lev, Level)
                        LevelName = LevelObj.Name
                        LevelNumberString = ""
                        ' Level ID lookup by exact, case-sensitive name in the grid; a level
                        ' missing from the grid gets 'X'.
                        For i = 0 To DataGridView1.Rows.Count - 1
                            If LevelName = DataGridView1.Rows(i).Cells(0).Value Then
                                LevelNumberString = DataGridView1.Rows(i).Cells(1).Value

                                Exit For
                            End If
                        Next
                        If LevelNumberString = "" Then
                            LevelNumberString = "X"
                        End If

                        NumberOfViewsCreated = 0
                        ' Per-level sheets: each V/W template row is repeated for every level.
                        ' Example: V 'M-10#', W 'HVAC PLAN' and level 'Level 2' with ID '2' give K
                        ' 'M-102' and L 'LEVEL 2 - HVAC PLAN'.
                        While ViewSheet.Range("V" & NumberOfViewsCreated + StartingRowFromRevitTool).Value <> ""
                            Dim ViewNameToUse As String
                            ViewNameToUse = ViewSheet.Range("V" & NumberOfViewsCreated + StartingRowFromRevitTool).Value
                            ' Every '#' is replaced, not just the first; for example, ID '10'
                            ' turns 'M-#0#' into 'M-10010'.
                            mExcelWorksheet.Range("K" & NumberOfSheetsOnList + RowOffset).Value = ViewNameToUse.Replace("#", LevelNumberString)
                            mExcelWorksheet.Range("L" & NumberOfSheetsOnList + RowOffset).Value = UCase(LevelObj.Name) & " - " & ViewSheet.Range("W" & NumberOfViewsCreated + StartingRowFromRevitTool).Value
                            NumberOfSheetsOnList = NumberOfSheetsOnList + 1
                            NumberOfViewsCreated = NumberOfViewsCreated + 1
                        End While
                    Next

                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try


            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

            'loop through and assign views to levels
            Try
                Dim RowVisitingNow As Integer
                RowVisitingNow = 0
                Dim ActiveView As Autodesk.Revit.DB.View
                ActiveView = MyDoc.ActiveView
                ' Fixed views are assigned to the active view's level. When the active view has no
                ' level, the first level in the set is used instead.
                Dim LevelToAssignForNewView As Level = ActiveView.Level
                If LevelToAssignForNewView Is Nothing Then
                    For Each Lev As Element In RevitLevelsList
                        LevelToAssignForNewView = TryCast(Lev, Level)
                        Exit For
                    Next
                End If

                NumberOfSheetsCreated = 0
                While ViewSheet.Range("C" & NumberOfSheetsCreated + StartingRowFromRevitTool).Value <> ""
                    mExcelWorksheet.Range("A" & RowVisitingNow + RowOffset).Value = ViewSheet.Range("C" & NumberOfSheetsCreated + StartingRowFromRevitTool).Value
                    mExcelWorksheet.Range("B" & RowVisitingNow + RowOffset).Value = LevelToAssignForNewView.Name
                    mExcelWorksheet.Range("C" & RowVisitingNow + RowOffset).Value = ViewSheet.Range("D" & NumberOfSheetsCreated + StartingRowFromRevitTool).Value
                    mExcelWorksheet.Range("D" & RowVisitingNow + RowOffset).Value = ViewSheet.Range("E" & NumberOfSheetsCreated + StartingRowFromRevitTool).Value
                    mExcelWorksheet.Range("E" & RowVisitingNow + RowOffset).Value = ViewSheet.Range("F" & NumberOfSheetsCreated + StartingRowFromRevitTool).Value
                    mExcelWorksheet.Range("F" & RowVisitingNow + RowOffset).Value = ViewSheet.Range("G" & NumberOfSheetsCreated + StartingRowFromRevitTool).Value
                    mExcelWorksheet.Range("G" & RowVisitingNow + RowOffset).Value = ViewSheet.Range("H" & NumberOfSheetsCreated + StartingRowFromRevitTool).Value
                    mExcelWorksheet.Range("H" & RowVisitingNow + RowOffset).Value = ViewSheet.Range("I" & NumberOfSheetsCreated + StartingRowFromRevitTool).Value


                    RowVisitingNow = RowVisitingNow + 1

                    NumberOfSheetsCreated = NumberOfSheetsCreated + 1

                End While

                Try
                    ' Per-level views: every K to Q template row is repeated for each level, with
                    ' the view name prefixed by the level name. For example, K 'Mechanical' on
                    ' 'Level 2' becomes 'Level 2 - Mechanical' with B 'Level 2'. Errors here are
                    ' shown in a message, as in the sheet loop.
                    For Each Lev As Element In RevitLevelsList
                        LevelToAssignForNewView = TryCast(Lev, Level)
                        NumberOfSheetsCreated = 0
                        While ViewSheet.Range("K" & NumberOfSheetsCreated + StartingRowFromRevitTool).Value <> ""
                            mExcelWorksheet.Range("A" & RowVisitingNow + RowOffset).Value = LevelToAssignForNewView.Name & " - " & ViewSheet.Range("K" & NumberOfSheetsCreated + StartingRowFromRevitTool).Value
                            mExcelWorksheet.Range("B" & RowVisitingNow + RowOffset).Value = LevelToAssignForNewView.Name
                            mExcelWorksheet.Range("C" & RowVisitingNow + RowOffset).Value = ViewSheet.Range("L" & NumberOfSheetsCreated + StartingRowFromRevitTool).Value
                            mExcelWorksheet.Range("D" & RowVisitingNow + RowOffset).Value = ViewSheet.Range("M" & NumberOfSheetsCreated + StartingRowFromRevitTool).Value
                            mExcelWorksheet.Range("E" & RowVisitingNow + RowOffset).Value = ViewSheet.Range("N" & NumberOfSheetsCreated + StartingRowFromRevitTool).Value
                            mExcelWorksheet.Range("F" & RowVisitingNow + RowOffset).Value = ViewSheet.Range("O" & NumberOfSheetsCreated + StartingRowFromRevitTool).Value
                            mExcelWorksheet.Range("G" & RowVisitingNow + RowOffset).Value = ViewSheet.Range("P" & NumberOfSheetsCreated + StartingRowFromRevitTool).Value
                            mExcelWorksheet.Range("H" & RowVisitingNow + RowOffset).Value = ViewSheet.Range("Q" & NumberOfSheetsCreated + StartingRowFromRevitTool).Value


                            RowVisitingNow = RowVisitingNow + 1

                            NumberOfSheetsCreated = NumberOfSheetsCreated + 1

                        End While

                    Next
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try

            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

            'save the excel workbook
            mExcelWorkbook.Save()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Opens or attaches to the workbook through its file moniker, takes Excel from the workbook's
    ''' Parent, makes Excel visible and selects the list worksheet. VisibleMode controls only the
    ''' workbook window, not the application.
    ''' </summary>
    Private Sub InitializeExcel(ByVal strXlsFile As String, ByVal VisibleMode As Boolean)

        'BindToMoniker is one method if you then want to consider the workbook as a file that you are opening
        mExcelWorkbook = System.Runtime.InteropServices.Marshal.BindToMoniker(strXlsFile)
        'The Parent of the WorkBook is the Application that opened it
        mExcelApplication = mExcelWorkbook.Parent
        mExcelApplication.Visible = True

        mExcelWorkbook.Windows(1).Visible = VisibleMode   'Set to False if you don't want to show the Excel spreadsheet

        ' mExcelWorksheet is a form field, so it is cleared first; the first-worksheet fallback
        ' below then runs whenever the bound workbook has no Sheet1.
        mExcelWorksheet = Nothing
        For Each workbookSheet As Excel.Worksheet In mExcelWorkbook.Worksheets
            If workbookSheet.Name = "Sheet1" Then
                mExcelWorksheet = workbookSheet
                mExcelWorksheet.Activate()

            End If
        Next
        If mExcelWorksheet Is Nothing Then
            For Each workbookSheet As Excel.Worksheet In mExcelWorkbook.Worksheets
                mExcelWorksheet = workbookSheet
                Exit For
            Next

        End If

    End Sub

    ''' <summary>
    ''' Makes the workbook window visible, then quits Excel. DisplayAlerts is turned off before Quit
    ''' so Quit does not stop on a save prompt, which means unsaved changes are discarded.
    ''' </summary>
    Private Sub FinalizeExcel()
        'return excel to visible
        mExcelWorkbook.Windows(1).Visible = True
        ' Clean up Excel when this is all declared "done"
        mExcelWorkbook = Nothing
        mExcelApplication.DisplayAlerts = False
        mExcelApplication.Quit()
        mExcelApplication = Nothing
    End Sub

    ''' <summary>
    ''' One-click path: overwrites the default workbook with the embedded template, regenerates the
    ''' list for the current levels, and creates views from it without a dialog and without sheets.
    ''' </summary>
    Private Sub AutoCreateViewsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutoCreateViewsButton.Click
        Dim FilePathToUse As String
        Try
            ' If this write fails, the message is shown, but the steps below still run on whatever
            ' file is already at MyFilePath.
            File.WriteAllBytes(MyFilePath, My.Resources.View_And_Sheet_Creator_Data)
        Catch ex As System.Exception
            'Failed to create the Master Schedule File.  Let the user know
            If ex.Message.Contains("cannot access") Then
                'Find out why it cannot access the file.  Perhaps it is already open by this or another user?
                MsgBox("Excel File is in use: '" & MyFilePath & "'." & vbCrLf & vbCrLf & "Please close the current Excel file before overwriting it.", , "File In Use")
            Else
                MsgBox("Failed to create new Excel File: " & MyFilePath & " from template." & vbCrLf & "Error: " & ex.ToString)
            End If
        End Try

        FilePathToUse = MyFilePath

        SetUpExcelFile(FilePathToUse)
        ' True skips the file dialog and sheet creation. Views still depend on the Create Views
        ' box and placement on the Place Views box, so views can only go onto sheets that already
        ' exist.
        CreateViewsAndSheetsFromExcel(True)

    End Sub

    Structure ViewInfoToCreate
        Dim Name As String
        Dim LevelName As String
        Dim SubDisciplineOverride As String
        Dim ViewTemplateName1 As String
        Dim ViewTemplateName2 As String
        Dim ViewTemplateName3 As String
        Dim ViewTemplateName4 As String
        Dim ViewType As String
        Dim PlaceOnSheetNum As String

    End Structure


    ''' <summary>
    ''' One row of the list tab's sheet columns: K is the number, L the name.
    ''' </summary>
    Structure SheetInfoToCreate
        Dim Number As String
        Dim Name As String
    End Structure

End Class
