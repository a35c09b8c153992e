Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Microsoft.Office.Interop
Imports System.IO
Imports System.Runtime.InteropServices
Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    Private NeedsViewsRefreshed As Boolean = False
    Private CurrentListOfViewTemplates As New List(Of String)
    Private CurrentListOfScopeBoxes As New List(Of String)
    ''' <summary>
    ''' While this is False, the CellEnter handler returns at once. It is False until the
    ''' constructor has run InitializeComponent. Code that clears a grid or changes the linked-model
    ''' selection sets it False first and True afterwards, so events raised by those changes are
    ''' ignored.
    ''' </summary>
    Private DoneInitializing As Boolean = False
    Private AllViewsToManage As New List(Of ViewInfoToManage)
    Private HaveAppliedChanges As Boolean = False

    Property StatusCommand() As String
        Get
            Return StatusCommandVariable
        End Get
        Set(ByVal Value As String)
            StatusCommandVariable = Value
        End Set
    End Property
    ''' <summary>
    ''' The Revit handles are stored before InitializeComponent. DoneInitializing is switched on
    ''' only after it, so control events raised while the designer builds the form do nothing.
    ''' </summary>
    Public Sub New(ByVal revit As ExternalCommandData)

        ' This call is required by the designer.
        RevitCommandData = revit
        MyApp = revit.Application
        MyUIDoc = MyApp.ActiveUIDocument
        MyDoc = MyApp.ActiveUIDocument.Document
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        DoneInitializing = True

    End Sub
    ''' <summary>
    ''' Tries to open the file for read/write with no sharing. An IOException, such as a sharing
    ''' violation, counts as locked. Other exception types are not caught and reach the caller. The
    ''' probe stream is closed in Finally, so the check does not itself leave the file locked.
    ''' </summary>
    Protected Overridable Function IsFileLocked(ByVal [file] As FileInfo) As Boolean
        Dim stream As FileStream = Nothing

        Try
            stream = [file].Open(FileMode.Open, FileAccess.ReadWrite, FileShare.None)
        Catch ex As IOException
            Return True
        Finally
            If stream IsNot Nothing Then
                stream.Close()
            End If
        End Try

        'file is not locked
        Return False
    End Function

    ''' <summary>
    ''' A locked workbook is taken to be already open, so it is bound through its file moniker and
    ''' its parent application is reused. An unlocked workbook gets a new Excel instance. Any
    ''' failure on either path falls back to a new instance. When the file is missing, the user is
    ''' told and all three fields keep their previous values.
    ''' </summary>
    Private Sub InitializeExcel(ByVal strXlsFile As String, ByVal VisibleMode As Boolean, ByVal WindowState As Excel.XlWindowState)
        If File.Exists(strXlsFile) Then
            Dim objFileInfo As New IO.FileInfo(strXlsFile)
            Dim blnIsLocked As Boolean = IsFileLocked(objFileInfo)
            Try
                If blnIsLocked Then
                    mExcelWorkbook = Marshal.BindToMoniker(strXlsFile)
                    mExcelApplication = mExcelWorkbook.Parent
                Else
                    mExcelApplication = New Excel.Application()
                    mExcelWorkbook = mExcelApplication.Workbooks.Open(strXlsFile)
                End If
            Catch
                mExcelApplication = New Excel.Application
                mExcelWorkbook = mExcelApplication.Workbooks.Open(strXlsFile)
            End Try

        Else
            MsgBox("Could not locate file: " & strXlsFile, MsgBoxStyle.OkOnly, "Missing File")
            Exit Sub
        End If

        ' The first failure waits 2.5 seconds and retries without a message. Every later failure
        ' asks the user. OK retries, and Cancel clears the worksheet and returns. The loop ends
        ' only on success or cancel.
        Dim boolNotSaidOopsYet As Boolean = False
        Do
            Try
                mExcelApplication.WindowState = WindowState
                mExcelWorkbook.Activate()
                mExcelApplication.Visible = True

                For Each objWin As Excel.Window In mExcelWorkbook.Windows
                    objWin.Visible = VisibleMode
                Next
                ' Screen updating is turned off only after the window state, activation and
                ' visibility have all succeeded.
                mExcelApplication.ScreenUpdating = False
                Exit Do
            Catch ex As Exception
                If boolNotSaidOopsYet = False Then
                    boolNotSaidOopsYet = True
                    Threading.Thread.Sleep(2500)
                Else
                    Dim result As DialogResult = MessageBox.Show("Unable to communicate with Excel worksheet.  Verify that any Excel dialog boxes are closed or manually open the excel file then click OK to continue." & vbCrLf & vbCrLf & "Error result: " & ex.Message, "Excel Not Ready", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

                    If result = DialogResult.OK Then
                    Else
                        mExcelWorksheet = Nothing
                        Exit Sub
                    End If
                End If


            End Try
        Loop


        ' A worksheet named "Sheet1" is preferred. Otherwise the first worksheet in the collection
        ' is taken. If the Worksheets collection is empty, mExcelWorksheet stays Nothing.
        mExcelWorksheet = Nothing
        For Each ObjWorkSheet As Excel.Worksheet In mExcelWorkbook.Worksheets
            If ObjWorkSheet.Name = "Sheet1" Then
                mExcelWorksheet = ObjWorkSheet
            End If
        Next
        If mExcelWorksheet Is Nothing Then
            For Each ObjWorkSheet As Excel.Worksheet In mExcelWorkbook.Worksheets

                mExcelWorksheet = ObjWorkSheet
                ' Leaving on the first iteration makes this loop take only the first worksheet.
                Exit Sub
            Next
        End If

    End Sub


    ''' <summary>
    ''' Tab headers are owner-drawn. The selected tab gets a white background with 14-pixel bold
    ''' Arial. Other tabs get WhiteSmoke with 12-pixel regular Arial. The text is centred both ways
    ''' inside the tab's rectangle.
    ''' </summary>
    Private Sub TabControl1_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles TabControl1.DrawItem
        Dim g As Graphics = e.Graphics
        Dim tp As TabPage = Me.TabControl1.TabPages(e.Index)
        Dim br As Brush
        Dim tr As System.Drawing.Rectangle = Me.TabControl1.GetTabRect(e.Index)
        Dim sf As System.Drawing.StringFormat
        Dim myFont As Font = New Font("Arial", 14, System.Drawing.FontStyle.Bold, GraphicsUnit.Pixel)

        If (e.State = DrawItemState.Selected) Then
            br = New SolidBrush(System.Drawing.Color.Black)
            g.FillRectangle(Brushes.White, e.Bounds)
        Else
            br = New SolidBrush(System.Drawing.Color.Black)
            e.DrawBackground()
            g.FillRectangle(Brushes.WhiteSmoke, e.Bounds)
            myFont.Dispose()
            myFont = New Font("Arial", 12, System.Drawing.FontStyle.Regular, GraphicsUnit.Pixel)
        End If

        sf = New System.Drawing.StringFormat
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        g.DrawString(tp.Text, myFont, br, tr, sf)
        sf.Dispose()
        br.Dispose()
        myFont.Dispose()
    End Sub

    Private Sub UnplacedRoomsDataGrid_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles UnplacedRoomsDataGrid.CellEnter
        If Not DoneInitializing Then
            Exit Sub
        End If

        ' When a single cell, not a whole row, is selected, editing starts at once. One click then
        ' puts the cell into edit mode with its text selected.
        If Me.UnplacedRoomsDataGrid.SelectedRows.Count = 0 And Me.UnplacedRoomsDataGrid.SelectedCells.Count = 1 Then
            Me.UnplacedRoomsDataGrid.BeginEdit(True)
        End If

    End Sub
    Private Sub UnplacedRoomsDataGrid_RowHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles UnplacedRoomsDataGrid.RowHeaderMouseClick

        ' Clicking a row header commits any pending cell edit before the row is selected.
        Me.UnplacedRoomsDataGrid.EndEdit()
    End Sub

    Private Sub ProjectSetup_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The GroupBox4 section and the help buttons are toggled in opposite directions by the
        ' same domain-name test.
        If Environment.UserDomainName.ToUpper.Contains("GARNETRA") Then
            GroupBox4.Visible = False
        End If
        If Not System.Environment.UserDomainName.ToUpper.Contains("GARNETRA") Then
            ViewUserGuideButton.Visible = True
            WatchVideoButton.Visible = True
        End If

        ' Order matters: the linked-document list must be filled before a linked model can be
        ' selected, and the selection must exist before the room-bounding value and the linked
        ' scope boxes, views and sheets are read.
        RefreshCurrentScopeBoxesLists()
        RefreshProjectViewsLists(False)
        RefreshLinkedDocumentLists()
        ' The default selection of the first linked model is made with events suppressed.
        DoneInitializing = False
        If LinkedModelComboBox.SelectedIndex < 0 And LinkedModelComboBox.Items.Count > 0 Then
            LinkedModelComboBox.SelectedIndex = 0
        End If

        DoneInitializing = True
        'Try to get the current "Is Room Bounding" parameter.

        Dim link As Element

        Dim docSet As DocumentSet = New DocumentSet
        Dim docFilter = New FilteredElementCollector(MyDoc)

        ' Only link types are collected, not link instances, because the room-bounding parameter
        ' is read from the type.
        Dim RevitLinkList As IList(Of Element) = docFilter.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkType)).ToElements()

        For Each link In RevitLinkList
            Try
                Dim rlt As RevitLinkType = TryCast(link, RevitLinkType)

                ' A link matches an open document whose title equals the link type name and whose
                ' file name equals the combo text, ignoring case. For example, combo text
                ' "Arch.rvt" matches a path ending in "ARCH.rvt". A parameter value of 1 shows
                ' "True", and any other integer shows "False".
                For Each doc As Document In MyApp.Application.Documents
                    If doc.Title.Equals(rlt.Name) Then
                        If System.IO.Path.GetFileName(doc.PathName.ToLower) = Me.LinkedModelComboBox.Text.ToLower Then
                            Dim RoomBoundingValue As Parameter = rlt.get_Parameter(BuiltInParameter.WALL_ATTR_ROOM_BOUNDING)
                            If RoomBoundingValue.AsInteger = 1 Then
                                IsRoomBoundingComboBox.Text = "True"
                            Else
                                IsRoomBoundingComboBox.Text = "False"
                            End If
                            ' This leaves only the loop over documents; the remaining link types
                            ' are still checked. Errors for a link are swallowed, so the combo
                            ' keeps its earlier text.
                            Exit For
                        End If
                    End If
                Next
            Catch ex As Exception

            End Try
        Next


        ' Every linked item is checked before the linked scope boxes are refreshed, and every
        ' scope box is checked before the linked views are refreshed.
        For I As Integer = 0 To Me.LinkedItemsCheckedListBox.Items.Count - 1

            Me.LinkedItemsCheckedListBox.SetItemCheckState(I, CheckState.Checked)
        Next

        RefreshLinkedScopeBoxesLists()

        For I As Integer = 0 To Me.ScopeBoxesInLinkCheckedListBox.Items.Count - 1

            Me.ScopeBoxesInLinkCheckedListBox.SetItemCheckState(I, CheckState.Checked)
        Next

        RefreshLinkedViewsLists(False)
        RefreshLinkedSheetsLists()

        RefreshCurrentSheetsLists()

    End Sub
    ''' <summary>
    ''' Builds the list of recent template workbooks for the current user. The settings folder is
    ''' created under My Documents if needed. The default workbook's file name depends on the same
    ''' domain-name test used by the Load handler.
    ''' </summary>
    Function GetRecentTemplatesListFromIni() As List(Of String)
        Dim strRFToolsFolder As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments)
        Dim strRFToolsFilesFolder As String = strRFToolsFolder & "\RFTools Files\"
        My.Computer.FileSystem.CreateDirectory(strRFToolsFilesFolder)
        Dim strTemplatePath1 As String = ""
        Dim strTemplatePath2 As String = ""
        Dim strTemplatePath3 As String = ""
        Dim strIniFile As String = strRFToolsFilesFolder & "RFSettings.ini"
        Dim strDefaultTemplatesExcelWorkbookPath As String

        If Environment.UserDomainName.ToUpper.Contains("GARNETRA") Then
            strDefaultTemplatesExcelWorkbookPath = strRFToolsFilesFolder & "View And Sheet Creator Data-GARNETRA.xlsx"
        Else
            strDefaultTemplatesExcelWorkbookPath = strRFToolsFilesFolder & "View And Sheet Creator Data.xlsx"
        End If

        'Find the ini file to read...
        Dim ReturnTemplatesList As New List(Of String)

        Try
            If File.Exists(strIniFile) Then
                strTemplatePath1 = FileRoutines.ReadValueFromIni("ProjectSetupTemplatePath1", strIniFile)
                strTemplatePath2 = FileRoutines.ReadValueFromIni("ProjectSetupTemplatePath2", strIniFile)
                strTemplatePath3 = FileRoutines.ReadValueFromIni("ProjectSetupTemplatePath3", strIniFile)
            End If

            ' Path 1 falls back to the default when it is empty or its file no longer exists, and
            ' the fallback is written back to the ini. A missing ini is handled the same way,
            ' since all three paths stay empty.
            If strTemplatePath1 = "" Or Not File.Exists(strTemplatePath1) Then
                strTemplatePath1 = strDefaultTemplatesExcelWorkbookPath
                FileRoutines.WriteorCreateValueAndIni(strIniFile, "ProjectSetupTemplatePath1", strTemplatePath1)

            End If

            If strTemplatePath1 <> "" Then
                ReturnTemplatesList.Add(strTemplatePath1)
            End If
            ' Paths 2 and 3 are added whenever they are non-empty, without checking that their
            ' files exist.
            If strTemplatePath2 <> "" Then
                ReturnTemplatesList.Add(strTemplatePath2)
            End If
            If strTemplatePath3 <> "" Then
                ReturnTemplatesList.Add(strTemplatePath3)
            End If
            ' Contains is an exact, case-sensitive match, so the default is added once unless it
            ' is already in the list in identical form. For example, a missing path 1, path 2
            ' "D:\a.xlsx" and an empty path 3 give [default, D:\a.xlsx].
            If Not ReturnTemplatesList.Contains(strDefaultTemplatesExcelWorkbookPath) Then
                ReturnTemplatesList.Add(strDefaultTemplatesExcelWorkbookPath)
            End If



            Return ReturnTemplatesList
        Catch ex As Exception
            ' On any error, the entries collected so far are returned with the default appended,
            ' so the list is never empty.
            If Not ReturnTemplatesList.Contains(strDefaultTemplatesExcelWorkbookPath) Then
                ReturnTemplatesList.Add(strDefaultTemplatesExcelWorkbookPath)
            End If

            Return ReturnTemplatesList
        End Try


    End Function

    ''' <summary>
    ''' Does nothing while no linked model is selected. Otherwise it lists the number and name of
    ''' each non-template sheet in that linked document.
    ''' </summary>
    Private Sub RefreshLinkedSheetsLists()

        If LinkedModelComboBox.Text = "" Then Exit Sub

        Dim L As Document = GetDocumentFromDocumentName(LinkedModelComboBox.Text)

        Dim AllViews As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Sheets, L)


        DoneInitializing = False
        LinkedModelSheetsDataGridView.Rows.Clear()
        DoneInitializing = True
        For Each Sh As Element In AllViews
            Dim EachSheet As ViewSheet = TryCast(Sh, ViewSheet)
            If EachSheet IsNot Nothing Then
                ' A failure while reading the template flag or sheet values skips only that sheet,
                ' so one unreadable sheet does not stop the list.
                Try
                    If EachSheet.IsTemplate Then Continue For
                Catch ex As Exception
                    Dim sdd As String = ""
                End Try


                Try

                    Dim ThisSheetNumber As String = EachSheet.SheetNumber
                    Dim ThisSheetName As String = EachSheet.Name

                    LinkedModelSheetsDataGridView.Rows.Add(ThisSheetNumber, ThisSheetName)
                Catch ex As Exception
                    Dim sdd As String = ""
                End Try


            End If
        Next
        ' The cells hold strings, so sorting on the sheet-number column is textual. For example,
        ' "A-10" sorts before "A-2".
        LinkedModelSheetsDataGridView.Sort(Me.LinkedModelSheetsDataGridView.Columns.Item(0), System.ComponentModel.ListSortDirection.Ascending)

        LinkedModelSheetsDataGridView.Refresh()
    End Sub
    ''' <summary>
    ''' Rebuilds the current-document sheet grid with five columns: element Id, number, name, the
    ''' IsPlaceholder property as text, and the placeholder parameter as text.
    ''' </summary>
    Private Sub RefreshCurrentSheetsLists()

        Dim L As Document = MyDoc

        Dim AllViews As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Sheets, L)

        DoneInitializing = False
        ManageSheetsDataGridView.Rows.Clear()
        For Each Sh As Element In AllViews
            Dim EachSheet As ViewSheet = TryCast(Sh, ViewSheet)
            If EachSheet IsNot Nothing Then
                Try
                    If EachSheet.IsTemplate Then Continue For
                Catch ex As Exception
                    Dim sdd As String = ""
                End Try

                ' Setting BackColor to Nothing restores each button's default colour. This happens
                ' only when at least one non-template sheet is found.
                ManageSheetsDiscardButton.BackColor = Nothing
                ManageSheetsApplyChangesButton.BackColor = Nothing
                Try

                    Dim ThisSheetNumber As String = EachSheet.SheetNumber
                    Dim ThisSheetName As String = EachSheet.Name
                    Dim ThisSheetPlaceHolderValue As String = ""

                    ' The last column stays empty when the sheet has no placeholder parameter. A
                    ' value of 1 shows "True", and any other value shows "False".
                    Dim PlaceHolderValue As Parameter = Sh.get_Parameter(BuiltInParameter.SHEET_SCHEDULED)

                    If PlaceHolderValue IsNot Nothing Then

                        Dim PValue As Integer = PlaceHolderValue.AsInteger

                        If PValue = 1 Then
                            ThisSheetPlaceHolderValue = "True"
                        Else
                            ThisSheetPlaceHolderValue = "False"
                        End If

                    End If

                    ManageSheetsDataGridView.Rows.Add(Sh.Id, ThisSheetNumber, ThisSheetName, EachSheet.IsPlaceholder.ToString, ThisSheetPlaceHolderValue)
                Catch ex As Exception
                    Dim sdd As String = ""
                End Try


            End If
        Next
        DoneInitializing = True
        ' The sort uses column 1, the sheet number, because column 0 holds the element Id.
        ManageSheetsDataGridView.Sort(Me.ManageSheetsDataGridView.Columns.Item(1), System.ComponentModel.ListSortDirection.Ascending)

        ManageSheetsDataGridView.Refresh()
    End Sub

End Class
