#Region "Namespaces"
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
Imports System.IO
Imports System.Windows.Forms.MessageBox
Imports System.Windows.Forms.MessageBoxButtons
Imports System.Windows.Forms.MessageBoxIcon
Imports System.Windows.Forms.MessageBoxDefaultButton
Imports H = System.Windows.Forms
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
#End Region

<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class CreateRevisionSheetList
    Implements IExternalCommand

    'declare variables
    Private mExcelApplication As Excel.Application
    ''' <summary>
    ''' Both fields are set by InitializeExcel and then read by Execute to write rows, restore
    ''' display settings and save, so InitializeExcel must run before any of them is used.
    ''' </summary>
    Private mExcelWorkbook As Excel.Workbook
    Private mExcelWorksheet As Excel.Worksheet

    ''' <summary>
    ''' One exported row per revision cloud; every field is a string and stays Nothing until a
    ''' matching parameter or lookup fills it.
    ''' </summary>
    Public Structure RevisionInfo
        Public Property RevisionNumber As String
        Public Property RevisionType As String
        Public Property RevisionDate As String
        Public Property RevisionIssuedBy As String
        Public Property RevisionIssuedTo As String
        Public Property RevisionWorkset As String
        Public Property RevisionSheetNumber As String
        Public Property RevisionSheetName As String
        Public Property RevisionSheetElementID As String
    End Structure

    ''' <summary>
    ''' Gathers one RevisionInfo per revision cloud instance, resolves the sheet from the name
    ''' of the cloud's workset, removes duplicate rows, and writes the result below the header
    ''' row of a copy of the embedded template. The model is only read, so no transaction is
    ''' opened even though the mode is Manual.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Autodesk.Revit.UI.Result Implements IExternalCommand.Execute

        Dim uidoc As UIApplication = revit.Application
        Dim rvtDoc As Autodesk.Revit.DB.Document = uidoc.ActiveUIDocument.Document

        'check if model is work-shared...if not, then exit application
        If Not rvtDoc.IsWorkshared Then
            ' Workset names drive the sheet lookup further down, so the command stops in a
            ' model that has no worksets.
            MsgBox("This tool will only work in a workshared model and will now exit.", vbOKOnly, "Worksharing Required")
            Exit Function
        End If

        'build filtered element collector-revision clouds
        Dim TitleBlocksCatFilter As New Autodesk.Revit.DB.ElementCategoryFilter(BuiltInCategory.OST_RevisionClouds)
        ' With the inverted flag set, this filter passes elements that are not ElementType, so
        ' only placed clouds are collected and their types are left out.
        Dim TitleBlocksClassFilter As New Autodesk.Revit.DB.ElementClassFilter(GetType(ElementType), True)
        Dim titleBlocksLogicalAndFilter As New Autodesk.Revit.DB.LogicalAndFilter(TitleBlocksCatFilter, TitleBlocksClassFilter)

        Dim TitleBlocksCollector As New Autodesk.Revit.DB.FilteredElementCollector(rvtDoc)
        Dim titleBlocks As ICollection(Of Autodesk.Revit.DB.Element) = TitleBlocksCollector.WherePasses(titleBlocksLogicalAndFilter).ToElements()

        Dim revisionsList As New List(Of RevisionInfo)

        'iterate through revision clouds collecting revision information
        For Each DwgElem As Autodesk.Revit.DB.Element In titleBlocks

            Dim ti As New RevisionInfo

            Dim fi As FamilyInstance = TryCast(DwgElem, FamilyInstance)
            ' The element's name is exported as the revision type column.
            ti.RevisionType = DwgElem.Name

            'use parameters to get information
            For Each p As Autodesk.Revit.DB.Parameter In DwgElem.Parameters
                ' Parameters are matched by display name, ignoring case, so a parameter of a
                ' different type that has the same name would also match.
                If UCase(p.Definition.Name) = UCase("Issued by") Then
                    ti.RevisionIssuedBy = p.AsString()
                ElseIf UCase(p.Definition.Name) = UCase("Revision Date") Then
                    ti.RevisionDate = p.AsString()
                ElseIf UCase(p.Definition.Name) = UCase("Revision Number") Then
                    ti.RevisionNumber = p.AsString()
                ElseIf UCase(p.Definition.Name) = UCase("Workset") Then
                    ' The Workset parameter holds an integer id, so it is turned into a name
                    ' by searching the user worksets for the same id.
                    Dim worksetCollector As New FilteredWorksetCollector(rvtDoc)
                    worksetCollector.OfKind(WorksetKind.UserWorkset)

                    'iterate through worksets to find matching workset to parameter value
                    For Each worksetItem As Workset In worksetCollector
                        If worksetItem.Kind = WorksetKind.UserWorkset AndAlso p.AsInteger = worksetItem.Id.IntegerValue Then
                            ti.RevisionWorkset = worksetItem.Name
                            Exit For
                        End If
                    Next
                ElseIf UCase(p.Definition.Name) = UCase("Issued to") Then
                    ti.RevisionIssuedTo = p.AsString()
                End If
            Next

            'handling for sheets
            Try
                ' The sheet is parsed from the workset name. For example, View "Sheet: A101 -
                ' First Floor" has its " - " dash at index 18, giving number Substring(13, 4) =
                ' "A101" and name Substring(20, 11) = "First Floor", with the closing quote
                ' dropped; a dash inside the number, as in "E-101", is not taken for it. If no
                ' workset matched, or there is no " - ", the call throws and the catch leaves the
                ' sheet fields empty.
                If ti.RevisionWorkset.StartsWith("View ""Sheet:") Then
                    ti.RevisionSheetName = ti.RevisionWorkset.Substring(ti.RevisionWorkset.IndexOf(" - ") + 3, (ti.RevisionWorkset.Length) - (ti.RevisionWorkset.IndexOf(" - ")) - 4)
                    ti.RevisionSheetNumber = ti.RevisionWorkset.Substring(13, (ti.RevisionWorkset.IndexOf(" - ")) - 13)
                Else
                    'handling for other view types                          
                    Dim vname As String = ti.RevisionWorkset.Substring(ti.RevisionWorkset.IndexOf(":") + 2, (ti.RevisionWorkset.Length) - (ti.RevisionWorkset.IndexOf(":")) - 3)
                    Dim vt As ViewType

                    'only checks for a small set of view types
                    If ti.RevisionWorkset.StartsWith("View ""Drafting View:") Then
                        vt = ViewType.DraftingView
                    ElseIf ti.RevisionWorkset.StartsWith("View ""Floor Plan:") Then
                        vt = ViewType.FloorPlan
                    ElseIf ti.RevisionWorkset.StartsWith("View ""Reflected Ceiling Plan:") Then
                        vt = ViewType.CeilingPlan
                    ElseIf ti.RevisionWorkset.StartsWith("View ""Section:") Then
                        vt = ViewType.Section
                    ElseIf ti.RevisionWorkset.StartsWith("View ""Area Plan") Then
                        vt = ViewType.AreaPlan
                    ElseIf ti.RevisionWorkset.StartsWith("View ""Elevation") Then
                        vt = ViewType.Elevation
                    ElseIf ti.RevisionWorkset.StartsWith("View ""Legend") Then
                        vt = ViewType.Legend
                    ElseIf ti.RevisionWorkset.StartsWith("View ""Structural Plan") Then
                        vt = ViewType.EngineeringPlan
                    End If

                    'build filtered element collector for views
                    Dim ViewsCatFilter As New Autodesk.Revit.DB.ElementCategoryFilter(BuiltInCategory.OST_Views)
                    Dim ViewsClassFilter As New Autodesk.Revit.DB.ElementClassFilter(GetType(ElementType), True)
                    Dim ViewsLogicalAndFilter As New Autodesk.Revit.DB.LogicalAndFilter(ViewsCatFilter, ViewsClassFilter)

                    Dim ViewsCollector As New Autodesk.Revit.DB.FilteredElementCollector(rvtDoc)
                    Dim viewsColl As ICollection(Of Autodesk.Revit.DB.Element) = ViewsCollector.WherePasses(ViewsLogicalAndFilter).ToElements()

                    For Each viewItem As Autodesk.Revit.DB.Element In viewsColl
                        Dim v As View = TryCast(viewItem, View)
                        ' Templates are skipped, because a template can have the same name as
                        ' a real view.
                        If Not v Is Nothing AndAlso v.IsTemplate = False Then
                            If v.ViewName = vname And v.ViewType = vt Then
                                For Each p As Autodesk.Revit.DB.Parameter In viewItem.Parameters
                                    ' The sheet fields come from the view's own Sheet Name and
                                    ' Sheet Number parameters. They stay empty when the view
                                    ' is not placed on a sheet.
                                    If UCase(p.Definition.Name) = UCase("Sheet Name") Then
                                        ti.RevisionSheetName = p.AsString
                                    ElseIf UCase(p.Definition.Name) = UCase("Sheet Number") Then
                                        ti.RevisionSheetNumber = p.AsString
                                    End If
                                Next

                                'special handling for legend view
                                If v.ViewType = ViewType.Legend And ti.RevisionSheetNumber Is Nothing Then
                                    ti.RevisionSheetNumber = "Legend"
                                    ti.RevisionSheetName = v.ViewName
                                End If

                                'handling for dependent views
                                Dim viewsdependentIDs As ICollection(Of ElementId) = v.GetDependentViewIds
                                For Each viewID As ElementId In viewsdependentIDs
                                    Dim viewElement As Element = rvtDoc.GetElement(viewID)
                                    Dim dependentView As View = TryCast(viewElement, View)
                                    If Not dependentView Is Nothing Then
                                        'Check to see if revision cloud bounding box is within the bounds of the view bounding box, if so assign the view name and number to the string value
                                        Dim viewBox As BoundingBoxXYZ = viewElement.BoundingBox(dependentView)
                                        Dim revisionCloudBox As BoundingBoxXYZ = DwgElem.BoundingBox(dependentView)
                                        If BoundingBoxesOverlap(viewBox, revisionCloudBox) = True Then
                                            For Each p As Autodesk.Revit.DB.Parameter In viewElement.Parameters
                                                If UCase(p.Definition.Name) = UCase("Sheet Name") Then
                                                    If (ti.RevisionSheetName Is Nothing) Then
                                                        ti.RevisionSheetName = p.AsString
                                                    Else
                                                        ti.RevisionSheetName = ti.RevisionSheetName & ", " & p.AsString
                                                    End If
                                                ElseIf UCase(p.Definition.Name) = UCase("Sheet Number") Then
                                                    If (ti.RevisionSheetNumber Is Nothing) Then
                                                        ti.RevisionSheetNumber = p.AsString
                                                    Else
                                                        ti.RevisionSheetNumber = ti.RevisionSheetNumber & ", " & p.AsString
                                                    End If
                                                End If
                                            Next p
                                        End If
                                    End If
                                Next viewID
                                ' Only the first view that matches is used, and the remaining
                                ' views are not searched.
                                Exit For
                            End If
                        End If
                    Next viewItem
                End If

            Catch ex As Exception
                'nothing
            End Try

            'try to get sheet element id
            If ti.RevisionSheetNumber <> "" Then
                'build filtered element collector for sheets
                Dim SheetsCatFilter As New Autodesk.Revit.DB.ElementCategoryFilter(BuiltInCategory.OST_Sheets)
                Dim SheetsClassFilter As New Autodesk.Revit.DB.ElementClassFilter(GetType(ElementType), True)
                Dim SheetsLogicalAndFilter As New Autodesk.Revit.DB.LogicalAndFilter(SheetsCatFilter, SheetsClassFilter)

                Dim SheetsCollector As New Autodesk.Revit.DB.FilteredElementCollector(rvtDoc)
                Dim sheetsColl As ICollection(Of Autodesk.Revit.DB.Element) = SheetsCollector.WherePasses(SheetsLogicalAndFilter).ToElements()

                For Each sheet As Autodesk.Revit.DB.Element In sheetsColl
                    Dim vSheet As ViewSheet = TryCast(sheet, ViewSheet)
                    ' The first sheet whose number is an exact match supplies the id, which is
                    ' exported in the last column.
                    If vSheet.SheetNumber = ti.RevisionSheetNumber Then
                        ti.RevisionSheetElementID = vSheet.Id.ToString
                        Exit For
                    End If
                Next sheet
            End If

            ' Every cloud is added, including those with no sheet. The filtering happens
            ' later, while the export array is built.
            revisionsList.Add(ti)
        Next DwgElem

        'export information to excel
        Dim sfd As New System.Windows.Forms.SaveFileDialog
        Dim docPath As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments)
        Dim folderPath As String = docPath & "\RFTools Files\"
        Dim filepath As String

        ' The folder under My Documents is created if it does not exist, so the save dialog
        ' can open in it.
        My.Computer.FileSystem.CreateDirectory(folderPath)
        filepath = folderPath

        sfd.FileName = "Revision Sheet List.xlsx"

        'Set the initial directory
        sfd.InitialDirectory = filepath

        sfd.Filter = "Excel files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*"
        Dim dr As H.DialogResult
        dr = sfd.ShowDialog()

        If dr = H.DialogResult.OK Then

            'get file path/name from user
            Dim FileName As String
            FileName = sfd.FileName

            'initially copy template file to new excel document          
            Try
                ' The embedded template is copied over the chosen path so its header row and
                ' formatting come first. Any write error is ignored, and the file already at
                ' that path is opened instead.
                System.IO.File.WriteAllBytes(FileName, My.Resources.RevisionSheetList)
            Catch ex As Exception
            End Try

            'initialize and prepare excel spreadsheet
            InitializeExcel(FileName, True)
            ' Cancel on the "Excel Not Ready" prompt leaves no worksheet to write to.
            If mExcelWorksheet Is Nothing Then Return Autodesk.Revit.UI.Result.Cancelled

            'begin writing information to excel spreadsheet                
            Dim revisionData(revisionsList.Count - 1, 7) As String

            Dim rowCount As Integer = 0

            For Each revision As RevisionInfo In revisionsList
                Dim RevisionAlreadyExists As Boolean = False
                ' A row counts as a duplicate when an earlier written row has the same sheet
                ' number and revision number. For example, two clouds for revision 3 on "A101"
                ' produce one row.
                For rev = 0 To rowCount - 1
                    If revisionData(rev, 5) = revision.RevisionSheetNumber And revisionData(rev, 0) = revision.RevisionNumber Then
                        RevisionAlreadyExists = True
                        Exit For
                    End If
                Next
                ' Clouds with no resolved sheet number are left out of the export.
                If RevisionAlreadyExists = False And revision.RevisionSheetNumber IsNot Nothing Then
                    revisionData(rowCount, 0) = revision.RevisionNumber
                    revisionData(rowCount, 1) = revision.RevisionType
                    revisionData(rowCount, 2) = revision.RevisionDate
                    revisionData(rowCount, 3) = revision.RevisionIssuedBy
                    revisionData(rowCount, 4) = revision.RevisionIssuedTo
                    revisionData(rowCount, 5) = revision.RevisionSheetNumber
                    revisionData(rowCount, 6) = revision.RevisionSheetName
                    revisionData(rowCount, 7) = revision.RevisionSheetElementID
                    rowCount = rowCount + 1
                End If
            Next

            'write data to excel spreadsheet
            Dim rng As Excel.Range
            ' Data starts at A2 so the template's header in row 1 is kept. Resize makes the
            ' range exactly as large as the filled rows, so unused array rows are never
            ' written.
            ' With no rows to write (no revision clouds) the template's header stands alone.
            If rowCount > 0 Then
                rng = mExcelWorksheet.Range("A2")
                rng = rng.Resize(rowCount, 8)
                rng.Value = revisionData
            End If

            Try
                ' Errors from maximizing the window are caught and ignored, and the export
                ' continues.
                mExcelApplication.WindowState = Excel.XlWindowState.xlMaximized
            Catch ex As Exception
                'not sure why this line of code periodically failes
            End Try

            ' Turns visibility and screen updating back on after InitializeExcel set them for
            ' the write, then saves to the chosen file.
            mExcelWorkbook.Windows(1).Visible = True
            mExcelApplication.ScreenUpdating = True
            mExcelWorkbook.Save()

            MsgBox("Finished exporting to file: " & FileName, vbOKOnly, "Finished Export")
        End If
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function

    ''' <summary>
    ''' Boxes overlap when their X ranges and Y ranges both overlap; Z is not checked. Every
    ''' comparison is strict. For example, A from 0 to 10 and B from 5 to 15 overlap because 10
    ''' lies inside (5, 15), while two boxes that are both exactly 0 to 10 return False.
    ''' </summary>
    Private Function BoundingBoxesOverlap(BoundingBoxA As BoundingBoxXYZ, BoundingBoxB As BoundingBoxXYZ) As Boolean
        If (BoundingBoxA.Min.X > BoundingBoxB.Min.X And BoundingBoxA.Min.X < BoundingBoxB.Max.X) Or (BoundingBoxA.Max.X > BoundingBoxB.Min.X And BoundingBoxA.Max.X < BoundingBoxB.Max.X) Or (BoundingBoxB.Min.X > BoundingBoxA.Min.X And BoundingBoxB.Min.X < BoundingBoxA.Max.X) Or (BoundingBoxB.Max.X > BoundingBoxA.Min.X And BoundingBoxB.Max.X < BoundingBoxA.Max.X) Then
            'check Y
            If (BoundingBoxA.Min.Y > BoundingBoxB.Min.Y And BoundingBoxA.Min.Y < BoundingBoxB.Max.Y) Or (BoundingBoxA.Max.Y > BoundingBoxB.Min.Y And BoundingBoxA.Max.Y < BoundingBoxB.Max.Y) Or (BoundingBoxB.Min.Y > BoundingBoxA.Min.Y And BoundingBoxB.Min.Y < BoundingBoxA.Max.Y) Or (BoundingBoxB.Max.Y > BoundingBoxA.Min.Y And BoundingBoxB.Max.Y < BoundingBoxA.Max.Y) Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Binds to the workbook or opens it, makes Excel visible, turns off screen updating, and
    ''' picks the worksheet to write to. Cancelling the retry prompt returns with no worksheet
    ''' selected.
    ''' </summary>
    Private Sub InitializeExcel(ByVal strXlsFile As String, ByVal VisibleMode As Boolean)
        Try
            ' If the file is already open in a running Excel, BindToMoniker returns that
            ' workbook, and its Parent is the owning application. Otherwise a new Excel
            ' instance opens the file.
            mExcelWorkbook = Marshal.BindToMoniker(strXlsFile)
            mExcelApplication = mExcelWorkbook.Parent
        Catch ex As Exception
            Me.mExcelApplication = New Excel.Application
            mExcelWorkbook = mExcelApplication.Workbooks.Open(strXlsFile)
        End Try

        ' Activating or showing the workbook fails while Excel is busy, for example while a
        ' dialog is open, so the user is asked to clear it and the steps are retried until
        ' they succeed or the user cancels.
        While (True)
            Try
            Catch ex As Exception
            End Try
            Try
                mExcelWorkbook.Activate()
                mExcelApplication.Visible = True
                mExcelWorkbook.Windows(1).Visible = VisibleMode
                ' Screen updating stays off while Execute writes the rows, and Execute turns
                ' it back on after writing.
                mExcelApplication.ScreenUpdating = False
            Catch ex As Exception
                Dim rVal As H.DialogResult
                rVal = H.MessageBox.Show("Unable to communicate with Excel worksheet.  Verify that any Excel dialog boxes are closed or manually open the excel file then click OK to continue.", "Excel Not Ready", H.MessageBoxButtons.OKCancel, _
                                       H.MessageBoxIcon.Question, H.MessageBoxDefaultButton.Button1)
                If rVal = H.DialogResult.OK Then
                    Continue While
                Else
                    mExcelWorksheet = Nothing
                    Exit Sub
                End If
            End Try
            Exit While
        End While

        mExcelWorksheet = Nothing
        ' find worksheet
        For Each ws As Excel.Worksheet In mExcelWorkbook.Worksheets
            ' The sheet named Sheet1 is preferred. If several sheets had that name, the last
            ' one found would win.
            If ws.Name = "Sheet1" Then
                mExcelWorksheet = ws
            End If
        Next

        ' If no worksheet, open any
        If mExcelWorksheet Is Nothing Then
            ' If no sheet is named Sheet1, the first worksheet in the workbook is used.
            For Each ws As Excel.Worksheet In mExcelWorkbook.Worksheets
                mExcelWorksheet = ws
                Exit For
            Next
        End If

    End Sub

End Class
