Imports Autodesk
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports System.Windows.Media.Imaging
Imports System.IO


Partial Public Class PLink
    Inherits System.Windows.Forms.Form

    'Variables that hold all the mapping data from the file


    ''' <summary>
    ''' Pushes values for the selected element maps. It turns selected cells into full rows and
    ''' keeps the maps that have a source id. It turns the auto-updater off if it is running, then
    ''' reads and writes every pair inside one transaction. Afterwards it restores the updater,
    ''' refreshes the grid and reports completion.
    ''' </summary>
    Private Sub UpdateSelectedElementsButton_Click(sender As System.Object, e As System.EventArgs) Handles UpdateSelectedElementsButton.Click

        'Selects the full row when only one cell is selected in the datagrid
        For Each cell As DataGridViewCell In ElementMapsDataGrid.SelectedCells
            ' Promoting each cell's row means SelectedRows below also covers rows where the user
            ' clicked only a single cell.
            ElementMapsDataGrid.Rows(cell.RowIndex).Selected = True
        Next

        'Put the selected rows in a list
        Dim SelectedElementMaps As New List(Of ElementMap)
        For Each CurrentRow As DataGridViewRow In ElementMapsDataGrid.SelectedRows
            ' Maps with no source unique id fall into the empty first branch and are not passed to
            ' the transfer loop.
            Dim CurrentMapRow As ElementMap = GetElementMapFromSelectedDataGridRow(CurrentRow)
            If CurrentMapRow.SourceUniqueID Is Nothing Then
            ElseIf CurrentMapRow.SourceUniqueID IsNot Nothing Then
                SelectedElementMaps.Add(CurrentMapRow)
            End If
        Next

        Dim MyTools As New GeneralTools

        'Disable auto-updates for appropriate parameters
        Dim WasActive As Boolean = False

        Try
            ' The updater is identified by the add-in id plus a fixed GUID. The same id is rebuilt
            ' after the commit to decide whether to restore it.
            Dim AutoUpdaterID As UpdaterId = New UpdaterId(MyApp.ActiveAddInId, New Guid("AA43510F-38CB-4980-844C-72174A674DFF"))
            If UpdaterRegistry.IsUpdaterRegistered(AutoUpdaterID) Then
                ' WasActive remembers that the updater was running so it can be re-registered
                ' afterwards. Otherwise the values written below would trigger it while the batch
                ' runs.
                WasActive = True

                UpdaterRegistry.UnregisterUpdater(AutoUpdaterID)

                ToggleAutoUpdatesButton.Text = "Enable Auto-Updates"
                ToggleAutoUpdatesButton.BackColor = System.Drawing.Color.Orange
            End If
        Catch ex As Exception
            ' Errors here are swallowed. If the registry check throws, WasActive stays False and
            ' the updater is not re-registered later.
            Dim ErrorReport As String = ex.Message
        End Try

        ' One transaction covers every selected pair, so all destination writes are committed
        ' together. The transaction is passed into SetElementParametersFromMappedValues rather
        ' than being opened per element.
        Dim trans As New Transaction(MyDoc, "TransferLinkedValues")
        trans.Start()
        Dim Committed As Boolean = False
        Try
        For Each ElementMapInArray As ElementMap In SelectedElementMaps

            'Figure Out What Documents the element map refers to
            Dim SourceDoc As Document = GetDocumentFromDocumentName(ElementMapInArray.SourceDocumentName)
            Dim DestinationDoc As Document = GetDocumentFromDocumentName(ElementMapInArray.DestinationDocumentName)

            ' This read must run before the write below for the same pair. AllParameterMaps is
            ' replaced with the values taken from the source element for its parameter set, and
            ' the next call copies those values onto the destination element under the destination
            ' set.
            AllParameterMaps = FillParameterValuePairsFromElement(SourceDoc.GetElement(ElementMapInArray.SourceUniqueID), _
                                                                  SourceDoc, AllParameterMaps, ElementMapInArray.SourceParameterSet)

            SetElementParametersFromMappedValues(DestinationDoc.GetElement(ElementMapInArray.DestinationUniqueID), DestinationDoc, _
                                                 AllParameterMaps, ElementMapInArray.DestinationParameterSet, trans)


        Next
            ' A failure in the loop or the commit is rolled back. The grid refresh still follows,
            ' and a failure message replaces "Done Linking Values".
            Committed = (trans.Commit() = TransactionStatus.Committed)
        Catch ex As Exception
            Dim ErrorReport As String = ex.Message
        End Try
        If trans.GetStatus() = TransactionStatus.Started Then trans.RollBack()
        trans.Dispose()

        'Re-enable auto-updates with the new values
        Try

            Dim AutoUpdaterID As UpdaterId = New UpdaterId(MyApp.ActiveAddInId, New Guid("AA43510F-38CB-4980-844C-72174A674DFF"))
            ' Restores the updater only when it was registered on entry. It registers a new
            ' PlinkUpdater, adds its triggers, and re-attaches the DocumentChanged handler, then
            ' shows the enabled state on the button.
            If WasActive Then
                Dim MyUpdater As PlinkUpdater = New PlinkUpdater(MyApp.ActiveAddInId)
                UpdaterRegistry.RegisterUpdater(MyUpdater, True)
                UpdateTriggerForUpdater(MyUpdater.GetUpdaterId, True)
                RemoveHandler MyApp.Application.DocumentChanged, AddressOf ApplicationEvent_DocumentChanged_Handler
                AddHandler MyApp.Application.DocumentChanged, AddressOf ApplicationEvent_DocumentChanged_Handler

                ToggleAutoUpdatesButton.Text = "Disable Auto-Updates"
                ToggleAutoUpdatesButton.BackColor = System.Drawing.Color.PaleGreen
            End If


        Catch ex As Exception
            Dim ErrorReport As String = ex.Message
        End Try


        ' The grid is rebuilt either around the map in the current row or, with no current cell,
        ' around an ElementMap left at its default value.
        If ElementMapsDataGrid.CurrentCell IsNot Nothing Then
            TransferMapsToDataGrid(False, _
                                   GetElementMapFromSelectedDataGridRow(ElementMapsDataGrid.Rows(ElementMapsDataGrid.CurrentCell.RowIndex)), _
                                   False)
        Else
            Dim EmptyElementMap As ElementMap
            TransferMapsToDataGrid(False, EmptyElementMap, False)
        End If

        If Committed Then
            MsgBox("Done Linking Values", , "Parameter Linker")
        Else
            MsgBox("Values were not linked", , "Parameter Linker")
        End If

    End Sub

    ''' <summary>
    ''' Builds the list of names a user can pick for a mapping. It starts with fixed pseudo-property
    ''' names, then adds Wall.Width, room and space parameter names (prefixed "Room: " and "Space:
    ''' "), instance and type parameter names, and finally Sheet Number and OwnerView. With
    ''' UseElementList False the elements come from the maps: an exact "Destination" picks the
    ''' destination side and any other text picks the source. In that case they are appended to
    ''' MyElementList, so the caller must pass a list, not Nothing.
    ''' </summary>
    Public Function GetListOfPropertiesAndParametersFromElementMap(ByVal ElementMapList As List(Of ElementMap), ByVal SourceOrDestination As String, _
                                                         ByVal UseElementList As Boolean, ByVal MyElementList As List(Of Element)) As String()

        If UseElementList = False Then
            ' Empty input returns a one-element array holding an empty string rather than Nothing,
            ' so callers always receive an array.
            If ElementMapList.Count = 0 Then
                Dim ErrorList As String() = Nothing
                Dim i As Integer = 0
                ReDim Preserve ErrorList(0 To i)
                ErrorList(i) = ""
                GetListOfPropertiesAndParametersFromElementMap = ErrorList
                Exit Function
            End If
        Else
            If MyElementList.Count = 0 Then
                Dim ErrorList As String() = Nothing
                Dim i As Integer = 0
                ReDim Preserve ErrorList(0 To i)
                ErrorList(i) = ""
                GetListOfPropertiesAndParametersFromElementMap = ErrorList
                Exit Function
            End If
        End If

        ' Records family and type strings already processed, so each distinct type is examined
        ' only once.
        Dim FamiliesAndTypes As String() = Nothing
        Dim FamiliesAndTypesCount As Integer = 0

        Dim MyArray As String() = Nothing
        Dim I2 As Integer = 0

        Dim MyTools As New GeneralTools

        ' The array grows one slot at a time. I2 is always the next free index, and therefore the
        ' count. After the fixed block below it holds 26 entries, so the first discovered name
        ' lands at index 26.
        ReDim Preserve MyArray(0 To I2)
        MyArray(I2) = "Type"
        I2 += 1
        ReDim Preserve MyArray(0 To I2)
        MyArray(I2) = "Family"
        I2 += 1
        ReDim Preserve MyArray(0 To I2)
        MyArray(I2) = "Family and Type"
        I2 += 1

        ReDim Preserve MyArray(0 To I2)
        MyArray(I2) = "Space.Boundary"
        I2 += 1
        ReDim Preserve MyArray(0 To I2)
        MyArray(I2) = "Property.Host"
        I2 += 1
        ReDim Preserve MyArray(0 To I2)
        MyArray(I2) = "Category"
        I2 += 1

        ReDim Preserve MyArray(0 To I2)
        MyArray(I2) = "Property.IsWorkPlaneFlipped"
        I2 += 1
        ReDim Preserve MyArray(0 To I2)
        MyArray(I2) = "Rotation.Degrees"
        I2 += 1

        ReDim Preserve MyArray(0 To I2)
        MyArray(I2) = "Location.X"
        I2 += 1
        ReDim Preserve MyArray(0 To I2)
        MyArray(I2) = "Location.Y"
        I2 += 1
        ReDim Preserve MyArray(0 To I2)
        MyArray(I2) = "Location.Z"
        I2 += 1

        ReDim Preserve MyArray(0 To I2)
        MyArray(I2) = "Geometry.Center.X"
        I2 += 1
        ReDim Preserve MyArray(0 To I2)
        MyArray(I2) = "Geometry.Center.Y"
        I2 += 1
        ReDim Preserve MyArray(0 To I2)
        MyArray(I2) = "Geometry.Center.Z"
        I2 += 1

        ReDim Preserve MyArray(0 To I2)
        MyArray(I2) = "Element.Pinned"
        I2 += 1

        ReDim Preserve MyArray(0 To I2)
        MyArray(I2) = "Location.EndPointX"
        I2 += 1
        ReDim Preserve MyArray(0 To I2)
        MyArray(I2) = "Location.EndPointY"
        I2 += 1
        ReDim Preserve MyArray(0 To I2)
        MyArray(I2) = "Location.EndPointZ"
        I2 += 1

        ReDim Preserve MyArray(0 To I2)
        MyArray(I2) = "View.VisualStyle"
        I2 += 1

        ReDim Preserve MyArray(0 To I2)
        MyArray(I2) = "Project.FilePath"
        I2 += 1

        ReDim Preserve MyArray(0 To I2)
        MyArray(I2) = "Worksharing.CreatedBy"
        I2 += 1
        ReDim Preserve MyArray(0 To I2)
        MyArray(I2) = "Worksharing.CurrentOwner"
        I2 += 1
        ReDim Preserve MyArray(0 To I2)
        MyArray(I2) = "Worksharing.LastUpdateInCentralBy"
        I2 += 1

        ReDim Preserve MyArray(0 To I2)
        MyArray(I2) = "GUID"
        I2 += 1
        ReDim Preserve MyArray(0 To I2)
        MyArray(I2) = "ElementID"
        I2 += 1

        ReDim Preserve MyArray(0 To I2)
        MyArray(I2) = "[Category]->Family-Type"
        I2 += 1


        Dim HasSheet As Boolean = False
        Dim HasViewRef As Boolean = False
        Dim HasSpaceValues As Boolean = False
        Dim HasRoomValues As Boolean = False

        If UseElementList = False Then
            For Each ElementMapInArray As ElementMap In ElementMapList

                ' The element is taken from whichever side of the map SourceOrDestination selects.
                Dim MyElement As Element

                ' This MyDoc lives only inside this loop body. Everything after the loop,
                ' including the GeneralTools calls and GetLinkedDocuments, uses the form's MyDoc
                ' field.
                Dim MyDoc As Document

                If SourceOrDestination = "Destination" Then
                    MyDoc = GetDocumentFromDocumentName(ElementMapInArray.DestinationDocumentName)
                    MyElement = MyDoc.GetElement(ElementMapInArray.DestinationUniqueID)
                Else
                    MyDoc = GetDocumentFromDocumentName(ElementMapInArray.SourceDocumentName)
                    MyElement = MyDoc.GetElement(ElementMapInArray.SourceUniqueID)
                End If

                ' Ids that no longer resolve to an element are dropped rather than added as
                ' Nothing.
                If MyElement Is Nothing Then
                Else
                    MyElementList.Add(MyElement)
                End If

            Next
        End If

        ' Ensures "Wall.Width" is listed at most once, however many wall types appear.
        Dim WallWidthAdded As Boolean = False

        For Each Elem As Autodesk.Revit.DB.Element In MyElementList

            Dim FamilyAndType As String = MyTools.GetFamilyStringFromElement(Elem, MyDoc)
            ' The whole block, including reading parameters, runs only for the first element of
            ' each family and type string. For example, with two walls of the same type, only the
            ' first wall's parameters are listed.
            If FamiliesAndTypes Is Nothing OrElse Array.IndexOf(FamiliesAndTypes, FamilyAndType) <= -1 Then
                'If the family and type is already in the array, no need to redo these checks. They've already been done

                If WallWidthAdded = False Then
                    Dim wall As Wall = TryCast(Elem, Wall)
                    If Not wall Is Nothing Then
                        ReDim Preserve MyArray(0 To I2)
                        MyArray(I2) = "Wall.Width"
                        I2 += 1
                        WallWidthAdded = True
                    End If
                End If


                If HasSheet = False Then
                    ' Any element that casts to View sets the flag. Sheet Number is then appended
                    ' once at the end.
                    Dim MyView As View = TryCast(Elem, View)
                    If MyView Is Nothing = False Then
                        HasSheet = True
                    End If
                End If

                If HasViewRef = False Then
                    Try
                        If Not Elem.Category Is Nothing Then
                            ' The category is matched by its displayed name text. An exception
                            ' while reading it just leaves the flag unset.
                            If Elem.Category.Name.ToString = "View Reference" Then
                                HasViewRef = True
                            End If
                        End If
                    Catch ex As Exception
                        Dim errordummy As String = ex.Message
                    End Try
                End If

                ' Room and space lookups keep running for each new type until each one has been
                ' found once. After that they are skipped.
                If HasRoomValues = False Or HasSpaceValues = False Then

                    If HasRoomValues = False Then
                        Dim NewRoom As Room
                        Dim HasRoom As Boolean = False
                        Dim myfi As FamilyInstance = TryCast(Elem, FamilyInstance)
                        If (Not myfi Is Nothing) Then
                            Try
                                NewRoom = myfi.Room
                                ' HasRoom means the Room property was read without an exception,
                                ' even when it returned Nothing. That combination triggers the
                                ' search in linked models below.
                                HasRoom = True
                            Catch ex As Exception

                            End Try
                        Else
                            Dim mysp As Space = TryCast(Elem, Space)
                            If Not mysp Is Nothing Then
                                Try
                                    NewRoom = mysp.Room
                                    HasRoom = True
                                Catch ex As Exception

                                End Try
                            End If
                        End If
                        If NewRoom Is Nothing And HasRoom Then
                            ' TheTransform is declared outside the loop over linked documents.
                            ' When no link instance matches a later document, it keeps the value
                            ' found for an earlier one.
                            Dim TheTransform As Autodesk.Revit.DB.Transform

                            ' Only models that are open in the application and whose title equals
                            ' a link type name are searched; see GetLinkedDocuments.
                            Dim MyDocSet As DocumentSet = GetLinkedDocuments(MyDoc)
                            For Each MyLinkedDoc As Document In MyDocSet

                                Dim collector As New FilteredElementCollector(MyDoc)
                                ' The collector is rebuilt for every linked document because a
                                ' FilteredElementCollector is consumed by ToElements.
                                Dim linkList As IList(Of Autodesk.Revit.DB.Element) = collector.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkInstance)).ToElements()
                                For Each linktype As Autodesk.Revit.DB.Element In linkList

                                    Try
                                        Dim rvtlinkinst As RevitLinkInstance = TryCast(linktype, RevitLinkInstance)
                                        If Not rvtlinkinst Is Nothing Then

                                            ' A link instance is matched to the linked document by
                                            ' its name starting with the document title. The first
                                            ' match supplies the transform.
                                            If rvtlinkinst.Name.StartsWith(MyLinkedDoc.Title) = True Then

                                                TheTransform = rvtlinkinst.GetTotalTransform()
                                                GoTo ExitForLoop1
                                            End If
                                        End If
                                    Catch ex As Exception
                                    End Try

                                Next
ExitForLoop1:

                                ' The probe point is the element's location point or, for
                                ' curve-based elements, the curve's start point. Other location
                                ' types jump past this and leave no point.
                                Dim LocPoint As LocationPoint = TryCast(Elem.Location, LocationPoint)
                                Dim TheLocation As XYZ
                                If LocPoint Is Nothing Then
                                    Dim LocCurve As LocationCurve = TryCast(Elem.Location, LocationCurve)
                                    If LocCurve Is Nothing Then
                                        GoTo SkipThisTry
                                    Else
                                        TheLocation = New XYZ(LocCurve.Curve.GetEndPoint(0).X, LocCurve.Curve.GetEndPoint(0).Y, LocCurve.Curve.GetEndPoint(0).Z)
                                    End If
                                Else
                                    TheLocation = New XYZ(LocPoint.Point.X, LocPoint.Point.Y, LocPoint.Point.Z)
                                End If
SkipThisTry:

                                If TheTransform Is Nothing = False And TheLocation Is Nothing = False Then
                                    ' The inverse of the total transform of the matched link
                                    ' instance is applied to the host-model point before asking the
                                    ' linked model for a room.
                                    TheLocation = TheTransform.Inverse.OfPoint(TheLocation)
                                End If

                                If Not TheLocation Is Nothing Then
                                    ' The search stops at the first linked document that gets a
                                    ' probe point, whether or not GetRoomAtPoint finds a room
                                    ' there.
                                    NewRoom = MyLinkedDoc.GetRoomAtPoint(TheLocation)
                                    GoTo ExitForLoop
                                End If

                            Next
ExitForLoop:

                        End If

                        If NewRoom Is Nothing = False Then
                            ' Room parameter names get a "Room: " prefix so they cannot collide
                            ' with element parameters of the same name. Duplicates are checked on
                            ' the prefixed text.
                            Dim TheParameters As Autodesk.Revit.DB.ParameterSetIterator = NewRoom.Parameters.GetEnumerator()
                            While TheParameters.MoveNext()
                                Dim MyParameter As Parameter = TheParameters.Current
                                If Not MyParameter.Definition Is Nothing Then
                                    If MyArray Is Nothing OrElse Array.IndexOf(MyArray, "Room: " & MyParameter.Definition.Name) <= -1 Then
                                        'If the parameter is already in the array, don't add c

                                        ReDim Preserve MyArray(0 To I2)
                                        MyArray(I2) = "Room: " & MyParameter.Definition.Name
                                        I2 += 1
                                    End If
                                End If
                            End While
                            ' Set only when a room was found, so later types keep trying until one
                            ' resolves a room.
                            HasRoomValues = True
                        End If
                    End If

                    If HasSpaceValues = False Then
                        ' Spaces are read only from family instances in the host model, with no
                        ' search in linked models. Any exception is swallowed and HasSpaceValues
                        ' stays False.
                        Dim myfi As FamilyInstance = TryCast(Elem, FamilyInstance)
                        If Not myfi Is Nothing Then
                            Try
                                Dim MySpace As Space = myfi.Space
                                If Not MySpace Is Nothing Then
                                    Dim TheParameters As Autodesk.Revit.DB.ParameterSetIterator = MySpace.Parameters.GetEnumerator()
                                    While TheParameters.MoveNext()
                                        Dim MyParameter As Parameter = TheParameters.Current
                                        If Not MyParameter.Definition Is Nothing Then
                                            If MyArray Is Nothing OrElse Array.IndexOf(MyArray, "Space: " & MyParameter.Definition.Name) <= -1 Then
                                                'If the parameter is already in the array, don't add c

                                                ReDim Preserve MyArray(0 To I2)
                                                MyArray(I2) = "Space: " & MyParameter.Definition.Name
                                                I2 += 1
                                            End If
                                        End If
                                    End While
                                    HasSpaceValues = True
                                End If
                            Catch ex As Exception
                            End Try
                        End If
                    End If
                End If

                ' The type is recorded after its checks, so the test at the top of the loop skips
                ' later elements of the same type.
                ReDim Preserve FamiliesAndTypes(0 To FamiliesAndTypesCount)
                FamiliesAndTypes(FamiliesAndTypesCount) = FamilyAndType
                FamiliesAndTypesCount += 1

                Dim itor1 As Autodesk.Revit.DB.ParameterSetIterator = Elem.Parameters.GetEnumerator()
                ' Instance parameters without a definition are skipped. The names are deduplicated
                ' against everything listed so far, including the fixed entries.
                While itor1.MoveNext()
                    Dim Param As Parameter = itor1.Current
                    If Not Param.Definition Is Nothing Then
                        If MyArray Is Nothing OrElse Array.IndexOf(MyArray, Param.Definition.Name) <= -1 Then
                            'If the parameter is already in the array, don't add c

                            ReDim Preserve MyArray(0 To I2)
                            MyArray(I2) = Param.Definition.Name
                            I2 += 1
                        End If
                    End If
                End While

                ' Type parameters come from GeneralTools and may be Nothing. A type parameter
                ' whose name matches an instance parameter is listed only once.
                Dim TypeParamIterator As Autodesk.Revit.DB.ParameterSetIterator = MyTools.GetTypeParameterSetIterator(Elem, MyDoc)
                If Not TypeParamIterator Is Nothing Then
                    While TypeParamIterator.MoveNext()
                        Dim Param As Parameter = TypeParamIterator.Current
                        If Not Param.Definition Is Nothing Then
                            If MyArray Is Nothing OrElse Array.IndexOf(MyArray, Param.Definition.Name) <= -1 Then
                                'If the parameter is already in the array, don't add c

                                ReDim Preserve MyArray(0 To I2)
                                MyArray(I2) = Param.Definition.Name
                                I2 += 1
                            End If
                        End If
                    End While
                End If

            End If


        Next

        ' Sheet Number and OwnerView are appended last, and only when no parameter of that name
        ' was already listed.
        If HasSheet And Array.IndexOf(MyArray, "Sheet Number") <= -1 Then
            ReDim Preserve MyArray(0 To I2)
            MyArray(I2) = "Sheet Number"
            I2 += 1
        End If

        If HasViewRef And Array.IndexOf(MyArray, "OwnerView") <= -1 Then
            ReDim Preserve MyArray(0 To I2)
            MyArray(I2) = "OwnerView"
            I2 += 1
        End If

        GetListOfPropertiesAndParametersFromElementMap = MyArray

    End Function

    ''' <summary>
    ''' Collects the open documents that the given model links to. Each link type element is matched
    ''' by name to an open document's title. Link types whose model is not open contribute nothing,
    ''' and any exception skips that link.
    ''' </summary>
    Private Function GetLinkedDocuments(ByVal MyCurrentDocument As Document) As DocumentSet

        Dim MyDocSet As New DocumentSet

        Dim collector As New FilteredElementCollector(MyCurrentDocument)

        Dim resultList As IList(Of Autodesk.Revit.DB.Element) = collector.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkType)).ToElements()

        For Each elem As Autodesk.Revit.DB.Element In resultList

            Try
                Dim rvt_Link As RevitLinkType = TryCast(elem, RevitLinkType)


                For Each MyDoc As Document In MyApp.Application.Documents
                    If MyDoc.Title.Equals(rvt_Link.Name) Then
                        MyDocSet.Insert(MyDoc)
                        ' Jumps to the next link type after the first matching document, so each
                        ' link adds at most one document.
                        GoTo NextLoop
                    End If
                Next


            Catch ex As Exception
            End Try
NextLoop:
        Next

        GetLinkedDocuments = MyDocSet

    End Function

    Private Sub SortParametersComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SortParametersComboBox.SelectedIndexChanged
        If DoneInitializing = True Then
            ' The chosen parameter name drives re-sorting through
            ' UpdateAllSortingParametersFromParameterName.
            UpdateAllSortingParametersFromParameterName(SortParametersComboBox.Text)
        End If
    End Sub


    Private Sub CreateAndSetCurrentButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateAndSetCurrentButton.Click

        Dim TempParameterMap As ParameterMap
        Dim NewName As String = ""
        ' InputBox returns an empty string both on Cancel and on blank input. Either way the sub
        ' exits without creating a set.
        NewName = InputBox("New Parameter Set Name:", "New Parameter Set")

        If NewName = "" Then
            Exit Sub
        End If

        'Make The new parameterSet
        TempParameterMap.MapName = NewName

        'Add it to A Copy of The list
        If AllParameterMaps.Contains(TempParameterMap) = False Then   'If it's alrady in the list, ignore the add button

            ' The file is rewritten with all three lists right after the add, so the new set is
            ' saved even if the form is closed without further changes.
            AllParameterMaps.Add(TempParameterMap)

            'Save The list to the file
            WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)

            ParametersInSetDataGridView.Rows.Clear()
            RefreshParameterMapComboBoxesFromMap()

            If ParametersInSetDataGridView.Rows.Count = 0 Then
                EmptySetLabel.Visible = True
            Else
                EmptySetLabel.Visible = False
            End If

            ' Switches to the second tab so the newly created, empty set is in view.
            If TabControl1.SelectedIndex <> 1 Then
                TabControl1.SelectedIndex = 1
            End If
        End If

        ' Runs even when the set already existed, so entering an existing name simply makes that
        ' set current.
        CurrentParamSetComboBox.Text = TempParameterMap.MapName

    End Sub

End Class
