Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' Prepares view and sheet creation for the active Revit document: it lists the title blocks,
''' derives a short ID for each level, and reads view and sheet template rows from an Excel workbook
''' into four editable grids. The document captured by the constructor is the one SetupLevelMapper
''' and GetElementSetFromCategory query. Window_Loaded copies an embedded workbook into the
''' Documents folder when none exists, then fills the level mapping and calls
''' SetTemplateArraysFromExcel, which the browse button also calls for a chosen file. That reader
''' opens the file through InitializeExcel, which leaves the open workbook and worksheet in shared
''' fields.
''' </summary>
Public Class ViewAndSheetCreator

    ''' <summary>
    ''' Command data handed in by Revit; the constructor reads the UI application from it and
    ''' derives the document fields below from its active document.
    ''' </summary>
    Private revit As Autodesk.Revit.UI.ExternalCommandData
    Private MyApp As Autodesk.Revit.UI.UIApplication
    Private MyUIDoc As Autodesk.Revit.UI.UIDocument
    ''' <summary>
    ''' Document queried by SetupLevelMapper and GetElementSetFromCategory; it is fixed at
    ''' construction, so the window keeps working on the document that was active when it opened.
    ''' </summary>
    Private MyDoc As Autodesk.Revit.DB.Document
    Private docs As Autodesk.Revit.DB.DocumentSet
    Private SelectedElements As Autodesk.Revit.DB.ElementSet
    ''' <summary>
    ''' Default workbook path under Documents\RFTools Files, set in the constructor; the browse
    ''' button does not change it and only shows the chosen path in SelectedTemplateTextBox.
    ''' </summary>
    Private MyFilePath As String

    ''' <summary>
    ''' One row of the level grid: the Revit level name and the short ID derived from it in
    ''' SetupLevelMapper. The ...Property wrappers exist because LevelDataGrid's columns bind to
    ''' those names; they read and write the same values as LevelName and LevelID.
    ''' </summary>
    Public Structure LevelMap
        Property LevelName As String
        Property LevelNameProperty As String
            Get
                Return LevelName
            End Get
            Set(value As String)
                LevelName = value
            End Set
        End Property
        Property LevelID As String
        Property LevelIDProperty As String
            Get
                Return LevelID
            End Get
            Set(value As String)
                LevelID = value
            End Set
        End Property

    End Structure
    ''' <summary>
    ''' Sheet row read from the template's S/T or V/W columns. WPF bindings resolve properties, not
    ''' fields, so each public field has a ...Property twin that the grid columns bind to; both
    ''' names address the same value.
    ''' </summary>
    Public Structure SheetInfoToCreate
        Public Number As String
        Public Property NumberProperty As String
            Get
                Return Number
            End Get
            Set(value As String)
                Number = value
            End Set
        End Property
        Public Name As String
        Public Property NameProperty As String
            Get
                Return Name
            End Get
            Set(value As String)
                Name = value
            End Set
        End Property
    End Structure
    Public Structure ViewInfoToCreate
        Public Name As String
        Public Property NameProperty As String
            Get
                Return Name
            End Get
            Set(value As String)
                Name = value
            End Set
        End Property
        Public LevelName As String
        Public Property LevelNameProperty As String
            Get
                Return LevelName
            End Get
            Set(value As String)
                LevelName = value
            End Set
        End Property
        Public SubDisciplineOverride As String
        Public Property SubDisciplineOverrideProperty As String
            Get
                Return SubDisciplineOverride
            End Get
            Set(value As String)
                SubDisciplineOverride = value
            End Set
        End Property
        Public ViewTemplateName1 As String
        Public Property ViewTemplateName1Property As String
            Get
                Return ViewTemplateName1
            End Get
            Set(value As String)
                ViewTemplateName1 = value
            End Set
        End Property
        Public ViewTemplateName2 As String
        Public Property ViewTemplateName2Property As String
            Get
                Return ViewTemplateName2
            End Get
            Set(value As String)
                ViewTemplateName2 = value
            End Set
        End Property
        Public ViewTemplateName3 As String
        Public Property ViewTemplateName3Property As String
            Get
                Return ViewTemplateName3
            End Get
            Set(value As String)
                ViewTemplateName3 = value
            End Set
        End Property
        Public ViewTemplateName4 As String
        Public Property ViewTemplateName4Property As String
            Get
                Return ViewTemplateName4
            End Get
            Set(value As String)
                ViewTemplateName4 = value
            End Set
        End Property
        Public ViewType As String
        Public Property ViewTypeProperty As String
            Get
                Return ViewType
            End Get
            Set(value As String)
                ViewType = value
            End Set
        End Property
        Public PlaceOnSheetNum As String
        Public Property PlaceOnSheetNumProperty As String
            Get
                Return PlaceOnSheetNum
            End Get
            Set(value As String)
                PlaceOnSheetNum = value
            End Set
        End Property
    End Structure
    ''' <summary>
    ''' Excel application that owns the bound workbook; InitializeExcel assigns it when a workbook
    ''' is opened.
    ''' </summary>
    Dim mExcelApplication As Microsoft.Office.Interop.Excel.Application
    ''' <summary>
    ''' Workbook and worksheet shared between InitializeExcel and SetTemplateArraysFromExcel;
    ''' InitializeExcel clears the worksheet before choosing one from the newly opened workbook.
    ''' </summary>
    Dim mExcelWorkbook As Microsoft.Office.Interop.Excel.Workbook
    Dim mExcelWorksheet As Microsoft.Office.Interop.Excel.Worksheet
    ''' <summary>
    ''' Reentrancy guard for LevelDataGrid_CellEditEnding: the handler's own CommitEdit call raises
    ''' CellEditEnding again, and this flag makes that nested call do nothing.
    ''' </summary>
    Dim isManualEditCommit As Boolean
    Dim NewViewsToCreate As IList(Of ViewInfoToCreate)
    Dim NewSheetsToCreate As IList(Of SheetInfoToCreate)
    ''' <summary>
    ''' Template rows loaded by SetTemplateArraysFromExcel and bound as ItemsSource of the four
    ''' template grids; each load replaces them with new lists.
    ''' </summary>
    Dim ViewsPerLevel As IList(Of ViewInfoToCreate)
    Dim ViewsPerProject As IList(Of ViewInfoToCreate)
    Dim SheetsPerLevel As IList(Of SheetInfoToCreate)
    Dim SheetsPerProject As IList(Of SheetInfoToCreate)
    ''' <summary>
    ''' Rows of LevelDataGrid; built in SetupLevelMapper and replaced by a fresh copy of the grid
    ''' items after each committed edit.
    ''' </summary>
    Dim LevelsInProject As IList(Of LevelMap)

    ''' <summary>
    ''' Stores the Revit command data and resolves the active UI document and document before any
    ''' handler runs, then ensures the RFTools Files folder exists and records the default workbook
    ''' path. CreateDirectory does nothing when the folder is already there.
    ''' </summary>
    Public Sub New(ByVal RevitData As Autodesk.Revit.UI.ExternalCommandData)
        revit = RevitData
        InitializeComponent()
        MyApp = revit.Application
        'Access easy global variables from Revit
        MyUIDoc = MyApp.ActiveUIDocument
        MyDoc = MyApp.ActiveUIDocument.Document
        Dim MyDocsPath As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        Dim MyFolderPath As String = MyDocsPath & "\RFTools Files\"
        My.Computer.FileSystem.CreateDirectory(MyFolderPath)
        MyFilePath = MyFolderPath & "View And Sheet Creator Data.xlsx"
    End Sub

    ''' <summary>
    ''' Shows the template editing controls; Window_Loaded and the Unchecked handler hide the same
    ''' five controls, so the toggle starts in its unchecked state with them hidden.
    ''' </summary>
    Private Sub TemplateEditToggle_Checked(sender As Object, e As RoutedEventArgs) Handles TemplateEditToggle.Checked
        ViewSheetsTemplateTabControl.Visibility = Windows.Visibility.Visible
        SaveToTemplateButton.Visibility = Windows.Visibility.Visible
        ReloadTemplateButton.Visibility = Windows.Visibility.Visible
        Sheet2Label.Visibility = Windows.Visibility.Visible
        ResetLabel.Visibility = Windows.Visibility.Visible
    End Sub

    Private Sub TemplateEditToggle_Unchecked(sender As Object, e As RoutedEventArgs) Handles TemplateEditToggle.Unchecked
        ' Hidden rather than Collapsed keeps the controls' layout space, so the rest of the
        ' Template tab does not shift when editing is switched off.
        ViewSheetsTemplateTabControl.Visibility = Windows.Visibility.Hidden
        SaveToTemplateButton.Visibility = Windows.Visibility.Hidden
        ReloadTemplateButton.Visibility = Windows.Visibility.Hidden
        Sheet2Label.Visibility = Windows.Visibility.Hidden
        ResetLabel.Visibility = Windows.Visibility.Hidden
    End Sub
    ''' <summary>
    ''' Runs once the window is shown: hides the editing controls, makes sure a workbook exists at
    ''' the default path, then fills the title block list, the level grid and the template grids, in
    ''' that order.
    ''' </summary>
    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ViewSheetsTemplateTabControl.Visibility = Windows.Visibility.Hidden
        SaveToTemplateButton.Visibility = Windows.Visibility.Hidden
        ReloadTemplateButton.Visibility = Windows.Visibility.Hidden
        Sheet2Label.Visibility = Windows.Visibility.Hidden
        ResetLabel.Visibility = Windows.Visibility.Hidden

        ' Rebuilds the same default path into a local that shadows the MyFilePath field; the value
        ' matches what the constructor stored.
        Dim MyDocsPath As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        Dim MyFolderPath As String = MyDocsPath & "\RFTools Files\"
        Dim MyFilePath As String
        My.Computer.FileSystem.CreateDirectory(MyFolderPath)
        MyFilePath = MyFolderPath & "View And Sheet Creator Data.xlsx"
        'Check to see if we already have a ViewAndSheetCreator Excel file.  If not, create one!
        If System.IO.File.Exists(MyFilePath) Then
        Else
            Try
                ' Only when no file exists: writes the workbook embedded in the assembly resources
                ' to the default path. An existing file is never overwritten here, so edits made
                ' to it survive between sessions.
                System.IO.File.WriteAllBytes(MyFilePath, My.Resources.View_And_Sheet_Creator_Data)
            Catch ex As Exception
                ' Tells a locked file apart by the exception's message text; any other failure
                ' shows the full exception. Either way loading continues and
                ' SetTemplateArraysFromExcel then tries to open the path.
                If ex.Message.Contains("cannot access") Then
                    MsgBox("Excel File is in use: '" & MyFilePath & "'." & vbCrLf & vbCrLf &
                   "Please close the current Excel file before overwriting it.",
                   , "File In Use")
                Else
                    MsgBox("Failed to create new Excel File: " & MyFilePath & " from template." & vbCrLf & "Error: " & ex.ToString)
                End If
            End Try
        End If
        ' Level mapping does not depend on Excel, so it is filled even when the workbook step
        ' below fails.
        SetupLevelMapper()
        SetTemplateArraysFromExcel(MyFilePath)
        SelectedTemplateTextBox.Text = MyFilePath
    End Sub
    ''' <summary>
    ''' Fills TitleBlockComboBox with "Family: Type" names of the title block types in the document,
    ''' then builds LevelsInProject with a short ID per level, binds it to LevelDataGrid and adds
    ''' the grid's two columns.
    ''' </summary>
    Private Sub SetupLevelMapper()
        Dim TitleBlocksInProject As String()
        'Find our Titleblocks
        Dim MyTitleBlocks As New Autodesk.Revit.DB.FamilySymbolSet
        Dim count As Integer = 0
        MyTitleBlocks = Me.MyDoc.TitleBlocks
        For Each TitleBlock As Autodesk.Revit.DB.FamilySymbol In MyTitleBlocks
            ' The array grows by one slot per title block; with no title blocks it is never
            ' allocated and stays Nothing, which the check below relies on.
            ReDim Preserve TitleBlocksInProject(count)
            TitleBlocksInProject(count) = TitleBlock.Family.Name & ": " & TitleBlock.Name
            count = count + 1
        Next
        TitleBlockComboBox.Items.Clear()
        'Make sure all failure conditions are met before trying to use the TitleBlockArray
        If TitleBlocksInProject Is Nothing Then
            MsgBox("There are no Titleblocks loaded in the project.  " &
                   "Sheet creator tools will not function properly without a Titleblock.  " &
                   "Please load a Titleblock into the project before creating sheets.",
                   , "Missing Titleblock")
        Else
            Me.TitleBlockComboBox.ItemsSource = TitleBlocksInProject
            ' Preselects the first entry so the combo box starts with a title block chosen.
            TitleBlockComboBox.SelectedIndex = 0
        End If
        'Pull all of the Level information out of the project 
        Dim LevelElementSet As Autodesk.Revit.DB.ElementSet
        ' Levels only, without level types: GetElementSetFromCategory drops ElementType elements,
        ' so each element here is an actual level in the document.
        LevelElementSet = GetElementSetFromCategory(Autodesk.Revit.DB.BuiltInCategory.OST_Levels)

        Dim eachElement As Autodesk.Revit.DB.Element
        LevelsInProject = New List(Of LevelMap)  'List which we're going to show in the datagrid
        Dim LevelID As String
        Dim count2 As Integer = 0
        For Each eachElement In LevelElementSet
            Try
                If InStr(eachElement.Name, "first") <> 0 Then
                    LevelID = "1"
                ElseIf InStr(eachElement.Name, "second") <> 0 Then
                    LevelID = "2"
                ElseIf InStr(eachElement.Name, "third") <> 0 Then
                    LevelID = "3"
                ElseIf InStr(eachElement.Name, "fourth") <> 0 Then
                    LevelID = "4"
                ElseIf InStr(eachElement.Name, "fifth") <> 0 Then
                    LevelID = "5"
                ElseIf InStr(eachElement.Name, "sixth") <> 0 Then
                    LevelID = "6"
                ElseIf InStr(eachElement.Name, "seventh") <> 0 Then
                    LevelID = "7"
                ElseIf InStr(eachElement.Name, "eighth") <> 0 Then
                    LevelID = "8"
                ElseIf InStr(eachElement.Name, "ninth") <> 0 Then
                    LevelID = "9"
                ElseIf InStr(eachElement.Name, "tenth") <> 0 Then
                    LevelID = "10"
                Else
                    'Total Non-convertable number
                    LevelID = Trim(UCase(eachElement.Name).Replace("LEVEL", ""))
                    If LevelID = "" Then LevelID = "X"  'This catches generic levels w/o numbers
                End If
            Catch ex As Exception
                ' Any exception while reading the name also yields "X", so every level still gets
                ' a row.
                LevelID = "X"
            End Try
            ' LevelMap is a structure, so LevelToAdd is a fresh value on each pass and Add stores
            ' a copy of it.
            Dim LevelToAdd As LevelMap
            LevelToAdd.LevelName = eachElement.Name
            LevelToAdd.LevelID = LevelID
            LevelsInProject.Add(LevelToAdd)
            count2 += 1
        Next
        ' AutoGenerateColumns is off in the XAML, so the grid shows nothing until the two columns
        ' below are added; they bind to LevelMap's ...Property wrappers by name.
        LevelDataGrid.ItemsSource = LevelsInProject
        'Setup for proper header text
        Dim col1 As New System.Windows.Controls.DataGridTextColumn
        Dim col2 As New System.Windows.Controls.DataGridTextColumn

        col1.Binding = New System.Windows.Data.Binding("LevelNameProperty")
        col1.Header = "Level Name"
        col2.Binding = New System.Windows.Data.Binding("LevelIDProperty")
        col2.Header = "Level ID"

        LevelDataGrid.Columns.Add(col1)
        LevelDataGrid.Columns.Add(col2)

    End Sub
    ''' <summary>
    ''' Returns the non-type elements of one built-in category in MyDoc as an ElementSet. The
    ''' collector combines a category filter with an inverted ElementType class filter, so types
    ''' such as level types or family symbols are excluded and only instance elements remain.
    ''' </summary>
    Public Function GetElementSetFromCategory(
                                             ByVal CategoryToFilter As Autodesk.Revit.DB.BuiltInCategory
                                         ) As Autodesk.Revit.DB.ElementSet
        'initialize element set
        Dim FoundElemSet As Autodesk.Revit.DB.ElementSet = New Autodesk.Revit.DB.ElementSet
        FoundElemSet.Clear()
        'Sort all of the elements in the category
        '--Define a filtered element collector
        Dim coll As Autodesk.Revit.DB.FilteredElementCollector = New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
        '----FIRST: Define a category filter based on the category passed in
        '------ "OST_******" simply means "Object of Specific Type currently unknown"
        Dim OSTCatFilt As Autodesk.Revit.DB.ElementCategoryFilter = New Autodesk.Revit.DB.ElementCategoryFilter(CategoryToFilter)
        '----SECOND: Define a Class filter to specify which types of elements to look for
        '------ Note it's a "Not" because you aren't filtering down on things you WANT, but negating things you DON'T want
        Dim ElemTypeFilt As Autodesk.Revit.DB.ElementClassFilter = New Autodesk.Revit.DB.ElementClassFilter(GetType(Autodesk.Revit.DB.ElementType), True) 'Note the second variable here
        ' Logical AND of the two filters: an element must be in the category and must not be an
        ' ElementType.
        Dim cfilt_withtypes As Autodesk.Revit.DB.LogicalAndFilter

        '---- Once you have all of the filters defined, then setup the LogicalAndFilter for the selected catagories of elements
        cfilt_withtypes = New Autodesk.Revit.DB.LogicalAndFilter(CType(OSTCatFilt, Autodesk.Revit.DB.ElementFilter), CType(ElemTypeFilt, Autodesk.Revit.DB.ElementFilter))

        '----Finally, apply the filters back into the Filtered Element Collector and convert to a List in order to use it
        Dim foundElements As ICollection(Of Autodesk.Revit.DB.Element) = coll.WherePasses(cfilt_withtypes).ToElements
        '---- Element Type parameters can be viewed at http://www.revitapidocs.com/2014/6fcd43ff-2a83-f43b-10d4-3c64b4d39d37.htm

        Dim HEl As Autodesk.Revit.DB.Element
        ' BuiltInCategory values are the integer IDs Revit uses for built-in categories, so this
        ' compares each element's category ID with the requested category directly.
        For Each HEl In foundElements
            If HEl.Category.Id.IntegerValue = CategoryToFilter Then 'Click through categories
                'Prepare to add element
                FoundElemSet.Insert(HEl)
            End If
        Next

        ' When the category has no elements, an empty set is returned rather than Nothing.
        Return FoundElemSet 'Return the acquired collection of elements to the user
    End Function

    ''' <summary>
    ''' Lets the user pick another workbook, starting in the RFTools Files folder with the default
    ''' file name filled in. On OK the path is shown and the template grids are reloaded from it;
    ''' Cancel leaves everything unchanged.
    ''' </summary>
    Private Sub TemplateBrowseButton_Click(sender As Object, e As RoutedEventArgs) Handles TemplateBrowseButton.Click
        Dim MyDialog As New System.Windows.Forms.OpenFileDialog
        Dim MyDocsPath As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        Dim MyFolderPath As String = MyDocsPath & "\RFTools Files\"
        My.Computer.FileSystem.CreateDirectory(MyFolderPath)
        Dim MyFilePath As String = MyFolderPath
        MyDialog.FileName = "View And Sheet Creator Data.xlsx"
        MyDialog.InitialDirectory = MyFilePath
        ' Each filter entry pairs a label with patterns; the first lists the three Excel
        ' extensions in one entry, the second allows any file.
        MyDialog.Filter = "Excel files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*"
        Dim Res As System.Windows.Forms.DialogResult = MyDialog.ShowDialog()

        If Res = System.Windows.Forms.DialogResult.OK Then
            Me.SelectedTemplateTextBox.Text = MyDialog.FileName
            SetTemplateArraysFromExcel(MyDialog.FileName)
        End If
    End Sub

    ''' <summary>
    ''' This starts a  version of the Excel Applicaiton.  This works fine and is nice and speedy
    ''' and allows us to access lots of spreadsheets, but for some reason this version of the
    ''' application routinely crashes Revit after loading.  I think Revit is having problems 
    ''' sharing the CPU and "two" apps running live at once.  Just make sure that this version
    ''' is only called at the beginning and ends, and you're fine!
    ''' </summary>
    ''' <param name="strXlsFile"></param>
    ''' <param name="VisibleMode"></param>
    ''' <remarks></remarks>
    Private Sub InitializeExcel(ByVal strXlsFile As String, ByVal VisibleMode As Boolean)
        'This line does all the work to start up the Excel Microsfot software
        ' Then, you have to Bind their object to our project in order to link
        '   the variables together for use.
        '       This code is somewhat complex and should really not be changed
        'Activate the Worksheet in Excel
        mExcelWorkbook = System.Runtime.InteropServices.Marshal.BindToMoniker(strXlsFile)
        ' BindToMoniker above returns the workbook object for the file path, and its Parent is the
        ' Excel application hosting it.
        mExcelApplication = mExcelWorkbook.Parent
        ' The application is made visible whatever VisibleMode is; the flag only controls the
        ' workbook's first window.
        mExcelApplication.Visible = True
        mExcelWorkbook.Windows(1).Visible = VisibleMode

        'Find a name which matches what we're looking for
        Dim mSheet As Microsoft.Office.Interop.Excel.Worksheet
        mExcelWorksheet = Nothing
        For Each mSheet In mExcelWorkbook.Worksheets
            ' Picks and activates a worksheet named "Sheet1" when present; the loop keeps going
            ' after a match, but worksheet names in one workbook are unique, so at most one
            ' matches.
            If mSheet.Name = "Sheet1" Then
                mExcelWorksheet = mSheet
                mExcelWorksheet.Activate()
            End If
        Next
        'Get just the first sheet
        If mExcelWorksheet Is Nothing Then
            ' Fallback when there is no "Sheet1" in this workbook:
            ' take the first worksheet and leave at once.
            For Each mSheet In mExcelWorkbook.Worksheets
                mExcelWorksheet = mSheet
                Exit Sub
            Next
        End If
    End Sub
    ''' <summary>
    ''' Loads the four template lists from the workbook at ExcelPathToUse and binds them to the
    ''' template grids with their columns. Each block starts at row 3 and is read down its key
    ''' column until the first empty cell, so a blank row ends the block. Sheets and views are read
    ''' in separate Try blocks: a failure in the sheet part is reported and the view part still
    ''' runs, while a failure in the view part also skips binding the grids.
    ''' </summary>
    Private Sub SetTemplateArraysFromExcel(ExcelPathToUse As String)
        Try
            ' New lists on each load, so rows from a previously loaded workbook never mix with the
            ' new ones.
            ViewsPerLevel = New List(Of ViewInfoToCreate)
            ViewsPerProject = New List(Of ViewInfoToCreate)
            SheetsPerLevel = New List(Of SheetInfoToCreate)
            SheetsPerProject = New List(Of SheetInfoToCreate)

            'Get me the file!
            Dim fileReader As String
            fileReader = ExcelPathToUse

            ' Opens the workbook with its window visible; this sets mExcelWorkbook and an initial
            ' worksheet for the reads below.
            InitializeExcel(fileReader, True)

            'Now search through all available worksheets to find the one we want
            Dim MySheet2 As Microsoft.Office.Interop.Excel.Worksheet
            ' A worksheet named "Sheet2" replaces the one InitializeExcel chose; without it,
            ' reading continues on "Sheet1" or the first worksheet.
            For Each MySheet2 In mExcelWorkbook.Worksheets
                If MySheet2.Name = "Sheet2" Then mExcelWorksheet = MySheet2
            Next
            'Then, if no sheets are found, throw the first in
            If mExcelWorksheet Is Nothing Then mExcelWorksheet = mExcelWorkbook.Worksheets.Item(1)

            Dim i As Integer = 0  'A source variable which will be used as the original source and modified to add-in changes
            ' a is the row offset within a block and c the first data row, so each cell read is a
            ' column letter plus a + c; with c = 3, a = 0 reads row 3 and a = 4 reads row 7.
            Dim a As Integer = 0  'Variable we're using to increment against
            Dim b As Integer = 5  'Source needed for SubDiscipline counter
            Dim c As Integer = 3  'Source necessary to modify the template layout
            Dim MyGenFunctions As New GeneralTools

            'REMINDER: These have to equal the number of ROWS
            'Setup Sheets-Per-Project
            Try
                ' Sheets per project: number in column S, name in column T. An empty cell's Value
                ' is Nothing, which VB's comparison treats as equal to an empty string, so the
                ' loop stops at the first blank S cell.
                While mExcelWorksheet.Range("S" & a + c).Value <> ""
                    SheetsPerProject.Add(
                        New SheetInfoToCreate With {
                        .Number = CStr(mExcelWorksheet.Range("S" & a + c).Value),
                        .Name = CStr(mExcelWorksheet.Range("T" & a + c).Value)
                        }
                    )
                    a += 1
                End While
                'Setup Sheets-Per-Level
                a = 0
                ' Sheets per level use columns V (number) and W (name), again starting at row 3
                ' because a was reset.
                While mExcelWorksheet.Range("V" & a + c).Value <> ""
                    SheetsPerLevel.Add(
                        New SheetInfoToCreate With {
                        .Number = CStr(mExcelWorksheet.Range("V" & a + c).Value),
                        .Name = CStr(mExcelWorksheet.Range("W" & a + c).Value)
                        }
                    )
                    a += 1
                End While
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try


            Try
                'Setup Views-Per-Project
                a = 0
                While mExcelWorksheet.Range("C" & a + c).Value <> ""
                    ViewsPerProject.Add(
                        New ViewInfoToCreate With {
                            .Name = CStr(mExcelWorksheet.Range("C" & a + c).Value),
                            .SubDisciplineOverride = CStr(mExcelWorksheet.Range("D" & a + c).Value),
                            .ViewTemplateName1 = CStr(mExcelWorksheet.Range("E" & a + c).Value),
                            .ViewTemplateName2 = CStr(mExcelWorksheet.Range("F" & a + c).Value),
                            .ViewTemplateName3 = CStr(mExcelWorksheet.Range("G" & a + c).Value),
                            .ViewTemplateName4 = CStr(mExcelWorksheet.Range("H" & a + c).Value),
                            .ViewType = CStr(mExcelWorksheet.Range("I" & a + c).Value)
                        }
                    )
                    a += 1
                End While
                'Setup Views-Per-Level
                a = 0
                ' Views per level use the same seven-column layout shifted to K through Q.
                While mExcelWorksheet.Range("K" & a + c).Value <> ""
                    ViewsPerLevel.Add(
                        New ViewInfoToCreate With {
                            .Name = CStr(mExcelWorksheet.Range("K" & a + c).Value),
                            .SubDisciplineOverride = CStr(mExcelWorksheet.Range("L" & a + c).Value),
                            .ViewTemplateName1 = CStr(mExcelWorksheet.Range("M" & a + c).Value),
                            .ViewTemplateName2 = CStr(mExcelWorksheet.Range("N" & a + c).Value),
                            .ViewTemplateName3 = CStr(mExcelWorksheet.Range("O" & a + c).Value),
                            .ViewTemplateName4 = CStr(mExcelWorksheet.Range("P" & a + c).Value),
                            .ViewType = CStr(mExcelWorksheet.Range("Q" & a + c).Value)
                        }
                    )
                    a += 1
                End While

                ' Binding happens only after all view rows are read; if reading them throws, the
                ' grids keep whatever lists they showed before.
                Me.ViewsPerLevelDataGrid.ItemsSource = ViewsPerLevel
                Me.ViewsPerProjectDataGrid.ItemsSource = ViewsPerProject
                Me.SheetsPerLevelDataGrid.ItemsSource = SheetsPerLevel
                Me.SheetsPerProjectDataGrid.ItemsSource = SheetsPerProject
                Dim col1 As New System.Windows.Controls.DataGridTextColumn
                Dim col2 As New System.Windows.Controls.DataGridTextColumn
                Dim col3 As New System.Windows.Controls.DataGridTextColumn
                Dim col4 As New System.Windows.Controls.DataGridTextColumn
                Dim col5 As New System.Windows.Controls.DataGridTextColumn
                Dim col6 As New System.Windows.Controls.DataGridTextColumn
                Dim col7 As New System.Windows.Controls.DataGridTextColumn

                ' The view grids need explicit columns because AutoGenerateColumns is off; each
                ' column binds by name to a ...Property wrapper of ViewInfoToCreate.
                col1.Binding = New System.Windows.Data.Binding("NameProperty")
                col1.Header = "Name"
                col2.Binding = New System.Windows.Data.Binding("SubDisciplineOverrideProperty")
                col2.Header = "SubDiscipline"
                col3.Binding = New System.Windows.Data.Binding("ViewTemplateName1Property")
                col3.Header = "ViewTemplate1"
                col4.Binding = New System.Windows.Data.Binding("ViewTemplateName2Property")
                col4.Header = "ViewTemplate2"
                col5.Binding = New System.Windows.Data.Binding("ViewTemplateName3Property")
                col5.Header = "ViewTemplate3"
                col6.Binding = New System.Windows.Data.Binding("ViewTemplateName4Property")
                col6.Header = "ViewTemplate4"
                col7.Binding = New System.Windows.Data.Binding("ViewTypeProperty")
                col7.Header = "View Type"

                ViewsPerLevelDataGrid.Columns.Clear()
                ViewsPerLevelDataGrid.Columns.Add(col1)
                ViewsPerLevelDataGrid.Columns.Add(col2)
                ViewsPerLevelDataGrid.Columns.Add(col3)
                ViewsPerLevelDataGrid.Columns.Add(col4)
                ViewsPerLevelDataGrid.Columns.Add(col5)
                ViewsPerLevelDataGrid.Columns.Add(col6)
                ViewsPerLevelDataGrid.Columns.Add(col7)


                ' A column object can belong to only one DataGrid, so the project views grid gets
                ' its own set of seven matching columns.
                Dim col8 As New System.Windows.Controls.DataGridTextColumn
                Dim col9 As New System.Windows.Controls.DataGridTextColumn
                Dim col10 As New System.Windows.Controls.DataGridTextColumn
                Dim col11 As New System.Windows.Controls.DataGridTextColumn
                Dim col12 As New System.Windows.Controls.DataGridTextColumn
                Dim col13 As New System.Windows.Controls.DataGridTextColumn
                Dim col14 As New System.Windows.Controls.DataGridTextColumn

                col8.Binding = New System.Windows.Data.Binding("NameProperty")
                col8.Header = "Name"
                col9.Binding = New System.Windows.Data.Binding("SubDisciplineOverrideProperty")
                col9.Header = "SubDiscipline"
                col10.Binding = New System.Windows.Data.Binding("ViewTemplateName1Property")
                col10.Header = "ViewTemplate1"
                col11.Binding = New System.Windows.Data.Binding("ViewTemplateName2Property")
                col11.Header = "ViewTemplate2"
                col12.Binding = New System.Windows.Data.Binding("ViewTemplateName3Property")
                col12.Header = "ViewTemplate3"
                col13.Binding = New System.Windows.Data.Binding("ViewTemplateName4Property")
                col13.Header = "ViewTemplate4"
                col14.Binding = New System.Windows.Data.Binding("ViewTypeProperty")
                col14.Header = "View Type"

                ViewsPerProjectDataGrid.Columns.Clear()
                ViewsPerProjectDataGrid.Columns.Add(col8)
                ViewsPerProjectDataGrid.Columns.Add(col9)
                ViewsPerProjectDataGrid.Columns.Add(col10)
                ViewsPerProjectDataGrid.Columns.Add(col11)
                ViewsPerProjectDataGrid.Columns.Add(col12)
                ViewsPerProjectDataGrid.Columns.Add(col13)
                ViewsPerProjectDataGrid.Columns.Add(col14)


                Dim col15 As New System.Windows.Controls.DataGridTextColumn
                Dim col16 As New System.Windows.Controls.DataGridTextColumn

                ' Sheet grids show only number and name, bound to the SheetInfoToCreate wrappers;
                ' again each grid has its own column objects.
                col15.Binding = New System.Windows.Data.Binding("NumberProperty")
                col15.Header = "Number"
                col16.Binding = New System.Windows.Data.Binding("NameProperty")
                col16.Header = "Name"

                SheetsPerLevelDataGrid.Columns.Clear()
                SheetsPerLevelDataGrid.Columns.Add(col15)
                SheetsPerLevelDataGrid.Columns.Add(col16)


                Dim col17 As New System.Windows.Controls.DataGridTextColumn
                Dim col18 As New System.Windows.Controls.DataGridTextColumn

                col17.Binding = New System.Windows.Data.Binding("NumberProperty")
                col17.Header = "Number"
                col18.Binding = New System.Windows.Data.Binding("NameProperty")
                col18.Header = "Name"

                SheetsPerProjectDataGrid.Columns.Clear()
                SheetsPerProjectDataGrid.Columns.Add(col17)
                SheetsPerProjectDataGrid.Columns.Add(col18)
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        Catch ex As Exception
            ' Outer handler catches failures outside the two inner blocks, such as the workbook
            ' failing to open in InitializeExcel.
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' SelectionChanged is a routed event that bubbles up from nested selectors such as the
    ''' template grids, the inner tab control and the title block combo box, so this runs for their
    ''' changes too; it acts whenever the outer control's selected index is 1, the Create tab.
    ''' </summary>
    Private Sub TabControl1_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles TabControl1.SelectionChanged
        If TabControl1.SelectedIndex = 1 Then
            GenerateListsFromTemplate()
        End If
    End Sub
    Private Sub GenerateListsFromTemplate()
    End Sub

    ''' <summary>
    ''' Keeps LevelsInProject in step with the level grid. On a committed edit it commits the whole
    ''' row first, then copies every grid item into a new list, clears the old list and binds the
    ''' new one. The copy is made before the clear because the grid's Items reflect the bound list,
    ''' so clearing first would leave nothing to copy.
    ''' </summary>
    Private Sub LevelDataGrid_CellEditEnding(sender As Object, e As System.Windows.Controls.DataGridCellEditEndingEventArgs) Handles LevelDataGrid.CellEditEnding
        If isManualEditCommit = False And e.EditAction = DataGridEditAction.Commit Then
            ' Set before CommitEdit, which raises CellEditEnding again; the nested call sees the
            ' flag and skips the copy.
            isManualEditCommit = True
            LevelDataGrid.CommitEdit(DataGridEditingUnit.Row, True)
            LevelsInProject(e.Row.GetIndex()) = CType(e.Row.Item, LevelMap)
            Dim LevelsInDataGrid As System.Collections.Generic.List(Of LevelMap) = New List(Of LevelMap)
            ' Each grid item is converted to a LevelMap as it is added, so the new list holds
            ' copies of the row values as they stand after the commit.
            For Each newcol In LevelDataGrid.Items
                LevelsInDataGrid.Add(newcol)
            Next
            LevelsInProject.Clear()
            LevelsInProject = LevelsInDataGrid
            ' Assigning the new list as ItemsSource makes the grid regenerate its rows from it.
            LevelDataGrid.ItemsSource = LevelsInProject
            ' Cleared so the next committed edit is handled again.
            isManualEditCommit = False
        End If
    End Sub

End Class
