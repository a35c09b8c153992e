Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.Attributes
Imports System
Imports System.Windows.Forms
Imports System.IO
Imports System.Environment
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs only when at least one category is selected; it copies every selected entry into
    ''' CategoriesToUseListBox, skipping any already there, then rebuilds the item list once for the
    ''' whole batch.
    ''' </summary>
    Private Sub AddCategoryToListButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddCategoryToListButton.Click
        ' This allows for multi-add of Categories into the "Categories to Use" ListBox'

        If CategoryListBox.SelectedItem IsNot Nothing Then

            Dim mySelectedItem As String
            ' Each selected item is read as a String, so the category list must hold plain strings
            ' for this loop to work.
            For Each mySelectedItem In CategoryListBox.SelectedItems
                ' The Contains test keeps the target list free of duplicates, so adding the same
                ' category twice leaves a single entry.
                If CategoriesToUseListBox.Items.Contains(mySelectedItem) Then
                Else
                    CategoriesToUseListBox.Items.Add(mySelectedItem)
                End If
            Next

            ' Called once after the loop rather than per item, so a multi-select add costs one
            ' refresh.
            Call RefreshItemList()

        End If

    End Sub

    ''' <summary>
    ''' Removes the selected category and moves the selection to whatever item now sits at the same
    ''' index. For example, removing index 1 from three items selects the former index 2; removing
    ''' the last item (index 2 of 3) leaves nothing selected because 2 is not less than the new
    ''' count of 2.
    ''' </summary>
    Private Sub RemoveCategoryFromListButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveCategoryFromListButton.Click
        If CategoriesToUseListBox.SelectedItem IsNot Nothing Then

            Dim x As Integer
            ' The index is captured before removal, because once the item is gone it can no longer
            ' be found through the selection.
            x = CategoriesToUseListBox.SelectedIndex

            CategoriesToUseListBox.Items.Remove(CategoriesToUseListBox.SelectedItem)
            If x < CategoriesToUseListBox.Items.Count Then
                CategoriesToUseListBox.SetSelected(x, True)
            End If

            ' The item list is rebuilt so it no longer reflects the removed category.
            Call RefreshItemList()
        End If
    End Sub

    Private Sub CategoriesToUseListBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CategoriesToUseListBox.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Acts only when the radio button becomes checked. It reads the preset names from
    ''' RFSettings.ini, returns early if the combo box text names one of them, and otherwise
    ''' refreshes the item list unless the shared DontRunRefresh flag is set.
    ''' </summary>
    Private Sub PresetsRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PresetsRadioButton.CheckedChanged

        If PresetsRadioButton.Checked Then
            ' The "All Items" text is blanked only when the whole-project scope is also selected,
            ' so the preset lookup below then compares an empty string.
            If PresetsComboBox.Text = "All Items" And RadioButton_entireproject.Checked Then
                PresetsComboBox.Text = ""
            End If

            ' The settings file lives in an "RFTools Files" folder under the user's Documents
            ' folder.
            Dim CurrentUserFolder As String = GetFolderPath(SpecialFolder.MyDocuments)
            Dim RFToolsFilesFolder As String = CurrentUserFolder & "\RFTools Files\"
            ' CreateDirectory does nothing when the folder already exists, so this is repeatable
            ' on every check.
            My.Computer.FileSystem.CreateDirectory(RFToolsFilesFolder)
            Dim myfile As String = RFToolsFilesFolder & "RFSettings.ini"

            Dim PresetsList As New List(Of String)
            ' The empty list created above is replaced by the one returned from the file reader.
            PresetsList = GetListOfPTPresetsFromFile(myfile)
            For Each mypreset In PresetsList
                ' A match on any preset name ends the handler before any refresh takes place.
                If mypreset = PresetsComboBox.Text Then
                    Exit Sub
                End If
            Next

            ' DontRunRefresh is shared form state that lets other code suppress this refresh.
            If DontRunRefresh = False Then
                Call RefreshItemList()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Empties the chosen categories and rebuilds the item list to match the empty selection.
    ''' </summary>
    Private Sub ClearCategoriesButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClearCategoriesButton.Click

        CategoriesToUseListBox.Items.Clear()
        Call RefreshItemList()
    End Sub

    Private Sub ClearParamToUseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClearParamToUseButton.Click
        'This is used to clear out the list of parameters that the user wants to use to filter the elements being exported from Revit. '

        '=== First clear the listBox ==='
        ListBoxParamsToExport.Items.Clear()

        'Now check if nothing usable is left in the listBox.  If so, then disable the EnableDataValidationCheckbox.'
        If ListBoxParamsToExport.Items.Contains("Type") Or ListBoxParamsToExport.Items.Contains("View.VisualStyle") Then
            EnableDataValidationCheckbox.Enabled = True
            EnableDataValidationCheckbox.Visible = True
        Else
            ' With the list emptied just above, neither "Type" nor "View.VisualStyle" can be
            ' present, so this branch is the one that runs and hides the validation checkbox.
            EnableDataValidationCheckbox.Enabled = False
            EnableDataValidationCheckbox.Visible = False
        End If

        '=== Clear the parameter list search text '
        ParamListSearchTextBox.Text = ""

    End Sub

    ''' <summary>
    ''' Works out this document's identity (its central model path if workshared, otherwise its own
    ''' path), asks for confirmation, then deletes every element in ElementsToModify inside one
    ''' transaction. With linked files included, elements whose document resolves to a different
    ''' identity are skipped, since only MyDoc is deleted from.
    ''' </summary>
    Private Sub DeleteElementsButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteElementsButton.Click
        Dim mycentralpath As String
        ' The central path is preferred because every local copy of a workshared model shares it,
        ' so it identifies the model regardless of which local file is open.
        If MyDoc.GetWorksharingCentralModelPath IsNot Nothing Then
            mycentralpath = ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath)
        Else
            mycentralpath = Nothing
        End If

        ' In VB a string compared with Nothing is also equal to "", so an empty central path falls
        ' back to PathName as well.
        If mycentralpath = Nothing Then
            mycentralpath = MyDoc.PathName
        End If

        ' Only Yes proceeds; both No and Cancel leave the elements untouched.
        Dim result As DialogResult = MessageBox.Show("Are you sure you want to delete all selected categories/elements?", "Confirm Delete", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
        If result = Windows.Forms.DialogResult.Yes Then

            ' The transaction is opened before the loop, so all deletions succeed or are committed
            ' together at the end.
            Dim trans As New Transaction(MyDoc, "Delete Elements")
            trans.Start()
            ' Counts elements whose Delete call threw; each failure is absorbed and the loop goes
            ' on to the next element.
            Dim DeleteErrorCount As Integer = 0
            Try
                For Each currentElement In ElementsToModify


                    ' The document comparison runs only when linked files are included; otherwise
                    ' every listed element's Id is passed to MyDoc.Delete.
                    If IncludeLinkedFilesCheckBox.Checked Then
                        Dim centralpath As String
                        If currentElement.Document.GetWorksharingCentralModelPath IsNot Nothing Then
                            centralpath = ModelPathUtils.ConvertModelPathToUserVisiblePath(currentElement.Document.GetWorksharingCentralModelPath)
                        Else
                            centralpath = Nothing
                        End If
                        ' Used when the element's document has no central path or an empty one,
                        ' mirroring the fallback for this document.
                        Dim documentname As String = currentElement.Document.PathName

                        Dim ApparentName As String
                        ' As above, <> Nothing is also False for an empty string, so an empty
                        ' central path uses the document path.
                        If centralpath <> Nothing Then
                            ApparentName = centralpath
                        Else
                            ApparentName = documentname
                        End If

                        ' For example, if this document resolves to A.rvt and the element's
                        ' document to B.rvt, the element is skipped and left in the list.
                        If ApparentName <> mycentralpath Then
                            Continue For
                        End If
                    End If

                    Try
                        ' Deletion is always done through MyDoc using the element's Id.
                        MyDoc.Delete(currentElement.Id)
                    Catch ex As Exception
                        DeleteErrorCount = DeleteErrorCount + 1
                    End Try

                Next
                ' Reached only when the loop finishes without an exception escaping the
                ' per-element Try, such as one raised while reading a document path.
                ElementsToModify.Clear()
            Catch ex As Exception
                MsgBox("Unable to complete delete command: " & ex.Message)
            End Try

            ' The item list is rebuilt while the transaction is still open, before the commit.
            Call RefreshItemList()
            ' The commit runs even after the outer catch has reported an error, so deletions
            ' already made are kept.
            trans.Commit()
            If DeleteErrorCount > 0 Then
                MsgBox("Completed delete. " & DeleteErrorCount & " element(s) could not be deleted.", , "Delete Elements")
            Else
                MsgBox("Completed delete.", , "Delete Elements")
            End If
        End If
    End Sub

    Private Sub FilterByParamComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FilterByParamComboBox.SelectedIndexChanged
        ' Copies the chosen parameter name into the name filter text box.
        textbox_byname.Text = FilterByParamComboBox.Text
    End Sub

    Private Sub ExcelCancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExcelCancelButton.Click
        ' Sets the shared HasCancelled flag; the export loop reads it between items, and it only
        ' gets the chance because that loop calls DoEvents.
        HasCancelled = True
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        'This is to make sure that the Export to Excel finished Label does not accidentally display on another tab. '

        '=== Make sure that the finished label is set to invisible. '
        FinishedLabel.Visible = False

    End Sub

    Private Sub ListBoxParams_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBoxParams.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Builds a sheet revision list in two passes. The first turns each revision cloud into a
    ''' RevisionInfo by reading its parameters and working out its sheet from the name of its view
    ''' workset. The second keeps one row per sheet number and revision number, adds the sheet's
    ''' element id, and fills an eight-column string array. The array is then written from A2 into a
    ''' copy of the embedded workbook template.
    ''' </summary>
    Private Sub ListOfRevisedSheetsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListOfRevisedSheetsButton.Click

        AdditionalToolsCancelButton.Visible = True
        ' Reset at the start so a cancel from an earlier run does not stop this one at the first
        ' item.
        HasCancelled = False

        '=== Set the progress bar visible and put label next to the progress bar that says what it is doing. '
        AdditionalToolsProgressBar.Visible = True
        AdditionalProgressLabel.Text = "Processing Revisions"
        AdditionalProgressLabel.Visible = True

        '=== Check whether the Revit Saved File is workshared or not. '
        If MyDoc.IsWorkshared = False Then
            AdditionalToolsCancelButton.Visible = False
            AdditionalToolsProgressBar.Visible = False
            AdditionalProgressLabel.Visible = False
            MsgBox("This tool will only work in a workshared model and will now exit.", , "Worksharing Required")
            Exit Sub
        End If


        '=== BEGIN LOOPING THROUGH REVISIONS IN THE MODEL. '
        '=== Get all the revision cloud elements in to a collection, set the progress bar maximum length to the same '
        '=== and then loop through the collection filling in the field values for each revision cloud. '
        Dim myRevisionCollector As New FilteredElementCollector(MyDoc)
        Dim RevisionCategoryFilter As New ElementCategoryFilter(BuiltInCategory.OST_RevisionClouds)
        ' The class filter is inverted, so element types are excluded and only placed revision
        ' clouds are collected.
        Dim RevisionClassFilter = New ElementClassFilter(GetType(ElementType), True)
        Dim CombinedRevisionFilter As New LogicalAndFilter(RevisionCategoryFilter, RevisionClassFilter)
        Dim theRevisionCollection As ICollection(Of Element) = myRevisionCollector.WherePasses(CombinedRevisionFilter).ToElements

        ' Views are collected once here and reused for every cloud, instead of being gathered
        ' again inside the loop.
        Dim MyViewCollector As New FilteredElementCollector(MyDoc)
        Dim ViewCategoryFilter As New ElementCategoryFilter(BuiltInCategory.OST_Views)
        Dim ViewClassFilter = New ElementClassFilter(GetType(ElementType), True)
        Dim CombinedViewFilter As New LogicalAndFilter(ViewCategoryFilter, ViewClassFilter)
        Dim theViewCollection As ICollection(Of Element) = MyViewCollector.WherePasses(CombinedViewFilter).ToElements

        AdditionalToolsProgressBar.Value = 0
        AdditionalToolsProgressBar.Maximum = theRevisionCollection.Count
        Dim MyRevisionInfoArray As New List(Of RevisionInfo)

        For Each currentelement In theRevisionCollection
            AdditionalToolsProgressBar.Value = AdditionalToolsProgressBar.Value + 1
            ' Every tenth cloud the form repaints and pumps messages, so the progress bar moves
            ' and a Cancel click can be handled. With 35 clouds this happens at 10, 20 and 30.
            If AdditionalToolsProgressBar.Value Mod 10 = 0 Then
                Me.Refresh()
                System.Windows.Forms.Application.DoEvents()
            End If
            If HasCancelled Then
                Exit For
            End If

            Dim RevisionInfo As New RevisionInfo
            Dim currentfamilyinstance = TryCast(currentelement, FamilyInstance)
            RevisionInfo.RevisionType = currentelement.Name
            Dim element_parameters As ParameterSet = currentelement.Parameters
            For Each tempParameter As Parameter In element_parameters
                ' Names are compared upper-cased, so a parameter called "issued by" matches as
                ' well.
                If UCase(tempParameter.Definition.Name) = UCase("Issued by") Then
                    RevisionInfo.RevisionIssuedBy = tempParameter.AsString
                ElseIf UCase(tempParameter.Definition.Name) = UCase("Revision Date") Then
                    RevisionInfo.RevisionDate = tempParameter.AsString
                ElseIf UCase(tempParameter.Definition.Name) = UCase("Revision Number") Then
                    RevisionInfo.RevisionNumber = tempParameter.AsString
                ElseIf UCase(tempParameter.Definition.Name) = UCase("Workset") Then
                    ' The Workset parameter holds an integer workset id. It is matched against the
                    ' view worksets to get the workset name, which encodes the owning view. A new
                    ' collector is built for each cloud.
                    Dim myWorksetCollector As New FilteredWorksetCollector(MyDoc)
                    myWorksetCollector.OfKind(WorksetKind.ViewWorkset)
                    For Each thisworkset As Workset In myWorksetCollector
                        If thisworkset.Kind = WorksetKind.ViewWorkset Then
                            ' When no view workset matches, the name is not set here; any
                            ' exception this causes during decoding is caught below, and the cloud
                            ' is still added to the list.
                            If tempParameter.AsInteger = thisworkset.Id.IntegerValue Then
                                RevisionInfo.RevisionWorkset = thisworkset.Name
                                Exit For
                            End If
                        End If
                    Next
                ElseIf UCase(tempParameter.Definition.Name) = UCase("Issued to") Then
                    RevisionInfo.RevisionIssuedTo = tempParameter.AsString
                End If
            Next

            Try
                ' Sheet workset names have the form View "Sheet: NUMBER - NAME". For View "Sheet:
                ' A101 - Plan" (length 25, first " - " at 17), the number is Substring(13, 4) =
                ' "A101" and the name is Substring(20, 25 - 17 - 4 = 4) = "Plan", with the closing
                ' quote dropped. The first " - " separates number from name.
                If RevisionInfo.RevisionWorkset.StartsWith("View ""Sheet:") Then
                    RevisionInfo.RevisionSheetName = RevisionInfo.RevisionWorkset.Substring(RevisionInfo.RevisionWorkset.IndexOf(" - ") + 3, RevisionInfo.RevisionWorkset.Length - RevisionInfo.RevisionWorkset.IndexOf(" - ") - 4)
                    RevisionInfo.RevisionSheetNumber = RevisionInfo.RevisionWorkset.Substring(13, RevisionInfo.RevisionWorkset.IndexOf(" - ") - 13)
                Else
                    Dim myviewtype As ViewType
                    ' The view name is the text after ": " without the trailing quote. For View
                    ' "Floor Plan: Level 1" (length 26, colon at 16) this is Substring(18, 26 - 16
                    ' - 3 = 7) = "Level 1".
                    Dim myviewname As String = RevisionInfo.RevisionWorkset.Substring(RevisionInfo.RevisionWorkset.IndexOf(":") + 2, RevisionInfo.RevisionWorkset.Length - RevisionInfo.RevisionWorkset.IndexOf(":") - 3)

                    ' The workset prefix selects the ViewType; if no prefix matches, myviewtype
                    ' keeps its default value, and only views of that type can match below.
                    If RevisionInfo.RevisionWorkset.StartsWith("View ""Drafting View:") Then
                        myviewtype = ViewType.DraftingView
                    ElseIf RevisionInfo.RevisionWorkset.StartsWith("View ""Floor Plan:") Then
                        myviewtype = ViewType.FloorPlan
                    ElseIf RevisionInfo.RevisionWorkset.StartsWith("View ""Reflected Ceiling Plan:") Then
                        myviewtype = ViewType.CeilingPlan
                    ElseIf RevisionInfo.RevisionWorkset.StartsWith("View ""Section:") Then
                        myviewtype = ViewType.Section
                    ElseIf RevisionInfo.RevisionWorkset.StartsWith("View ""Area Plan") Then
                        myviewtype = ViewType.AreaPlan
                    ElseIf RevisionInfo.RevisionWorkset.StartsWith("View ""Elevation") Then
                        myviewtype = ViewType.Elevation
                    ElseIf RevisionInfo.RevisionWorkset.StartsWith("View ""Legend") Then
                        myviewtype = ViewType.Legend
                    ElseIf RevisionInfo.RevisionWorkset.StartsWith("View ""Structural Plan") Then
                        myviewtype = ViewType.EngineeringPlan
                    End If
                    For Each viewElement As Element In theViewCollection
                        Dim myview As Global.Autodesk.Revit.DB.View = TryCast(viewElement, Global.Autodesk.Revit.DB.View)
                        ' Templates are skipped, so only a real view with the decoded name and
                        ' type supplies the sheet data.
                        If myview IsNot Nothing And Not myview.IsTemplate Then
                            If myview.ViewName = myviewname And myview.ViewType = myviewtype Then
                                ' A placed view carries "Sheet Name" and "Sheet Number" parameters
                                ' for the sheet it sits on.
                                For Each tempParameter As Parameter In viewElement.Parameters
                                    If UCase(tempParameter.Definition.Name) = UCase("Sheet Name") Then
                                        RevisionInfo.RevisionSheetName = tempParameter.AsString
                                    ElseIf UCase(tempParameter.Definition.Name) = UCase("Sheet Number") Then
                                        RevisionInfo.RevisionSheetNumber = tempParameter.AsString
                                    End If
                                Next
                                If myview.ViewType = ViewType.Legend And RevisionInfo.RevisionSheetNumber Is Nothing Then
                                    'The revision workset for legend revisions does not appear to have their sheet numbers associated. So in this case '
                                    '...we will set the sheet number to "Legend" and the sheet name as the legend name '
                                    RevisionInfo.RevisionSheetNumber = "Legend"
                                    RevisionInfo.RevisionSheetName = myview.ViewName
                                End If

                                ' Each dependent view whose extents overlap the cloud may sit on a
                                ' different sheet. When a sheet field is already filled, the
                                ' current record is added to the list, and the same record is then
                                ' reused for the next sheet with the other field cleared.
                                Dim idset As ICollection(Of ElementId) = myview.GetDependentViewIds()
                                For Each myid In idset
                                    Dim dependentView As Global.Autodesk.Revit.DB.View = TryCast(MyDoc.GetElement(myid), Global.Autodesk.Revit.DB.View)
                                    If dependentView IsNot Nothing Then
                                        ' Both boxes are taken in the dependent view, so they are
                                        ' compared in the same view space.
                                        Dim dependentViewBoundary As BoundingBoxXYZ = dependentView.BoundingBox(dependentView)
                                        Dim RevisionBoundary As BoundingBoxXYZ = currentelement.BoundingBox(dependentView)
                                        If dependentViewBoundary IsNot Nothing AndAlso RevisionBoundary IsNot Nothing AndAlso BoundingBoxesOverlap(dependentViewBoundary, RevisionBoundary) Then
                                            For Each tempParameter As Parameter In dependentView.Parameters
                                                If UCase(tempParameter.Definition.Name) = UCase("Sheet Name") Then
                                                    If RevisionInfo.RevisionSheetName Is Nothing Then
                                                        RevisionInfo.RevisionSheetName = tempParameter.AsString
                                                    Else
                                                        MyRevisionInfoArray.Add(RevisionInfo)
                                                        RevisionInfo.RevisionSheetNumber = Nothing
                                                        RevisionInfo.RevisionSheetName = tempParameter.AsString
                                                    End If
                                                ElseIf UCase(tempParameter.Definition.Name) = UCase("Sheet Number") Then
                                                    If RevisionInfo.RevisionSheetNumber Is Nothing Then
                                                        RevisionInfo.RevisionSheetNumber = tempParameter.AsString
                                                    Else
                                                        MyRevisionInfoArray.Add(RevisionInfo)
                                                        RevisionInfo.RevisionSheetName = Nothing
                                                        RevisionInfo.RevisionSheetNumber = tempParameter.AsString
                                                    End If
                                                End If
                                            Next
                                        End If
                                    End If
                                Next
                                ' Only the first matching view is used.
                                Exit For
                            End If
                        End If
                    Next
                End If
            Catch ex As Exception

            End Try
            ' Every cloud is added, including those with no sheet number or with a decode failure;
            ' the second pass drops the ones that have no sheet number.
            MyRevisionInfoArray.Add(RevisionInfo)
        Next
        AdditionalToolsCancelButton.Visible = False

        '=== Next make the progress bar invisible and the label invisible '
        AdditionalToolsProgressBar.Visible = False
        AdditionalProgressLabel.Visible = False

        ' A cancel during the first pass shows a message, clears the flag for next time and
        ' returns before any file is touched.
        If HasCancelled Then
            MsgBox("User Cancelled.", , "User Cancelled")
            HasCancelled = False
            Exit Sub
        End If

        '=== Set the progress bar visible and put label next to the progress bar that says what it is doing. '
        AdditionalToolsProgressBar.Value = 0
        AdditionalToolsProgressBar.Maximum = MyRevisionInfoArray.Count
        AdditionalToolsProgressBar.Visible = True
        AdditionalToolsCancelButton.Visible = True
        AdditionalProgressLabel.Text = "Calculating Sheet ElementID's"
        AdditionalProgressLabel.Visible = True


        ' The array is sized for the worst case of one row per record. Its columns are 0 revision
        ' number, 1 type, 2 date, 3 issued by, 4 issued to, 5 sheet number, 6 sheet name and 7
        ' sheet element id. With no records the upper bound is -1, which gives an empty array and
        ' leads to the "no revisions" message.
        Dim MyRevisionDrawingListArray(MyRevisionInfoArray.Count - 1, 7) As String
        Dim ArrayPosVariable As Integer = 0
        Dim mySheetCollector As New FilteredElementCollector(MyDoc)
        Dim SheetCategoryFilter As New ElementCategoryFilter(BuiltInCategory.OST_Sheets)
        ' As with the clouds, the inverted class filter keeps sheet instances and drops sheet
        ' types.
        Dim SheetClassFilter = New ElementClassFilter(GetType(ElementType), True)
        Dim CombinedSheetFilter As New LogicalAndFilter(SheetCategoryFilter, SheetClassFilter)
        Dim theSheetCollection As ICollection(Of Element) = mySheetCollector.WherePasses(CombinedSheetFilter).ToElements
        For Each myRevision In MyRevisionInfoArray
            AdditionalToolsProgressBar.Value = AdditionalToolsProgressBar.Value + 1
            If AdditionalToolsProgressBar.Value Mod 10 = 0 Then
                Me.Refresh()
                System.Windows.Forms.Application.DoEvents()
            End If
            If HasCancelled Then
                Exit For
            End If

            Dim HasBeenWritten As Boolean = False
            ' Rows written so far are scanned for the same sheet number and revision number. For
            ' example, two clouds of revision 3 on sheet A101 produce a single row. The scan grows
            ' with each row written.
            For counter = 0 To ArrayPosVariable - 1
                If MyRevisionDrawingListArray(counter, 5) = myRevision.RevisionSheetNumber And MyRevisionDrawingListArray(counter, 0) = myRevision.RevisionNumber Then
                    HasBeenWritten = True
                    Exit For
                End If
            Next

            ' Records with no sheet number never become rows.
            If HasBeenWritten = False And myRevision.RevisionSheetNumber IsNot Nothing Then
                For Each myelement As Element In theSheetCollection
                    Dim mysheet As ViewSheet = TryCast(myelement, ViewSheet)
                    ' The first sheet whose number equals the record's number supplies the element
                    ' id; if none matches, the id field is written as it stands.
                    If mysheet.SheetNumber = myRevision.RevisionSheetNumber Then
                        myRevision.RevisionSheetElementID = mysheet.Id.ToString
                        Exit For
                    End If
                Next

                MyRevisionDrawingListArray(ArrayPosVariable, 0) = myRevision.RevisionNumber
                MyRevisionDrawingListArray(ArrayPosVariable, 1) = myRevision.RevisionType
                MyRevisionDrawingListArray(ArrayPosVariable, 2) = myRevision.RevisionDate
                MyRevisionDrawingListArray(ArrayPosVariable, 3) = myRevision.RevisionIssuedBy
                MyRevisionDrawingListArray(ArrayPosVariable, 4) = myRevision.RevisionIssuedTo
                MyRevisionDrawingListArray(ArrayPosVariable, 5) = myRevision.RevisionSheetNumber
                MyRevisionDrawingListArray(ArrayPosVariable, 6) = myRevision.RevisionSheetName
                MyRevisionDrawingListArray(ArrayPosVariable, 7) = myRevision.RevisionSheetElementID
                ' ArrayPosVariable doubles as the count of filled rows and is used later to size
                ' the Excel range.
                ArrayPosVariable = ArrayPosVariable + 1
            End If
        Next
        AdditionalToolsCancelButton.Visible = False

        '=== Next make the progress bar invisible and the label invisible '
        AdditionalToolsProgressBar.Visible = False
        AdditionalProgressLabel.Visible = False

        If HasCancelled Then
            MsgBox("User Cancelled.", , "User Cancelled")
            HasCancelled = False
            Exit Sub
        End If

        ' No rows means no revisions qualified, so no file is created.
        If ArrayPosVariable = 0 Then
            MsgBox("There are no Sheet Revisions to export.  Only revision clouds that are related to sheets or views on sheets qualify for export.", , "No Revisions To Export")
            Exit Sub
        End If
        '=== END LOOPING THROUGH REVISIONS AND SHEETS IN THE MODEL. '


        '=== BEGIN CALLING THE EXCEL WRITING SUBROUTINES. '
        'Now ask for the target file, starting in the active user's My Documents \ RFTools Files directory. '
        Dim mySaveFileDialog As New SaveFileDialog
        Dim CurrentUserFolder As String = GetFolderPath(SpecialFolder.MyDocuments)  'This gets the current user's Documents folder. '
        Dim RFToolsFilesFolder As String = CurrentUserFolder & "\RFTools Files\"    'This adds in the RF Tools Files folder off of that. '
        My.Computer.FileSystem.CreateDirectory(RFToolsFilesFolder)                  'This creates that RF Tools Files folder if not there. '
        Dim MyFilename As String = RFToolsFilesFolder

        ' Proposed file name; the dialog starts in the RFTools Files folder.
        mySaveFileDialog.FileName = "Revision Sheet List.xlsx"
        mySaveFileDialog.InitialDirectory = MyFilename
        mySaveFileDialog.Filter = "Excel files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*"
        Dim myDialogResult As DialogResult = mySaveFileDialog.ShowDialog()        'This is needed to actually open the dialog box. '

        'Next Write The drawing listing file with the values from the memory structure. '
        If myDialogResult = DialogResult.OK Then
            Dim TargetFile As String = mySaveFileDialog.FileName
            Try
                ' The embedded template is written over the chosen file so the data lands in its
                ' layout. A file open in Excel cannot be overwritten; InitializeExcel then attaches
                ' to that open workbook. Only a file that is not there stops the export.
                File.WriteAllBytes(TargetFile, My.Resources.RevisionSheetList)
            Catch ex As Exception
                If Not File.Exists(TargetFile) Then
                    MsgBox("Unable to write file: " & TargetFile & vbCrLf & ex.Message, , "Export Failed")
                    Exit Sub
                End If
            End Try

            'Open the Excel workbook and get the first worksheet '
            'Please note the option of setting an optional last argument to true.  This will make excel visible. '
            InitializeExcel(TargetFile, True, Excel.XlWindowState.xlMaximized)

            Dim myRange As Excel.Range

            myRange = mExcelWorksheet.Range("A2")                   'Set the Starting Cell here - "A2" is fine for this routine. '
            ' Only the filled rows are targeted, so the unused tail of the oversized array is
            ' never written to the sheet.
            myRange = myRange.Resize(ArrayPosVariable, 8)       'Resize the destination range to fit the size of the array.  The (x, y) is (rows, columns) '
            myRange.Value = MyRevisionDrawingListArray          'This writes the data from the "array" to each of the Cells in the x,y range. '

            'Make the Excel spreadsheet visible to the user. '

            Try
                ' set minimized screen to maximized
                mExcelApplication.WindowState = Excel.XlWindowState.xlMaximized

            Catch ex As Exception
                ' may already be maximized. '
            End Try

            Try
                ' Shows the workbook's first window; if that fails, every window of the workbook
                ' is made visible instead, and errors there are ignored.
                mExcelWorkbook.Windows(1).Visible = True
            Catch ex As Exception
                Try
                    For Each wnd As Excel.Window In mExcelWorkbook.Windows
                        wnd.Visible = True
                    Next
                Catch ex2 As Exception
                End Try
            End Try

            Try
                ' Screen updating is switched back on so the written data is shown.
                mExcelApplication.ScreenUpdating = True
            Catch ex As Exception
            End Try
            ' Saves the workbook, which now holds the written rows.
            mExcelWorkbook.Save()

            MsgBox("Finished exporting to file: " & TargetFile, , "Finished Export")

        End If

    End Sub

    ''' <summary>
    ''' Returns True when the boxes overlap on both X and Y; Z is never checked. Every test is
    ''' strict, so boxes that only touch, or share the same X or Y limits, give False. For X spans 0
    ''' to 10 and 5 to 15, A.Max.X = 10 lies inside 5 to 15 and X passes, but two identical 0 to 10
    ''' spans pass none of the four tests.
    ''' </summary>
    Private Function BoundingBoxesOverlap(ByVal BoundingBoxA As BoundingBoxXYZ, ByVal BoundingBoxB As BoundingBoxXYZ) As Boolean
        'Checks if two bounding boxes overlap each other. In this method the bounding boxes are assumed to be the length or width of two view '
        '..boundaries.  Therefore it only checks the Max.X or Min.X versus the Max.X or Min.X to see if they overlap. '
        If (BoundingBoxA.Min.X > BoundingBoxB.Min.X And BoundingBoxA.Min.X < BoundingBoxB.Max.X) Or (BoundingBoxA.Max.X > BoundingBoxB.Min.X And BoundingBoxA.Max.X < BoundingBoxB.Max.X) Or (BoundingBoxB.Min.X > BoundingBoxA.Min.X And BoundingBoxB.Min.X < BoundingBoxA.Max.X) Or (BoundingBoxB.Max.X > BoundingBoxA.Min.X And BoundingBoxB.Max.X < BoundingBoxA.Max.X) Then
            ' Y is tested only after X has passed, using the same four strict containment tests.
            If (BoundingBoxA.Min.Y > BoundingBoxB.Min.Y And BoundingBoxA.Min.Y < BoundingBoxB.Max.Y) Or (BoundingBoxA.Max.Y > BoundingBoxB.Min.Y And BoundingBoxA.Max.Y < BoundingBoxB.Max.Y) Or (BoundingBoxB.Min.Y > BoundingBoxA.Min.Y And BoundingBoxB.Min.Y < BoundingBoxA.Max.Y) Or (BoundingBoxB.Max.Y > BoundingBoxA.Min.Y And BoundingBoxB.Max.Y < BoundingBoxA.Max.Y) Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    Private Sub AdditionalToolsCancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdditionalToolsCancelButton.Click
        ' Sets the same shared cancel flag that the revision loops read after each DoEvents.
        HasCancelled = True
    End Sub

    ''' <summary>
    ''' Lets the user pick an existing Excel file, starting in RFTools Files with
    ''' XLParameterWriterData.xlsx proposed, then rebuilds the parameter list from that template.
    ''' </summary>
    Private Sub TemplateBrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TemplateBrowseButton.Click
        'Cool VB Dialog box info at - http://msdn.microsoft.com/en-us/library/cc244396.aspx '
        Dim mySaveFileDialog As New OpenFileDialog
        Dim CurrentUserFolder As String = GetFolderPath(SpecialFolder.MyDocuments)  'This gets the current user's Documents folder. '
        Dim RFToolsFilesFolder As String = CurrentUserFolder & "\RFTools Files\"    'This adds in the RF Tools Files folder off of that. '
        My.Computer.FileSystem.CreateDirectory(RFToolsFilesFolder)                  'This creates that RF Tools Files folder if not there. '

        Dim MyFilename As String = RFToolsFilesFolder
        mySaveFileDialog.FileName = "XLParameterWriterData.xlsx"
        mySaveFileDialog.InitialDirectory = MyFilename
        mySaveFileDialog.Filter = "Excel files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*"
        Dim myDialogResult As DialogResult = mySaveFileDialog.ShowDialog()        'This is needed to actually open the dialog box. '

        If myDialogResult = DialogResult.OK Then
            ' The chosen path is stored in TemplatePathTextBox before SetParamListByTemplate runs.
            TemplatePathTextBox.Text = mySaveFileDialog.FileName
            SetParamListByTemplate()
        End If

    End Sub

    Private Sub RadioButtonExistingFile_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonExistingFile.CheckedChanged
        ' Acts only on becoming checked, so switching away from this option does not trigger a
        ' refresh.
        If RadioButtonExistingFile.Checked = True Then
            Call RunRadioRefresh()
        End If
    End Sub

    Private Sub IncludeLinkedFilesCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IncludeLinkedFilesCheckBox.CheckedChanged

        ' Runs on both checking and unchecking, so the item list is rebuilt either way.
        RefreshItemList()

    End Sub

End Class
