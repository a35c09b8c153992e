Imports System.IO
Imports System.Text.RegularExpressions
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Elements
Imports Autodesk.Revit.DB.Symbol
Imports Autodesk.Revit.UI
Imports Microsoft.Office.Interop

Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole import. It picks a workbook, reads it into the fields, chooses the
    ''' elements, matches each element against the rows, and writes each matching row's values.
    ''' Parameters can be created on demand when a write reports a missing parameter. Everything
    ''' happens inside one transaction, which is committed at the end or rolled back on cancel,
    ''' and the distinct failures are listed afterwards.
    ''' </summary>
    Private Sub WriteParamFromXLButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WriteParamFromXLButton.Click
        Dim MyFileToOpen As String

        If MyDoc.GetWorksharingCentralModelPath Is Nothing = False Then
            MyFileToOpen = Autodesk.Revit.DB.ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath)
        End If

        If MyFileToOpen = Nothing Then
            MyFileToOpen = MyDoc.PathName
        End If

        Dim fd As OpenFileDialog = New OpenFileDialog()
        Dim initialPath As String
        Dim mydocs As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim directory As String = mydocs + "\RFTools Files\"
        ' Makes sure the dialog's initial folder exists. CreateDirectory does nothing when the
        ' folder is already there.
        My.Computer.FileSystem.CreateDirectory(directory)
        initialPath = directory
        fd.FileName = "XLParameterWriterData.xlsx"
        fd.InitialDirectory = initialPath
        fd.Filter = "Excel files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*"
        Dim MyDialogResult As DialogResult
        MyDialogResult = fd.ShowDialog()
        If (MyDialogResult = DialogResult.OK) Then
            MyFilePath = fd.FileName

            Dim MyName As String = ""
            Dim el As Element
            Dim i As Integer
            Dim t As Transaction
            Dim typeString As String = ""
            Dim FamilyString As String = ""
            Dim st As String = ""
            ' Holds the distinct write messages plus one line per element and row that threw.
            ' ErrorIndex is the count of filled slots.
            Dim ErrorList(10000) As String
            Dim ErrorIndex As Integer = 0
            Dim extraParamsCreated() As String
            Dim paramsToCreate() As String


            ' Opened before Excel is read, so every parameter write and every new binding
            ' falls into one undoable unit. The same unit is rolled back whole on an Excel
            ' failure or a cancel.
            t = New Transaction(MyDoc, "Parameter Xfmr")
            t.Start()

            ExcelCancelButton.Visible = True
            HasCancelled = False

            ' Opens the chosen workbook minimised and sets mExcelApplication, mExcelWorkbook
            ' and mExcelWorksheet for the steps below.
            Call InitializeExcel(MyFilePath, True, Excel.XlWindowState.xlMinimized)

            If mExcelWorksheet Is Nothing Then
                MsgBox("Process Cancelled.", , "Excel Initialization Failed")
                t.RollBack()
                Exit Sub
            End If

            FinishedLabel.Visible = True
            FinishedLabel.Text = "Please Wait...Analyzing Excel Spreadsheet"

            ' Fills ParameterNameToMatch1/2, ParameterNamesToWrite and AllParametersFromExcel.
            ' The True argument makes it read the data rows as well as the headers.
            Call ReadXLToArray(True)

            FinishedLabel.Visible = False
            FinishedLabel.Text = "Finished!"
            ProgressBar1.Visible = True


            ' Excel interop property sets can throw, for example when Excel is busy. These
            ' cosmetic settings are wrapped so a failure does not stop the import.
            Try
                mExcelApplication.ScreenUpdating = True
            Catch ex As Exception
            End Try

            Try
                mExcelWorkbook.Save()
            Catch ex As Exception
            End Try

            Try
                mExcelApplication.WindowState = Excel.XlWindowState.xlMinimized
            Catch ex As Exception
            End Try

            ' Brings this form back to the front after the Excel window was shown.
            Activate()

            ' paramsToCreate stays Nothing when the box is unchecked. In that case no missing
            ' parameter is ever created, and writes that hit one move on to the next column.
            If EnableParamCreateCheckBox.Checked = True Then
                Dim myParamCreate As New ParameterToCreateSelector(ParameterNamesToWrite)
                myParamCreate.ShowDialog()
                paramsToCreate = myParamCreate.NamesToCreate
            End If


            ProgressBar1.Value = 0
            Me.Refresh()
            Dim paramNotFoundCount As Integer = 0

            Try

                Dim FilteredElementCollector2 As FilteredElementCollector = New FilteredElementCollector(MyDoc)
                Dim ecf As New ElementCategoryFilter(BuiltInCategory.OST_Sheets)
                Dim ecf2 As New ElementClassFilter(GetType(ElementType), True)
                Dim lef As New LogicalAndFilter(ecf, ecf2)
                ' Collects the sheet-category element types into GlobalSheetElementResult at
                ' the start of each pass.
                GlobalSheetElementResult = FilteredElementCollector2.WherePasses(lef).ToElements

                Dim FinalElementSet As New ElementSet

                ' Chooses the elements to visit. There are three sources: ids listed in column
                ' A, ids listed in column B, or every non-type element when neither key is
                ' "ELEMENTID". With the box unchecked, the preset ElementsToModify is used
                ' instead.
                If ImportDataNotInFilterCheckBox.Checked = True Then
                    If UCase(ParameterNameToMatch1) = "ELEMENTID" Then
                        ' A Nothing Value1ToMatch in entry 0 is the "no rows" marker set by
                        ' ReadXLToArray.
                        If AllParametersFromExcel(0).Value1ToMatch Is Nothing = False Then
                            Dim iCount As Integer
                            For iCount = 0 To AllParametersFromExcel.Length - 1
                                ' A column B value such as "<C:\p\Model.rvt>" loses its first
                                ' and last characters, leaving "C:\p\Model.rvt". Rows whose
                                ' extracted file name differs from the current model's are
                                ' skipped, so one sheet can carry ids for several models.
                                If AllParametersFromExcel(iCount).Value2ToMatch.StartsWith("<") Then
                                    Dim myFileString As String = AllParametersFromExcel(iCount).Value2ToMatch.Substring(1, AllParametersFromExcel(iCount).Value2ToMatch.Length - 2)
                                    Dim fname1 As String = ExtractFilename(MyFileToOpen)
                                    Dim fname2 As String = ExtractFilename(myFileString)
                                    If fname1 <> fname2 Then
                                        Continue For
                                    End If
                                End If
                                ' CInt converts the id text. A non-numeric cell throws, and
                                ' the outer Catch reports it, which ends the whole pass.
                                Dim MyElementID As New ElementId(CInt(AllParametersFromExcel(iCount).Value1ToMatch))
                                Dim MyElement As Element = MyDoc.GetElement(MyElementID)
                                If MyElement Is Nothing = False Then
                                    FinalElementSet.Insert(MyElement)
                                End If
                            Next
                        Else
                            MsgBox("Excel file does not contain data to be imported.", , "Missing_Data")
                        End If
                    ElseIf UCase(ParameterNameToMatch2) = "ELEMENTID" Then

                        If AllParametersFromExcel(0).Value1ToMatch Is Nothing = False Then
                            Dim iCount As Integer
                            For iCount = 0 To AllParametersFromExcel.Length - 1
                                Dim MyElementID As New ElementId(CInt(AllParametersFromExcel(iCount).Value2ToMatch))
                                Dim MyElement As Element = MyDoc.GetElement(MyElementID)
                                If MyElement Is Nothing = False Then
                                    FinalElementSet.Insert(MyElement)
                                End If
                            Next
                        End If
                    Else
                        ' Neither key is an id, so every non-type element is a candidate and
                        ' matching is left to the row loop below.
                        Dim FilteredElementCollector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
                        Dim ElementCol2 As ICollection(Of Element) = FilteredElementCollector.WhereElementIsNotElementType.ToElements
                        For Each el2 In ElementCol2
                            FinalElementSet.Insert(el2)
                        Next
                    End If
                Else
                    FinalElementSet = ElementsToModify
                End If

                ' One progress step per visited element.
                ProgressBar1.Maximum = FinalElementSet.Size

                For Each el In FinalElementSet
                    ' Exit Try leaves both loops at once. The rollback happens after the Try,
                    ' where HasCancelled is checked again.
                    If HasCancelled = True Then
                        Exit Try
                    End If
                    ' Kept for the outer Catch message, so a fatal error names the element
                    ' being processed.
                    MyName = el.Name
                    ProgressBar1.Value += 1
                    ' Repaints and pumps messages every 10 elements. This keeps the form
                    ' responsive and lets a Cancel click set HasCancelled during the loop.
                    If ProgressBar1.Value Mod 10 = 0 Then
                        Me.Refresh()
                        System.Windows.Forms.Application.DoEvents()
                    End If

                    ' Type and family text are only used to build the line logged when a row
                    ' throws for this element.
                    typeString = GetTypeStringFromElement(el, MyDoc)

                    FamilyString = GetFamilyStringFromElement(el, MyDoc)

                    ' Repeats the empty-sheet check for the case where the element set came
                    ' from ElementsToModify. It triggers on the first element and ends the
                    ' pass.
                    If AllParametersFromExcel(0).Value1ToMatch Is Nothing = True Then
                        MsgBox("Excel file does not contain data to be imported.", , "Missing Data")
                        Exit Try
                    End If

                    ' Scans the rows in sheet order. Only the first row that matches the
                    ' element is written, because of the Exit For after the writes.
                    For i = 0 To AllParametersFromExcel.Length - 1
                        Try
                            Dim myParVal1 As String

                            ' The element's key value is recomputed for every row, in the same
                            ' form the sheet holds: the integer id as text, or the parameter
                            ' value looked up by name.
                            If UCase(ParameterNameToMatch1) = "ELEMENTID" Then
                                myParVal1 = el.Id.IntegerValue.ToString
                            Else
                                myParVal1 = GetParameterValuebyName(el, ParameterNameToMatch1, MyDoc, "Either", False)
                            End If

                            Dim myParVal2 As String
                            ' The second key only takes part when B5 names a parameter.
                            ' Otherwise myParVal2 stays empty and the second comparison is
                            ' short-circuited by the ParameterNameToMatch2 = "" test below.
                            If ParameterNameToMatch2 <> "" Then
                                If UCase(ParameterNameToMatch2) = "ELEMENTID" Then
                                    myParVal2 = el.Id.IntegerValue.ToString
                                Else
                                    myParVal2 = GetParameterValuebyName(el, ParameterNameToMatch2, MyDoc, "Either", False)
                                End If
                            Else
                                myParVal2 = ""
                            End If

                            If AllParametersFromExcel(i).Value2ToMatch.StartsWith("<") Then
                                Dim myFileString As String = AllParametersFromExcel(i).Value2ToMatch.Substring(1, AllParametersFromExcel(i).Value2ToMatch.Length - 2)
                                Dim fname1 As String = ExtractFilename(MyFileToOpen)
                                Dim fname2 As String = ExtractFilename(myFileString)
                                If fname1 <> fname2 Then
                                    Continue For
                                End If
                            End If

                            ' Comparison ignores case. For example, a sheet "w-101" matches an
                            ' element value "W-101". With a second key, both columns must
                            ' match; with none, only column A must.
                            If UCase(AllParametersFromExcel(i).Value1ToMatch) = UCase(myParVal1) And (ParameterNameToMatch2 = "" Or UCase(AllParametersFromExcel(i).Value2ToMatch) = UCase(myParVal2)) Then
                                Dim ww As Boolean = True
                                Dim ik As Integer = 0
                                Dim ParValue As String

                                ' ik walks the write columns. ParValue is the ik-th
                                ' tab-separated field, so a row "10<tab>Red<tab>" gives "10"
                                ' for column C and "Red" for column D.
                                For ik = 0 To ParameterNamesToWrite.Length - 1

                                    ParValue = GetSpecificValueFromString(AllParametersFromExcel(i).ValuesToWrite, ik)
                                    ' Retry loop. A write that reports the not-found message
                                    ' may bind a new parameter and then loop back to write
                                    ' again. Any other result, including success, leaves the
                                    ' loop.
                                    Dim bindTried As Boolean = False
                                    Do
                                        st = WriteElementParameters(el, "Both", ww, ParameterNamesToWrite(ik), ParValue, t, MyDoc)

                                        If st <> "Parameter matching criteria could not be found on one or more elements." Then
                                            Exit Do
                                        End If

                                        If bindTried = True Then
                                            Exit Do
                                        End If
                                        bindTried = True

                                        Dim n As String = ParameterNamesToWrite(ik)
                                        Dim NameOK As Boolean = False

                                        ' With no creation list, NameOK stays False, and the
                                        ' Continue For below moves to the next column without
                                        ' logging this column's message.
                                        If paramsToCreate Is Nothing = True Then

                                        Else
                                            For Each ln In paramsToCreate
                                                If ln = n Then
                                                    NameOK = True
                                                End If
                                            Next
                                        End If

                                        If NameOK = True Then
                                            Dim app As Autodesk.Revit.ApplicationServices.Application = MyDoc.Application

                                            Dim cat As Category = el.Category

                                            ' The user's shared-parameter file is remembered and
                                            ' swapped for an empty temp file. The new definition
                                            ' is therefore created in a throwaway file, and the
                                            ' user's file is restored and the temp deleted right
                                            ' after binding. The binding kept in the document
                                            ' carries the definition.
                                            Dim currentSharedParamFileName As String = app.SharedParametersFilename

                                            Dim tempBase As String = Path.GetTempFileName()
                                            Dim tempNew As String = tempBase + ".txt"
                                            Using File.Create(tempNew)
                                            End Using

                                            app.SharedParametersFilename = tempNew

                                            Dim paramType As Autodesk.Revit.DB.ParameterType = Autodesk.Revit.DB.ParameterType.Text

                                            Dim writeable As Boolean

                                            ' Binds a text, visible, instance parameter named n
                                            ' to the category of the element that lacked it.
                                            ' Categories already bound to a same-named parameter
                                            ' are kept.
                                            writeable = BindSharedParam(MyDoc, cat, n, "GARRILOR Params Group", paramType, True, True)

                                            app.SharedParametersFilename = currentSharedParamFileName

                                            System.IO.File.Delete(tempNew)
                                            System.IO.File.Delete(tempBase)

                                            ' On success, st is cleared and the Do loop retries
                                            ' the write. A name already in extraParamsCreated is
                                            ' not added twice; Continue Do goes straight to the
                                            ' retry.
                                            If writeable = True Then
                                                st = ""
                                                If extraParamsCreated Is Nothing = False Then
                                                    If Array.IndexOf(extraParamsCreated, n) > -1 Then


                                                        Continue Do
                                                    End If
                                                End If
                                                ' Grows the list by one slot per new name.
                                                ' paramNotFoundCount always equals the list's
                                                ' length.
                                                ReDim Preserve extraParamsCreated(paramNotFoundCount)
                                                extraParamsCreated(paramNotFoundCount) = n
                                                paramNotFoundCount = paramNotFoundCount + 1
                                            Else
                                                ' Binding failed, so this column is abandoned
                                                ' without logging and the next column is tried.
                                                Continue For
                                            End If

                                        Else
                                            Continue For
                                        End If
                                    Loop

                                    ' Each distinct message is stored once. For example, the
                                    ' same failure on 500 elements yields a single entry. The
                                    ' scan includes slot ErrorIndex, which is still empty at
                                    ' that point.
                                    If st <> "" Then
                                        Dim StartOK As Boolean = False
                                        If ErrorIndex > 0 Then
                                            Dim MyLCount As Integer
                                            For MyLCount = 0 To ErrorIndex
                                                If ErrorList(MyLCount) = st Then
                                                    StartOK = True
                                                End If
                                            Next
                                        End If
                                        If StartOK = False Then
                                            ErrorList(ErrorIndex) = st
                                            ErrorIndex = ErrorIndex + 1
                                        End If
                                    End If

                                Next
                                ' Stops the row scan after the first matching row, so later
                                ' duplicate rows for the same element are ignored.
                                Exit For
                            End If
                        Catch ex As Exception
                            Try
                                ' Example line: "ElementID: 123 Family: F Type: T".
                                st = "ElementID: " & (el.Id.IntegerValue).ToString & " Family: " & FamilyString & " Type: " & typeString
                                ErrorList(ErrorIndex) = st
                                ErrorIndex = ErrorIndex + 1
                            Catch
                            End Try
                        End Try
                    Next

                Next

            Catch ex As Exception
                ' Reached when something outside the per-row Try throws. The element loop
                ' stops there, but the transaction below is still committed unless cancelled,
                ' keeping the writes done so far.
                MsgBox("Failed to write parameters.  Failure on element: " & MyName & vbCrLf & "Error: " & ex.ToString)
            End Try

            ExcelCancelButton.Visible = False
            ProgressBar1.Visible = False
            ProgressBar1.Value = 0
            Me.Refresh()
            ' A cancel discards every write and binding from this pass. Otherwise all writes
            ' are committed, even when some rows failed.
            If HasCancelled = True Then
                MsgBox("User Cancelled.", , "User Cancelled")
                HasCancelled = False
                t.RollBack()
            Else
                t.Commit()
                FinishedLabel.Visible = True

                Try
                    If ErrorIndex > 0 Then
                        ' The SelectedCircuits dialog's list box is reused to show the
                        ' collected messages.
                        Dim SCDialog As New SelectedCircuits(RevitData)
                        For i = 0 To (ErrorIndex - 1)
                            SCDialog.CircuitsListBox.Items.Add(ErrorList(i))
                        Next
                        SCDialog.ShowDialog()
                    End If
                Catch ex As Exception
                    MsgBox("Unable to display list of errors.")
                End Try

                ' Lists the parameters bound during this pass in the order they were first
                ' created, for example "Mark2, Zone".
                If extraParamsCreated Is Nothing = False Then
                    Dim MyParamsString As String = ""
                    For Each ln In extraParamsCreated
                        If MyParamsString = "" Then
                            MyParamsString = ln
                        Else


                            MyParamsString = MyParamsString & ", " & ln
                        End If
                    Next

                    MsgBox("Finished writing parameters." & vbCrLf & vbCrLf & "The following parameters did not exist for one or more elements, so they were created as project shared parameters and filled in with the specified values:" & vbCrLf & MyParamsString, , "XL Parameter Writer")
                    ' Called only after parameters were created.
                    RefreshItemList()
                Else
                    MsgBox("Finished writing parameters.", , "XL Parameter Writer")
                End If


            End If
        End If
        ExcelCancelButton.Visible = False
        ProgressBar1.Visible = False
    End Sub


    ''' <summary>
    ''' Makes sure paramName is bound to cat in the document. It returns True when a binding of
    ''' the right type and kind already covers cat, or when a new or widened instance binding is
    ''' stored. It returns False on a data-type or binding-kind clash, or on any exception.
    ''' </summary>
    Public Shared Function BindSharedParam(ByVal doc As Autodesk.Revit.DB.Document, ByVal cat As Autodesk.Revit.DB.Category, paramName As String, grpName As String, paramType As Autodesk.Revit.DB.ParameterType, visible As Boolean, instanceBinding As Boolean) As Boolean
        Try
            Dim app As Autodesk.Revit.ApplicationServices.Application
            app = doc.Application

            ' Get a list of all our categories that will have the same bound parameter
            'NOTE: you have to use app.create to create the categoryset!
            Dim catset As Autodesk.Revit.DB.CategorySet = app.Create.NewCategorySet

            ' Test for existence of a parameter with the same name
            Dim currentParam As Autodesk.Revit.DB.Definition = Nothing
            ' Walks every existing binding and compares names without regard to case. A hit
            ' sets currentParam so its definition is reused instead of a new one being
            ' created.
            Dim iter As Autodesk.Revit.DB.DefinitionBindingMapIterator = doc.ParameterBindings.ForwardIterator

            While iter.MoveNext
                Dim name As Autodesk.Revit.DB.Definition = iter.Key
                Dim binding As Autodesk.Revit.DB.ElementBinding = iter.Current   ' may be TypeBinding or InstanceBinding

                If paramName.Equals(name.Name, StringComparison.CurrentCultureIgnoreCase) = True Then
                    currentParam = name
                    ' Already bound to this category. The call only succeeds if the existing
                    ' parameter has the same data type and the requested binding kind; nothing
                    ' is changed either way.
                    If binding.Categories().Contains(cat) Then
                        If paramType <> name.ParameterType Then
                            Return False
                        Else
                            If instanceBinding Then
                                If binding.GetType Is GetType(Autodesk.Revit.DB.InstanceBinding) Then
                                    ' The right parameter with the right binding is already in place.
                                    ' Nothing more to do here.
                                Else
                                    Return False
                                End If
                            Else
                                If binding.GetType Is GetType(Autodesk.Revit.DB.TypeBinding) Then
                                    ' The right parameter with the right binding is already in place.
                                    ' Nothing more to do here.
                                Else
                                    Return False
                                End If
                            End If

                            Return True
                        End If
                    Else
                        ' Bound under this name but to other categories. Those categories are
                        ' copied into catset so rebinding keeps them; for example, a
                        ' Walls-only binding asked for Doors becomes Walls plus Doors.
                        For Each c As Autodesk.Revit.DB.Category In binding.Categories
                            catset.Insert(c)
                        Next
                    End If
                End If
            End While

            ' Get or create the file, group, and definition
            Dim defFile As Autodesk.Revit.DB.DefinitionFile = GetOrCreateSharedParamsFile(app)
            ' The group and definition are read from the current shared-parameter file. During
            ' the write pass that is the temp file swapped in by the caller.
            Dim defGrp As Autodesk.Revit.DB.DefinitionGroup = GetOrCreateSharedParamsGroup(defFile, grpName)
            Dim def As Autodesk.Revit.DB.Definition
            ' A name already bound in the document keeps its existing definition, so the
            ' widened binding refers to the same parameter.
            If currentParam Is Nothing = True Then
                def = GetOrCreateSharedParamDefinition(defGrp, paramType, paramName, visible)
            Else
                def = currentParam
            End If

            ' So we can just insert our new category now to the collection
            catset.Insert(cat)

            ' Now we have the definition and the categories and we can create our binding
            Dim myBinding As Autodesk.Revit.DB.ElementBinding = Nothing
            ' Only instance binding is built. For the type-binding request, myBinding stays
            ' Nothing before the insert below.
            If instanceBinding Then
                myBinding = app.Create.NewInstanceBinding(catset)
            Else
                MsgBox("This program was not written to handle 'type parameter' binding")
            End If

            ' And last, insert it into the document
            If doc.ParameterBindings.Insert(def, myBinding) = True Then
                ' Insert returns False when the definition is already bound. ReInsert then
                ' replaces the binding with the widened category set.
                Return True
            Else
                If doc.ParameterBindings.ReInsert(def, myBinding) = True Then
                    Return True
                Else
                    Return False
                End If
            End If

        Catch ex As Exception
            ' Any API failure is reported to the caller as False, and the caller moves on to
            ' the next column.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the definition file Revit currently points to. When no file is set, it first
    ''' creates an empty one in My Documents and registers it. It returns Nothing after showing
    ''' a message if anything fails.
    ''' </summary>
    Public Shared Function GetOrCreateSharedParamsFile(ByVal app As Autodesk.Revit.ApplicationServices.Application) As Autodesk.Revit.DB.DefinitionFile
        Dim sharedParamsFilename As String = String.Empty
        Dim sharedParamsFile As Autodesk.Revit.DB.DefinitionFile
        Try
            sharedParamsFilename = app.SharedParametersFilename
            If String.Empty = sharedParamsFilename Then
                sharedParamsFilename = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\MyRevitSharedParams.txt"

                ' Creating and closing the writer leaves an empty file, truncating one that
                ' already exists at that path.
                Dim sw As StreamWriter = New StreamWriter(sharedParamsFilename)
                sw.Close()
                app.SharedParametersFilename = sharedParamsFilename
            End If

            sharedParamsFile = app.OpenSharedParameterFile()
        Catch ex As Exception
            MessageBox.Show("ERROR: Failed to get or create Shared Params File: " + ex.Message)
            Return Nothing
        End Try
        Return sharedParamsFile
    End Function

    ''' <summary>
    ''' Looks up the group by name and creates it when missing. It returns Nothing after showing
    ''' a message on failure.
    ''' </summary>
    Public Shared Function GetOrCreateSharedParamsGroup(ByVal defFile As Autodesk.Revit.DB.DefinitionFile, ByVal grpName As String) As Autodesk.Revit.DB.DefinitionGroup
        Try
            Dim group As Autodesk.Revit.DB.DefinitionGroup
            group = defFile.Groups.Item(grpName)
            If group Is Nothing Then
                group = defFile.Groups.Create(grpName)
            End If
            Return group

        Catch ex As Exception
            MessageBox.Show(String.Format("ERROR: Failed to get or create Shared Params Group: {0}", ex.Message))
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Looks up the definition by name and creates it when missing. An existing definition is
    ''' returned whatever its type, so parType and visible only apply to new ones.
    ''' </summary>
    Public Shared Function GetOrCreateSharedParamDefinition(ByVal defGrp As Autodesk.Revit.DB.DefinitionGroup, ByVal parType As Autodesk.Revit.DB.ParameterType, ByVal parName As String, ByVal visible As Boolean) As Autodesk.Revit.DB.Definition
        Try
            Dim def As Autodesk.Revit.DB.Definition
            def = defGrp.Definitions.Item(parName)
            If def Is Nothing Then
                def = defGrp.Definitions.Create(parName, parType, visible)
            End If
            Return def

        Catch ex As Exception
            MessageBox.Show(String.Format("ERROR: Failed to get or create Shared Params Definition: {0}", ex.Message))
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Splits a tab-joined row and returns the field at MyIndex. Because ReadXLToArray ends
    ''' every value with a tab, "10&lt;tab&gt;Red&lt;tab&gt;" splits into "10", "Red" and "", so
    ''' index 1 gives "Red".
    ''' </summary>
    Public Function GetSpecificValueFromString(ByVal StringToParse As String, ByVal MyIndex As Integer)
        Dim myval As String = ""
        Dim MyString As String = StringToParse
        Dim Values() As String = MyString.Split(vbTab)
        myval = Values(MyIndex)
        Return myval
    End Function

    ''' <summary>
    ''' Turns a 1-based column number into its letters, covering A through ZZ. For 3 it returns
    ''' "C". For 28, Int(27/26)=1 gives Chr(65)="A" and 27 Mod 26=1 gives Chr(66)="B", so the
    ''' result is "AB".
    ''' </summary>
    Public Function ColumnLetter(ByVal ColumnNumber As Integer) As String
        If ColumnNumber > 26 Then
            Return Chr(CInt(Int((ColumnNumber - 1) / 26) + 64)) & Chr(((ColumnNumber - 1) Mod 26) + 65)
        Else
            Return Chr(ColumnNumber + 64)
        End If
    End Function

    ''' <summary>
    ''' Reads the fixed sheet layout. Row 5 holds the headers: match keys in A5 and B5, and
    ''' parameter names from C5 until a blank cell. Data rows start at row 7 and continue until
    ''' column A is blank.
    ''' </summary>
    Private Sub ReadXLToArray(ByVal ReadAllParams As Boolean)
        Dim myPosition As Integer = 0
        Dim XLRowsProcessed As Integer = 0
        Dim FirstRow As Integer = 7

        '########## Read In Data To Match to Revit Parameter to check #########

        Try
            ParameterNameToMatch1 = ConvertToString(mExcelWorksheet.Range("A5").Value)
            ParameterNameToMatch2 = ConvertToString(mExcelWorksheet.Range("B5").Value)

            Dim ColumnCounter As Integer = 0
            ' Scans up to 1001 header cells. On the first blank, ColumnCounter equals the
            ' number of names read; for example, C5..E5 filled and F5 blank gives 3.
            For ColumnCounter = 0 To 1000
                Dim AlphaColumn As String
                ' Offset of 3, so counter 0 reads column C, the first parameter column.
                AlphaColumn = ColumnLetter(ColumnCounter + 3)
                If ConvertToString(mExcelWorksheet.Range(AlphaColumn & "5").Value) = "" Then
                    Exit For
                End If
                ReDim Preserve ParameterNamesToWrite(ColumnCounter)
                ParameterNamesToWrite(ColumnCounter) = ConvertToString(mExcelWorksheet.Range(AlphaColumn & "5").Value)
            Next

            If ReadAllParams = True Then
                ' Seeds entry 0 with Nothing keys so a sheet with no data rows still leaves
                ' the marker the caller tests.
                ReDim Preserve AllParametersFromExcel(myPosition)
                AllParametersFromExcel(myPosition).Value1ToMatch = Nothing
                AllParametersFromExcel(myPosition).Value2ToMatch = Nothing
                ' Stops at the first blank cell in column A. Rows below a gap are never read.
                Do Until ConvertToString(mExcelWorksheet.Range("A" & (myPosition + FirstRow)).Value) = ""
                    ' Pumps messages every 10 rows so a Cancel click can set HasCancelled
                    ' during a long read.
                    If myPosition Mod 10 = 0 Then
                        System.Windows.Forms.Application.DoEvents()
                    End If
                    If HasCancelled = True Then
                        Exit Do
                    End If
                    ReDim Preserve AllParametersFromExcel(myPosition)
                    AllParametersFromExcel(myPosition).Value1ToMatch = ConvertToString(mExcelWorksheet.Range("A" & (myPosition + FirstRow)).Value)
                    AllParametersFromExcel(myPosition).Value2ToMatch = ConvertToString(mExcelWorksheet.Range("B" & (myPosition + FirstRow)).Value)
                    AllParametersFromExcel(myPosition).ValuesToWrite = ""
                    Dim myi2 As Integer = 0
                    ' Joins the row's cells from column C onward, each followed by a tab. The
                    ' field order matches ParameterNamesToWrite.
                    For myi2 = 0 To ColumnCounter - 1
                        Dim myPos2 As String = ColumnLetter(myi2 + 3)
                        AllParametersFromExcel(myPosition).ValuesToWrite = AllParametersFromExcel(myPosition).ValuesToWrite & ConvertToString(mExcelWorksheet.Range(myPos2 & (myPosition + FirstRow)).Value) & vbTab
                    Next

                    myPosition = myPosition + 1
                Loop
            End If
        Catch ex As Exception
            ' Any read error is shown as a message. The fields keep whatever was read before
            ' the failure.
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Turns an Excel cell value into text. An empty cell (Nothing) becomes "", and other
    ''' values go through CType, so a numeric cell holding 101 gives "101".
    ''' </summary>
    Private Function ConvertToString(ByVal MyObject As Object) As String
        Dim ReturnString As String = ""
        If MyObject Is Nothing = True Then
            Return ReturnString
        End If
        Return CType(MyObject, String)
    End Function


End Class
