Imports System.IO
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI


Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Threading


Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    Private Sub TransferArrayBackgroundWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles TransferArrayBackgroundWorker.DoWork
        Dim WaitHandles As New List(Of System.Threading.WaitHandle)
        Dim ElemSets As New List(Of ElementSet)

        Dim MyTempNumberOfThreads As Integer
        ' Chunk size is the element count divided by the thread count, rounded up. For example, 23
        ' elements on 4 threads gives Ceiling(5.75) = 6.
        MyTempNumberOfThreads = CInt(Math.Ceiling(ElementsToModify.Size / NumberOfThreadsToUse))

        Dim i As Integer
        Dim my5set As Integer

        Dim myEl As Element

        Dim iy As Integer
        Dim AsyncResult As IAsyncResult
        Dim myElSet As ElementSet

        i = 0
        my5set = 0

        ' One empty set per thread is created first, so a thread with no elements still gets a set
        ' and still runs.
        For iy = 0 To NumberOfThreadsToUse - 1
            Dim NewElemSet As New ElementSet
            ElemSets.Add(NewElemSet)
        Next

        ' Fills the sets in order: my5set moves to the next set each time i reaches the next
        ' multiple of the chunk size. With size 6, elements 0–5 go to set 0, 6–11 to set 1, 12–17
        ' to set 2 and 18–22 to set 3. With 3 elements on 4 threads, the size is 1 and set 3 stays
        ' empty.
        For Each myEl In ElementsToModify
            If i >= MyTempNumberOfThreads + (my5set * MyTempNumberOfThreads) Then
                my5set = my5set + 1
            End If


            ElemSets(my5set).Insert(myEl)

            i = i + 1
        Next

        ' Must be reset before any worker starts, because the callbacks advance it as their blocks
        ' arrive.
        InsertIndex = 0

        For Each myElSet In ElemSets


            ' BeginInvoke runs each chunk on a thread-pool thread. The delegate itself is passed
            ' as the async state, so TransferElementSetIsDone can call EndInvoke on the same
            ' delegate.
            Dim caller As New TransferElementSetToParameterArrayDelegate(AddressOf TransferElementSetToParameterArray)
            AsyncResult = caller.BeginInvoke(myElSet, New AsyncCallback(AddressOf TransferElementSetIsDone), caller)

            ' Each call's wait handle is kept so the method can block until every chunk is done.
            WaitHandles.Add(AsyncResult.AsyncWaitHandle)

        Next


        ' Blocks this thread until every chunk's call has completed. WaitHandle.WaitAll accepts at
        ' most 64 handles, so NumberOfThreadsToUse cannot exceed 64 here.
        WaitHandle.WaitAll(WaitHandles.ToArray())

        Return
    End Sub


    Private Sub TransferArrayBackgroundWorker_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles TransferArrayBackgroundWorker.ProgressChanged

    End Sub


    Private Sub TransferArrayBackgroundWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles TransferArrayBackgroundWorker.RunWorkerCompleted
        ' MsgBox is modal, so CompletedAllThreads only becomes True after the user closes the
        ' message.
        MsgBox("All operations complete")
        CompletedAllThreads = True
    End Sub

    ''' <summary>
    ''' Completion callback, run on a pool thread once a chunk finishes. EndInvoke returns that
    ''' chunk's two-dimensional block, or rethrows an exception raised inside the worker.
    ''' </summary>
    Private Sub TransferElementSetIsDone(ByVal ar As IAsyncResult)
        Dim del As TransferElementSetToParameterArrayDelegate
        Dim RetVals(,) As Object

        del = CType(ar.AsyncState, TransferElementSetToParameterArrayDelegate)

        RetVals = del.EndInvoke(ar)


        ' Array.Copy treats a multidimensional array as one row-major sequence. A block of 6 rows
        ' by 5 columns therefore fills 30 consecutive slots from InsertIndex, which then advances
        ' by 30. The lock keeps two callbacks from taking the same range.
        SyncLock _lockObject ' SyncLock Keyword
            Array.Copy(RetVals, 0, MyTransferArray, InsertIndex, RetVals.Length)
            InsertIndex = InsertIndex + RetVals.Length
        End SyncLock
    End Sub


    ''' <summary>
    ''' Pushes ProgCurrent to the bar only when called on the bar's own thread; from any other
    ''' thread it does nothing.
    ''' </summary>
    Private Sub UpdateUI()
        If ProgressBar1.InvokeRequired = True Then

        Else
            ProgressBar1.Value = ProgCurrent
        End If
    End Sub

    ''' <summary>
    ''' Worker body, run once per chunk. For each element it builds one row: the first match value
    ''' in column 0, the second match value or a linked-file path in column 1, and the requested
    ''' values from column 2. It can also add Excel dropdowns to the matching sheet cells.
    ''' </summary>
    Private Function TransferElementSetToParameterArray(ByVal ElementsToModify As ElementSet) As Object(,)

        Dim InstErrString As String = ""
        ExportGeometryFile = False
        GeometryExportList = New List(Of String)
        GeometryExportList.Clear()

        Dim myTransferArray(,) As Object

        ' The parameter here shadows the ElementsToModify field, so the rows equal this chunk's
        ' size. With 3 names, the columns are 0 to 4: two match columns plus three values.
        ReDim myTransferArray(0 To ElementsToModify.Size - 1, 0 To ParameterNamesToWrite.Length + 1)

        Dim StartRow As Integer
        Dim InstanceCount As Integer

        ' Sheet rows start at 7, so the element at InstanceCount 2 validates cells in row 9.
        StartRow = 7
        InstanceCount = 0


        Dim InstanceTypesList As List(Of String)
        ' Family:Type keys seen so far, kept per call. With one-instance-per-type on, a type can
        ' still appear once in each chunk.
        InstanceTypesList = New List(Of String)

        ' HasCancelled is checked before each element. Rows after a cancel stay Nothing.
        For Each myEl As Element In ElementsToModify

            'update the progress bar

            If (HasCancelled = True) Then Exit For


            ' ProgCurrent is shared across workers, so it is raised only under the lock.
            SyncLock _lockObject ' SyncLock Keyword
                ProgCurrent = ProgCurrent + 1
            End SyncLock

            ProgressBar1.Value = ProgressBar1.Value + 1

            ' Refreshes and pumps messages on every tenth bar value, not after each element.
            If ProgressBar1.Value Mod 10 = 0 Then
                Me.Refresh()

                System.Windows.Forms.Application.DoEvents()

            End If
            Dim TypeStr As String = ""
            Dim FamStr As String = ""
            Dim ParamStr As String = ""
            Try

                TypeStr = GetTypeStringFromElement(myEl, MyDoc)
                FamStr = GetFamilyStringFromElement(myEl, MyDoc)

                ' Exit Try jumps past the InstanceCount increment, so a repeated type leaves no
                ' row, and the next element writes into the same row.
                If ExportOneInstancePerTypeCheckBox.Checked = True And InstanceTypesList.Contains(FamStr & ":" & TypeStr) = True Then Exit Try ' indicates to skip to the next element

                InstanceTypesList.Add(FamStr & ":" & TypeStr)

                ' The comparison ignores case. ELEMENTID uses the integer id rather than a
                ' parameter lookup.
                If UCase(ParameterNameToMatch1) = "ELEMENTID" Then
                    myTransferArray(InstanceCount, 0) = myEl.Id.IntegerValue.ToString()
                Else
                    Dim TestFileOne As String = GetParameterValuebyName(myEl, ParameterNameToMatch1, myEl.Document, "Either", True)
                    myTransferArray(InstanceCount, 0) = TestFileOne
                End If

                If UCase(ParameterNameToMatch2) = "ELEMENTID" Then
                    myTransferArray(InstanceCount, 1) = myEl.Id.IntegerValue.ToString()
                Else
                    Dim TestFileTwo As String
                    ' An empty second match name yields an empty string in column 1, with no
                    ' lookup.
                    If ParameterNameToMatch2 <> "" Then
                        TestFileTwo = GetParameterValuebyName(myEl, ParameterNameToMatch2, myEl.Document, "Either", True)
                    Else
                        TestFileTwo = ""
                    End If

                    myTransferArray(InstanceCount, 1) = TestFileTwo
                End If

                ' When the first match is the element id, column 1 is replaced with the element's
                ' own document path in angle brackets, so a path P becomes <P>. This lets rows
                ' from linked documents be told apart.
                If IncludeLinkedFilesCheckBox.Checked = True And UCase(ParameterNameToMatch1) = "ELEMENTID" Then
                    ' and match value is Element ID.....
                    Dim docfullcentralfilepath As String

                    ' A workshared document reports its central model path, which takes precedence
                    ' over the local PathName.
                    If myEl.Document.GetWorksharingCentralModelPath() Is Nothing = False Then
                        docfullcentralfilepath = ModelPathUtils.ConvertModelPathToUserVisiblePath(myEl.Document.GetWorksharingCentralModelPath())
                    End If

                    Dim docfilepath As String = myEl.Document.PathName

                    Dim docsaveinfo As String

                    If docfullcentralfilepath <> Nothing Then
                        docsaveinfo = docfullcentralfilepath
                    Else
                        docsaveinfo = docfilepath
                    End If

                    myTransferArray(InstanceCount, 1) = "<" & docsaveinfo & ">"

                End If


                Dim ParamCnt As Integer = 0

                ' begin for-next loop for multiple parameters to export

                Dim UseDataValidation As Boolean = EnableDataValidationCheckbox.Checked
                ' Each name is handled in its own Try, so one failing parameter is logged and the
                ' loop moves on to the next one.
                For ParamCnt = 0 To ParameterNamesToWrite.Length - 1
                    Try
                        ' The column number is ParamCnt + 3, so the first written parameter uses
                        ' column number 3 while its array column is 2.
                        Dim colstring As String = ColumnLetter(ParamCnt + 3)
                        ParamStr = ParameterNamesToWrite(ParamCnt)
                        Dim TestFileThree As String

                        TestFileThree = GetParameterOrPropertyValue(myEl, ParamStr, myEl.Document, "Either", True)

                        If TestFileThree Is Nothing = False Then
                            ' A leading apostrophe makes Excel keep the value as text. For
                            ' example, "=A1" becomes "'=A1" and "1,2" becomes "'1,2". A value that
                            ' contains "-" or "/", such as "1/2", is also prefixed so it is not
                            ' read as a number or a date.
                            If TestFileThree.StartsWith("=") = True Or (TestFileThree.Contains(",") = True And TestFileThree.StartsWith("'") = False) Then
                                TestFileThree = "'" & TestFileThree

                            ElseIf TestFileThree.Contains("-") = True Then
                                TestFileThree = "'" & TestFileThree
                            ElseIf TestFileThree.Contains("/") = True Then
                                TestFileThree = "'" & TestFileThree
                            End If

                        End If

                        If UseDataValidation = True Then

                            ' Localized UI labels of built-in parameters, so a column named by its
                            ' displayed label matches as well as the literal names.
                            Dim check_label_0 As String = LabelUtils.GetLabelFor(CType(-1001336, BuiltInParameter))
                            Dim check_label_1 As String = LabelUtils.GetLabelFor(CType(-1002050, BuiltInParameter))
                            Dim check_label_2 As String = LabelUtils.GetLabelFor(CType(-1002052, BuiltInParameter))
                            Dim check_label_3 As String = LabelUtils.GetLabelFor(CType(-1140362, BuiltInParameter))

                            ' Type columns match "element.type", "type" or the label in
                            ' check_label_1, all compared in lower case.
                            If ParameterNamesToWrite(ParamCnt).ToLower = "element.type" Or ParameterNamesToWrite(ParamCnt).ToLower = "type" Or ParameterNamesToWrite(ParamCnt).ToLower = check_label_1.ToLower Then

                                'create a list of valid type names
                                mExcelWorksheet(colstring & CStr(StartRow + InstanceCount), System.Reflection.Missing.Value).Validation.Delete() 'remove any existing data validation

                                Dim ComboItemsListString As String = ""
                                ' The type ids this element may switch to. Only those from the
                                ' same family go into the list, except that every valid type is
                                ' kept when the family string is "wall" or "floor".
                                Dim ValidTypesList As ICollection(Of ElementId) = myEl.GetValidTypes()
                                Dim currentfam As String = GetFamilyStringFromElement(myEl, MyDoc)

                                Dim ValidTypeId As ElementId
                                For Each ValidTypeId In ValidTypesList
                                    Dim testfam As String = GetFamilyStringFromElement(MyDoc.GetElement(ValidTypeId), MyDoc)

                                    If currentfam = testfam Or currentfam.ToLower = "wall" Or currentfam.ToLower = "floor" Then
                                        If ComboItemsListString = "" Then
                                            ComboItemsListString = MyDoc.GetElement(ValidTypeId).Name
                                        Else
                                            Dim TempStr As String = ComboItemsListString
                                            ' Names are joined with commas. If adding a name
                                            ' pushes the list past 250 characters, the previous
                                            ' list is restored and the loop continues. For
                                            ' example, at 245 characters ",Type A" (252) is
                                            ' dropped, but a later ",B" (247) still fits.
                                            ComboItemsListString = ComboItemsListString & "," & MyDoc.GetElement(ValidTypeId).Name

                                            If Len(ComboItemsListString) > 250 Then
                                                ComboItemsListString = TempStr
                                            End If
                                        End If
                                    End If

                                Next

                                Try 'Add dropdown to column headers for specified cell
                                    ' The cell's earlier validation is deleted first, so adding
                                    ' the list validation does not clash with an existing rule.
                                    With mExcelWorksheet(colstring & CStr(StartRow + InstanceCount), System.Reflection.Missing.Value).Validation
                                        .Delete()
                                        ' Information alert style with ShowError False: Excel
                                        ' offers the dropdown but still accepts text that is not
                                        ' in the list.
                                        .Add(Excel.XlDVType.xlValidateList, Excel.XlDVAlertStyle.xlValidAlertInformation, Excel.XlFormatConditionOperator.xlBetween, ComboItemsListString, System.Reflection.Missing.Value)
                                        .IgnoreBlank = True
                                        .InCellDropdown = True
                                        .InputTitle = ""
                                        .ErrorTitle = ""
                                        .InputMessage = ""
                                        .ErrorMessage = ""
                                        .ShowInput = True
                                        .ShowError = False
                                    End With

                                Catch ex As Exception
                                End Try

                            ElseIf ParameterNamesToWrite(ParamCnt).ToLower = "view.visualstyle" Then

                                Dim myViewPlan As ViewPlan
                                Dim myView3D As View3D
                                Dim myViewSection As ViewSection
                                Dim myView As Autodesk.Revit.DB.View

                                ' Casts are tried in order: ViewPlan, then View3D, then
                                ' ViewSection, then any View. Only the first match is read. An
                                ' element that is not a view leaves ParameterValue as an empty
                                ' string.
                                myViewPlan = TryCast(myEl, ViewPlan)
                                Dim ParameterValue As String = ""
                                If myViewPlan IsNot Nothing Then
                                    ' Enum names are mapped to UI names: HLR becomes Hidden Line,
                                    ' RealisticWithEdges becomes Realistic, ShadingWithEdges
                                    ' becomes Shaded, and FlatColors becomes Consistent Colors.
                                    ' Any other style keeps its enum name.
                                    If myViewPlan.DisplayStyle.ToString = "HLR" Then
                                        ParameterValue = "Hidden Line"
                                    ElseIf myViewPlan.DisplayStyle.ToString = "RealisticWithEdges" Then
                                        ParameterValue = "Realistic"
                                    ElseIf myViewPlan.DisplayStyle.ToString = "ShadingWithEdges" Then
                                        ParameterValue = "Shaded"
                                    ElseIf myViewPlan.DisplayStyle.ToString = "FlatColors" Then
                                        ParameterValue = "Consistent Colors"
                                    Else
                                        ParameterValue = myViewPlan.DisplayStyle.ToString
                                    End If

                                Else
                                    myView3D = TryCast(myEl, View3D)
                                    If myView3D IsNot Nothing Then
                                        If myView3D.DisplayStyle.ToString = "HLR" Then
                                            ParameterValue = "Hidden Line"
                                        ElseIf myView3D.DisplayStyle.ToString = "RealisticWithEdges" Then
                                            ParameterValue = "Realistic"
                                        ElseIf myView3D.DisplayStyle.ToString = "ShadingWithEdges" Then
                                            ParameterValue = "Shaded"
                                        ElseIf myView3D.DisplayStyle.ToString = "FlatColors" Then
                                            ParameterValue = "Consistent Colors"

                                        Else
                                            ParameterValue = myView3D.DisplayStyle.ToString
                                        End If

                                    Else
                                        myViewSection = TryCast(myEl, ViewSection)
                                        If myViewSection IsNot Nothing Then
                                            If myViewSection.DisplayStyle.ToString = "HLR" Then
                                                ParameterValue = "Hidden Line"
                                            ElseIf myViewSection.DisplayStyle.ToString = "RealisticWithEdges" Then
                                                ParameterValue = "Realistic"
                                            ElseIf myViewSection.DisplayStyle.ToString = "ShadingWithEdges" Then
                                                ParameterValue = "Shaded"
                                            ElseIf myViewSection.DisplayStyle.ToString = "FlatColors" Then
                                                ParameterValue = "Consistent Colors"
                                            Else
                                                ParameterValue = myViewSection.DisplayStyle.ToString
                                            End If

                                        Else
                                            myView = TryCast(myEl, Autodesk.Revit.DB.View)
                                            If myView IsNot Nothing Then
                                                If myView.DisplayStyle.ToString = "HLR" Then
                                                    ParameterValue = "Hidden Line"
                                                ElseIf myView.DisplayStyle.ToString = "RealisticWithEdges" Then
                                                    ParameterValue = "Realistic"
                                                ElseIf myView.DisplayStyle.ToString = "ShadingWithEdges" Then
                                                    ParameterValue = "Shaded"
                                                ElseIf myView.DisplayStyle.ToString = "FlatColors" Then
                                                    ParameterValue = "Consistent Colors"
                                                Else
                                                    ParameterValue = myView.DisplayStyle.ToString
                                                End If

                                            End If
                                        End If
                                    End If
                                End If
                                Try 'Add dropdown to column headers for specified cell

                                    With mExcelWorksheet(colstring & CStr(StartRow + InstanceCount), System.Reflection.Missing.Value).Validation
                                        .Delete()
                                        ' A fixed five-item list, applied to the same row and
                                        ' column as the value cell.
                                        .Add(Excel.XlDVType.xlValidateList, Excel.XlDVAlertStyle.xlValidAlertInformation, Excel.XlFormatConditionOperator.xlBetween, "Hidden Line, Wireframe, Shaded, Consistent Colors, Realistic", System.Reflection.Missing.Value)
                                        .IgnoreBlank = True
                                        .InCellDropdown = True
                                        .InputTitle = ""
                                        .ErrorTitle = ""
                                        .InputMessage = ""
                                        .ErrorMessage = ""
                                        .ShowInput = True
                                        .ShowError = False
                                    End With

                                Catch ex As Exception
                                End Try
                            End If


                        End If

                        ' Reached only if nothing above threw. A failing parameter therefore
                        ' leaves its cell Nothing.
                        myTransferArray(InstanceCount, ParamCnt + 2) = TestFileThree

                    Catch ex As Exception
                        Try
                            SyncLock _lockObject ' SyncLock Keyword
                                ' FamStr, TypeStr and ParamStr hold whatever was set before the
                                ' failure. Any error while logging is swallowed by the empty
                                ' Catch.
                                InstErrString = "ElementID: " + myEl.Id.IntegerValue.ToString + " Family: " + FamStr + " Type: " + TypeStr + " Parameter: " + ParamStr
                                InstanceErrorsList.Add(InstErrString)
                            End SyncLock
                        Catch
                        End Try
                    End Try

                Next ' end of multi-parameter for-next loop for one instance

                ' Advanced only after a complete pass, so an element that fails in the outer Try
                ' gets no row of its own, and the next element overwrites its partial data.
                InstanceCount = InstanceCount + 1

            Catch ex As Exception

                Try
                    SyncLock _lockObject ' SyncLock Keyword
                        ' In the outer handler, ParamStr can be empty or the last parameter tried,
                        ' depending on where the failure happened.
                        InstErrString = "ElementID: " + myEl.Id.IntegerValue.ToString + " Family: " + FamStr + " Type: " + TypeStr + " Parameter: " + ParamStr
                        InstanceErrorsList.Add(InstErrString)
                    End SyncLock
                Catch
                End Try

            End Try  ' end of overall main

        Next

        If ExportGeometryFile = True Then
            Dim GeometryFileName As String
            If MyFilePath <> "" Then
                ' Drops the last five characters of the workbook path and appends Geometry.txt.
                ' For example, "Book.xlsx" becomes "BookGeometry.txt".
                GeometryFileName = MyFilePath.Substring(0, MyFilePath.Length - 5) & "Geometry.txt"
            End If
            ' Tab-separated file with a 17-column header: ids, names, line type, then start, end,
            ' center, radius, length and the two radii.
            WriteTextFileFromStringList(GeometryFileName, GeometryExportList, "ElementID" & vbTab & "Family" & vbTab & "Type" & vbTab & "LineType" & vbTab & "StartX" & vbTab & "StartY" & vbTab & "StartZ" & vbTab & "EndX" & vbTab & "EndY" & vbTab & "EndZ" & vbTab & "CenterX" & vbTab & "CenterY" & vbTab & "CenterZ" & vbTab & "Radius" & vbTab & "Length" & vbTab & "RadiusX" & vbTab & "RadiusY")
        End If
        ' Rows are in element order within this chunk, skipped elements leave trailing rows
        ' Nothing, and the caller's callback places this block in the shared array.
        Return myTransferArray


    End Function

    ''' <summary>
    ''' Returns only the name part, and only for an existing file. A trailing backslash gives an
    ''' empty string. A bare name is returned as is if it exists in the current directory. For
    ''' example, "dir\a.rvt" gives "a.rvt" when that file exists.
    ''' </summary>
    Private Function ExtractFilename(ByVal filepath As String) As String
        If filepath.Trim.EndsWith("\") Then Return String.Empty
        Dim i As Integer = filepath.LastIndexOf("\"c)
        If i = -1 Then
            If File.Exists(Environment.CurrentDirectory & Path.DirectorySeparatorChar & filepath) Then Return filepath
            Return String.Empty
        End If
        ' File.Exists checks the whole path, so the name after the last backslash is returned only
        ' when the file is present.
        If File.Exists(filepath) Then Return filepath.Substring(i + 1)
        Return String.Empty
    End Function

End Class
