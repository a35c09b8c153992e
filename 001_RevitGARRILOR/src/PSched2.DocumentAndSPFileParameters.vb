#Const AUTOCAD = False

Imports Autodesk.Revit.DB
#If AUTOCAD = False Then
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection


#End If
Imports Excel = Microsoft.Office.Interop.Excel
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Partial Public Class PSched2
    Inherits System.Windows.Forms.Form

#If False Then ' These fields stand in PSched2.vb and PSched2.ConstructorAndParamList.vb
    ''' <summary>
    ''' Revit UI application whose Application.SharedParametersFilename is temporarily redirected
    ''' when a shared parameter file is read.
    ''' </summary>
    Private MyApp As Autodesk.Revit.UI.UIApplication
    Private MyUIDoc As Autodesk.Revit.UI.UIDocument
    ''' <summary>
    ''' Document that every parameter query reads; its Title becomes the Source of each entry
    ''' gathered from it, and IsFamilyDocument picks the family or project path.
    ''' </summary>
    Private MyDoc As Autodesk.Revit.DB.Document
    ''' <summary>
    ''' Folder created on demand by the browse button and used as the dialog's start folder when the
    ''' path box is empty.
    ''' </summary>
    Dim RFToolsFilesPath As String
    ''' <summary>
    ''' Template source path; an ending of "xlsx" sends it to the Excel reader, any other ending to
    ''' the text reader.
    ''' </summary>
    Dim MyTemplatesFilePath As String
    ''' <summary>
    ''' Compared with MyTemplatesFilePath so templates are reread only when the configured path
    ''' differs from the last one read.
    ''' </summary>
    Dim LastReadTemplateFile As String
    ''' <summary>
    ''' While False, the templates radio handler returns at once; the browse button also clears it
    ''' briefly while it writes the path box text.
    ''' </summary>
    Private DoneInitializing As Boolean
    ''' <summary>
    ''' Files picked through the browse button, each added once; String Contains is case-sensitive
    ''' here, unlike the case-insensitive check on the combo box items.
    ''' </summary>
    Private SPFilesListFromCurrentSession As IList(Of String)
    'Filename, Sheet and Workbook names to be used across multiple subs.
    Private mExcelApplication As Excel.Application
    ''' <summary>
    ''' Workbook that InitializeExcel either attaches to in a running Excel or opens in a new
    ''' instance.
    ''' </summary>
    Private mExcelWorkbook As Excel.Workbook
    ''' <summary>
    ''' Worksheet chosen by InitializeExcel; it is Nothing when the user cancels the retry prompt.
    ''' </summary>
    Private mExcelWorksheet As Excel.Worksheet


    ''' <summary>
    ''' Shared result list; each gatherer clears it and refills it, and
    ''' FillListFromCurrentParameterList shows it, so it must exist before any handler runs.
    ''' </summary>
    Private CurrentParameterList As IList(Of ParameterInfo)

    Friend WithEvents SPFileRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ScheduleTemplatesRadioButton As System.Windows.Forms.RadioButton

    Friend WithEvents SPFilePathBox As System.Windows.Forms.ComboBox
    Friend WithEvents ScheduleTypeListBox As System.Windows.Forms.ListBox
    Friend WithEvents NoFoundParametersLabel As System.Windows.Forms.Label
    Friend WithEvents Data As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Formula As System.Windows.Forms.DataGridViewTextBoxColumn
#End If

    '----------------------------------------------------------------------------------------
    '----------------------------------------------------------------------------------------
#Region "Get Project Parameters"
    '********************************************************
    'Note:  Code to get Project Parameters from current file
    '********************************************************
    Private Sub GetCurrentParameterListFromCurrentDoc()
        ' Fills CurrentParameterList from the open document. A family is read straight from
        ' FamilyManager. A project's parameters only show on elements of bound categories, so
        ' inside one transaction a temporary wall is created, every definition not bound to walls
        ' is rebound to walls as an instance parameter, values are read from the wall and its
        ' type, and the transaction is rolled back so the project is left as it was.
        Dim tempElementSet As ElementSet
        Dim WorkingElement As Element
        ' Gets the first level found; with no level in the project it stays Nothing, and the Id
        ' read on it throws into the outer Catch.
        Dim LevelToWork As Level
        Dim tempTransaction As Autodesk.Revit.DB.Transaction = Nothing
        Dim CurrentSet As Autodesk.Revit.DB.ElementSet = Nothing
        'setup vars
        CurrentParameterList.Clear()
        NoFoundParametersLabel.Visible = False
        Try
            Dim doc As Autodesk.Revit.DB.Document = MyDoc
            Dim uidoc As Autodesk.Revit.UI.UIDocument = MyUIDoc
            Dim app As Autodesk.Revit.ApplicationServices.Application
            app = doc.Application

            If MyDoc.IsFamilyDocument Then
                Dim ParamIterator As FamilyParameterSetIterator
                ParamIterator = MyDoc.FamilyManager.Parameters.GetEnumerator
                While ParamIterator.MoveNext
                    Dim currentParam As Autodesk.Revit.DB.FamilyParameter = ParamIterator.Current
                    ' A per-parameter Try, so one family parameter that cannot be converted is
                    ' skipped and the rest are still collected.
                    Try
                        Dim paramStruct As ParameterInfo
                        paramStruct = SetParamInfoFromFamilyParam(currentParam)
                        CurrentParameterList.Add(paramStruct)
                    Catch ex As Exception

                    End Try
                End While
            Else

                Dim uidoc1 As UIDocument = MyUIDoc
                Dim doc1 As Autodesk.Revit.DB.Document = MyDoc
                Dim DefBindIterator As Autodesk.Revit.DB.DefinitionBindingMapIterator
                Dim AppCreate As Autodesk.Revit.Creation.Application
                Dim BindCatList As List(Of String)
                Dim PrevBinding As ElementBinding
                Dim VisibleDef As Autodesk.Revit.DB.Definition
                ' The current selection is saved here and put back after the rollback.
                CurrentSet = uidoc1.Selection.Elements

                Dim tempWall As Autodesk.Revit.DB.Wall
                ' Wall creation and ReInsert both change the document and need an open
                ' transaction; RollBack below undoes both.
                tempTransaction = New Autodesk.Revit.DB.Transaction(doc1, "TempParameter")
                tempTransaction.Start()
                VisibleDef = Nothing
                DefBindIterator = doc1.ParameterBindings.ForwardIterator
                tempElementSet = GetElementSetFromCategory(BuiltInCategory.OST_Levels, MyDoc)
                For Each WorkingElement In tempElementSet
                    LevelToWork = TryCast(WorkingElement, Level)
                    Exit For
                Next
                ' A 5-foot line along X at the origin (Revit lengths are internal feet); the wall
                ' is non-structural, and only its Category and parameters are used.
                Dim basePoint As Autodesk.Revit.DB.XYZ = New XYZ(0, 0, 0)
                Dim tPoint1 As Autodesk.Revit.DB.XYZ = New XYZ(5, 0, 0)
                AppCreate = MyDoc.Application.Create
                Dim newline As Autodesk.Revit.DB.Line = Autodesk.Revit.DB.Line.CreateBound(basePoint, tPoint1)
                Dim curve As Autodesk.Revit.DB.Curve = newline
                tempWall = Autodesk.Revit.DB.Wall.Create(MyDoc, curve, LevelToWork.Id, False)
                BindCatList = New List(Of String)
                ' Rebinding loop. ReInsert changes the map being iterated, so the iterator is
                ' Reset after each change and BindCatList stops a name from being handled twice.
                ' Example: A is bound to walls and B only to doors. In the first pass A is left
                ' alone and B is rebound, then the loop resets. In the second pass A is left alone
                ' again and B is already listed, so the loop ends.
                While DefBindIterator.MoveNext
                    Dim tempDef As Definition = DefBindIterator.Key
                    If BindCatList.Contains(tempDef.Name) = False Then
                        Dim CurrentBinding As ElementBinding = DefBindIterator.Current
                        If CurrentBinding.Categories.Contains(tempWall.Category) Then
                            'do nothing
                        Else
                            Dim bindCat As Autodesk.Revit.DB.CategorySet = app.Create.NewCategorySet
                            bindCat.Insert(tempWall.Category)
                            Dim tempBinding As Autodesk.Revit.DB.InstanceBinding = Nothing
                            ' Every rebinding is an instance binding, so a definition first bound
                            ' as type to other categories is found on the wall instance below and
                            ' recorded as "Instance".
                            tempBinding = app.Create.NewInstanceBinding(bindCat)
                            BindCatList.Add(tempDef.Name)
                            doc1.ParameterBindings.ReInsert(tempDef, tempBinding)
                            DefBindIterator.Reset()
                        End If
                    End If
                End While
                ' A fresh iterator so the reads see the bindings as they stand after the
                ' rebinding.
                DefBindIterator = doc1.ParameterBindings.ForwardIterator
                While DefBindIterator.MoveNext
                    ' Any failure for one definition skips only that definition.
                    Try
                        Dim tempDef As Autodesk.Revit.DB.Definition = DefBindIterator.Key
                        ' Matches by name against the wall's instance parameters; Exit While keeps
                        ' one instance entry per definition.
                        Dim paraIT As Autodesk.Revit.DB.ParameterSetIterator = tempWall.Parameters.GetEnumerator
                        While paraIT.MoveNext
                            Dim TempParameter As Autodesk.Revit.DB.Parameter = paraIT.Current
                            If TempParameter.Definition.Name = tempDef.Name Then
                                Try
                                    Dim Temp As ParameterInfo = SetParamInfoFromProjectParam(TempParameter, "Instance")
                                    CurrentParameterList.Add(Temp)
                                    Exit While
                                Catch ex As Exception
                                    Dim somevar As String
                                    somevar = TempParameter.Definition.Name
                                End Try
                            End If
                        End While


                        ' The wall type's parameters catch definitions already bound to walls as
                        ' type; with no Exit While, every same-named type parameter is added.
                        Dim paraSetty As Autodesk.Revit.DB.ParameterSet = MyDoc.GetElement(tempWall.GetTypeId).Parameters
                        Dim paraTy As Autodesk.Revit.DB.ParameterSetIterator = paraSetty.GetEnumerator
                        If paraTy IsNot Nothing Then
                            While paraTy.MoveNext
                                Dim TempParameter As Autodesk.Revit.DB.Parameter = paraTy.Current

                                If TempParameter.Definition.Name = tempDef.Name Then
                                    Try
                                        Dim Temp As ParameterInfo = SetParamInfoFromProjectParam(TempParameter, "Type")
                                        CurrentParameterList.Add(Temp)
                                    Catch ex As Exception
                                        Dim somevar As String
                                        somevar = TempParameter.Definition.Name
                                    End Try
                                End If
                            End While
                        End If
                    Catch ex As Exception
                    End Try
                End While
                ' Values were already copied into ParameterInfo strings, so rolling back removes
                ' the wall and the rebinding without losing results.
                tempTransaction.RollBack()
                uidoc1.Selection.Elements = CurrentSet
            End If
        Catch ex As Exception
            ' On any error the list keeps whatever was gathered before the failure.
            If tempTransaction IsNot Nothing AndAlso tempTransaction.GetStatus() = TransactionStatus.Started Then
                tempTransaction.RollBack()
                If CurrentSet IsNot Nothing Then MyUIDoc.Selection.Elements = CurrentSet
            End If
            MsgBox(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Builds a ParameterInfo from a family parameter. The group enum name is mapped to a display
    ''' label, and the current value is read only when the parameter has no formula.
    ''' </summary>
    Private Function SetParamInfoFromFamilyParam(ByVal currentParam As Autodesk.Revit.DB.FamilyParameter) As ParameterInfo
        Dim paramStruct As ParameterInfo
        Try
            ' When reading GUID throws, the entry is marked "<Not Shared>" and processing goes on.
            paramStruct.GUID = currentParam.GUID.ToString
        Catch ex As Exception
            paramStruct.GUID = "<Not Shared>"
        End Try

        paramStruct.DataType = currentParam.Definition.ParameterType.ToString

        paramStruct.GroupName = ""
        paramStruct.GroupNumber = ""
        Dim GroupUnderName As String
        ' Group mapping: INVALID becomes OTHER, PG_AELECTRICAL becomes ELECTRICAL, PG_GEOMETRY
        ' becomes DIMENSIONS, and anything else loses its "PG_" text, so PG_IDENTITY_DATA becomes
        ' IDENTITY_DATA. The tests are case-insensitive, but Replace is case-sensitive.
        GroupUnderName = currentParam.Definition.ParameterGroup.ToString
        If GroupUnderName.ToUpper = "INVALID" Then
            GroupUnderName = "OTHER"
        ElseIf GroupUnderName.ToUpper = "PG_AELECTRICAL" Then
            GroupUnderName = "ELECTRICAL"
        ElseIf GroupUnderName.ToUpper = "PG_GEOMETRY" Then
            GroupUnderName = "DIMENSIONS"
        Else
            GroupUnderName = GroupUnderName.Replace("PG_", "")
        End If

        paramStruct.GroupUnder = GroupUnderName
        If currentParam.IsInstance Then
            paramStruct.InstanceOrType = "Instance"
        Else
            paramStruct.InstanceOrType = "Type"
        End If
        paramStruct.Name = currentParam.Definition.Name
        paramStruct.Source = MyDoc.Title
        paramStruct.TemplateName = ""
        paramStruct.Visible = "1"
        paramStruct.MapToElecConnector = "0"             ' Keep set at 0
        paramStruct.Data = ""
        paramStruct.Formula = currentParam.Formula

        ' In VB, Nothing = "" is True, so a parameter whose Formula is Nothing also counts as
        ' formula-free and gets its value read.
        If paramStruct.Formula = "" Then
            paramStruct.Data = ReturnFamilyParameterValue(currentParam, MyDoc)
        End If
        paramStruct.SortOrder = ""
        Return paramStruct
    End Function

    ''' <summary>
    ''' Builds a ParameterInfo from a project parameter found on the temporary wall, using the
    ''' caller's "Instance" or "Type" label. Data and Formula are left empty. Any exception here,
    ''' such as from reading GUID, reaches the caller's Try, which drops that parameter.
    ''' </summary>
    Private Function SetParamInfoFromProjectParam(ByVal currentParam As Autodesk.Revit.DB.Parameter, ByVal TypeOrInstanceString As String) As ParameterInfo
        Dim paramStruct As ParameterInfo
        paramStruct.GUID = currentParam.GUID.ToString
        paramStruct.DataType = currentParam.Definition.ParameterType.ToString
        paramStruct.GroupName = ""
        paramStruct.GroupNumber = ""
        Dim GroupUnderName As String
        GroupUnderName = currentParam.Definition.ParameterGroup.ToString
        If GroupUnderName.ToUpper = "INVALID" Then
            GroupUnderName = "OTHER"
        ElseIf GroupUnderName.ToUpper = "PG_AELECTRICAL" Then
            GroupUnderName = "ELECTRICAL"
        ElseIf GroupUnderName.ToUpper = "PG_GEOMETRY" Then
            GroupUnderName = "DIMENSIONS"
        Else
            GroupUnderName = GroupUnderName.Replace("PG_", "")
        End If

        paramStruct.GroupUnder = GroupUnderName
        paramStruct.InstanceOrType = TypeOrInstanceString
        paramStruct.Name = currentParam.Definition.Name
        paramStruct.Source = MyDoc.Title
        paramStruct.TemplateName = ""
        paramStruct.Visible = "1"
        paramStruct.MapToElecConnector = "0"             ' Keep set at 0
        paramStruct.Data = ""
        paramStruct.Formula = ""
        paramStruct.SortOrder = ""
        Return paramStruct
    End Function
    ''' <summary>
    ''' Returns the element instances of one built-in category. The inverted class filter (True)
    ''' leaves out ElementType objects, so for OST_Levels it yields Level elements, not types.
    ''' </summary>
    Public Function GetElementSetFromCategory(ByVal CategoryToFilter As BuiltInCategory, ByVal MyDoc As Document) As ElementSet
        Dim MySet As ElementSet
        MySet = New ElementSet
        MySet.Clear()

        Dim collector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
        Dim categoryFilter As ElementCategoryFilter = New ElementCategoryFilter(CategoryToFilter)
        Dim familySymFilter As ElementClassFilter = New ElementClassFilter(GetType(ElementType), True)

        Dim multiCatFilter As LogicalAndFilter = New LogicalAndFilter(categoryFilter, familySymFilter)

        Dim collectorSet As ICollection(Of Element) = collector.WherePasses(multiCatFilter).ToElements()
        Dim OoO As Element
        For Each OoO In collectorSet
            ' A second check that each element's category Id equals the requested built-in
            ' category's integer value before it goes into the set.
            If OoO.Category.Id.IntegerValue = CategoryToFilter Then
                MySet.Insert(OoO)
            End If
        Next

        Return MySet
    End Function
#End Region
    '----------------------------------------------------------------------------------------
    '----------------------------------------------------------------------------------------

    Private Sub SPFileRadioButton_CheckedChanged(sender As Object, e As System.EventArgs) Handles SPFileRadioButton.CheckedChanged
        'get SP param info into a list in memory...
        'retrieve sp file list from memory...
        If SPFileRadioButton.Checked = True Then
            ' Runs only when this button becomes checked; unchecking does nothing here.
            RefreshVisibilityFromRadionSelection()

            ' A path already in the box is reloaded. Otherwise the list is cleared and the box is
            ' filled with Revit's current shared parameter path in lower case, without loading it.
            If SPFilePathBox.Text <> "" Then
                GetCurrentParameterListFromSPFile(SPFilePathBox.Text)
                FillListFromCurrentParameterList()
            Else
                CurrentParameterList.Clear()
                NoFoundParametersLabel.Visible = False
                SPFilePathBox.Text = MyDoc.Application.SharedParametersFilename.ToLower()

                FillListFromCurrentParameterList()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reads every group and definition of a shared parameter file into CurrentParameterList.
    ''' OpenSharedParameterFile only reads whatever file Revit is set to, so the setting is pointed
    ''' at SPFileName and put back on each exit: after a missing file, after success, and after a
    ''' swallowed error.
    ''' </summary>
    Private Sub GetCurrentParameterListFromSPFile(ByVal SPFileName As String)
        Dim myApplication As Autodesk.Revit.UI.UIApplication = MyApp

        Dim currentAppSPFile As String
        currentAppSPFile = myApplication.Application.SharedParametersFilename
        ' The path is switched before the existence check, which is why the missing-file branch
        ' restores it too.
        myApplication.Application.SharedParametersFilename = SPFileName

        If System.IO.File.Exists(SPFileName) = False Then
            myApplication.Application.SharedParametersFilename = currentAppSPFile
            MsgBox("Cannot locate shared parameter file at: " & SPFileName)
            Exit Sub
        End If

        Try
            ' Errors in this block are swallowed. If one occurs before the Clear below, the list
            ' keeps its previous contents.
            Dim defFile As Autodesk.Revit.DB.DefinitionFile = myApplication.Application.OpenSharedParameterFile()
            Dim defGroup As Autodesk.Revit.DB.DefinitionGroup
            Dim defItem As Autodesk.Revit.DB.ExternalDefinition
            Dim CurrentParam As ParameterInfo
            CurrentParameterList.Clear()
            NoFoundParametersLabel.Visible = False

            For Each defGroup In defFile.Groups
                For Each defItem In defGroup.Definitions
                    ' A shared file holds no binding, so every entry is "Instance". GroupName
                    ' takes the file's group and GroupNumber the enum name of the definition's
                    ' ParameterGroup.
                    CurrentParam.GUID = defItem.GUID.ToString
                    CurrentParam.DataType = defItem.ParameterType.ToString
                    CurrentParam.GroupName = defGroup.Name
                    CurrentParam.GroupNumber = defItem.ParameterGroup.ToString
                    CurrentParam.GroupUnder = ""
                    CurrentParam.InstanceOrType = "Instance"
                    CurrentParam.Name = defItem.Name
                    CurrentParam.Source = SPFileName
                    CurrentParam.TemplateName = ""
                    ' The definition's Visible flag is stored as "1" or "0".
                    If defItem.Visible = True Then
                        CurrentParam.Visible = "1"
                    Else
                        CurrentParam.Visible = "0"
                    End If

                    CurrentParam.MapToElecConnector = "0"             ' Keep set at 0
                    CurrentParam.Data = ""
                    CurrentParam.Formula = ""
                    CurrentParam.SortOrder = ""
                    CurrentParameterList.Add(CurrentParam)
                Next
            Next

        Catch ex As Exception
        End Try
        myApplication.Application.SharedParametersFilename = currentAppSPFile
    End Sub
    Private Sub SPBrowseButton_Click(sender As System.Object, e As System.EventArgs) Handles SPBrowseButton.Click

        Dim ComboString As String

        ' CreateDirectory does nothing when the folder already exists, so the dialog's fallback
        ' folder is always there.
        My.Computer.FileSystem.CreateDirectory(RFToolsFilesPath)
        If SPFilePathBox.Text <> "" Then
            Dim FInfo As New IO.FileInfo(SPFilePathBox.Text)
            ComboString = FInfo.DirectoryName
        Else
            ComboString = RFToolsFilesPath
        End If
        Dim diaOpen As New OpenFileDialog
        Dim DiaReturn As DialogResult
        diaOpen.InitialDirectory = ComboString 'Linked File Path
        ' make a file type filter for the dialog
        diaOpen.Filter = "Text|*.txt|All files (*.*)|*.*"
        DiaReturn = diaOpen.ShowDialog()

        If DiaReturn <> Windows.Forms.DialogResult.OK Then Exit Sub
        Try
            ' Handlers that check DoneInitializing ignore the Text change made here.
            DoneInitializing = False
            SPFilePathBox.Text = diaOpen.FileName
            DoneInitializing = True

            ' The session list compares case-sensitively and the combo box check ignores case. For
            ' example, "C:\a.txt" and "c:\A.TXT" give two session entries but one combo item.
            If SPFilesListFromCurrentSession.Contains(diaOpen.FileName) = False Then
                SPFilesListFromCurrentSession.Add(diaOpen.FileName)
            End If
            Dim weFoundIt As Boolean
            weFoundIt = False
            For Each item In SPFilePathBox.Items
                Dim itemString As String
                itemString = CStr(item)
                If itemString.ToLower = diaOpen.FileName.ToLower Then
                    weFoundIt = True
                    Exit For
                End If
            Next
            If weFoundIt = False Then
                SPFilePathBox.Items.Add(diaOpen.FileName)
            End If

            ' Reads from the box text, which now holds the chosen file.
            GetCurrentParameterListFromSPFile(SPFilePathBox.Text)
            FillListFromCurrentParameterList()
        Catch ex As Exception
            ' ex.ToString puts the full exception, stack trace included, in the message.
            MsgBox("Cannot load File: " + diaOpen.FileName + vbCrLf + "Error: " + ex.ToString)
        End Try


    End Sub

    ''' <summary>
    ''' Probes for a lock by opening the file read/write with FileShare.None. Any IOException,
    ''' including a missing file, gives True. Other exception types are not caught and reach the
    ''' caller.
    ''' </summary>
    Protected Overridable Function IsFileLocked(ByVal [file] As System.IO.FileInfo) As Boolean
        Dim stream As System.IO.FileStream = Nothing

        Try
            stream = [file].Open(IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None)
        Catch ex As IO.IOException
            'the file is unavailable because it is:
            'still being written to
            'or being processed by another thread
            'or does not exist (has already been processed)
            Return True
        Finally
            ' The Finally closes the probe stream so the check itself never leaves the file held.
            If stream IsNot Nothing Then stream.Close()
        End Try
        'file is not locked
        Return False
    End Function

    ''' <summary>
    ''' Opens a workbook in Excel and picks a worksheet. A locked file is taken to be open already,
    ''' so BindToMoniker attaches to that workbook and takes its Application through Parent.
    ''' Otherwise a new Excel instance opens it, and either failure falls back to a new instance. It
    ''' then activates the workbook, retrying on user request, and chooses "Sheet1" or else the
    ''' first sheet.
    ''' </summary>
    Private Sub InitializeExcel(ByVal strXlsFile As String, ByVal VisibleMode As Boolean)
        '####################################################################
        '# Initialize Excel Application, open the file, and return workbook,
        '# and worksheet.
        '####################################################################
        '# Specify the file name and path of the Excel worksheet.
        '# Create instance of excel and open the workbook then the worksheet
        If System.IO.File.Exists(strXlsFile) Then
            Dim FInfo As New IO.FileInfo(strXlsFile)


            Dim fileLocked As Boolean
            Try
                mExcelApplication = Nothing
                fileLocked = IsFileLocked(FInfo)
                If fileLocked = True Then
                    mExcelWorkbook = CType(Marshal.BindToMoniker(strXlsFile), Excel.Workbook)
                    mExcelApplication = mExcelWorkbook.Parent
                Else
                    mExcelApplication = New Excel.Application
                    mExcelWorkbook = mExcelApplication.Workbooks.Open(strXlsFile)
                End If
            Catch ex As Exception
                'TempFix for sharepoint link locked excel doc.
                If fileLocked = False AndAlso mExcelApplication IsNot Nothing Then mExcelApplication.Quit()
                mExcelApplication = New Excel.Application
                mExcelWorkbook = mExcelApplication.Workbooks.Open(strXlsFile)
            End Try
        Else
            ' When the file is missing, the Excel fields keep their earlier values.
            MsgBox("Could not locate file: " & strXlsFile, , "Missing File")
            Exit Sub
        End If

        '# Specify name of the sheet to show.
        Dim TempExcelWorksheet As Excel.Worksheet

TryToAccessExcelAgain:

        Try
            mExcelWorkbook.Activate()
            ' Excel itself is always made visible; VisibleMode only sets the workbook's first
            ' window, and a failure there is ignored.
            mExcelApplication.Visible = True
            Try
                mExcelWorkbook.Windows(1).Visible = VisibleMode
            Catch ex As Exception

            End Try

            ' ScreenUpdating is still off when this method returns.
            mExcelApplication.ScreenUpdating = False
        Catch ex As System.Exception
            Dim mbReply As DialogResult = MessageBox.Show("Unable to communicate with Excel worksheet." & _
                                                          "  Verify that any Excel dialog boxes are closed or manually open the excel " & _
                                                          "file then click OK to continue." & _
                                                          vbCrLf & vbCrLf & "Error result: " & ex.Message, "Excel Not Ready", _
                                                          MessageBoxButtons.OKCancel, MessageBoxIcon.Question, _
                                                          MessageBoxDefaultButton.Button1)
            If mbReply = System.Windows.Forms.DialogResult.OK Then
                ' OK repeats the whole activation block, so the prompt recurs until Excel responds
                ' or the user cancels.
                GoTo TryToAccessExcelAgain
            Else
                mExcelWorksheet = Nothing
                Exit Sub
            End If
        End Try

        mExcelWorksheet = Nothing
        ' The loop does not exit on a match, but sheet names are unique within a workbook, so at
        ' most one sheet matches.
        For Each TempExcelWorksheet In mExcelWorkbook.Worksheets
            If TempExcelWorksheet.Name = "Sheet1" Then
                mExcelWorksheet = TempExcelWorksheet
            End If
        Next
        If mExcelWorksheet Is Nothing Then
            ' Falls back to the first worksheet in the collection and returns straight away.
            For Each TempExcelWorksheet In mExcelWorkbook.Worksheets
                mExcelWorksheet = TempExcelWorksheet
                Exit Sub
            Next
        End If

    End Sub
    Private Sub ScheduleTemplatesRadioButton_CheckedChanged(sender As Object, e As System.EventArgs) Handles ScheduleTemplatesRadioButton.CheckedChanged
        ' Ignored until initialization has finished, so loading the form does not trigger a
        ' template read.
        If DoneInitializing = False Then Exit Sub

        If ScheduleTemplatesRadioButton.Checked = True Then
            RefreshVisibilityFromRadionSelection()

            ' Templates are reread only when the configured path differs from the last one read.
            ' The "xlsx" test ignores case and has no dot, so "x.XLSX" goes to the Excel
            ' reader.
            If LastReadTemplateFile <> MyTemplatesFilePath Then
                If MyTemplatesFilePath.EndsWith("xlsx", StringComparison.OrdinalIgnoreCase) Then
                    ReadExcelTemplateToArray()
                Else
                    ReadTextTemplateToArray()
                End If

            Else
                ' With templates already loaded, the selection is set again, or the first item is
                ' selected when nothing is.
                If ScheduleTypeListBox.Items.Count > 0 Then
                    If ScheduleTypeListBox.SelectedIndex >= 0 Then
                        ScheduleTypeListBox.SetSelected(ScheduleTypeListBox.SelectedIndex, True)
                    Else
                        ScheduleTypeListBox.SetSelected(0, True)

                    End If
                End If
            End If
        End If
    End Sub
End Class
