Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.ExternalService
Imports Autodesk.Revit.Exceptions
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports winforms = System.Windows.Forms

Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    Private Sub PurgeButton_Click(sender As System.Object, e As System.EventArgs) Handles PurgeButton.Click

        ' Any answer other than Yes (No, Cancel or closing the box) returns before a transaction
        ' is opened, so nothing in the model changes.
        Dim MyResult As DialogResult = MessageBox.Show("WARNING: Purging categories should not be done in a live model." + vbCrLf + vbCrLf + "Are you sure you want to delete elements from the selected categories?", "Confirm Purge", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
        If MyResult <> DialogResult.Yes Then Exit Sub


        Dim MyCollector As FilteredElementCollector = New FilteredElementCollector(MyDoc)

        ' All deletions from every ticked category share this one transaction, so the whole purge
        ' is either committed together or rolled back together by the Catch at the end.
        Dim MyTrans As Transaction = New Transaction(MyDoc, "Purge Categories")
        MyTrans.Start()

        Try

            ' Every ticked category only adds to this list; nothing is deleted until all scans
            ' finish. Each scan therefore sees the model as it was before the purge, and an
            ' element can appear twice (for example a section picked up by both section options),
            ' which the per-element Try in the delete loop absorbs.
            Dim MyListofElementstoDelete As New List(Of Element)

            'Delete 3D Views
            If PurgeItemsListBox.CheckedItems.Contains("3D Views (except default)") Then


                Dim My3dcollector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
                Dim My3dcategoryfilter As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_Views)
                Dim MyAllViews As ICollection(Of Element) = My3dcollector.WherePasses(My3dcategoryfilter).ToElements()
                ' First non-template 3D view whose name contains "{3D", kept as a fallback default
                ' when no view is named exactly "{3D}".
                Dim Mydefault3D As Element = Nothing
                ' Set when a non-template view named exactly "{3D}" exists; that view is never
                ' queued.
                Dim MyHasDefaultView3D As Boolean = False

                For Each MyViewElement As Element In MyAllViews

                    If TypeOf MyViewElement Is View3D Then

                        Dim My3DView As View3D = TryCast(MyViewElement, View3D)

                        Dim My3DIsTemplate As Boolean = My3DView.IsTemplate
                        If My3DIsTemplate = False Then

                            If My3DView.Name = "{3D}" Then
                                MyHasDefaultView3D = True
                            Else
                                ' The document's active view is never queued, here and in every
                                ' view category below.
                                If My3DView.Id <> MyDoc.ActiveView.Id Then
                                    MyListofElementstoDelete.Add(MyViewElement)
                                End If
                            End If

                            ' Only the first match is kept because the test requires Mydefault3D
                            ' to still be Nothing.
                            If InStr(My3DView.Name, "{3D") And Mydefault3D Is Nothing Then
                                Mydefault3D = MyViewElement
                            End If

                        End If


                    End If

                Next

                ' If no exact "{3D}" view exists, the first "{3D…" view is spared. Example: views
                ' "{3D - A}", "{3D - B}" and "Axon", none active: all three are queued, then "{3D
                ' - A}" is removed from the list, so only "{3D - B}" and "Axon" are deleted.
                If MyHasDefaultView3D = False And Mydefault3D Is Nothing = False Then
                    MyListofElementstoDelete.Remove(Mydefault3D)
                End If

            End If

            'Delete Section Views
            If PurgeItemsListBox.CheckedItems.Contains("All Section Views") Then

                Dim mysectioncollector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
                Dim mysectioncategoryfilter As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_Views)
                Dim MyAllViews As ICollection(Of Element) = mysectioncollector.WherePasses(mysectioncategoryfilter).ToElements()

                For Each MyViewElement As Element In MyAllViews

                    If TypeOf MyViewElement Is ViewSection Then
                        Dim MySection As ViewSection = TryCast(MyViewElement, ViewSection)
                        ' ViewSection also covers elevations and detail views, so the ViewType
                        ' test keeps this option to sections only; templates are excluded.
                        If MySection.IsTemplate = False And MySection.ViewType = ViewType.Section Then
                            If MySection.Id <> MyDoc.ActiveView.Id Then
                                MyListofElementstoDelete.Add(MyViewElement)
                            End If
                        End If
                    End If

                Next

            End If

            'Delete CAD Links
            If PurgeItemsListBox.CheckedItems.Contains("CAD Links") Then

                ' ImportInstance covers every imported or linked CAD instance in the model, and
                ' all of them are queued without further checks.
                Dim cadcollector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
                Dim cadclassfilter As ElementClassFilter = New ElementClassFilter(GetType(ImportInstance))
                Dim MyCADLinks As ICollection(Of Element) = cadcollector.WherePasses(cadclassfilter).ToElements()

                For Each MyCADElement As Element In MyCADLinks
                    MyListofElementstoDelete.Add(MyCADElement)
                Next

            End If



            'Delete Drafting Views
            If PurgeItemsListBox.CheckedItems.Contains("Drafting Views") Then
                Dim mydraftingcollector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
                Dim mydraftingcategoryfilter As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_Views)
                Dim MyAllViews As ICollection(Of Element) = mydraftingcollector.WherePasses(mydraftingcategoryfilter).ToElements()

                For Each MyViewElement As Element In MyAllViews

                    If TypeOf MyViewElement Is ViewDrafting Then
                        Dim MyView As ViewDrafting = TryCast(MyViewElement, ViewDrafting)
                        Dim MyIsTemplate As Boolean = MyView.IsTemplate
                        If MyIsTemplate = False Then
                            If MyView.Id <> MyDoc.ActiveView.Id Then
                                MyListofElementstoDelete.Add(MyViewElement)
                            End If
                        End If
                    End If
                Next
            End If

            If PurgeItemsListBox.CheckedItems.Contains("DWF Links") Then

                ' External file references come back as element ids; each owning element is looked
                ' up and queued only when its reference is a DWF markup.
                Dim allefrids As ICollection(Of ElementId) = ExternalFileUtils.GetAllExternalFileReferences(MyDoc)

                For Each MyEFRID As ElementId In allefrids

                    Dim MyEFElement As Element = MyDoc.GetElement(MyEFRID)
                    Dim MyEFR As ExternalFileReference = ExternalFileUtils.GetExternalFileReference(MyDoc, MyEFRID)
                    Dim MyREFTYPE As ExternalFileReferenceType = MyEFR.ExternalFileReferenceType

                    If MyREFTYPE = ExternalFileReferenceType.DWFMarkup Then

                        Dim MyModelPath As ModelPath = MyEFR.GetPath
                        Dim MyUserVisiblePath As String = ModelPathUtils.ConvertModelPathToUserVisiblePath(MyModelPath)

                        ' EndsWith is case-sensitive here, so a path ending in ".DWF" is not
                        ' matched and that reference stays.
                        If MyUserVisiblePath.EndsWith(".dwf") OrElse MyUserVisiblePath.EndsWith(".dwfx") Then
                            MyListofElementstoDelete.Add(MyEFElement)
                        End If

                    End If


                Next

            End If

            'Delete Elevation Views
            If PurgeItemsListBox.CheckedItems.Contains("Elevation Views") Then
                Dim elevationcollector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
                Dim elevationcategoryfilter As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_Views)
                Dim MyAllViews As ICollection(Of Element) = elevationcollector.WherePasses(elevationcategoryfilter).ToElements()

                For Each MyViewElement As Element In MyAllViews

                    If TypeOf MyViewElement Is ViewSection Then
                        Dim MyView As ViewSection = TryCast(MyViewElement, ViewSection)
                        ' Same view class as sections, filtered to ViewType.Elevation instead.
                        If MyView.IsTemplate = False And MyView.ViewType = ViewType.Elevation Then
                            If MyView.Id <> MyDoc.ActiveView.Id Then
                                MyListofElementstoDelete.Add(MyViewElement)
                            End If
                        End If
                    End If

                Next

            End If


            'Delete Legend Views
            If PurgeItemsListBox.CheckedItems.Contains("Legends") Then
                Dim legendcollector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
                Dim legendcategoryfilter As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_Views)
                Dim MyAllViews As ICollection(Of Element) = legendcollector.WherePasses(legendcategoryfilter).ToElements()

                For Each MyViewElement As Element In MyAllViews

                    Dim MyView As Autodesk.Revit.DB.View = TryCast(MyViewElement, Autodesk.Revit.DB.View)

                    ' Legends have no dedicated class, so every element in the views category is
                    ' cast to View and filtered by ViewType.Legend.
                    If MyView.IsTemplate = False And MyView.ViewType = ViewType.Legend Then

                        If MyView.Id <> MyDoc.ActiveView.Id Then
                            MyListofElementstoDelete.Add(MyViewElement)
                        End If

                    End If

                Next

            End If

            'Delete Schedules
            If PurgeItemsListBox.CheckedItems.Contains("Schedules") Then

                Dim schcollector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
                ' Class filter rather than the views category, so every ViewSchedule element is
                ' scanned; templates and the active view are skipped.
                Dim schclassfilter As ElementClassFilter = New ElementClassFilter(GetType(ViewSchedule))

                Dim MyAllViews As ICollection(Of Element) = schcollector.WherePasses(schclassfilter).ToElements()

                For Each MyViewElement As Element In MyAllViews

                    Dim MySchedule As ViewSchedule = TryCast(MyViewElement, ViewSchedule)
                    Dim MyIsTemplate As Boolean = MySchedule.IsTemplate

                    If MyIsTemplate = False AndAlso MySchedule.Id <> MyDoc.ActiveView.Id Then
                        MyListofElementstoDelete.Add(MyViewElement)
                    End If

                Next

            End If

            'Delete Sheets
            If PurgeItemsListBox.CheckedItems.Contains("Sheets") Then
                ' Every ViewSheet is collected with a class filter; non-template sheets other than
                ' the active view are queued.
                Dim MySheetels As ICollection(Of Element) = New FilteredElementCollector(MyDoc).WherePasses(New ElementClassFilter(GetType(ViewSheet))).ToElements()

                For Each MySheetel As Element In MySheetels
                    Dim MySheet As ViewSheet = TryCast(MySheetel, ViewSheet)
                    Dim MyIsTemplate As Boolean = MySheet.IsTemplate

                    If MyIsTemplate = False AndAlso MySheet.Id <> MyDoc.ActiveView.Id Then
                        MyListofElementstoDelete.Add(MySheetel)
                    End If

                Next

            End If

            'Delete Revit Links
            If PurgeItemsListBox.CheckedItems.Contains("Revit Links") Then

                ' Filtering on RevitLinkType queues the link types themselves, not their placed
                ' instances.
                Dim revitlinkcollector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
                Dim revitlinkclassfilter As ElementClassFilter = New ElementClassFilter(GetType(RevitLinkType))
                Dim MyAllLinks As ICollection(Of Element) = revitlinkcollector.WherePasses(revitlinkclassfilter).ToElements()

                For Each MyLinkElement As Element In MyAllLinks
                    MyListofElementstoDelete.Add(MyLinkElement)
                Next

            End If

            'Delete unreferenced section views
            If PurgeItemsListBox.CheckedItems.Contains("Unreferenced Section Views") Then

                Dim sectioncollector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
                Dim sectioncategoryfilter As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_Views)
                Dim MyAllViews As ICollection(Of Element) = sectioncollector.WherePasses(sectioncategoryfilter).ToElements()

                For Each MyViewElement As Element In MyAllViews

                    If TypeOf MyViewElement Is ViewSection Then

                        Dim MyView As ViewSection = TryCast(MyViewElement, ViewSection)
                        Dim MyViewIsTemplate As Boolean = MyView.IsTemplate

                        If MyViewIsTemplate = False And MyView.ViewType = ViewType.Section Then

                            Try
                                ' A section counts as unreferenced when its "Sheet Name" parameter
                                ' is missing, empty, or its lookup throws; in all three cases it
                                ' is queued unless it is the active view.
                                Dim MySheetParam As Parameter = MyView.Parameter("Sheet Name")
                                If Not MySheetParam Is Nothing Then
                                    ' In Visual Basic a Nothing string equals "", so a parameter
                                    ' with no string value also counts as not placed on a sheet.
                                    If MySheetParam.AsString = "" Then
                                        If MyView.Id <> MyDoc.ActiveView.Id Then
                                            MyListofElementstoDelete.Add(MyViewElement)
                                        End If
                                    End If
                                Else
                                    If MyView.Id <> MyDoc.ActiveView.Id Then
                                        MyListofElementstoDelete.Add(MyViewElement)
                                    End If
                                End If
                            Catch ex As Exception
                                ' A failed parameter read is treated the same as an unplaced
                                ' section.
                                If MyView.Id <> MyDoc.ActiveView.Id Then
                                    MyListofElementstoDelete.Add(MyViewElement)
                                End If
                            End Try

                        End If

                    End If

                Next

            End If

            'Delete unused families
            If PurgeItemsListBox.CheckedItems.Contains("Unused Families") Then


                ' Holds the Family id of every placed family type; ids repeat freely because the
                ' list is only checked for membership.
                Dim UsedFamilyTypesIDsList As New List(Of ElementId)

                Dim instancecollector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
                ' Usage is read before any deletion runs, so a family placed only in a view that
                ' this same purge deletes still counts as used and is kept.
                Dim MyAllInstances As ICollection(Of Element) = instancecollector.WhereElementIsNotElementType.ToElements()

                For Each MyInstance As Element In MyAllInstances
                    Try
                        ' Instances whose type is not a FamilySymbol (walls, floors and the like,
                        ' or elements with no type) give Nothing and are skipped.
                        Dim MyType As FamilySymbol = TryCast(MyDoc.GetElement(MyInstance.GetTypeId), FamilySymbol)
                        If MyType IsNot Nothing Then
                            UsedFamilyTypesIDsList.Add(MyType.Family.Id)
                        End If
                    Catch ex As Exception
                        Dim MyError As String = ex.Message
                    End Try
                Next

                Dim categorycollector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
                Dim categoryclassfilter As ElementClassFilter = New ElementClassFilter(GetType(Family))
                Dim Myelements As ICollection(Of Element) = categorycollector.WherePasses(categoryclassfilter).ToElements()

                Dim MyFamiliesToPurge As New List(Of String)
                For Each MyElement As Element In Myelements
                    Dim MyFamily As Family = TryCast(MyElement, Family)
                    Dim MyFamilyCategory As String = MyFamily.FamilyCategory.Name
                    ' Families are protected by substring match on the lower-cased category name.
                    ' Example: "Detail Items" contains "detail" and is kept; "Furniture" matches
                    ' nothing and is deleted if none of its types is placed. Broad terms such as
                    ' "line" also protect categories like "Lighting Fixtures"? No: "lighting" does
                    ' not contain "line", but "Railings" and "Lines" both match.
                    If MyFamilyCategory.ToLower.Contains("curtain panel") _
                        Or MyFamilyCategory.ToLower.Contains("view") _
                        Or MyFamilyCategory.ToLower.Contains("elevation") _
                        Or MyFamilyCategory.ToLower.Contains("profile") _
                        Or MyFamilyCategory.ToLower.Contains("adaptive") _
                        Or MyFamilyCategory.ToLower.Contains("annot") _
                        Or MyFamilyCategory.ToLower.Contains("area") _
                        Or MyFamilyCategory.ToLower.Contains("line") _
                        Or MyFamilyCategory.ToLower.Contains("callout") _
                        Or MyFamilyCategory.ToLower.Contains("curve") _
                        Or MyFamilyCategory.ToLower.Contains("detail") _
                        Or MyFamilyCategory.ToLower.Contains("fill") _
                        Or MyFamilyCategory.ToLower.Contains("grid") _
                        Or MyFamilyCategory.ToLower.Contains("level") _
                        Or MyFamilyCategory.ToLower.Contains("analyt") _
                        Or MyFamilyCategory.ToLower.Contains("railing") _
                        Or MyFamilyCategory.ToLower.Contains("reference") _
                        Or MyFamilyCategory.ToLower.Contains("revision") _
                        Or MyFamilyCategory.ToLower.Contains("section") _
                        Or MyFamilyCategory.ToLower.Contains("site") _
                        Or MyFamilyCategory.ToLower.Contains("stair") _
                        Or MyFamilyCategory.ToLower.Contains("text") Then
                        'do nothing
                    Else
                        ' The test compares the Family's own id, which is what was recorded from
                        ' each placed type's Family.
                        If Not UsedFamilyTypesIDsList.Contains(MyElement.Id) Then
                            MyListofElementstoDelete.Add(MyElement)
                            MyFamiliesToPurge.Add(MyElement.Name)
                        End If
                    End If

                Next

            End If

            'Delete unused groups
            If PurgeItemsListBox.CheckedItems.Contains("Unused Groups") Then


                ' Type ids of every placed group instance, whether model or detail group.
                Dim UsedGroupTypesIDsList As New List(Of ElementId)

                Dim groupinstancecollector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
                Dim groupinstancefilter As ElementClassFilter = New ElementClassFilter(GetType(Group))
                Dim MyAllInstances As ICollection(Of Element) = groupinstancecollector.WherePasses(groupinstancefilter).ToElements()

                For Each MyInstance As Element In MyAllInstances
                    Dim MyGroup As Group = TryCast(MyInstance, Group)
                    Try
                        ' Every Group instance contributes its GroupType id; any failure is
                        ' ignored so one bad instance does not stop the scan.
                        UsedGroupTypesIDsList.Add(MyGroup.GetTypeId)
                    Catch ex As Exception
                        Dim MyError As String = ex.Message
                    End Try
                Next

                Dim grouptypecollector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
                Dim grouptypefilter As ElementClassFilter = New ElementClassFilter(GetType(GroupType))
                Dim MyGroupTypeElements As ICollection(Of Element) = grouptypecollector.WherePasses(grouptypefilter).ToElements()

                For Each MyElement As Element In MyGroupTypeElements
                    ' A GroupType with no placed instance in the collected list is queued for
                    ' deletion.
                    If Not UsedGroupTypesIDsList.Contains(MyElement.Id) Then
                        MyListofElementstoDelete.Add(MyElement)
                    End If
                Next

            End If

            ' Deletion happens in the order categories were scanned: views first, then links,
            ' families and groups.
            For Each MyElementtoDelete As Element In MyListofElementstoDelete
                Try
                    ' One failed deletion, such as an element already removed by an earlier delete
                    ' or queued twice, is swallowed so the remaining elements still go.
                    MyDoc.Delete(MyElementtoDelete.Id)
                Catch ex As Exception
                    'continue
                End Try

            Next

            ' The completion message appears before the commit, so it reports that the scans
            ' finished, not that the commit succeeded.
            MsgBox("Completed Purge.", MsgBoxStyle.OkOnly, "Completed Purge")
            MyTrans.Commit()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Error")
            ' Any exception raised while scanning discards every deletion made in this
            ' transaction.
            MyTrans.RollBack()
        End Try

    End Sub

    ''' <summary>
    ''' Clears every item by index; the list contents are unchanged.
    ''' </summary>
    Private Sub SelectNoneButton_Click(sender As System.Object, e As System.EventArgs) Handles SelectNoneButton.Click

        For X As Integer = 0 To PurgeItemsListBox.Items.Count - 1
            PurgeItemsListBox.SetItemChecked(X, False)
        Next

    End Sub

    ''' <summary>
    ''' Ticks every item by index, so a following purge runs all categories.
    ''' </summary>
    Private Sub SelectAllButton_Click(sender As System.Object, e As System.EventArgs) Handles SelectAllButton.Click

        For X As Integer = 0 To PurgeItemsListBox.Items.Count - 1
            PurgeItemsListBox.SetItemChecked(X, True)
        Next

    End Sub

    ''' <summary>
    ''' Builds the set of open documents whose Title equals the name of a Revit link type in the
    ''' given model; links with no open document are left out, and the set may be empty.
    ''' </summary>
    Private Function GetLinkedDocuments(ByVal MyCurrentDocument As Document) As DocumentSet

        Dim OutputDocumentSet As DocumentSet = New DocumentSet

        Dim Mylinkcollector As FilteredElementCollector = New FilteredElementCollector(MyCurrentDocument)
        ' Category and class filters together give link types only, not their placed instances.
        Dim MyList As IList(Of Element) = Mylinkcollector.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkType)).ToElements

        For Each MyLinkElement As Element In MyList
            Try

                Dim MyLink As RevitLinkType = TryCast(MyLinkElement, RevitLinkType)

                ' Only the first open document with a matching title is added for each link,
                ' because of the Exit For.
                For Each MyLoadedDoc As Document In MyApp.Application.Documents
                    ' Title is compared with the link type's Name by exact, case-sensitive string
                    ' equality.
                    If MyLoadedDoc.Title.Equals(MyLink.Name) Then
                        OutputDocumentSet.Insert(MyLoadedDoc)
                        Exit For
                    End If
                Next
            Catch ex As Exception
            End Try
        Next

        ' Exceptions for individual links are swallowed above, so the function always returns a
        ' set, never throws for one bad link.
        Return OutputDocumentSet

    End Function

    ''' <summary>
    ''' Returns the non-type elements of one built-in category in the given document.
    ''' </summary>
    Private Function ReturnElementCollectionFromCategory(ByVal CurrentCategory As BuiltInCategory, ByVal CurrentDocument As Document) As ICollection(Of Element)
        Dim categorycollector As FilteredElementCollector = New FilteredElementCollector(CurrentDocument)
        Dim categoryclassfilter1 As ElementCategoryFilter = New ElementCategoryFilter(CurrentCategory)
        ' The True argument inverts the class filter, so combined with the category filter it
        ' keeps instances and drops ElementType elements.
        Dim categoryclassfilter As ElementClassFilter = New ElementClassFilter(GetType(Autodesk.Revit.DB.ElementType), True)
        Dim MyLogicalAndFilter As LogicalAndFilter = New LogicalAndFilter(categoryclassfilter1, categoryclassfilter)
        Dim elements As ICollection(Of Element) = categorycollector.WherePasses(MyLogicalAndFilter).ToElements()

        Return elements
    End Function

    ''' <summary>
    ''' Returns preset names read from an INI file, or an empty list when the path finds no file.
    ''' </summary>
    Function GetListOfPTPresetsFromFile(INIPathToRead As String) As List(Of String)

        Dim OutputList As New List(Of String)
        ' Dir returns an empty string when nothing matches the path, which skips reading entirely.
        Dim MyFile As String = Dir(INIPathToRead)
        If MyFile <> "" Then

            Dim MyINIText As New List(Of String)
            Dim MyTxt As Array = IO.File.ReadAllLines(INIPathToRead)
            MyINIText.AddRange(MyTxt)
            ' The lines are already copied into MyINIText, so only the list is used from here on.
            System.Array.Clear(MyTxt, 0, MyTxt.Length)

            For X As Integer = 0 To MyINIText.Count - 1

                ' Any line containing the preset section marker is parsed, but the name is always
                ' cut from a fixed offset, which assumes the marker starts the line.
                If InStr(MyINIText(X), "[ParameterTransformerPreset") <> 0 Then

                    Dim MyEndIndex As Integer = MyINIText(X).IndexOf("]=")
                    ' The marker is 27 characters, and the name is taken from index 28, one
                    ' character later. Example: "[ParameterTransformerPreset_Walls]=1" has "]=" at
                    ' 33, so Substring(28, 5) gives "Walls". An index of 28 or less means an empty
                    ' or missing name, and the line is skipped.
                    If MyEndIndex > 28 Then
                        OutputList.Add(MyINIText(X).Substring(28, MyEndIndex - 28))
                    End If

                End If

            Next

        End If

        ' Names keep file order, and duplicates are kept.
        Return OutputList

    End Function

End Class
