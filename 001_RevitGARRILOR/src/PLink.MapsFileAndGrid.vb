Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports System.IO
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports Autodesk.Revit.UI


Partial Public Class PLink
    Inherits System.Windows.Forms.Form

    'we need the main app

    '========================================================================================================================
    '=============================== DATAGRID TABLE DISPLAY AND PROCESSING CODE =============================================
    '========================================================================================================================

    Public Sub WriteTextFileFromMaps(ByVal ElementMaps As System.Collections.Generic.List(Of ElementMap), ByVal ParameterMaps As System.Collections.Generic.List(Of ParameterMap), ByVal MatchElementRules As System.Collections.Generic.List(Of MatchElementsRule))
        ' Merges into the passed lists any changes another user saved to the shared file since
        ' this form last wrote it, then overwrites the file with one tab-separated line per
        ' element map, parameter map and match rule. The lists are changed in place, so a caller
        ' that passes the All* fields sees the merged result. The merge runs only when the file's
        ' write time is later than DateMapsFileLastModified.
        Dim AllLines As List(Of String)
        Dim strOutFilePath As String
        ' GetPLinkFilePath is called here and again below. Each call updates ProjectPathLabel and
        ' may show the folder prompt or create folders, so the path is settled before the file is
        ' read.
        Dim infile As New FileInfo(GetPLinkFilePath)
        Dim parameterMapsChanged As Boolean = False
        Dim elementMapsChanged As Boolean = False
        Dim MatchElementRulesChanged As Boolean = False

        'Get timestamp for the file
        Dim dt As DateTime = infile.LastWriteTime

        'if the timestamp shows the file has been updated
        If dt > DateMapsFileLastModified Then
            'Load file only as an existing file may have been updated by another user
            Dim userAddedOrDeletedMaps As List(Of Object) = ReadElementAndParameterMapsFromTextFile(GetPLinkFilePath)

            'Parameter maps were added
            If Not userAddedOrDeletedMaps Is Nothing Then

                ' The reader's result is indexed by position: 0 for parameter maps, 1 for element
                ' maps, 2 for match rules. A slot that is Nothing leaves that kind of entry as
                ' passed. Orig* is the common base, the file is the other user's copy and the
                ' passed lists are this user's copy. Example: Orig {A,B}, file {B,C}, passed
                ' {A,B,D} gives C added and A removed, so {B,D,C}, and D survives as a local
                ' addition.
                If Not userAddedOrDeletedMaps(0) Is Nothing Then
                    'get just the parameter maps

                    Dim userAddedOrDeletedParameterMaps As List(Of ParameterMap) = New List(Of ParameterMap)
                    userAddedOrDeletedParameterMaps = DirectCast(userAddedOrDeletedMaps(0), List(Of ParameterMap))

                    'PARAMETER MAPS MIGHT HAVE CHANGED
                    For Each pm In userAddedOrDeletedParameterMaps
                        'If this dataMap is not found in the current set of maps
                        'then add it in.
                        If Not OrigParameterMaps.Contains(pm) Then
                            ParameterMaps.Add(pm)
                        End If
                    Next

                    ' Entries in the last-written snapshot that are missing from the file were
                    ' deleted by the other user, so they are removed here even if this user still
                    ' has them. List.Remove of an entry already gone does nothing.
                    For Each pm2 In OrigParameterMaps
                        If Not userAddedOrDeletedParameterMaps.Contains(pm2) Then
                            ParameterMaps.Remove(pm2)
                        End If
                    Next
                End If

                'get just the element maps
                If Not userAddedOrDeletedMaps(1) Is Nothing Then
                    Dim userAddedOrDeletedElementMaps As List(Of ElementMap) = New List(Of ElementMap)
                    userAddedOrDeletedElementMaps = DirectCast(userAddedOrDeletedMaps(1), List(Of ElementMap))

                    'ELEMENT MAPS MIGHT HAVE CHANGED
                    For Each em In userAddedOrDeletedElementMaps
                        ' Contains and Remove use the ElementMap type's Equals, so two maps count
                        ' as one entry only as that equality defines.
                        If Not OrigElementMaps.Contains(em) Then
                            ElementMaps.Add(em)
                        End If
                    Next

                    For Each em1 In OrigElementMaps
                        If Not userAddedOrDeletedElementMaps.Contains(em1) Then
                            ElementMaps.Remove(em1)
                        End If
                    Next
                End If

                'add match rules
                If Not userAddedOrDeletedMaps(2) Is Nothing Then
                    Dim userAddedOrDeletedMatchRules As List(Of MatchElementsRule) = New List(Of MatchElementsRule)
                    userAddedOrDeletedMatchRules = DirectCast(userAddedOrDeletedMaps(2), List(Of MatchElementsRule))

                    'MATCH ELEMENT RULES MAY HAVE CHANGED
                    For Each mer In userAddedOrDeletedMatchRules
                        'If this dataMap is not found in the current set of maps
                        'then add it in.
                        If Not OrigMatchElementRules.Contains(mer) Then
                            MatchElementRules.Add(mer)
                        End If
                    Next

                    ' Rules are matched through List.Contains and List.Remove as well, so this
                    ' step depends on MatchElementsRule equality.
                    For Each mer1 In OrigMatchElementRules
                        If Not userAddedOrDeletedMatchRules.Contains(mer1) Then
                            MatchElementRules.Remove(mer1)
                        End If
                    Next
                End If
            End If
        End If

        strOutFilePath = GetPLinkFilePath()
        AllLines = New List(Of String)

        ' Element map line: the tag "ElementMap", then source unique id, id, document name and
        ' parameter set, then the same four destination fields, then four empty trailing fields.
        ' The file is read back through ReadElementAndParameterMapsFromTextFile, so this field
        ' order is the file format.
        For Each em In ElementMaps
            Dim strElementMapLine As String = ""
            strElementMapLine = "ElementMap" + vbTab + em.SourceUniqueID + vbTab + em.SourceID + vbTab + em.SourceDocumentName + vbTab + em.SourceParameterSet + vbTab + em.DestinationUniqueID + vbTab + em.DestinationID + vbTab + em.DestinationDocumentName + vbTab + em.DestinationParameterSet + vbTab + vbTab + vbTab + vbTab
            AllLines.Add(strElementMapLine)
        Next

        ' Parameter map line: the tag, map name, the two parameter names, ValueToUse, Prefix,
        ' Suffix and Formula, then four empty fields.
        For Each pm In ParameterMaps
            Dim strParameterMapLine As String = ""
            strParameterMapLine = "ParameterMap" + vbTab + pm.MapName + vbTab + pm.Element1ParameterName + vbTab + pm.Element2ParameterName + vbTab + pm.ValueToUse + vbTab + pm.Prefix + vbTab + pm.Suffix + vbTab + pm.Formula + vbTab + vbTab + vbTab + vbTab
            AllLines.Add(strParameterMapLine)
        Next

        ' Match rule line: the tag, then source document, category, family, type and parameter
        ' name, then the comparison operator, then the five destination fields, then RuleName and
        ' ParameterSet, then five empty fields.
        For Each mer In MatchElementRules
            Dim strMatchElementRulesLine As String = ""
            strMatchElementRulesLine = "MatchElementsRule" + vbTab + mer.SourceDocument + vbTab + mer.SourceCategory + vbTab + mer.SourceFamily + vbTab + mer.SourceType + vbTab + mer.SourceParameterName + vbTab + mer.ComparisonOperator + vbTab + mer.DestinationDocument + vbTab + mer.DestinationCategory + vbTab + mer.DestinationFamily + vbTab + mer.DestinationType + vbTab + mer.DestinationParameterName + vbTab + mer.RuleName + vbTab + mer.ParameterSet + vbTab + vbTab + vbTab + vbTab + vbTab
            AllLines.Add(strMatchElementRulesLine)
        Next

        ' ToArray yields a String(), which implements IEnumerable(Of String), so the TryCast below
        ' succeeds. WriteAllLines gets every line in order: element maps, then parameter maps,
        ' then rules.
        Dim ElementMapsParameterMapsMatchElementRules As Array = AllLines.ToArray()
        ' Any failure in the write leaves the snapshots and the saved time as they were, so the
        ' next save still merges against the earlier base. The in-memory lists keep whatever the
        ' merge produced.
        Try
            Dim lines As IEnumerable(Of String) = TryCast(ElementMapsParameterMapsMatchElementRules, IEnumerable(Of String))
            ' Replaces the whole file, written as UTF-16. Empty lists produce an empty file, which
            ' a later merge reads as every entry deleted.
            System.IO.File.WriteAllLines(strOutFilePath, lines, System.Text.Encoding.Unicode)
            ' The snapshots are reset only after a successful write, so they always describe what
            ' is actually on disk.
            OrigParameterMaps.Clear()
            For Each pm In ParameterMaps
                OrigParameterMaps.Add(pm)
            Next
            OrigElementMaps.Clear()
            For Each em In ElementMaps
                OrigElementMaps.Add(em)
            Next
            OrigMatchElementRules.Clear()
            OrigMatchElementRules.AddRange(MatchElementRules)

            'When the linked parameter file writes out save the file date here.
            'This way if a colleague opens the project, the program will know
            'whether to load the linked parameter maps from file or not.
            Dim myPLinkFile As New FileInfo(strOutFilePath)
            ' Taking the time from the written file rather than the clock lets the next save
            ' compare like with like against the same file's write time.
            DateMapsFileLastModified = myPLinkFile.LastWriteTime


        Catch ex As Exception
            'if the file is open, there is locked, if the folder is read-only
            'then there is no write access, if the folder is on a global
            'readonly citrix constainer then there is no write access
            TaskDialog.Show("Unable to Write Parameter Link File", "Unable to Write Parameter Link File for this Project.  Folder may be read-only.")
        End Try
    End Sub

    ''' <summary>
    ''' Works out the shared maps file path. The folder is the stored project setting if one can be
    ''' read, otherwise the project's own folder if it exists, otherwise a folder the user picks,
    ''' otherwise a subfolder of Documents. The file name comes from the project file name, and the
    ''' result is also shown in ProjectPathLabel.
    ''' </summary>
    Private Function GetPLinkFilePath() As String
        Dim strCentralPath, strLocalLinkedParameterFilePath As String
        strCentralPath = Nothing
        ' A workshared model's central path wins over the local copy's path, so every user of the
        ' same central model gets the same file name and the same default folder.
        If Not MyDoc.GetWorksharingCentralModelPath Is Nothing Then
            strCentralPath = ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath)
        End If
        Dim strLocalPath As String = MyDoc.PathName

        'PROJECT FILES IN A DATABASE IN CENTRAL LOCATION -----------------------------------------------
        '----------------------------------------------------------------------------------------------
        Dim strWorkingPath As String
        If strCentralPath <> Nothing Then
            strWorkingPath = strCentralPath
        Else
            strWorkingPath = strLocalPath
        End If
        Dim m As Integer
        Dim LastSepPos As Integer = 0

        ' Finds the last slash or backslash, counting from 1. Example: "C:\Proj\Tower.rvt" gives
        ' LastSepPos 8, folder "C:\Proj\" and, after the last four characters are cut, the name
        ' "Tower".
        For m = 1 To Len(strWorkingPath)
            If Mid(strWorkingPath, m, 1) = "\" Or Mid(strWorkingPath, m, 1) = "/" Then
                LastSepPos = m
            End If
        Next m

        Dim SharedFilesPath As String = ""
        Dim strFileName As String = ""

        'Now that you have root Revit project path
        'do a sub while LastSepPos > 0
        If LastSepPos > 0 Then
            ' With an empty path, as for a never-saved project, or a path with no separator, both
            ' values stay empty, and the file becomes "ParameterLinkerMaps_.txt" in whatever
            ' folder is chosen below.
            SharedFilesPath = Mid(strWorkingPath, 1, LastSepPos)
            'Filename in this code is from current PRoject
            strFileName = Mid(strWorkingPath, LastSepPos + 1, Len(strWorkingPath))
            strFileName = Strings.Left(strFileName, Len(strFileName) - 4)

        End If

        Const DM As String = "\"

        'if the ProjectInfo Schema has value use it
        'if it doesn't exist ask the user where they want to save to
        Dim RFSharedFilesPath As String

        ' The schema id, field name and schema name here must stay identical to those in
        ' GetAndStoreUserSelectedProjectFilesPath, or a folder stored there won't be read back
        ' here.
        Dim FolderKey2ID As New Guid("DF0080CB-DA99-40DC-9415-E53F280AA1FD")
        Dim FolderKeyBuilder2 As SchemaBuilder = New SchemaBuilder(FolderKey2ID)
        Dim SchemaKey2 As Schema
        Dim SchemaKeyEntity2 As Entity
        Dim SharedFilesPathField As Field
        Dim RFSharedFilesPathField As FieldBuilder

        'Since this doesn't change much we make a schema for FolderPath
        'with a Revit File folder and script folder and effectively
        'save a setting for this file.
        'Now if this Project hasn't been moved or RF* files moved
        'we get the folder name put in by the user and the scripts
        'foldername we are persnickety and also make sure the script_path
        'ends with a "\" so we can concatenate the FileName to it without
        'needing to holler at the user when they make a foolish mistake
        FolderKeyBuilder2.SetReadAccessLevel(AccessLevel.Public)
        ' Any add-in can read the field, but only the vendor id set on the next line may write it.
        FolderKeyBuilder2.SetWriteAccessLevel(AccessLevel.Vendor)
        FolderKeyBuilder2.SetVendorId("RUSH")
        RFSharedFilesPathField = FolderKeyBuilder2.AddSimpleField("RFSharedFilesPath", GetType(String))
        FolderKeyBuilder2.SetSchemaName("RFProjects")

        SchemaKey2 = FolderKeyBuilder2.Finish
        SchemaKeyEntity2 = New Entity(SchemaKey2)
        SharedFilesPathField = SchemaKey2.GetField("RFSharedFilesPath")

        ' Reads the entity already stored on the project information, which replaces the empty one
        ' made above. An entity without a schema means no folder was ever stored.
        SchemaKeyEntity2 = MyDoc.ProjectInformation.GetEntity(SchemaKey2)
        If Not SchemaKeyEntity2 Is Nothing Then
            If Not SchemaKeyEntity2.Schema Is Nothing Then
                Try
                    ' A stored folder replaces the project's folder outright, and a trailing
                    ' backslash is added so the file name can be appended. Read errors are
                    ' swallowed and leave RFSharedFilesPath as Nothing.
                    RFSharedFilesPath = SchemaKeyEntity2.Get(Of String)(SharedFilesPathField)
                    SharedFilesPath = RFSharedFilesPath
                    If Microsoft.VisualBasic.Right(SharedFilesPath, 1) <> "\" Then
                        SharedFilesPath = SharedFilesPath + "\"
                    End If
                Catch ex As Exception

                End Try
            End If
        End If

        If RFSharedFilesPath Is Nothing Then
            RFSharedFilesPath = ""
        End If

        'Otherwise the Project Info doesn't exist or the user 
        'is working from a central location that they do not
        'may not have write access to - FALLS TO LAST CONDITIONAL
        If RFSharedFilesPath = "" Then

            ' With no stored folder, the project's own folder is used when it exists. Only when it
            ' doesn't is the user asked, and a cancelled dialog drops to a per-user folder that
            ' other users won't share.
            If Not Directory.Exists(SharedFilesPath) Then
                'setup default location (someplace the user will)
                'always have rights and the ABILITY
                MsgBox("This tool cannot access the project central folder path.  Use the following dialog to select an alternate folder for storing project settings for all users on this project.", MsgBoxStyle.OkOnly, Title:="Central Folder Not Accessible")

                RFSharedFilesPath = GetAndStoreUserSelectedProjectFilesPath(MyDoc)
                If RFSharedFilesPath <> "" Then
                    SharedFilesPath = RFSharedFilesPath
                    If Microsoft.VisualBasic.Right(SharedFilesPath, 1) <> "\" Then
                        SharedFilesPath = SharedFilesPath + "\"
                    End If
                Else
                    ' The folder becomes Documents\RFTools Files\Parameter Linker Files\. The
                    ' parent is created here and the subfolder by the CreateDirectory call below,
                    ' which also creates missing parents and does nothing for a folder that
                    ' already exists.
                    MyDocsPath = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                    RFToolsFilesPath = MyDocsPath + DM + "RFTools Files\"
                    My.Computer.FileSystem.CreateDirectory(RFToolsFilesPath)
                    SharedFilesPath = MyDocsPath + DM + "RFTools Files\" + "Parameter Linker Files\"
                End If

            End If
        End If

        'The shared folders path exists or was set 
        'and is stored in the project info so make it.
        My.Computer.FileSystem.CreateDirectory(SharedFilesPath)

        ' Example: folder "C:\Proj\" and name "Tower" give
        ' "C:\Proj\ParameterLinkerMaps_Tower.txt".
        strLocalLinkedParameterFilePath = SharedFilesPath + "ParameterLinkerMaps_" + strFileName + ".txt"
        ProjectPathLabel.Text = "Project Linked Parameter Settings Saved To: " + strLocalLinkedParameterFilePath

        Return strLocalLinkedParameterFilePath

    End Function

    ''' <summary>
    ''' Returns the chosen folder, or an empty string when the dialog is cancelled. On cancel
    ''' nothing is stored in the model.
    ''' </summary>
    Private Function GetAndStoreUserSelectedProjectFilesPath(ByVal MyDoc As Autodesk.Revit.DB.Document) As String
        Dim SharedFilesPath As String = ""
        ' An OpenFileDialog serves as a folder picker. With name checks and file-existence checks
        ' off, the placeholder file name is accepted as typed, and only the folder it sits in is
        ' used.
        Dim SelectPathFileDialog As OpenFileDialog = New OpenFileDialog()
        SelectPathFileDialog.CheckPathExists = True
        SelectPathFileDialog.ShowReadOnly = False
        SelectPathFileDialog.ReadOnlyChecked = True
        SelectPathFileDialog.CheckFileExists = False
        SelectPathFileDialog.ValidateNames = False
        SelectPathFileDialog.FileName = "[CURRENT FOLDER]"
        SelectPathFileDialog.Filter = "Folders Only|Folders"
        SelectPathFileDialog.Title = "Set common folder path for storing project settings.  Choose one folder for all project users."

        Dim TheDialogResult As DialogResult = SelectPathFileDialog.ShowDialog()
        If TheDialogResult = System.Windows.Forms.DialogResult.OK Then

            ' The accepted name's directory is the folder the dialog was showing, e.g.
            ' "C:\Shared\[CURRENT FOLDER]" gives "C:\Shared". There is no trailing backslash, and
            ' GetPLinkFilePath adds one when it reads the value back.
            Dim info As System.IO.FileInfo = New System.IO.FileInfo(SelectPathFileDialog.FileName)
            Dim folder As System.IO.DirectoryInfo = info.Directory
            SharedFilesPath = folder.FullName

            ' Writing extensible storage changes the model, so it has to happen inside a Revit
            ' transaction, committed right after the entity is set.
            Dim myTransaction As New Transaction(MyDoc, "StoreProjectPath")
            myTransaction.Start()
            Dim FolderKey2ID As New Guid("DF0080CB-DA99-40DC-9415-E53F280AA1FD")
            Dim FolderKeyBuilder2 As SchemaBuilder = New SchemaBuilder(FolderKey2ID)
            Dim SchemaKey2 As Schema
            Dim SchemaKeyEntity2 As Entity
            Dim SharedFilesPathField As Field
            Dim RFSharedFilesPathField As FieldBuilder

            'Since this doesn't change much we make a schema for FolderPath
            'with a Revit File folder and script folder and effectively
            'save a setting for this file.
            'Now if this Project hasn't been moved or RF* files moved
            'we get the folder name put in by the user and the scripts
            'foldername we are persnickety and also make sure the script_path
            'ends with a "\" so we can concatenate the FileName to it without
            'needing to holler at the user when they make a foolish mistake
            FolderKeyBuilder2.SetReadAccessLevel(AccessLevel.Public)
            FolderKeyBuilder2.SetWriteAccessLevel(AccessLevel.Vendor)
            FolderKeyBuilder2.SetVendorId("RUSH")
            RFSharedFilesPathField = FolderKeyBuilder2.AddSimpleField("RFSharedFilesPath", GetType(String))
            FolderKeyBuilder2.SetSchemaName("RFProjects")

            SchemaKey2 = FolderKeyBuilder2.Finish
            SchemaKeyEntity2 = New Entity(SchemaKey2)
            SharedFilesPathField = SchemaKey2.GetField("RFSharedFilesPath")

            ' Storing the entity replaces any folder stored earlier, since an element holds one
            ' entity per schema.
            SchemaKeyEntity2.Set(Of String)(SharedFilesPathField, SharedFilesPath)
            MyDoc.ProjectInformation.SetEntity(SchemaKeyEntity2)
            myTransaction.Commit()

        End If
        Return SharedFilesPath
    End Function

    ''' <summary>
    ''' Rebuilds the grid from scratch. Each element map becomes one row, followed by a ParameterMap
    ''' sub-row for each single parameter pair in its set. Mismatched values are colored pink and
    ''' matching ones green, and the row of SelectedMap is selected and scrolled into view.
    ''' </summary>
    Private Sub TransferMapsToDataGrid(ByVal HighlightAll As Boolean, ByVal SelectedMap As ElementMap, ByVal UpdateTriggers As Boolean)
        'the current revit doc can reload your data grid 
        'if the trigger calling the procedure above is relative to this same docment
        'we don't need the there during this update
        If UpdateTriggers = True Then

            ' Runs only when UpdateTriggers is True and the updater under the fixed id is
            ' registered. It calls UpdateTriggerForUpdater with False, and any exception is caught
            ' and dropped so the grid still refreshes.
            Try
                Dim DocUpdateID As New Guid("AA43510F-38CB-4980-844C-72174A674DFF")
                Dim docUpdaterId As New UpdaterId(MyApp.ActiveAddInId, DocUpdateID)
                If UpdaterRegistry.IsUpdaterRegistered(docUpdaterId) Then
                    UpdateTriggerForUpdater(docUpdaterId, False)
                End If
            Catch ex As Exception
                Dim strerror As String = ex.Message
            End Try
        End If

        ElementMapsDataGrid.Rows.Clear()
        Dim RowIntForReturnHighlightStatus As Integer = -1
        'clear The Main Data Grid
        'Sort Maps out so they are correctly displayed in the data grid
        'First make the list of Maps
        Dim GenTools As New GeneralTools

        ' Sorting with CompareElementMaps puts maps next to each other so the divider logic below
        ' can see equal sort strings in sequence.
        AllElementMaps.Sort(AddressOf CompareElementMaps)
        Dim lastID As String = "<nothing>"

        'Populate the MainWindow
        For Each em As ElementMap In AllElementMaps
            Dim el1 As Element
            Dim el2 As Element
            Dim SourceDoc As Document
            Dim DestinationDoc As Document

            ' Documents and elements are looked up again for every map. A unique id that isn't
            ' found gives Nothing, and that side then shows "<ELEMENT NOT FOUND>".
            SourceDoc = GetDocumentFromDocumentName(em.SourceDocumentName)
            DestinationDoc = GetDocumentFromDocumentName(em.DestinationDocumentName)

            'Items are sorted so same items in a list are in groups
            'more comfortable for user to read which item is what
            'if it changes go up to the data grid and modify the row
            'to create a break for better readability
            el1 = SourceDoc.GetElement(em.SourceUniqueID)
            el2 = DestinationDoc.GetElement(em.DestinationUniqueID)

            Dim SortString1 As String
            Dim SortString2 As String
            ' With a sort parameter chosen, columns 2 and 7 show that parameter's value for each
            ' element. Otherwise they show the category, family and type string. Headers are reset
            ' on every pass.
            If Not SortParametersComboBox.Text = "" Then
                ElementMapsDataGrid.Columns(2).HeaderText = SortParametersComboBox.Text
                ElementMapsDataGrid.Columns(7).HeaderText = SortParametersComboBox.Text
                SortString1 = GenTools.GetParameterOrPropertyValue(el1, SortParametersComboBox.Text, SourceDoc, "Either")
            Else
                ElementMapsDataGrid.Columns(2).HeaderText = "[Category]->Family-Type"
                ElementMapsDataGrid.Columns(7).HeaderText = "[Category]->Family-Type"
                SortString1 = GenTools.GetFamilyNameAndTypeString(el1, SourceDoc)
            End If

            If Not SortParametersComboBox.Text = "" Then
                SortString2 = GenTools.GetParameterOrPropertyValue(el2, SortParametersComboBox.Text, DestinationDoc, "Either")
            Else
                SortString2 = GenTools.GetFamilyNameAndTypeString(el2, DestinationDoc)
            End If

            If el1 Is Nothing Then
                SortString1 = "<ELEMENT NOT FOUND>"
            End If

            If el2 Is Nothing Then
                SortString2 = "<ELEMENT NOT FOUND>"
            End If

            Dim LineNumber As Integer = ElementMapsDataGrid.Rows.Add("ElementMap", em.ShowParameters, SortString1, em.SourceID, em.SourceParameterSet, em.DestinationParameterSet, em.DestinationID, SortString2, em.SourceUniqueID, em.DestinationUniqueID)
            ' When this map's source sort string differs from the previous map's, a 15-pixel
            ' divider goes under the row just above, which may be the last sub-row of the previous
            ' group. Example: sort strings A, A, B give one gap between the second A and B.
            If Not lastID = "<nothing>" And Not lastID = SortString1 Then
                Try
                    ElementMapsDataGrid.Rows(LineNumber - 1).DividerHeight = 15
                Catch ex As Exception

                End Try
            End If
            ' lastID holds "<nothing>" only before the first map, so the first row never gets a
            ' divider.
            lastID = SortString1

            'this will set the value for the calling procedure to return
            'which will set a certain item in the data grid as selected
            'and bring it into view
            If em.Equals(SelectedMap) Then
                ' If several maps equal SelectedMap, the last one's row is the one selected.
                RowIntForReturnHighlightStatus = LineNumber
            End If

            'SOURCE PARAMETER MAPS for ELEMENT 1 AND ELEMENT 2 HIGHLIGHTING
            '==============================================================
            'get our parameter values
            'these are the ones that appear in the parameter maps set tab
            'now we need to compare the values in the parameter map
            'and if they are different make the text red
            'otherwise change them to black
            Dim ShowParamText As String = ""
            Dim ParamNameElement1 As String = ""
            Dim ParamNameElement2 As String = ""
            If Not em.SourceParameterSet Is Nothing Then
                ' Only the text before the last "-" names the parameter map set, e.g.
                ' "Walls-[Element2]" gives "Walls". An empty name skips all highlighting for this
                ' element map, while its row stays in the grid.
                Dim ParameterMapParsed() As String = em.SourceParameterSet.Split("-"c)
                ShowParamText = If(em.SourceParameterSet.LastIndexOf("-"c) >= 0, em.SourceParameterSet.Substring(0, em.SourceParameterSet.LastIndexOf("-"c)), ParameterMapParsed(0))
                If ShowParamText = "" Then Continue For
                If Not em.ShowParameters.Contains("+") Then 'these are combined comma delmited parameters
                    'just do the singles
                    For Each pm As ParameterMap In AllParameterMaps
                        Dim Element1ParameterValue As String
                        Dim Element2ParameterValue As String
                        ' Every parameter map whose MapName equals the set name adds a sub-row.
                        ' Maps with no Element1ParameterName are passed over.
                        If pm.MapName = ShowParamText Then
                            If Not pm.Element1ParameterName Is Nothing Then 'allows matching sources only to go through
                                If Not pm.Element1ParameterName = "" Then
                                    ' "[Element2]" in the set reverses the direction.
                                    ' Element2ParameterName is read from the source element and
                                    ' Element1ParameterName from the destination, and the sub-row
                                    ' lists them in that order.
                                    If em.SourceParameterSet.Contains("[Element2]") Then
                                        Element2ParameterValue = GenTools.GetParameterOrPropertyValue(el1, pm.Element2ParameterName, SourceDoc, "Either")
                                        Element1ParameterValue = GenTools.GetParameterOrPropertyValue(el2, pm.Element1ParameterName, DestinationDoc, "Either")
                                        'add the data grid values
                                        Dim LineNumber2 As Integer = ElementMapsDataGrid.Rows.Add("ParameterMap", "", "", pm.Element2ParameterName, Element2ParameterValue, Element1ParameterValue, pm.Element1ParameterName, "")
                                        ElementMapsDataGrid.Rows(LineNumber2).Cells(1).Style.BackColor = System.Drawing.Color.LightGray
                                        ElementMapsDataGrid.Rows(LineNumber2).Cells(2).Style.BackColor = System.Drawing.Color.LightGray
                                        ElementMapsDataGrid.Rows(LineNumber2).Cells(7).Style.BackColor = System.Drawing.Color.LightGray
                                        ' Cells 4 and 5 hold the two values. Equal values turn
                                        ' both cells green; different ones turn them pink and also
                                        ' turn the parent row's parameter-set cells pink. Nothing
                                        ' resets the parent's pink later in the pass, so one
                                        ' mismatching pair is enough.
                                        If ElementMapsDataGrid.Rows(LineNumber2).Cells(4).Value = ElementMapsDataGrid.Rows(LineNumber2).Cells(5).Value Then
                                            ElementMapsDataGrid.Rows(LineNumber2).Cells(4).Style.BackColor = System.Drawing.Color.PaleGreen
                                            ElementMapsDataGrid.Rows(LineNumber2).Cells(5).Style.BackColor = System.Drawing.Color.PaleGreen
                                        Else
                                            ElementMapsDataGrid.Rows(LineNumber2).Cells(4).Style.BackColor = System.Drawing.Color.LightPink
                                            ElementMapsDataGrid.Rows(LineNumber2).Cells(5).Style.BackColor = System.Drawing.Color.LightPink
                                            'highlight source too
                                            ElementMapsDataGrid.Rows(LineNumber).Cells(4).Style.BackColor = System.Drawing.Color.LightPink
                                            ElementMapsDataGrid.Rows(LineNumber).Cells(5).Style.BackColor = System.Drawing.Color.LightPink
                                        End If

                                    Else
                                        ' Same steps in the normal direction:
                                        ' Element1ParameterName is read from the source element
                                        ' and Element2ParameterName from the destination.
                                        Element1ParameterValue = GenTools.GetParameterOrPropertyValue(el1, pm.Element1ParameterName, SourceDoc, "Either")
                                        Element2ParameterValue = GenTools.GetParameterOrPropertyValue(el2, pm.Element2ParameterName, DestinationDoc, "Either")
                                        'add the data grid values
                                        Dim LineNumber2 As Integer = ElementMapsDataGrid.Rows.Add("ParameterMap", "", "", pm.Element1ParameterName, Element1ParameterValue, Element2ParameterValue, pm.Element2ParameterName, "")
                                        ElementMapsDataGrid.Rows(LineNumber2).Cells(1).Style.BackColor = System.Drawing.Color.LightGray
                                        ElementMapsDataGrid.Rows(LineNumber2).Cells(2).Style.BackColor = System.Drawing.Color.LightGray
                                        ElementMapsDataGrid.Rows(LineNumber2).Cells(7).Style.BackColor = System.Drawing.Color.LightGray

                                        If ElementMapsDataGrid.Rows(LineNumber2).Cells(4).Value = ElementMapsDataGrid.Rows(LineNumber2).Cells(5).Value Then
                                            ElementMapsDataGrid.Rows(LineNumber2).Cells(4).Style.BackColor = System.Drawing.Color.PaleGreen
                                            ElementMapsDataGrid.Rows(LineNumber2).Cells(5).Style.BackColor = System.Drawing.Color.PaleGreen
                                        Else
                                            ElementMapsDataGrid.Rows(LineNumber2).Cells(4).Style.BackColor = System.Drawing.Color.LightPink
                                            ElementMapsDataGrid.Rows(LineNumber2).Cells(5).Style.BackColor = System.Drawing.Color.LightPink
                                            'highlight source too
                                            ElementMapsDataGrid.Rows(LineNumber).Cells(4).Style.BackColor = System.Drawing.Color.LightPink
                                            ElementMapsDataGrid.Rows(LineNumber).Cells(5).Style.BackColor = System.Drawing.Color.LightPink
                                        End If

                                    End If
                                End If
                            End If
                        End If
                    Next
                Else
                    'show only the string concatination
                    For Each pm As ParameterMap In AllParameterMaps
                        ' For combined sets no sub-rows are added. Only the parent row turns pink
                        ' when any pair differs, and matching pairs leave its colors as they are.
                        If pm.MapName = ShowParamText Then
                            If Not pm.Element1ParameterName Is Nothing Then 'allows matching sources only to go through
                                If Not pm.Element1ParameterName = "" Then
                                    Dim Element1ParameterValue As String
                                    Dim Element2ParameterValue As String
                                    'NOT EQUAL == IF STATEMENT
                                    If em.SourceParameterSet.Contains("[Element2]") Then
                                        'get our parameter values

                                        Element2ParameterValue = GenTools.GetParameterOrPropertyValue(el1, pm.Element2ParameterName, SourceDoc, "Either")
                                        Element1ParameterValue = GenTools.GetParameterOrPropertyValue(el2, pm.Element1ParameterName, DestinationDoc, "Either")
                                    Else
                                        Element1ParameterValue = GenTools.GetParameterOrPropertyValue(el1, pm.Element1ParameterName, SourceDoc, "Either")
                                        Element2ParameterValue = GenTools.GetParameterOrPropertyValue(el2, pm.Element2ParameterName, DestinationDoc, "Either")
                                    End If

                                    If Not Element1ParameterValue = Element2ParameterValue Then
                                        ElementMapsDataGrid.Rows(LineNumber).Cells(4).Style.BackColor = System.Drawing.Color.LightPink
                                        ElementMapsDataGrid.Rows(LineNumber).Cells(5).Style.BackColor = System.Drawing.Color.LightPink
                                    End If
                                End If

                            End If
                        End If

                    Next

                End If
            End If
        Next

        ' Selecting every row happens before the single-row selection below, so when both are
        ' asked for, all rows stay selected and the chosen row also becomes current.
        If HighlightAll = True Then
            For Each row1 As DataGridViewRow In ElementMapsDataGrid.Rows
                row1.Selected = True
            Next
        End If

        If Not RowIntForReturnHighlightStatus = -1 Then
            ElementMapsDataGrid.Rows.Item(RowIntForReturnHighlightStatus).Selected = True
            ' Setting CurrentCell scrolls the grid so that row is in view.
            ElementMapsDataGrid.CurrentCell = ElementMapsDataGrid.Rows(RowIntForReturnHighlightStatus).Cells(2)
        End If


    End Sub

    Private Sub SelectFirstElementButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectFirstElementButton.Click

        ' A pick is requested by closing the form. The form only records which element slot to
        ' fill and whether to pick from a linked model.
        If PickLinkedElements1CheckBox.Checked = True Then
            StatusCommandVariable = "PickLinkElement1"
        Else
            StatusCommandVariable = "PickElement1"
        End If
        Me.Close()
    End Sub

    Private Sub SelectSecondElementButton_Click(sender As System.Object, e As System.EventArgs) Handles SelectSecondElementButton.Click
        ' Same pattern for the second element slot, driven by its own linked-element check box.
        If PickedLinkedElements2CheckBox.Checked = True Then
            StatusCommandVariable = "PickLinkElement2"
        Else
            StatusCommandVariable = "PickElement2"
        End If
        Me.Close()
    End Sub

    Private Sub UpdateAllSortingParametersFromParameterName(ByVal ParameterName As String)
        Dim GenTools As New GeneralTools
        Dim ModifiedAllElementMaps As New System.Collections.Generic.List(Of ElementMap)
        ' Recomputes SortingParameter for every map from its source element, replaces
        ' AllElementMaps with the same maps in the same order, and redraws.
        For Each em As ElementMap In AllElementMaps
            Dim MatchKey As String
            ' Maps with no SourceUniqueID keep their old SortingParameter but stay in the list.
            If Not em.SourceUniqueID Is Nothing Then
                Dim SourceDoc As Document = GetDocumentFromDocumentName(em.SourceDocumentName)
                Dim el1 As Element = SourceDoc.GetElement(em.SourceUniqueID)
                'usually run when a user sorts on the datagrid
                If Not ParameterName = "" Then
                    MatchKey = GenTools.GetParameterOrPropertyValue(el1, ParameterName, SourceDoc, "Either")
                Else
                    MatchKey = GenTools.GetFamilyNameAndTypeString(el1, SourceDoc)
                End If
                ' Example: key "Level 1", source unique id "abc" and destination id "42" give
                ' "Level 1_abc42". The id parts keep keys apart when two sources share a value.
                em.SortingParameter = MatchKey + "_" + em.SourceUniqueID + em.DestinationID
            End If
            ModifiedAllElementMaps.Add(em)
        Next
        Me.AllElementMaps = ModifiedAllElementMaps

        Dim blah As ElementMap
        ' Nothing goes in as the map to select, so no row is made current, and False leaves the
        ' updater triggers alone.
        TransferMapsToDataGrid(False, blah, False)
    End Sub

    Private Sub RemoveSelectedLinksButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveSelectedLinksButton.Click
        ' Any selected cell selects its whole row, so a partial cell selection still removes whole
        ' links.
        For Each datagridcell As DataGridViewCell In ElementMapsDataGrid.SelectedCells
            ElementMapsDataGrid.Rows(datagridcell.RowIndex).Selected = True
        Next

        ' Each selected row is turned back into an ElementMap and removed by equality. A row with
        ' no matching map removes nothing.
        For Each datagridrow As DataGridViewRow In ElementMapsDataGrid.SelectedRows
            Dim StringData As ElementMap = GetElementMapFromSelectedDataGridRow(datagridrow)
            AllElementMaps.Remove(StringData)
        Next

        ' Saving goes through the merge in WriteTextFileFromMaps, so links another user added
        ' since the last save survive this removal.
        WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)
        Dim Blah As ElementMap
        TransferMapsToDataGrid(False, Blah, True)

        'add paramters to sort parameters in case the user
        'deleted a parameter that was used to sort by
        DoneInitializing = False 'otherwise removed parameters triggers updating data everytime
        ' The sort choice is restored as text even when its parameter is no longer in the refilled
        ' list.
        Dim previoustext As String = SortParametersComboBox.Text
        SortParametersComboBox.Items.Clear()
        SortParametersComboBox.Items.AddRange(GetListOfPropertiesAndParametersFromElementMap(AllElementMaps, "Source", False, New List(Of Element)))
        SortParametersComboBox.Text = previoustext
        DoneInitializing = True 'set back on
    End Sub
End Class
