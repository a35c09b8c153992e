Option Explicit On

Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.IO
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports System.Windows.Forms

Public Class PlinkUpdater
    Implements Autodesk.Revit.DB.IUpdater

    ''' <summary>
    ''' Updater id built once in the constructor from the add-in id and a fixed GUID, and handed
    ''' back to Revit by GetUpdaterId.
    ''' </summary>
    Private m_updaterId As Autodesk.Revit.DB.UpdaterId = Nothing
    ''' <summary>
    ''' MyApp and MyDoc are set at the start of every Execute call, and the helper methods read
    ''' them, so those helpers are only valid during or after an Execute.
    ''' </summary>
    Dim MyApp As UIApplication
    Dim MyDoc As Document
    Dim docs As DocumentSet

    ''' <summary>
    ''' Runs when Revit reports changes. It merges added and modified ids, reloads the maps from the
    ''' project file, and links new element pairs from the saved rules. It then pushes parameter
    ''' values for each changed element and shows a non-blocking notice if any write failed.
    ''' </summary>
    Public Sub Execute(ByVal data As Autodesk.Revit.DB.UpdaterData) Implements Autodesk.Revit.DB.IUpdater.Execute
        Try

            ' The added ids are appended to the modified list, so newly placed elements are pushed
            ' like edited ones. The combined list is also passed to every push call, which uses it
            ' to decide when not to push values back to a source element.
            Dim AllModifiedElementIDs As List(Of ElementId) = data.GetModifiedElementIds()
            Dim AllAddedElementIDs As List(Of ElementId) = data.GetAddedElementIds()

            For Each AddedID As ElementId In AllAddedElementIDs
                AllModifiedElementIDs.Add(AddedID)
            Next


            ' The document must be stored before GetPLinkFilePath and GetDocumentFromDocumentName
            ' run, because both read MyDoc and MyApp.
            MyDoc = data.GetDocument()
            MyApp = New UIApplication(MyDoc.Application)

            ' The reader returns its lists in a fixed order: index 0 holds parameter maps, 1 holds
            ' element maps and 2 holds rules. It returns Nothing when the file is missing or the
            ' read fails, and in that case the lists left from the previous run stay in use.
            Dim AllListsFromFile As List(Of Object) = ReadElementAndParameterMapsFromTextFile(GetPLinkFilePath())
            If AllListsFromFile IsNot Nothing Then
                ' Each in-memory list is replaced by the list from the file, so links and maps are
                ' rebuilt from disk on every run.
                If AllListsFromFile.Item(0) IsNot Nothing Then
                    AllParameterMaps.Clear()
                    AllParameterMaps = AllListsFromFile.Item(0)
                End If
                If AllListsFromFile.Item(1) IsNot Nothing Then
                    AllElementMaps.Clear()
                    AllElementMaps = AllListsFromFile.Item(1)
                End If
                If AllListsFromFile.Item(2) IsNot Nothing Then
                    AllMatchElementRules.Clear()
                    AllMatchElementRules = AllListsFromFile.Item(2)
                End If
            End If
            ' Runs after the file is loaded so that links created from rules join AllElementMaps
            ' before any values are pushed. Nothing here writes those links back to the file, so
            ' they are recreated from the rules each time.
            AddLinksFromSavedRules()

            ' Stays True only if every changed element pushed all its values; one failure does not
            ' stop the remaining elements from being processed.
            Dim AllChangesPushed As Boolean = True

            For Each MyID As ElementId In AllModifiedElementIDs
                Dim WasSuccess As Boolean = PushDataFromElementInCurrentDoc(MyID, MyDoc, AllModifiedElementIDs)
                If WasSuccess = False Then
                    AllChangesPushed = False
                End If
            Next

            If AllChangesPushed = False Then
                Dim UF As New ModelessMessage("Not all parameter values were permitted to synchronize.  Open the Parameter Linker to resolve any discrepancies." & vbCrLf & vbCrLf & "Note: This message can be ignored and will automatically close.", "Parameter Linker Sync Message", 0.75, 7)

                ' Manual positioning puts the notice in the lower-right corner of the working area
                ' of the screen that holds the form. For example, with a working area whose right
                ' edge is 1920 and bottom edge is 1040, a 400 by 150 form lands at (1520, 890).
                UF.StartPosition = FormStartPosition.Manual
                Try

                    Dim screenRect As System.Drawing.Rectangle = System.Windows.Forms.Screen.GetWorkingArea(UF)
                    UF.Location = New System.Drawing.Point(screenRect.Right - UF.Size.Width, screenRect.Bottom - UF.Size.Height)

                Catch ex As Exception
                    ' A positioning failure is swallowed, and the notice is still shown at its
                    ' default location.
                    Dim ErrString As String = ex.Message
                End Try
                UF.TopMost = True
                ' Show rather than ShowDialog, so the notice does not block Revit while it is
                ' open.
                UF.Show()
            End If

        Catch ex As Exception
            ' Any exception raised during the update is reported in a message box instead of
            ' propagating out of the updater.
            MsgBox(ex.Message)
            Dim ErrString As String = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' For each saved rule, collects the non-type elements in the source and destination documents
    ''' that pass the rule's category, family and type filter. It reads the rule's parameter from
    ''' each, pairs source and destination elements whose values are equal, and adds a new
    ''' ElementMap for each pair that is not already linked.
    ''' </summary>
    Private Sub AddLinksFromSavedRules()
        Dim GT As New GeneralTools()
        Dim currentindex As Integer = 0
        Dim CollectedElements As New List(Of Element)
        Dim MoreCollectedElements As New List(Of Element)
        Dim NewSourceElements As New List(Of ElementMap)
        Dim NewDestinationElements As New List(Of ElementMap)

        'Find the elements that satisfy the element collection rules
        For Each Rule As MatchElementsRule In AllMatchElementRules
            ' When no open document has this file name, the lookup falls back to the current
            ' document, so a rule naming a closed document collects elements from the active one.
            Dim SourceDoc As Document = GetDocumentFromDocumentName(Rule.SourceDocument)
            Dim SourceCollector As New FilteredElementCollector(SourceDoc)
            ' Only element instances are collected; element types are excluded.
            Dim SourceColl As System.Collections.Generic.ICollection(Of Element) = SourceCollector.WhereElementIsNotElementType.ToElements()
            ' The lists are reused across rules and cleared here, so matches from the previous
            ' rule do not carry over.
            CollectedElements.Clear()

            For Each MyElement As Element In SourceColl
                'Determine if current family/type associated with the current element meets the rule settings for which elements will process each row
                If Rule.SourceCategory <> "" And Rule.SourceFamily = "" And Rule.SourceType = "" Then
                    If GT.GetCategoryString(MyElement, SourceDoc) = Rule.SourceCategory Then
                        CollectedElements.Add(MyElement)
                    End If
                ElseIf Rule.SourceCategory <> "" And Rule.SourceFamily <> "" And Rule.SourceType = "" Then
                    If GT.GetCategoryString(MyElement, SourceDoc) = Rule.SourceCategory Then
                        If GT.GetFamilyStringFromElement(MyElement, SourceDoc) = Rule.SourceFamily Then
                            CollectedElements.Add(MyElement)
                        End If
                    End If
                ElseIf Rule.SourceCategory <> "" And Rule.SourceFamily <> "" And Rule.SourceType <> "" Then
                    If GT.GetCategoryString(MyElement, SourceDoc) = Rule.SourceCategory Then
                        If GT.GetFamilyStringFromElement(MyElement, SourceDoc) = Rule.SourceFamily Then
                            If GT.GetTypeStringFromElement(MyElement, SourceDoc) = Rule.SourceType Then
                                CollectedElements.Add(MyElement)
                            End If
                        End If
                    End If
                End If
            Next

            Dim DestinationDoc As Document = GetDocumentFromDocumentName(Rule.DestinationDocument)
            Dim DestinationCollector As New FilteredElementCollector(DestinationDoc)
            Dim DestinationColl As System.Collections.Generic.ICollection(Of Element) = DestinationCollector.WhereElementIsNotElementType.ToElements()
            MoreCollectedElements.Clear()

            ' Same three-level filter as the source side, applied with the rule's destination
            ' fields.
            For Each MyElement As Element In DestinationColl
                'Determine if current familytype associated with the current element meets the rule settings for which elements will process each row
                If Rule.DestinationCategory <> "" And Rule.DestinationFamily = "" And Rule.DestinationType = "" Then
                    If GT.GetCategoryString(MyElement, DestinationDoc) = Rule.DestinationCategory Then
                        MoreCollectedElements.Add(MyElement)
                    End If
                ElseIf Rule.DestinationCategory <> "" And Rule.DestinationFamily <> "" And Rule.DestinationType = "" Then
                    If GT.GetCategoryString(MyElement, DestinationDoc) = Rule.DestinationCategory Then
                        If GT.GetFamilyStringFromElement(MyElement, DestinationDoc) = Rule.DestinationFamily Then
                            MoreCollectedElements.Add(MyElement)
                        End If
                    End If
                ElseIf Rule.DestinationCategory <> "" And Rule.DestinationFamily <> "" And Rule.DestinationType <> "" Then
                    If GT.GetCategoryString(MyElement, DestinationDoc) = Rule.DestinationCategory Then
                        If GT.GetFamilyStringFromElement(MyElement, DestinationDoc) = Rule.DestinationFamily Then
                            If GT.GetTypeStringFromElement(MyElement, DestinationDoc) = Rule.DestinationType Then
                                MoreCollectedElements.Add(MyElement)
                            End If
                        End If
                    End If
                End If
            Next

            ' For each destination element, the rule parameter's value is kept in
            ' SortingParameter, which serves as the temporary matching key.
            NewDestinationElements.Clear()
            For Each MyElement As Element In MoreCollectedElements
                Dim DestValue As String = GT.GetParameterOrPropertyValue(MyElement, Rule.DestinationParameterName, DestinationDoc, "Either")
                ' Elements with an empty value are skipped, so blank values never pair up.
                If DestValue = "" Then
                    Continue For
                End If
                Dim NewDestinationMap As New ElementMap
                NewDestinationMap.DestinationDocumentName = Rule.DestinationDocument
                NewDestinationMap.DestinationID = MyElement.Id.ToString
                NewDestinationMap.DestinationUniqueID = MyElement.UniqueId.ToString
                NewDestinationMap.SortingParameter = DestValue
                NewDestinationElements.Add(NewDestinationMap)
            Next

            ' Builds source candidates the same way, with the value of the rule's source parameter
            ' as the key.
            NewSourceElements.Clear()
            For Each MyElement As Element In CollectedElements
                Dim SourceValue As String = GT.GetParameterOrPropertyValue(MyElement, Rule.SourceParameterName, SourceDoc, "Either")
                If SourceValue = "" Then
                    Continue For
                End If
                Dim NewSourceMap As New ElementMap
                NewSourceMap.SourceDocumentName = Rule.SourceDocument
                NewSourceMap.SourceID = MyElement.Id.ToString
                NewSourceMap.SourceUniqueID = MyElement.UniqueId.ToString
                NewSourceMap.SortingParameter = SourceValue
                NewSourceElements.Add(NewSourceMap)
            Next

            ' Pairs are found with a nested loop and exact string equality of the two values. For
            ' example, source values "A1" and "B2" against destination values "A1", "A1" and "C3"
            ' link the "A1" source to both "A1" destinations and link "B2" to nothing.
            If NewSourceElements.Count > 0 Then
                For Each NewSourceMap As ElementMap In NewSourceElements
                    Dim FoundMatch As Boolean = False
                    For Each NewDestinationMap As ElementMap In NewDestinationElements
                        If NewDestinationMap.SortingParameter = NewSourceMap.SortingParameter Then
                            Dim LinkAlreadyExists As Boolean = False
                            ' A destination that already has a link under this rule's parameter
                            ' set is skipped, even if that link came from a different source. The
                            ' first source that matches therefore keeps the destination.
                            For Each ExistingElementMap As ElementMap In AllElementMaps
                                If ExistingElementMap.DestinationUniqueID = NewDestinationMap.DestinationUniqueID And ExistingElementMap.DestinationParameterSet = Rule.ParameterSet & "-[Element2]" Then
                                    LinkAlreadyExists = True
                                    Exit For
                                End If
                            Next
                            ' When the rule's ParameterSet is empty, new links leave
                            ' DestinationParameterSet unset, so this check never matches them and
                            ' only the Contains test below stops repeats.
                            If LinkAlreadyExists = True Then
                                Continue For
                            End If
                            Dim ElementLinkToAdd As New ElementMap
                            ElementLinkToAdd.SourceUniqueID = NewSourceMap.SourceUniqueID
                            ElementLinkToAdd.SourceID = NewSourceMap.SourceID
                            ElementLinkToAdd.SourceDocumentName = NewSourceMap.SourceDocumentName
                            ElementLinkToAdd.DestinationUniqueID = NewDestinationMap.DestinationUniqueID
                            ElementLinkToAdd.DestinationID = NewDestinationMap.DestinationID
                            ElementLinkToAdd.DestinationDocumentName = NewDestinationMap.DestinationDocumentName

                            ' SortingParameter is rebuilt in the same format the file reader uses:
                            ' name text, an underscore, the source unique id, then the destination
                            ' id. For example, name "X", unique id "U" and destination id "42"
                            ' give "X_U42".
                            Dim Doc As Document = GetDocumentFromDocumentName(ElementLinkToAdd.SourceDocumentName)
                            Dim TempElement As Element = Doc.GetElement(ElementLinkToAdd.SourceUniqueID)
                            Dim LinkName As String = GT.GetFamilyNameAndTypeString(TempElement, Doc)
                            ElementLinkToAdd.SortingParameter = LinkName & "_" & ElementLinkToAdd.SourceUniqueID & ElementLinkToAdd.DestinationID
                            ' Links made from rules get "-", while links loaded from the file get
                            ' "+".
                            ElementLinkToAdd.ShowParameters = "-"
                            ' The set name is stored with a side tag, for example
                            ' "Fire-[Element1]" on the source and "Fire-[Element2]" on the
                            ' destination. During a push, the text before the last hyphen picks
                            ' the parameter maps and the tag picks which parameter-name column to
                            ' use.
                            If Rule.ParameterSet <> "" Then
                                ElementLinkToAdd.SourceParameterSet = Rule.ParameterSet & "-[Element1]"
                                ElementLinkToAdd.DestinationParameterSet = Rule.ParameterSet & "-[Element2]"
                            End If
                            ' Contains uses ElementMap.Equals, which compares only the unique ids
                            ' and document names of the two sides. A pair already linked under
                            ' another parameter set is therefore not added again.
                            If AllElementMaps.Contains(ElementLinkToAdd) = False Then
                                AllElementMaps.Add(ElementLinkToAdd)
                                currentindex = currentindex + 1
                            End If
                            FoundMatch = True
                        End If
                    Next
                Next
            End If


        Next

        If currentindex > 0 Then
        End If

    End Sub

    Public Function GetAdditionalInformation() As String Implements Autodesk.Revit.DB.IUpdater.GetAdditionalInformation
        Return "This updater monitors changes in linked elements by the Parameter Linker."
    End Function

    Public Function GetChangePriority() As Autodesk.Revit.DB.ChangePriority Implements Autodesk.Revit.DB.IUpdater.GetChangePriority
        ' The priority Revit uses to order this updater among others reacting to the same change.
        Return ChangePriority.GridsLevelsReferencePlanes
    End Function

    Public Function GetUpdaterId() As Autodesk.Revit.DB.UpdaterId Implements Autodesk.Revit.DB.IUpdater.GetUpdaterId
        Return m_updaterId
    End Function

    Public Function GetUpdaterName() As String Implements Autodesk.Revit.DB.IUpdater.GetUpdaterName
        Return "Parameter Linker Updater"
    End Function

    Public Sub New(ByVal id As AddInId)
        ' The GUID is fixed, so the updater id is identical on every run and Revit can recognise
        ' the same updater across sessions.
        m_updaterId = New Autodesk.Revit.DB.UpdaterId(id, New Guid("AA43510F-38CB-4980-844C-72174A674DFF"))
    End Sub

    ''' <summary>
    ''' One link between two elements. Both sides carry an element id, a unique id, a document file
    ''' name and a parameter-set tag, and SortingParameter holds either a match key or a name for
    ''' the link.
    ''' </summary>
    Structure ElementMap
        Public SourceUniqueID As String
        Public SourceID As String
        Public SourceDocumentName As String
        Public SourceParameterSet As String
        Public DestinationUniqueID As String
        Public DestinationID As String
        Public DestinationDocumentName As String
        Public DestinationParameterSet As String
        Public ShowParameters As String
        Public SortingParameter As String
        Public Overrides Function Equals(obj As Object) As Boolean
            'Compare two element maps
            Try
                ' Equality covers the source and destination unique ids and document names only;
                ' the ids, parameter sets and ShowParameters are ignored. An obj of another type
                ' makes the cast throw, and the method returns False.
                Dim Current1SourceUniqueID As String = CType(obj, ElementMap).SourceUniqueID
                Dim Current1SourceDocumentName As String = CType(obj, ElementMap).SourceDocumentName
                Dim Current1DestinationUniqueID As String = CType(obj, ElementMap).DestinationUniqueID
                Dim Current1DestinationDocumentName As String = CType(obj, ElementMap).DestinationDocumentName


                If Current1SourceUniqueID = SourceUniqueID And Current1SourceDocumentName = SourceDocumentName And Current1DestinationUniqueID = DestinationUniqueID And Current1DestinationDocumentName = DestinationDocumentName Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try
        End Function
    End Structure


    ''' <summary>
    ''' Names one parameter on each side of a link under a map name. ValueToUse carries the value
    ''' read from the source element until it is written to the destination.
    ''' </summary>
    Structure ParameterMap
        Public MapName As String
        Public Element1ParameterName As String
        Public Element2ParameterName As String
        Public ValueToUse As String
        Public Prefix As String
        Public Suffix As String
        Public Formula As String
        Public Overrides Function Equals(obj As Object) As Boolean
            'Compare two parameter maps
            Try
                ' Equality covers the map name and both parameter names; the value, prefix, suffix
                ' and formula are ignored.
                Dim Current1MapName As String = CType(obj, ParameterMap).MapName
                Dim Current1Element1ParameterName As String = CType(obj, ParameterMap).Element1ParameterName
                Dim Current1Element2ParameterName As String = CType(obj, ParameterMap).Element2ParameterName

                If Current1MapName = MapName And Current1Element1ParameterName = Element1ParameterName And Current1Element2ParameterName = Element2ParameterName Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try
        End Function
    End Structure


    ''' <summary>
    ''' A saved rule describing which elements to collect on each side and which parameters to
    ''' compare so that matching pairs can be linked.
    ''' </summary>
    Structure MatchElementsRule
        Public SourceDocument As String
        Public SourceCategory As String
        Public SourceFamily As String
        Public SourceType As String
        Public SourceParameterName As String
        Public ComparisonOperator As String
        Public DestinationDocument As String
        Public DestinationCategory As String
        Public DestinationFamily As String
        Public DestinationType As String
        Public DestinationParameterName As String
        Public RuleName As String
        Public ParameterSet As String
        Public Overrides Function Equals(obj As Object) As Boolean
            'Compare two rules
            Try
                ' Rules are equal when their RuleName matches, whatever their other fields
                ' contain.
                Dim Current1RuleName As String = CType(obj, MatchElementsRule).RuleName
                If Current1RuleName = RuleName Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try
        End Function
    End Structure

    ''' <summary>
    ''' Shared state for Execute, AddLinksFromSavedRules and PushDataFromElementInCurrentDoc,
    ''' replaced from the file at the start of each Execute.
    ''' </summary>
    Dim AllParameterMaps As New List(Of ParameterMap)
    Dim AllElementMaps As New List(Of ElementMap)
    Dim AllMatchElementRules As New List(Of MatchElementsRule)

    ''' <summary>
    ''' Gathers every link that touches the changed element and points it in the direction the
    ''' values should flow. It copies mapped values from source to destination for each link and
    ''' returns False if any write reported an error.
    ''' </summary>
    Public Function PushDataFromElementInCurrentDoc(ByVal CurrentElementID As ElementId, ByVal MyDoc As Document, ByVal MyListOfChangedElements As List(Of ElementId)) As Boolean
        Dim AllTransfersSuccessful As Boolean = True
        Dim ReturnList As New List(Of ElementMap)
        Dim WasSuccess As Boolean


        For Each EM As ElementMap In AllElementMaps
            ' Both ends are looked up by unique id in the current document only, so a link is used
            ' only when the relevant end exists there. The match against the changed element,
            ' however, compares element id strings.
            Dim SourceElement As Element = MyDoc.GetElement(EM.SourceUniqueID)
            Dim DestinationElement As Element = MyDoc.GetElement(EM.DestinationUniqueID)
            Dim SourceFound As Boolean = False
            Dim DestinationFound As Boolean = False
            If SourceElement IsNot Nothing Then
                SourceFound = True
            End If
            If DestinationElement IsNot Nothing Then
                DestinationFound = True
            End If

            ' When the changed element is the source, the link is used as is. Because of the
            ' ElseIf, a link whose two ends are the same element is only pushed forward.
            If SourceFound = True And EM.SourceID = CurrentElementID.ToString Then
                ReturnList.Add(EM)
            ElseIf DestinationFound = True And EM.DestinationID = CurrentElementID.ToString Then
                Dim DoNotPushToOther As Boolean = False
                ' If the link's source also changed in this batch, the reverse push is skipped so
                ' that the source's edit wins. For example, if source 100 and destination 200 both
                ' changed, the call for 100 pushes 100 to 200, and the call for 200 skips the
                ' reverse because 100 is in the list.
                For Each EID As ElementId In MyListOfChangedElements
                    If EM.SourceID = EID.ToString Then
                        DoNotPushToOther = True
                    End If
                Next
                If DoNotPushToOther = True Then
                    Continue For
                End If

                ' The reversed copy swaps every field, including the parameter-set tags, so the
                ' destination's tag now sits on the source side and decides which name column is
                ' read.
                Dim em2 As New ElementMap
                em2.SourceDocumentName = EM.DestinationDocumentName
                em2.SourceID = EM.DestinationID
                em2.SourceParameterSet = EM.DestinationParameterSet
                em2.SourceUniqueID = EM.DestinationUniqueID

                em2.DestinationDocumentName = EM.SourceDocumentName
                em2.DestinationID = EM.SourceID
                em2.DestinationParameterSet = EM.SourceParameterSet
                em2.DestinationUniqueID = EM.SourceUniqueID
                ReturnList.Add(em2)
            End If
        Next
        Dim gen As New GeneralTools()
        For Each EM As ElementMap In ReturnList
            Dim SourceDoc As Document = GetDocumentFromDocumentName(EM.SourceDocumentName)
            Dim DestinationDoc As Document = GetDocumentFromDocumentName(EM.DestinationDocumentName)
            ' The values must be filled before the write, because the write uses ValueToUse.
            ' AllParameterMaps is replaced by a copy in which only the maps of this set carry
            ' fresh values, so values from an earlier link in the loop can remain on maps of other
            ' sets.
            AllParameterMaps = FillParameterValuePairsFromElement(SourceDoc.GetElement(EM.SourceUniqueID), SourceDoc, AllParameterMaps, EM.SourceParameterSet)
            WasSuccess = SetElementParametersFromMappedValues(DestinationDoc.GetElement(EM.DestinationUniqueID), DestinationDoc, AllParameterMaps, EM.DestinationParameterSet)
            If WasSuccess = False Then
                AllTransfersSuccessful = False
            End If
        Next
        Return AllTransfersSuccessful
    End Function


    ''' <summary>
    ''' Returns a copy of the map list with ValueToUse read from the source element for each map in
    ''' the named set; other maps pass through unchanged. ParameterMap is a structure, so MyMap is a
    ''' copy, and that is why the filled maps are collected into a new list rather than changed in
    ''' place.
    ''' </summary>
    Private Function FillParameterValuePairsFromElement(ByVal SourceElement As Element, ByVal SourceDocument As Document, ByVal SourceParameterValuePairsToModify As List(Of ParameterMap), ByVal UseParameterSet As String) As List(Of ParameterMap)

        Dim GT As New GeneralTools()
        ' The set name is the text before the last hyphen. For example, "Fire-[Element2]" gives
        ' "Fire" and selects Element2ParameterName, while "Fire-Rated-[Element1]" gives
        ' "Fire-Rated".
        If UseParameterSet Is Nothing Then UseParameterSet = ""
        Dim tempparts As String() = UseParameterSet.Split(New Char() {"-"c})
        Dim ParamSet As String = If(UseParameterSet.LastIndexOf("-"c) >= 0, UseParameterSet.Substring(0, UseParameterSet.LastIndexOf("-"c)), tempparts(0))
        Dim NewParameterMapList As New List(Of ParameterMap)
        Dim UseParam As String
        For Each MyMap As ParameterMap In SourceParameterValuePairsToModify
            If MyMap.MapName = ParamSet Then
                If UseParameterSet.Contains("[Element2]") = True Then
                    UseParam = MyMap.Element2ParameterName
                Else
                    UseParam = MyMap.Element1ParameterName
                End If
                MyMap.ValueToUse = GT.GetParameterOrPropertyValue(SourceElement, UseParam, SourceDocument, "Either")
            End If
            NewParameterMapList.Add(MyMap)
        Next
        Return NewParameterMapList
    End Function


    ''' <summary>
    ''' Writes each mapped ValueToUse into the destination element, using the parameter name from
    ''' the column that the set tag picks. It returns False if any write returned a non-empty
    ''' message.
    ''' </summary>
    Private Function SetElementParametersFromMappedValues(ByVal DestinationElement As Element, ByVal DestinationDocument As Document, ByVal ParameterValuePairsToUse As List(Of ParameterMap), ByVal UseParameterSet As String) As Boolean

        Dim GT As New GeneralTools()
        If UseParameterSet Is Nothing Then UseParameterSet = ""
        Dim tempparts As String() = UseParameterSet.Split(New Char() {"-"c})
        Dim ParamSet As String = If(UseParameterSet.LastIndexOf("-"c) >= 0, UseParameterSet.Substring(0, UseParameterSet.LastIndexOf("-"c)), tempparts(0))
        Dim AllTransfersSuccessful As Boolean = True
        Dim UseParam As String
        Dim WasSuccess As String

        For Each MyMap As ParameterMap In ParameterValuePairsToUse
            If MyMap.MapName = ParamSet Then
                If UseParameterSet.Contains("[Element2]") = True Then
                    UseParam = MyMap.Element2ParameterName
                Else
                    UseParam = MyMap.Element1ParameterName
                End If
                ' Maps with no parameter name on this side are skipped and do not count as
                ' failures.
                If UseParam Is Nothing Then
                    Continue For
                End If
                If UseParam = "" Then
                    Continue For
                End If
                ' Writes happen only when the destination is the active document. Destinations in
                ' other open documents are skipped and still count as success.
                If DestinationDocument.Equals(MyApp.ActiveUIDocument.Document) Then
                    WasSuccess = GT.WriteElementParameters(DestinationElement, "Both", True, UseParam, MyMap.ValueToUse, Nothing, MyDoc)
                    ' WriteElementParameters signals success with an empty string, and any other
                    ' text is treated as a failure.
                    If WasSuccess <> "" Then
                        AllTransfersSuccessful = False
                    End If
                End If
            End If
        Next
        Return AllTransfersSuccessful
    End Function

    ''' <summary>
    ''' Parses a tab-separated file in which the first field on each line names the record kind:
    ''' ElementMap uses 9 fields, ParameterMap 8 and MatchElementsRule 14. Blank lines and unknown
    ''' kinds are ignored. It returns Nothing when the file does not exist or the outer handler
    ''' catches an error.
    ''' </summary>
    Private Function ReadElementAndParameterMapsFromTextFile(ByVal MyFileName As String) As List(Of Object)
        Dim ReturnList As New List(Of Object)
        ' These locals hide the class fields of the same names, so the class lists change only
        ' when Execute assigns the returned lists.
        Dim AllElementMaps As New List(Of ElementMap)
        Dim AllParameterMaps As New List(Of ParameterMap)
        Dim AllMatchElementRules As New List(Of MatchElementsRule)
        Dim FileText As New List(Of String)

        If System.IO.File.Exists(MyFileName) Then
            Dim MyBigArray As Array = System.IO.File.ReadAllLines(MyFileName)
            FileText.AddRange(MyBigArray)

            Try
                For I As Integer = 0 To FileText.Count - 1
                    Try
                        If FileText(I).Trim = "" Then
                            Continue For
                        End If
                        ' A line with too few fields throws on indexing; the handler below reports
                        ' it and skips only that line.
                        Dim LineArray As String() = FileText(I).Split(New Char() {ControlChars.Tab})
                        'Get the marker (first chunk on line that determines what the data on the line represents (for instance ElementMap, ParameterMap, etc.)
                        Dim Marker As String = LineArray(0)
                        'Read ElementMap from file
                        If Marker = "ElementMap" Then
                            Dim NewElementMap As New ElementMap
                            NewElementMap.SourceUniqueID = LineArray(1)
                            NewElementMap.SourceID = LineArray(2)
                            NewElementMap.SourceDocumentName = LineArray(3)
                            NewElementMap.SourceParameterSet = LineArray(4)
                            NewElementMap.DestinationUniqueID = LineArray(5)
                            NewElementMap.DestinationID = LineArray(6)
                            NewElementMap.DestinationDocumentName = LineArray(7)
                            NewElementMap.DestinationParameterSet = LineArray(8)
                            NewElementMap.ShowParameters = "+"
                            Dim GT As New GeneralTools()
                            ' Split never yields Nothing, so this always runs. The element is
                            ' looked up in the named open document, or in the current one, to
                            ' build the same SortingParameter format used for rule-made links. An
                            ' exception here drops the whole line.
                            If NewElementMap.SourceUniqueID IsNot Nothing Then
                                Dim Doc As Document = GetDocumentFromDocumentName(NewElementMap.SourceDocumentName)
                                Dim TempElement As Element = Doc.GetElement(NewElementMap.SourceUniqueID)
                                Dim LinkName As String = GT.GetFamilyNameAndTypeString(TempElement, Doc)
                                NewElementMap.SortingParameter = LinkName & "_" & NewElementMap.SourceUniqueID & NewElementMap.DestinationID
                            End If


                            AllElementMaps.Add(NewElementMap)
                            Continue For
                        End If


                        'Read ParameterMap from file
                        If Marker = "ParameterMap" Then
                            Dim NewParameterMap As New ParameterMap
                            NewParameterMap.MapName = LineArray(1)
                            NewParameterMap.Element1ParameterName = LineArray(2)
                            NewParameterMap.Element2ParameterName = LineArray(3)
                            NewParameterMap.ValueToUse = LineArray(4)
                            NewParameterMap.Prefix = LineArray(5)
                            NewParameterMap.Suffix = LineArray(6)
                            NewParameterMap.Formula = LineArray(7)
                            AllParameterMaps.Add(NewParameterMap)
                            Continue For
                        End If

                        'Read MatchElementsRule from file
                        If Marker = "MatchElementsRule" Then
                            Dim NewMatchElementsRule As New MatchElementsRule
                            NewMatchElementsRule.SourceDocument = LineArray(1)
                            NewMatchElementsRule.SourceCategory = LineArray(2)
                            NewMatchElementsRule.SourceFamily = LineArray(3)
                            NewMatchElementsRule.SourceType = LineArray(4)
                            NewMatchElementsRule.SourceParameterName = LineArray(5)
                            NewMatchElementsRule.ComparisonOperator = LineArray(6)
                            NewMatchElementsRule.DestinationDocument = LineArray(7)
                            NewMatchElementsRule.DestinationCategory = LineArray(8)
                            NewMatchElementsRule.DestinationFamily = LineArray(9)
                            NewMatchElementsRule.DestinationType = LineArray(10)
                            NewMatchElementsRule.DestinationParameterName = LineArray(11)
                            NewMatchElementsRule.RuleName = LineArray(12)
                            NewMatchElementsRule.ParameterSet = LineArray(13)
                            AllMatchElementRules.Add(NewMatchElementsRule)
                        End If

                    Catch ex As Exception
                        ' The line number is reported one-based, to match how the file reads in an
                        ' editor.
                        TaskDialog.Show("Read Error", "Error reading line " & I + 1 & " of file: " & MyFileName & " .  This line will be skipped." & vbCrLf & vbCrLf & _
                                        "Contents of entry with error: " & FileText(I) & vbCrLf & vbCrLf & ex.Message)
                    End Try
                Next
                ' The order must match the indexes Execute reads: parameter maps first, then
                ' element maps, then rules.
                ReturnList.Add(AllParameterMaps)
                ReturnList.Add(AllElementMaps)
                ReturnList.Add(AllMatchElementRules)
                Return ReturnList

            Catch ex As Exception
                MsgBox(ex.Message, , "Read Error")
            End Try
        End If
    End Function

    ''' <summary>
    ''' Matches an open document by file name alone, ignoring case. For example, "tower.rvt" matches
    ''' a document at "C:\Proj\Tower.rvt". Nothing, or a name with no match, returns the current
    ''' document.
    ''' </summary>
    Private Function GetDocumentFromDocumentName(ByVal DocName As String) As Document
        If DocName Is Nothing Then
            Return MyDoc
        End If
        docs = MyApp.Application.Documents
        For Each doc As Document In docs
            If Path.GetFileName(doc.PathName).ToLower = DocName.ToLower Then
                Return doc
            End If
        Next
        Return MyDoc
    End Function

    ''' <summary>
    ''' Builds the path of the shared map file. The model name comes from the central model path
    ''' when the document is workshared, otherwise from its own path. The folder comes from a path
    ''' stored in the project information, else the model's folder, else a folder the user picks,
    ''' else a folder under the user's Documents.
    ''' </summary>
    Private Function GetPLinkFilePath() As String
        Dim CentralFolderPath As String
        If MyDoc.GetWorksharingCentralModelPath IsNot Nothing Then
            CentralFolderPath = ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath())
        End If

        Dim FileName As String
        'Finally, get the proper file name/path for the project.  For the non-central file, use the file location of the central file (central file is named)

        Dim UseName As String
        ' Comparing with Nothing treats an empty string the same as Nothing, so an empty central
        ' path falls back to the document's own path.
        If CentralFolderPath <> Nothing Then
            UseName = CentralFolderPath
        Else
            UseName = MyDoc.PathName
        End If
        Dim I As Integer

        Dim FoundFolderIndex As Integer
        ' Mid is one-based, and the loop leaves FoundFolderIndex at the last slash or backslash.
        ' For example, "C:\Proj\Tower.rvt" gives 8, so FolderPath is "C:\Proj\" and RevitFileName
        ' is "Tower.rvt" before trimming.
        For I = 1 To Len(UseName)
            If Mid(UseName, I, 1) = "\" Or Mid(UseName, I, 1) = "/" Then
                FoundFolderIndex = I
            End If
        Next

        Dim FolderPath As String = ""
        Dim RevitFileName As String = ""
        ' With no slash, as with an unsaved document's empty path, FolderPath and RevitFileName
        ' both stay empty.
        If FoundFolderIndex > 0 Then
            FolderPath = Mid(UseName, 1, FoundFolderIndex)
            RevitFileName = Mid(UseName, FoundFolderIndex + 1, Len(UseName))
            ' The last four characters are removed, which strips an extension such as ".rvt" and
            ' turns "Tower.rvt" into "Tower".
            RevitFileName = Left(RevitFileName, Len(RevitFileName) - 4)
        End If


        'Read from ProjectInfo the stored location of the shared files
        Dim schemaGuid As New Guid("DF0080CB-DA99-40DC-9415-E53F280AA1FD")
        ' The schema is built with the same GUID, name, access levels and field as in
        ' GetAndStoreUserSelectedProjectFilesPath, so GetEntity can find the value that method
        ' stored.
        Dim SchemaB As New SchemaBuilder(schemaGuid)
        SchemaB.SetReadAccessLevel(AccessLevel.Public)
        SchemaB.SetWriteAccessLevel(AccessLevel.Vendor)
        SchemaB.SetVendorId("RUSH")
        Dim StringField1 As FieldBuilder = SchemaB.AddSimpleField("RFSharedFilesPath", GetType(String))
        SchemaB.SetSchemaName("RFProjects")
        Dim NewSchema As Schema = SchemaB.Finish()
        Dim NewEntity As New Entity(NewSchema)
        Dim NewField As Field = NewSchema.GetField("RFSharedFilesPath")
        Dim Ent As Entity = MyDoc.ProjectInformation.GetEntity(NewSchema)
        Dim RFSharedFilesPath As String
        ' A stored path, when present, replaces the model's folder; a read failure is ignored and
        ' keeps the model's folder.
        If Ent IsNot Nothing AndAlso Ent.Schema IsNot Nothing Then
            Try
                RFSharedFilesPath = Ent.Get(Of String)(NewField)
                FolderPath = RFSharedFilesPath
                ' A trailing backslash is added so the file name can be appended directly.
                If Microsoft.VisualBasic.Right(FolderPath, 1) <> "\" Then
                    FolderPath = FolderPath & "\"
                End If
            Catch ex As Exception

            End Try

        End If
        If RFSharedFilesPath Is Nothing Then
            RFSharedFilesPath = ""
        End If

        'First make sure that the FolderPath exists.  If it doesn't, give the user an opportunity to navigate to a folder on their computer to place the file

        If RFSharedFilesPath = "" Then
            ' The user is prompted only when no path is stored and the model's folder cannot be
            ' reached. If the user cancels, the fallback is a folder under Documents.
            If Not System.IO.Directory.Exists(FolderPath) Then
                MsgBox("This tool cannot access the project central folder path.  Use the following dialog to select an alternate folder for storing project settings for all users on this project.", , "Central Folder Not Accessible")

                RFSharedFilesPath = GetAndStoreUserSelectedProjectFilesPath(MyDoc)
                If RFSharedFilesPath <> "" Then
                    FolderPath = RFSharedFilesPath
                    If Microsoft.VisualBasic.Right(FolderPath, 1) <> "\" Then
                        FolderPath = FolderPath & "\"
                    End If
                Else
                    Dim MyDocComputerPath As String = Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments)
                    Dim MyDocRFolder As String = MyDocComputerPath & "\" & "RFTools Files" & "\"
                    My.Computer.FileSystem.CreateDirectory(MyDocRFolder)
                    FolderPath = MyDocComputerPath & "\RFTools Files\Parameter Linker Files\"

                End If
            End If
        End If
        ' Creates the whole folder chain if it is missing, which also covers a stored path whose
        ' folder no longer exists.
        My.Computer.FileSystem.CreateDirectory(FolderPath)

        ' For example, folder "C:\Proj\" and model "Tower" give
        ' "C:\Proj\ParameterLinkerMaps_Tower.txt".
        FileName = FolderPath & "ParameterLinkerMaps" & "_" & RevitFileName & ".txt"
        Return FileName
    End Function


    ''' <summary>
    ''' Lets the user choose a folder through a file dialog, then saves that folder in the project
    ''' information so that all users of the project resolve the same map file. It returns an empty
    ''' string if the dialog is cancelled.
    ''' </summary>
    Private Function GetAndStoreUserSelectedProjectFilesPath(ByVal MyDoc As Autodesk.Revit.DB.Document) As String
        Dim ToStorePath As String = ""
        Dim dialog As New OpenFileDialog
        dialog.CheckPathExists = True
        dialog.ShowReadOnly = False
        dialog.ReadOnlyChecked = True
        dialog.CheckFileExists = False
        dialog.ValidateNames = False
        ' The placeholder file name, together with the disabled file and name checks, lets OK be
        ' pressed without picking a file. The folder is then taken from the returned path, so
        ' navigating to "D:\Shared" and pressing OK stores "D:\Shared".
        dialog.FileName = "[CURRENT FOLDER]"
        dialog.Filter = "Folders Only|Folders"
        dialog.Title = "Set common folder path for storing project settings.  Choose one folder for all project users."
        Dim result As DialogResult = dialog.ShowDialog()
        If result = DialogResult.OK Then
            Dim FI As New FileInfo(dialog.FileName)
            Dim DI As DirectoryInfo = FI.Directory
            ToStorePath = DI.FullName

            ' Changing the project information requires an open transaction. One is started here
            ' only when the document is not already modifiable, and it is committed right after the
            ' entity is set.
            Dim Trans As New Transaction(MyDoc, "StoreProjectPath")
            If Not MyDoc.IsModifiable Then
                Trans.Start()
            End If
            'Write the chosen RFSharedFilesPath to ProjectInfo for later retrieval
            Dim schemaGuid As New Guid("DF0080CB-DA99-40DC-9415-E53F280AA1FD")
            ' The schema must match the one rebuilt in GetPLinkFilePath exactly, or the stored
            ' path cannot be read back.
            Dim SchemaB As New SchemaBuilder(schemaGuid)
            SchemaB.SetReadAccessLevel(AccessLevel.Public)
            SchemaB.SetWriteAccessLevel(AccessLevel.Vendor)
            SchemaB.SetVendorId("RUSH")
            Dim StringField1 As FieldBuilder = SchemaB.AddSimpleField("RFSharedFilesPath", GetType(String))
            SchemaB.SetSchemaName("RFProjects")
            Dim NewSchema As Schema = SchemaB.Finish()
            Dim NewEntity As New Entity(NewSchema)
            Dim NewField As Field = NewSchema.GetField("RFSharedFilesPath")
            NewEntity.Set(Of String)(NewField, ToStorePath)
            ' SetEntity replaces any earlier entity of this schema, so only the latest chosen
            ' folder is kept.
            MyDoc.ProjectInformation.SetEntity(NewEntity)
            If Trans.HasStarted() Then
                Trans.Commit()
            End If

        End If
        Return ToStorePath
    End Function

    ''' <summary>
    ''' Returns only the file name of the central model when the document is workshared, otherwise
    ''' of the document's own path. For example, "C:\Proj\Tower.rvt" gives "Tower.rvt".
    ''' </summary>
    Private Function GetDocCentralName(ByVal CurrentDoc As Autodesk.Revit.DB.Document) As String
        Dim WorksharingCentralFileName As String
        If CurrentDoc.GetWorksharingCentralModelPath IsNot Nothing Then
            WorksharingCentralFileName = ModelPathUtils.ConvertModelPathToUserVisiblePath(CurrentDoc.GetWorksharingCentralModelPath())
        End If
        ' Comparing with Nothing also catches an empty string, so an empty central path falls back
        ' to PathName.
        If WorksharingCentralFileName = Nothing Then
            WorksharingCentralFileName = CurrentDoc.PathName
        End If
        If WorksharingCentralFileName <> Nothing Then
            WorksharingCentralFileName = System.IO.Path.GetFileName(WorksharingCentralFileName)
        End If
        Return WorksharingCentralFileName
    End Function

End Class
