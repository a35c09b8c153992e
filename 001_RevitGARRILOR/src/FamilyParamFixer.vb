Imports System.Windows.Forms.AxHost
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Creation.ItemFactoryBase
Imports System
Imports System.Text

''' <summary>
''' A Windows Forms dialog that adds shared parameters to Revit family documents. Load reads the
''' spreadsheet into AllParametersFromExcel. Choosing a schedule type copies the matching rows into
''' ParametersToCreate and the list box, and the Set button writes the selected names into one
''' family or into every family in a folder. The Shared helpers at the end open, create and fill
''' shared-parameter files and bindings. The export handler uses them to write a family's or a
''' project's parameters out to a text file.
''' </summary>
Public Class FamilyParamFixer

    ''' <summary>
    ''' Read only in Load, and only when AlreadyReceivedApp is False, to obtain MyApp. It stays
    ''' Nothing when the UIApplication constructor is used.
    ''' </summary>
    Dim RevitCommandData As ExternalCommandData
    Dim MyApp As UIApplication
    ''' <summary>
    ''' The document the dialog works on. Load sets it to the active document. The Set button passes
    ''' it to SetParametersForFamily in single-document mode, and the export handler reads its
    ''' parameters.
    ''' </summary>
    Dim MyOpeningDoc As Document
    ''' <summary>
    ''' Set only in the family-path branch of Load, before the copied family is opened. After
    ''' parameters are written, the copied family is loaded back into this document.
    ''' </summary>
    Dim ProjectDoc As Document
    ''' <summary>
    ''' Shared between ScheduleTypeListBox_SelectedIndexChanged, which rebuilds it from the
    ''' spreadsheet rows of the chosen type, and the two Set routines. SetParametersForFamily
    ''' appends one extra "ScheduleType |G|" entry to it on every call.
    ''' </summary>
    Dim ParametersToCreate() As ParameterToCreate
    ''' <summary>
    ''' One entry per spreadsheet row, in row order, starting at row 3. It is filled once in Load
    ''' and never changed afterwards.
    ''' </summary>
    Dim AllParametersFromExcel() As ParameterToCreate
    ''' <summary>
    ''' An empty string means Load works on the active document, or offers folder mode if that
    ''' document is not a family. A non-empty value is a family file path that Load copies and
    ''' opens, and that the Set button saves and reloads into ProjectDoc.
    ''' </summary>
    Dim FamilyName As String
    ''' <summary>
    ''' True only for the UIApplication constructor. It tells Load not to read MyApp from
    ''' RevitCommandData, which that constructor leaves as Nothing.
    ''' </summary>
    Dim AlreadyReceivedApp As Boolean


    ''' <summary>
    ''' With no family path, Load will use the active document, or switch to folder mode if that
    ''' document is not a family.
    ''' </summary>
    Public Sub New(ByVal RevitData As ExternalCommandData)
        RevitCommandData = RevitData
        FamilyName = ""
        AlreadyReceivedApp = False
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' The given path is copied into a fixed processed-families folder by Load, and the copy is
    ''' opened as the working family.
    ''' </summary>
    Public Sub New(ByVal RevitData As ExternalCommandData, ByVal FamilyNameInput As String)
        RevitCommandData = RevitData
        FamilyName = FamilyNameInput
        AlreadyReceivedApp = False
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub
    ''' <summary>
    ''' Takes the application directly, so the flag is set to keep Load from reading the unset
    ''' RevitCommandData.
    ''' </summary>
    Public Sub New(ByVal RevitApp As UIApplication, ByVal FamilyNameInput As String)
        AlreadyReceivedApp = True
        MyApp = RevitApp
        FamilyName = FamilyNameInput
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub
    ''' <summary>
    ''' Checks the inputs, then writes parameters either into every .rfa file of the chosen folder
    ''' or into MyOpeningDoc. Next it closes the dialog and, in family-path mode, saves the family
    ''' and reloads it into the project. Any exception from the opening or writing steps ends in one
    ''' generic message.
    ''' </summary>
    Private Sub SetParametersButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetParametersButton.Click
        Try
            ' Load puts this placeholder text in the box when the user accepts folder mode. Until
            ' a folder is picked it is not a real directory, so processing is refused.
            If FamilyNameBox.Text = "<Select a folder>" Then
                MsgBox("Please Select a Folder first", MsgBoxStyle.OkOnly, "Select Folder")
                Exit Sub
            End If
            ' Picking a schedule type selects all of its parameters, so this only fires when
            ' nothing is chosen or the user has cleared the selection.
            If ParameterListBox.SelectedItems.Count = 0 Then
                MsgBox("Please Select a Schedule Type or Parameters first", MsgBoxStyle.OkOnly, "Select Schedule Type")
                Exit Sub
            End If

            Dim MyFamilyDoc As Document
            Dim FamilyFileName As String

            ' The Select folder button is made visible only by Load's folder-mode branch, so its
            ' visibility doubles as the mode flag.
            If SelectFolderButton.Visible = True Then
                ' Get all fles in folder and open each one if it is a family document
                Dim di As New IO.DirectoryInfo(FamilyNameBox.Text)
                ' With no SearchOption argument, GetFiles looks only in the chosen folder itself,
                ' not in its sub-folders. For example, a folder holding A.rfa and B.rfa gives two
                ' passes of the loop below.
                Dim aryFi As IO.FileInfo() = di.GetFiles("*.rfa")
                Dim fi As IO.FileInfo
                If aryFi.Length = 0 Then
                    MsgBox("No families exist in selected folder", MsgBoxStyle.OkOnly, "Missing Families")
                    Exit Sub
                Else
                    FamilyFileName = ""
                    For Each fi In aryFi
                        FamilyFileName = fi.FullName
                        ' Each family is opened without a view. After SetParametersForFamily runs
                        ' its own transaction, Close(True) saves the modified family. Files that
                        ' open but are not family documents are closed without being processed.
                        MyFamilyDoc = MyApp.Application.OpenDocumentFile(FamilyFileName)
                        If MyFamilyDoc.IsFamilyDocument Then
                            SetParametersForFamily(MyFamilyDoc)
                        End If
                        MyFamilyDoc.Close(True)
                    Next
                End If
            Else
            
                ' Single-document mode writes into the document captured in Load. In family-path
                ' mode that is the opened copy.
                SetParametersForFamily(MyOpeningDoc)
            
            End If
            ' Close dismisses the window, but the rest of this handler still runs. The save and
            ' reload below, and the final message, happen after the dialog is gone.
            Me.Close()

            ' This branch runs only in family-path mode. The family is saved first so that
            ' LoadFamily can read its saved file by PathName. The load runs inside a transaction
            ' on the project document, and then the project is saved. Errors here are shown but do
            ' not stop the closing "Done" message.
            If FamilyName <> "" Then
                Try
                    ' Save revit file and set associated schedule graph issues
                    Dim MyFamilyOption As New FamilyOption
                    MyFamilyOption.OnFamilyFound(True, False)
                    MyOpeningDoc.Save()
                    ' Changing the project by loading a family requires an open transaction on
                    ' ProjectDoc. It is committed before ProjectDoc.Save.
                    Dim t As New Transaction(ProjectDoc, "LoadFamily")
                    t.Start()
                    ProjectDoc.LoadFamily(MyOpeningDoc.PathName, MyFamilyOption, Nothing)
                    t.Commit()
                    ProjectDoc.Save()
                    ' Opens the saved project file with the program associated with its extension.
                    Process.Start(ProjectDoc.PathName)
                    ' False closes the family without saving again, because it was already saved
                    ' before the load.
                    MyOpeningDoc.Close(False)
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try

            End If

            MsgBox("Done Setting Parameters", MsgBoxStyle.OkOnly, "Parameter Scheduler")
            Exit Sub

        Catch ex As Exception
            ' Reached for failures in validation, opening or writing. Any transaction left open
            ' inside a Set routine is not committed from here.
            MsgBox("Cannot complete changes.  Please verify that the correct family is still open or cancel and try again.")
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Used instead of the spreadsheet path when SPFilePathBox holds a file. Every selected name is
    ''' added as an instance parameter under Identity Data from the chosen shared-parameter file,
    ''' all inside one transaction that is committed at the end even when steps fail.
    ''' </summary>
    Private Sub SetGenericParameterFromSPFile(ByVal MyDoc As Document)
        Dim trFamilyParemeterFixTrans As New Transaction(MyDoc, "Family Parameter Scheduler")
        ' FamilyManager changes need an open transaction. It is either rolled back when the file
        ' is missing or committed at the end.
        trFamilyParemeterFixTrans.Start()

        ' Get Current Type or New Type "Standard" if it does not exist
        If MyDoc.FamilyManager.CurrentType Is Nothing Then MyDoc.FamilyManager.NewType("Standard")

        ' Purge all family parameters from current document
        Dim EntryRemover As FamilyParameterSetIterator = MyDoc.FamilyManager.Parameters.GetEnumerator()
        Dim pfam As FamilyParameter
        Dim blnRemoveTrue As Boolean
        ' Purge removes every family parameter before any are added. A parameter that cannot be
        ' removed raises an exception that is swallowed, so the loop simply moves on to the next
        ' one.
        If PurgeCheckBox.Checked = True Then
            While EntryRemover.MoveNext
                pfam = EntryRemover.Current
                Try
                    MyDoc.FamilyManager.RemoveParameter(pfam)
                Catch ex As Exception
                End Try
            End While
        End If

        ' Create and load shared parameter from text file if possible
        Dim strSPSaveFile As String = MyApp.Application.SharedParametersFilename
        Dim strFamSharedParamsFile As String
        If SPFilePathBox.Text <> "" Then
            strFamSharedParamsFile = SPFilePathBox.Text
        End If

        Dim myResult As System.Windows.Forms.DialogResult
        ' Answering Yes only shows both messages again, because the path is not checked inside the
        ' loop. Every way out of the loop rolls back and returns, so the family is left unchanged.
        If IO.File.Exists(strFamSharedParamsFile) = False Then
            Do
                MsgBox("Cannot locate shared parameter file at: " & strFamSharedParamsFile)
                myResult = System.Windows.Forms.MessageBox.Show("Cannot access shared parameter file at:" & strFamSharedParamsFile & vbNewLine & vbNewLine & "Try again?", "File Access", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Exclamation)
            Loop While myResult = DialogResult.Yes
            trFamilyParemeterFixTrans.RollBack()
            Exit Sub
        End If

        ' Fill in Parameter Array ParameterToCreate
        Dim i As Integer = 0
        Dim j As Integer
        Dim myEntry As String
        Dim myEntryParameter As String
        Try
            ' Rebuilds the array from the list box selection. Each selected name becomes one entry
            ' grouped under Identity Data as an instance parameter. For example, three selected
            ' names give indices 0 to 2. The first ReDim makes sure element 0 exists even if
            ' nothing is selected.
            ReDim Preserve ParametersToCreate(0)
            For Each myEntry In ParameterListBox.SelectedItems
                ReDim Preserve ParametersToCreate(i)
                myEntryParameter = myEntry
                ParametersToCreate(i).ParameterToCreateName = myEntryParameter
                ParametersToCreate(i).ParameterScheduleType = AllParametersFromExcel(j).ParameterScheduleType
                ParametersToCreate(i).GroupUnder = "Identity Data"
                ParametersToCreate(i).ParameterIsInstance = "Instance"
                i += 1
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        ' Read once here. When checked, a parameter that already exists is removed and re-added
        ' from the file; when unchecked, it is left as it is.
        blnRemoveTrue = ReplaceParameterCheckBox.Checked

        ' OpenSharedParameterFile reads whatever file the application setting names, so the
        ' setting is switched to the chosen file first. It is written back from strSPSaveFile at
        ' the end of the Try.
        MyDoc.Application.SharedParametersFilename = strFamSharedParamsFile
        Try
            Dim MyDefinitionFile As DefinitionFile = MyDoc.Application.OpenSharedParameterFile()
            Dim strNoParams As String = ""
            For i = 0 To ParametersToCreate.Length - 1
                If ParameterListBox.SelectedItems.Contains(ParametersToCreate(i).ParameterToCreateName) Then
                    Dim blnFoundParameter As Boolean = False
                    ' Remove current parameter with target parameter name if it already exists
                    Dim ExistingFamilyParameter As FamilyParameter = MyDoc.FamilyManager.Parameter(ParametersToCreate(i).ParameterToCreateName)
                    ' When Replace is unchecked, Continue For moves to the next entry. The
                    ' existing parameter is kept and not reported as missing. A failure while
                    ' removing is swallowed, and the definition is then added anyway.
                    If Not ExistingFamilyParameter Is Nothing Then
                        Try
                            If blnRemoveTrue = True Then
                                MyDoc.FamilyManager.RemoveParameter(ExistingFamilyParameter)
                            Else
                                ' leave parameter in place
                                Continue For
                            End If
                        Catch
                        End Try
                    End If
                    ' Add parameter
                    For Each tempDefinitionGroup As DefinitionGroup In MyDefinitionFile.Groups
                        ' Searches every group of the file for the first definition whose name
                        ' matches exactly. Finding it sets blnFoundParameter, which also ends the
                        ' outer group loop.
                        For Each tempExternalDefinition As ExternalDefinition In tempDefinitionGroup.Definitions
                            If tempExternalDefinition.Name = ParametersToCreate(i).ParameterToCreateName Then
                                blnFoundParameter = True
                                Dim blnGroupInstance As Boolean
                                If ParametersToCreate(i).ParameterIsInstance = "Instance" Then
                                    blnGroupInstance = True
                                Else
                                    blnGroupInstance = False
                                End If
                                Dim newparam As FamilyParameter
                                Dim pgGroupNameParam As BuiltInParameterGroup
                                ' Maps the GroupUnder text to a built-in parameter group. Any text
                                ' not listed, including an empty cell, maps to INVALID. In this
                                ' routine every entry carries "Identity Data".
                                If ParametersToCreate(i).GroupUnder = "Dimensions" Then
                                    pgGroupNameParam = BuiltInParameterGroup.PG_GEOMETRY
                                ElseIf ParametersToCreate(i).GroupUnder = "Electrical" Then
                                    pgGroupNameParam = BuiltInParameterGroup.PG_ELECTRICAL
                                ElseIf ParametersToCreate(i).GroupUnder = "Electrical - Loads" Then
                                    pgGroupNameParam = BuiltInParameterGroup.PG_ELECTRICAL_LOADS
                                ElseIf ParametersToCreate(i).GroupUnder = "Mechanical" Then
                                    pgGroupNameParam = BuiltInParameterGroup.PG_MECHANICAL
                                ElseIf ParametersToCreate(i).GroupUnder = "Mechanical - Airflow" Then
                                    pgGroupNameParam = BuiltInParameterGroup.PG_MECHANICAL_AIRFLOW
                                ElseIf ParametersToCreate(i).GroupUnder = "Mechanical - Loads" Then
                                    pgGroupNameParam = BuiltInParameterGroup.PG_MECHANICAL_LOADS
                                ElseIf ParametersToCreate(i).GroupUnder = "Plumbing" Then
                                    pgGroupNameParam = BuiltInParameterGroup.PG_PLUMBING
                                ElseIf ParametersToCreate(i).GroupUnder = "Identity Data" Then
                                    pgGroupNameParam = BuiltInParameterGroup.PG_IDENTITY_DATA
                                Else
                                    pgGroupNameParam = BuiltInParameterGroup.INVALID
                                End If
                                Try
                                    ' Adding from an ExternalDefinition makes the family parameter
                                    ' shared, keeping the file's GUID. A failure is reported by
                                    ' name, but the entry still counts as found, so it is not
                                    ' listed again below.
                                    newparam = MyDoc.FamilyManager.AddParameter(tempExternalDefinition, pgGroupNameParam, blnGroupInstance)
                                Catch ex As Exception
                                    MsgBox("Error adding parameter: " & ParametersToCreate(i).ParameterToCreateName, MsgBoxStyle.OkOnly, "Parameter Error")
                                End Try
                                Exit For
                            End If
                        Next
                        If blnFoundParameter = True Then Exit For
                    Next
                    ' Names found in no group are joined with ", " into one message. For example,
                    ' missing X then Y gives "X, Y".
                    If blnFoundParameter = False Then
                        If strNoParams <> "" Then strNoParams = strNoParams & ", "
                        strNoParams = strNoParams & ParametersToCreate(i).ParameterToCreateName
                    End If
                End If
            Next
            If strNoParams <> "" Then
                MsgBox("Parameter(s) not found in Shared Parameter text file: " & strNoParams)
            End If
            If SPFilePathBox.Text <> "" Then MyDoc.Application.SharedParametersFilename = strSPSaveFile
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ' Committed even when earlier steps raised and were caught, so whatever was added before
        ' the failure is kept.
        trFamilyParemeterFixTrans.Commit()
    End Sub
    ''' <summary>
    ''' Writes the spreadsheet-defined parameters of the selected schedule type into a family. It
    ''' then sets the ScheduleType value and, if asked, creates or links an electrical connector. A
    ''' chosen shared-parameter file takes precedence and hands the whole job to
    ''' SetGenericParameterFromSPFile.
    ''' </summary>
    Public Sub SetParametersForFamily(ByVal MyDoc As Document)
        ' The path box is cleared whenever a schedule type is selected, so picking a type after
        ' loading a file switches back to this spreadsheet path.
        If SPFilePathBox.Text <> "" Then
            SetGenericParameterFromSPFile(MyDoc)
            Exit Sub
        End If


        ' Set only when writing the connector's circuit parameter fails. Nothing else reads it.
        Dim Elecsysnametemp As Integer
        Dim blnGroupInstance As Boolean

        Dim trFamilyParemeterFixTrans As New Transaction(MyDoc, "Family Parameter Scheduler")
        ' One transaction wraps the purge, the parameter additions, the value settings and the
        ' connector work. The connector steps open SubTransactions inside it.
        trFamilyParemeterFixTrans.Start()

        ' Get Current Type or New Type "Standard" if it does not exist
        If MyDoc.FamilyManager.CurrentType Is Nothing Then MyDoc.FamilyManager.NewType("Standard")

        ' Purge all family parameters from current document
        Dim EntryRemover As FamilyParameterSetIterator = MyDoc.FamilyManager.Parameters.GetEnumerator()
        Dim pfam As FamilyParameter
        Dim blnRemoveTrue As Boolean
        If PurgeCheckBox.Checked = True Then
            While EntryRemover.MoveNext
                pfam = EntryRemover.Current
                Try
                    MyDoc.FamilyManager.RemoveParameter(pfam)
                Catch ex As Exception
                End Try
            End While
        End If

        ' Create and load shared parameter from text file
        Dim strFamScheduleParamsSharedParams As String = FileRoutines.GetSharedParameterFilePath()
        ' The shared-parameter file path comes from FileRoutines.GetSharedParameterFilePath.
        ' Answering Yes only repeats the messages. Leaving the loop always rolls back and returns.
        If IO.File.Exists(strFamScheduleParamsSharedParams) = False Then
            Dim myResult As System.Windows.Forms.DialogResult
            Do
                MsgBox("Cannot locate shared parameter file at: " & strFamScheduleParamsSharedParams)
                myResult = System.Windows.Forms.MessageBox.Show("Cannot access shared parameter file at:" & strFamScheduleParamsSharedParams & vbNewLine & vbNewLine & "Try again?", "File Access", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Exclamation)
            Loop While myResult = DialogResult.Yes

            trFamilyParemeterFixTrans.RollBack()
            Exit Sub
        End If

        blnGroupInstance = False
        ' These hold the family parameters later associated with the connector's electrical
        ' parameters. They stay Nothing when the matching definition is not in the file.
        Dim ConnectorProofParam As FamilyParameter = Nothing
        Dim ConnectorVoltageParam As FamilyParameter = Nothing
        Dim ConnectorNumberOfPolesParam As FamilyParameter = Nothing
        Dim ConnectorLoadClassificationParam As FamilyParameter = Nothing
        Dim ConnectorLoadIsMotorParam As FamilyParameter = Nothing

        ' The same Replace flag governs both the scheduled parameters and the five connector
        ' parameters below.
        blnRemoveTrue = ReplaceParameterCheckBox.Checked

        ' The shared-parameter file setting is switched to the spreadsheet route's file and is not
        ' restored in this routine.
        MyDoc.Application.SharedParametersFilename = strFamScheduleParamsSharedParams
        Try
            Dim MyDefinitionFile As DefinitionFile = MyDoc.Application.OpenSharedParameterFile()
            Dim strNoParams As String = ""
            ' Adds one entry past the schedule type's rows so that "ScheduleType |G|" is always
            ' created, as a type parameter. For example, a type with four rows has Length 4, so
            ' the new entry goes at index 4 and Length becomes 5. In folder mode each call appends
            ' another such entry. After the first one, the parameter already exists and is either
            ' skipped or removed and re-added.
            Dim intParameterCount As Integer = ParametersToCreate.Length
            ReDim Preserve ParametersToCreate(intParameterCount)
            ParametersToCreate(intParameterCount).ParameterToCreateName = "ScheduleType |G|"
            ParametersToCreate(intParameterCount).GroupUnder = "Identity Data"
            ParametersToCreate(intParameterCount).ParameterIsInstance = "Type"
            For i = 0 To ParametersToCreate.Length - 1
                ' ParametersToCreate holds every row of the chosen type, so only names still
                ' selected in the list box are processed, plus the ScheduleType entry, which is
                ' processed regardless of the selection.
                If ParameterListBox.SelectedItems.Contains(ParametersToCreate(i).ParameterToCreateName) Or _
                ParametersToCreate(i).ParameterToCreateName = "ScheduleType |G|" Then
                    Dim blnFoundParameter As Boolean = False
                    ' Remove current parameter with target parameter name if it already exists
                    Dim ExistingFamilyParameter As FamilyParameter = MyDoc.FamilyManager.Parameter(ParametersToCreate(i).ParameterToCreateName)
                    ' As in the file route, an existing parameter is kept and skipped when Replace
                    ' is unchecked, and removed and re-added when it is checked.
                    If Not ExistingFamilyParameter Is Nothing Then
                        Try
                            If blnRemoveTrue = True Then
                                MyDoc.FamilyManager.RemoveParameter(ExistingFamilyParameter)
                            Else
                                ' leave parameter in place
                                Continue For
                            End If
                        Catch
                        End Try
                    End If
                    ' Add parameter
                    For Each tempDefinitionGroup As DefinitionGroup In MyDefinitionFile.Groups
                        For Each tempExternalDefinition As ExternalDefinition In tempDefinitionGroup.Definitions
                            If tempExternalDefinition.Name = ParametersToCreate(i).ParameterToCreateName Then
                                blnFoundParameter = True
                                ' Column E of the spreadsheet decides the binding. Only the exact
                                ' text "Instance" gives an instance parameter; anything else,
                                ' including an empty cell, gives a type parameter.
                                If ParametersToCreate(i).ParameterIsInstance = "Instance" Then
                                    blnGroupInstance = True
                                Else
                                    blnGroupInstance = False
                                End If
                                Dim newparam As FamilyParameter
                                Dim pgGroupNameParam As BuiltInParameterGroup
                                If ParametersToCreate(i).GroupUnder = "Dimensions" Then
                                    pgGroupNameParam = BuiltInParameterGroup.PG_GEOMETRY
                                ElseIf ParametersToCreate(i).GroupUnder = "Electrical" Then
                                    pgGroupNameParam = BuiltInParameterGroup.PG_ELECTRICAL
                                ElseIf ParametersToCreate(i).GroupUnder = "Electrical - Loads" Then
                                    pgGroupNameParam = BuiltInParameterGroup.PG_ELECTRICAL_LOADS
                                ElseIf ParametersToCreate(i).GroupUnder = "Mechanical" Then
                                    pgGroupNameParam = BuiltInParameterGroup.PG_MECHANICAL
                                ElseIf ParametersToCreate(i).GroupUnder = "Mechanical - Airflow" Then
                                    pgGroupNameParam = BuiltInParameterGroup.PG_MECHANICAL_AIRFLOW
                                ElseIf ParametersToCreate(i).GroupUnder = "Mechanical - Loads" Then
                                    pgGroupNameParam = BuiltInParameterGroup.PG_MECHANICAL_LOADS
                                ElseIf ParametersToCreate(i).GroupUnder = "Plumbing" Then
                                    pgGroupNameParam = BuiltInParameterGroup.PG_PLUMBING
                                ElseIf ParametersToCreate(i).GroupUnder = "Identity Data" Then
                                    pgGroupNameParam = BuiltInParameterGroup.PG_IDENTITY_DATA
                                Else
                                    pgGroupNameParam = BuiltInParameterGroup.INVALID
                                End If
                                Try
                                    ' Unlike the file route, a failed add is silently ignored
                                    ' here. The name still counts as found and is not reported.
                                    newparam = MyDoc.FamilyManager.AddParameter(tempExternalDefinition, pgGroupNameParam, blnGroupInstance)

                                Catch ex As Exception
                                End Try
                                Exit For
                            End If
                        Next
                        If blnFoundParameter = True Then Exit For
                    Next
                    If blnFoundParameter = False Then
                        If strNoParams <> "" Then strNoParams = strNoParams & ", "
                        strNoParams = strNoParams & ParametersToCreate(i).ParameterToCreateName
                    End If
                End If
            Next
            If strNoParams <> "" Then
                MsgBox("Parameter(s) not found in Shared Parameter text file: " & strNoParams)
            End If

            ' Set up ScheduleType as it is not part of ParametersToCreate()
            Dim fmScheduleTypeParam As FamilyParameter = MyDoc.FamilyManager.Parameter("ScheduleType |G|")
            ' The value goes into the FamilyManager's current type. That is why a "Standard" type
            ' is created first when the family has none. The value set is the schedule type chosen
            ' in the left list.
            If Not fmScheduleTypeParam Is Nothing Then
                Try
                    MyDoc.FamilyManager.Set(fmScheduleTypeParam, ScheduleTypeListBox.SelectedItem)
                Catch ex As Exception
                    MsgBox("Could not set type parameter Schedule Type" & vbNewLine & "Error: " & ex.Message)
                End Try
            End If
            ' Connector setup if possible
            If ElecConnectorCheckBox.Checked = True Then
                ' Set up the connector parameters, including ConnectorLoadIsMotorParam (instance parameter)
                For Each tempDefinitionGroup As DefinitionGroup In MyDefinitionFile.Groups
                    ' Walks every definition in the file looking for the five connector parameter
                    ' names. Each one found is either reused as it stands, when Replace is off and
                    ' it already exists, or created as a type parameter under Electrical - Loads.
                    ' Continue For moves on to the next definition in the same group.
                    For Each tempExternalDefinition As ExternalDefinition In tempDefinitionGroup.Definitions
                        Try
                            Dim ExistingFamilyParameter As FamilyParameter
                            ' Set up paramters only if tempExternalDefinition is one of the connector paramters
                            If tempExternalDefinition.Name = "Apparent Load |G|" Then
                                ExistingFamilyParameter = MyDoc.FamilyManager.Parameter(tempExternalDefinition.Name)
                                If Not ExistingFamilyParameter Is Nothing Then
                                    Try
                                        If blnRemoveTrue = True Then
                                            MyDoc.FamilyManager.RemoveParameter(ExistingFamilyParameter)
                                        Else
                                            ' leave parameter in place
                                            ConnectorProofParam = ExistingFamilyParameter
                                            Continue For
                                        End If
                                    Catch
                                    End Try
                                End If
                                ' All five connector parameters are type parameters, so their
                                ' values vary by family type rather than by placed instance.
                                blnGroupInstance = False
                                ConnectorProofParam = MyDoc.FamilyManager.AddParameter(tempExternalDefinition, BuiltInParameterGroup.PG_ELECTRICAL_LOADS, blnGroupInstance)
                            ElseIf tempExternalDefinition.Name = "Voltage |G|" Then
                                ExistingFamilyParameter = MyDoc.FamilyManager.Parameter(tempExternalDefinition.Name)
                                If Not ExistingFamilyParameter Is Nothing Then
                                    Try
                                        If blnRemoveTrue = True Then
                                            MyDoc.FamilyManager.RemoveParameter(ExistingFamilyParameter)
                                        Else
                                            ' leave parameter in place
                                            ConnectorVoltageParam = ExistingFamilyParameter
                                            Continue For
                                        End If
                                    Catch
                                    End Try
                                End If
                                blnGroupInstance = False
                                ConnectorVoltageParam = MyDoc.FamilyManager.AddParameter(tempExternalDefinition, BuiltInParameterGroup.PG_ELECTRICAL_LOADS, blnGroupInstance)
                            ElseIf tempExternalDefinition.Name = "Number Of Poles |G|" Then
                                ExistingFamilyParameter = MyDoc.FamilyManager.Parameter(tempExternalDefinition.Name)
                                If Not ExistingFamilyParameter Is Nothing Then
                                    Try
                                        If blnRemoveTrue = True Then
                                            MyDoc.FamilyManager.RemoveParameter(ExistingFamilyParameter)
                                        Else
                                            ' leave parameter in place
                                            ConnectorNumberOfPolesParam = ExistingFamilyParameter
                                            Continue For
                                        End If
                                    Catch
                                    End Try
                                End If
                                blnGroupInstance = False
                                ConnectorNumberOfPolesParam = MyDoc.FamilyManager.AddParameter(tempExternalDefinition, BuiltInParameterGroup.PG_ELECTRICAL_LOADS, blnGroupInstance)
                            ElseIf tempExternalDefinition.Name = "Load Classification |G|" Then
                                ExistingFamilyParameter = MyDoc.FamilyManager.Parameter(tempExternalDefinition.Name)
                                If Not ExistingFamilyParameter Is Nothing Then
                                    Try
                                        If blnRemoveTrue = True Then
                                            MyDoc.FamilyManager.RemoveParameter(ExistingFamilyParameter)
                                        Else
                                            ' leave parameter in place
                                            ConnectorLoadClassificationParam = ExistingFamilyParameter
                                            Continue For
                                        End If
                                    Catch
                                    End Try
                                End If
                                blnGroupInstance = False
                                ConnectorLoadClassificationParam = MyDoc.FamilyManager.AddParameter(tempExternalDefinition, BuiltInParameterGroup.PG_ELECTRICAL_LOADS, blnGroupInstance)
                            ElseIf tempExternalDefinition.Name = "Load Is Motor |G|" Then
                                ExistingFamilyParameter = MyDoc.FamilyManager.Parameter(tempExternalDefinition.Name)
                                If Not ExistingFamilyParameter Is Nothing Then
                                    Try
                                        If blnRemoveTrue = True Then
                                            MyDoc.FamilyManager.RemoveParameter(ExistingFamilyParameter)
                                        Else
                                            ' leave parameter in place
                                            ConnectorLoadIsMotorParam = ExistingFamilyParameter
                                            Continue For
                                        End If
                                    Catch
                                    End Try
                                End If
                                blnGroupInstance = False
                                ConnectorLoadIsMotorParam = MyDoc.FamilyManager.AddParameter(tempExternalDefinition, BuiltInParameterGroup.PG_ELECTRICAL_LOADS, blnGroupInstance)
                            End If
                        Catch ex As Exception
                            MsgBox(ex.Message)
                        End Try
                    Next
                Next
                ' Set Connector Is Motor parameter either true or not true based upon category type
                Try
                    ' The category name is compared as exact text. Mechanical Equipment families
                    ' get 1 and all other categories get 0, written into the current type.
                    If MyDoc.OwnerFamily.FamilyCategory.Name = "Mechanical Equipment" Then
                        MyDoc.FamilyManager.Set(ConnectorLoadIsMotorParam, 1)   ' True value
                    Else
                        MyDoc.FamilyManager.Set(ConnectorLoadIsMotorParam, 0)   ' False value
                    End If

                    ' Find the existing electrical connector
                    Dim ConnectorElement As ConnectorElement = Nothing
                    ' Only the first connector in the electrical domain is used. Other domains,
                    ' such as ducts or pipes, are ignored.
                    Dim collector As New FilteredElementCollector(MyDoc)
                    Dim allConnectors As ICollection(Of Element) = collector.OfClass(GetType(ConnectorElement)).ToElements()
                    For Each conn As ConnectorElement In allConnectors
                        If conn.Domain = Domain.DomainElectrical Then
                            ConnectorElement = conn
                            Try
                                ' Set the connector's system type
                                Dim tempParam As Parameter
                                ' A failure to write this built-in parameter only sets the local
                                ' flag. The connector found is still used for the associations
                                ' below.
                                tempParam = conn.Parameter(BuiltInParameter.RBS_ELEC_PANEL_TOTALCKT_PARAM)
                                tempParam.Set(30)
                            Catch
                                Elecsysnametemp = 1
                            End Try
                            Exit For
                        End If
                    Next
                    ' Create the Electrical Connector if not created
                    If ConnectorElement Is Nothing Then
                        ' A family needs a face to host a new connector. A tiny box, 0.01 on each
                        ' side in Revit's internal units, is built at the origin to supply one.
                        Dim ProxyExtrusionArray As Extrusion = Nothing
                        Try
                            ProxyExtrusionArray = CreateExtrusion(MyDoc, 0, 0, 0, 0.01, 0.01, 0.01)

                            ' This SubTransaction runs inside the outer transaction, after
                            ' CreateExtrusion has committed its own SubTransaction.
                            Dim myConnectorTransaction As New SubTransaction(MyDoc)
                            myConnectorTransaction.Start()
                            ' get the faces from the solid
                            Dim geomOptions As Options = MyDoc.Application.Create.NewGeometryOptions()
                            geomOptions.View = MyDoc.ActiveView
                            geomOptions.ComputeReferences = True
                            Dim myFaceList As New Generic.List(Of PlanarFace)
                            Dim geomElem As GeometryElement = ProxyExtrusionArray.Geometry(geomOptions)

                            For Each tempGeom As GeometryObject In geomElem
                                Dim geomSolid As Solid = TryCast(tempGeom, Solid)
                                If geomSolid Is Nothing Then
                                    ' pass
                                Else
                                    ' collect all the faces    
                                    For Each tempFace As Face In geomSolid.Faces
                                        If TypeOf (tempFace) Is PlanarFace Then
                                            myFaceList.Add(TryCast(tempFace, PlanarFace))
                                        End If
                                    Next
                                End If
                            Next

                            ' Item(1) is the second planar face in the order the solid returned
                            ' them. A box has six planar faces, so the list always has this index
                            ' when the extrusion exists.
                            Dim myFaceReference As Reference = myFaceList.Item(1).Reference
                            Dim myFamilyItem As Autodesk.Revit.Creation.FamilyItemFactory = MyDoc.FamilyCreate
                            ' The new connector gets the PowerBalanced system type and is placed
                            ' on the chosen face of the proxy box.
                            ConnectorElement = ConnectorElement.CreateElectricalConnector(MyDoc, ElectricalSystemType.PowerBalanced, myFaceReference)
                            Dim tempParam As Parameter
                            ' Setting the visibility parameter to 0 hides the proxy box, while the
                            ' connector it hosts stays in place.
                            tempParam = ProxyExtrusionArray.Parameter(BuiltInParameter.IS_VISIBLE_PARAM)
                            tempParam.Set(0)
                            myConnectorTransaction.Commit()
                        Catch ex As Exception
                            MsgBox(ex.Message)
                        End Try
                    End If
                    Try
                        ' Put parameters in connector
                        Dim ConnectorElectricalParameter As Parameter = Nothing
                        ' Each association makes the connector parameter follow the family
                        ' parameter, so a value set on a family type flows into the connector. A
                        ' failure in any association stops the remaining ones.
                        ConnectorElectricalParameter = ConnectorElement.Parameter(BuiltInParameter.RBS_ELEC_VOLTAGE)
                        MyDoc.FamilyManager.AssociateElementParameterToFamilyParameter(ConnectorElectricalParameter, ConnectorVoltageParam)
                        ConnectorElectricalParameter = ConnectorElement.Parameter(BuiltInParameter.RBS_ELEC_NUMBER_OF_POLES)
                        MyDoc.FamilyManager.AssociateElementParameterToFamilyParameter(ConnectorElectricalParameter, ConnectorNumberOfPolesParam)
                        ConnectorElectricalParameter = ConnectorElement.Parameter(BuiltInParameter.RBS_ELEC_APPARENT_LOAD)
                        MyDoc.FamilyManager.AssociateElementParameterToFamilyParameter(ConnectorElectricalParameter, ConnectorProofParam)
                        ConnectorElectricalParameter = ConnectorElement.Parameter(BuiltInParameter.RBS_ELEC_MECHANICAL_LOAD_MOTOR)
                        MyDoc.FamilyManager.AssociateElementParameterToFamilyParameter(ConnectorElectricalParameter, ConnectorLoadIsMotorParam)
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try

                Catch
                    MsgBox("Failed to link connector parameters", MsgBoxStyle.OkOnly, "Connector Failure")
                End Try
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        ' Committed even when an exception was caught above, so all additions made before a
        ' failure are kept.
        trFamilyParemeterFixTrans.Commit()
    End Sub
    ''' <summary>
    ''' Builds an L by W rectangle from four bound lines on the XY plane through the origin and
    ''' extrudes it H upward as a solid. It then moves the result by the three offsets. Everything
    ''' runs in its own SubTransaction, so the caller must already hold an open Transaction. For
    ''' example, L=W=H=0.01 with zero offsets gives a cube from (0,0,0) to (0.01,0.01,0.01). On
    ''' failure the message is shown and the return value may be Nothing.
    ''' </summary>
    Public Function CreateExtrusion(ByVal MyDoc As Document, ByVal intOffsetL As Double, ByVal intOffsetW As Double, ByVal intOffsetZ As Double, ByVal L As Double, ByVal W As Double, ByVal H As Double) As Autodesk.Revit.DB.Extrusion
        Dim app As Autodesk.Revit.Creation.Application = MyDoc.Application.Create
        Dim returnExtrusion As Autodesk.Revit.DB.Extrusion = Nothing
        Dim b As Autodesk.Revit.DB.Plane = Nothing
        Dim mySubTrans As New SubTransaction(MyDoc)
        Try

            mySubTrans.Start()

            ' Extrusions can only be made through FamilyCreate, so a project document raises an
            ' exception and the sub-transaction is rolled back.
            If MyDoc.IsFamilyDocument Then

                ' First we create an array of CurveArray for sketch
                Dim myCurveArrArray As New CurveArrArray()
                ' Since we only create a the profile with one CurveArr, so create multiple CurveArray object and append in the CurveArrArray, one by one, as below.
                Dim myCurveArray As New CurveArray()
                Dim myCurveArray2 As New CurveArray()
                Dim myCurveArray3 As New CurveArray()

                ' The corners run in order around the rectangle, so the four lines form one closed
                ' loop, which NewExtrusion needs as a profile.
                Dim P1 As XYZ = Autodesk.Revit.DB.XYZ.Zero
                Dim P2 As XYZ = New XYZ(L, 0, 0)
                Dim P3 As XYZ = New XYZ(L, W, 0)
                Dim P4 As XYZ = New XYZ(0, W, 0)
                Dim line1 As Autodesk.Revit.DB.Line = app.NewLineBound(P1, P2)
                Dim line2 As Autodesk.Revit.DB.Line = app.NewLineBound(P2, P3)
                Dim line3 As Autodesk.Revit.DB.Line = app.NewLineBound(P3, P4)
                Dim line4 As Autodesk.Revit.DB.Line = app.NewLineBound(P4, P1)

                myCurveArray.Append(line1)
                myCurveArray.Append(line2)
                myCurveArray.Append(line3)
                myCurveArray.Append(line4)

                ' Only the first CurveArray is appended. The profile is a single loop with no
                ' holes.
                myCurveArrArray.Append(myCurveArray)
                ' Then we create a plane for the face of extrusion
                Dim normal As XYZ = New XYZ(0, 0, 1)
                Dim XYZ As XYZ = New XYZ(0, 0, 0)
                ' A plane through the origin with a Z normal places the sketch at height 0, so the
                ' solid runs from Z=0 to Z=H before the move.
                b = app.NewPlane(normal, XYZ)
                Dim newSketchPlane As SketchPlane = MyDoc.FamilyCreate.NewSketchPlane(b)

                ' Then we create a solid extrusion with a pair of parameters as arguments.  The first Boolean parameter is for
                ' the "IsSolid" property. True for a real solid shape and false for a virtual shape.
                returnExtrusion = MyDoc.FamilyCreate.NewExtrusion(True, myCurveArrArray, newSketchPlane, H)
                If Not returnExtrusion Is Nothing Then
                    ' Create new XYZ and move the new extrusion object.
                    Dim pt As New XYZ(intOffsetL, intOffsetW, intOffsetZ)
                    ' MoveElement translates by the vector, so the offsets shift the box from its
                    ' origin corner. For example, offsets (1,2,0) put the corner at (1,2,0).
                    ElementTransformUtils.MoveElement(MyDoc, returnExtrusion.Id, pt)

                Else
                    Throw New Exception("Create new Extrusion failed.")
                End If
            Else
                Throw New Exception("Please open a Family document before invoking this command.")
            End If

            mySubTrans.Commit()

        Catch ex As Exception
            ' Undoes everything made in this call, including a sketch plane or an extrusion
            ' already created before the failure.
            mySubTrans.RollBack()
            MessageBox.Show(ex.ToString)

        End Try
        Return returnExtrusion
    End Function
    ''' <summary>
    ''' Resolves the application, then prepares the working document. In family-path mode the family
    ''' is copied and opened; otherwise the active document is used, or folder mode is offered.
    ''' Finally the parameter spreadsheet is read through Excel interop into the schedule-type list
    ''' and AllParametersFromExcel. Any failure shows its message and closes the dialog.
    ''' </summary>
    Private Sub FamilyParamFixer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim xlApp As Microsoft.Office.Interop.Excel.Application = Nothing
        Try
            ' Constructors that received command data leave MyApp unset, so it is taken from the
            ' command data here.
            If AlreadyReceivedApp = False Then MyApp = RevitCommandData.Application

            ' Use excel file to get all available schedule types and parameter names and set them up
            xlApp = New Microsoft.Office.Interop.Excel.Application

            Dim xlWorksheet As Microsoft.Office.Interop.Excel.Worksheet = Nothing
            Dim xlWorkbook As Microsoft.Office.Interop.Excel.Workbook
            FamilyNameBox.Text = ""
            Dim sModelPath As String
            Dim filename1 As Integer
            Dim lenName As Integer

            If FamilyName <> "" Then

                ' Records the position of the last "\" or "/" so the file name can be cut out. For
                ' example, "dir\sub\Pump.rfa" gives position 8 and sModelPath "Pump.rfa". With no
                ' separator the position stays 0 and sModelPath stays empty.
                For lenName = 1 To Len(FamilyName)
                    If Mid(FamilyName, lenName, 1) = "\" Or Mid(FamilyName, lenName, 1) = "/" Then
                        filename1 = lenName
                    End If
                Next
                sModelPath = ""
                If filename1 > 0 Then
                    sModelPath = Mid(FamilyName, filename1 + 1, Len(FamilyName))
                End If

                ' The copy keeps the original file name inside a fixed processed-families folder.
                Dim NewFamilyName As String = ("C:\Revit\Common\ProcessedFamilies\") & sModelPath

                Try
                    ' Every earlier file in that folder and its sub-folders goes to the recycle
                    ' bin before the new copy arrives. Errors during the clean-up are ignored.
                    For Each strOldFile As String In My.Computer.FileSystem.GetFiles("C:\Revit\Common\ProcessedFamilies\", FileIO.SearchOption.SearchAllSubDirectories, "*.*")
                        My.Computer.FileSystem.DeleteFile(strOldFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
                    Next
                Catch ex As Exception
                End Try

                ' True overwrites any file of the same name. Attributes are then reset to Normal,
                ' so a read-only source does not give a read-only copy.
                IO.File.Copy(FamilyName, NewFamilyName, True)
                Try
                    Dim File1 As IO.FileInfo = My.Computer.FileSystem.GetFileInfo(NewFamilyName)
                    File1.Attributes = IO.FileAttributes.Normal
                Catch ex As System.IO.FileNotFoundException
                    MsgBox(ex.ToString)
                End Try
                ' The project is captured before the copy is opened, while it is still the active
                ' document. It becomes the target of LoadFamily in the Set handler.
                ProjectDoc = MyApp.ActiveUIDocument.Document
                ' Opens the copied family in this Revit session. TopMost keeps the dialog in
                ' front. MyOpeningDoc is the opened copy.
                Me.TopMost = True
                MyOpeningDoc = MyApp.Application.OpenDocumentFile(NewFamilyName)
            Else
                '
                ' procedure cycles through all files in folder and sub-folders.  If not in family editor, select a folder first
                '
                sModelPath = ""
                MyOpeningDoc = MyApp.ActiveUIDocument.Document
                ' Outside a family, the user can process a whole folder instead. Accepting shows
                ' the folder button and the placeholder text; refusing closes the dialog.
                If MyOpeningDoc.IsFamilyDocument = False Then
                    Dim myResult As System.Windows.Forms.DialogResult
                    myResult = System.Windows.Forms.MessageBox.Show("You are not currently in a family document.  Would you like to process all families in a selected folder?.", "This is not a Family Document", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Exclamation)
                    If myResult = DialogResult.Yes Then
                        FamilyNameBox.Text = "<Select a folder>"
                        SelectFolderButton.Visible = True
                    Else
                        Me.Close()
                        Exit Sub
                    End If
                End If
            End If

            ' Neither branch above filled the box, so it shows the working document's title.
            If FamilyNameBox.Text = "" Then
                FamilyNameBox.Text = MyOpeningDoc.Title
            End If

            ' The spreadsheet path is built from FileRoutines' folder and file name joined
            ' directly, so the folder value supplies any separator.
            Dim strPWriterFile As String = FileRoutines.GetParameterWriterFolder() & FileRoutines.GetParameterWriterFileName()
            xlWorkbook = xlApp.Workbooks.Open(strPWriterFile)
            For Each ws As Microsoft.Office.Interop.Excel.Worksheet In xlWorkbook.Worksheets
                ' Uses the sheet named "ScheduleList" if it exists. Otherwise the first sheet of
                ' the workbook is used.
                If ws.Name = "ScheduleList" Then
                    xlWorksheet = ws
                End If
            Next
            If xlWorksheet Is Nothing Then
                For Each ws As Microsoft.Office.Interop.Excel.Worksheet In xlWorkbook.Worksheets
                    xlWorksheet = ws
                    Exit For
                Next
            End If
            Dim ScheduleTypeList() As String
            ReDim Preserve ScheduleTypeList(0)
            Dim ScheduleTypeCount As Integer = 0

            Dim i As Integer = 0
            ' Data starts at row 3. Column B holds the schedule type, C the parameter name, D the
            ' group label and E "Instance" or otherwise. For example, rows 3 to 7 filled give i
            ' from 0 to 4 and five entries in AllParametersFromExcel.
            Dim headerOffset As Integer = 3

            Try
                ' Reading stops at the first row whose column B is blank, so a gap in the sheet
                ' hides every row after it.
                While xlWorksheet.Range("B" & CStr(i + headerOffset)).Value <> ""
                    Dim FileScheduleType As String = CType(xlWorksheet.Range("B" & CStr(i + headerOffset)).Value, String)
                    ' Check to see if FileScheduleType already exists in ScheduleTypeList
                    Dim blnTypeFound As Boolean = False
                    Dim j As Integer
                    ' Linear check against the distinct types collected so far. For example, rows
                    ' typed A, A, B give the list A, B with a count of 2. The first new type fills
                    ' the empty slot 0 created above.
                    For j = 0 To ScheduleTypeList.Length - 1
                        If FileScheduleType = ScheduleTypeList(j) Then
                            blnTypeFound = True
                            Exit For
                        End If
                    Next
                    If blnTypeFound = False Then
                        ' File Schedule type not found so add it to the list
                        ReDim Preserve ScheduleTypeList(ScheduleTypeCount)
                        ScheduleTypeList(ScheduleTypeCount) = FileScheduleType
                        ScheduleTypeCount = ScheduleTypeCount + 1
                    End If
                    ' Fill in array with Schedule type and paramter name from Excel file
                    ReDim Preserve AllParametersFromExcel(i)

                    AllParametersFromExcel(i).ParameterScheduleType = CType(xlWorksheet.Range("B" & CStr(i + headerOffset)).Value, String)
                    AllParametersFromExcel(i).ParameterToCreateName = CType(xlWorksheet.Range("C" & CStr(i + headerOffset)).Value, String)
                    AllParametersFromExcel(i).GroupUnder = CType(xlWorksheet.Range("D" & CStr(i + headerOffset)).Value, String)
                    AllParametersFromExcel(i).ParameterIsInstance = CType(xlWorksheet.Range("E" & CStr(i + headerOffset)).Value, String)

                    i = i + 1
                End While
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

            ' The list box is Sorted, so types appear alphabetically whatever their order in the
            ' sheet.
            ScheduleTypeListBox.Items.AddRange(ScheduleTypeList)
            '
            ' Reveals excel application
            '
            xlWorkbook.Windows.Item(1).Visible = True
            ' The workbook is closed without saving and Excel is quit, so the sheet is left
            ' unchanged.
            xlWorkbook.Close(SaveChanges:=False)
            xlWorkbook = Nothing
            xlApp.Quit()
            xlApp = Nothing
            ' An empty list means no row was read. The dialog cannot be used without schedule
            ' types, so it closes.
            If ScheduleTypeListBox.Items.Count = 0 Then
                MsgBox("Delay in loading Schedule Types.  Please try again and notify Pat Miller if the problem persists")
                Me.Close()
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            Me.Close()
        Finally
            ' Excel is quit on every early exit too (it is Nothing once quit above).
            If xlApp IsNot Nothing Then xlApp.Quit()
        End Try
    End Sub


    ''' <summary>
    ''' Rebuilds the parameter list for the chosen schedule type. Every row of
    ''' AllParametersFromExcel with that type is added to the list box and copied, with its group
    ''' and instance settings, into ParametersToCreate. All entries are then selected as the
    ''' default. For example, a type with three rows gives j from 0 to 2.
    ''' </summary>
    Private Sub ScheduleTypeListBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScheduleTypeListBox.SelectedIndexChanged
        ' Clearing the path sends SetParametersForFamily down the spreadsheet route instead of the
        ' shared-parameter-file route.
        SPFilePathBox.Text = ""
        Dim CurrentScheduleType As String = ScheduleTypeListBox.SelectedItem
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim headerOffset As Integer = 3

        ParameterListBox.Items.Clear()

        Try
            ' The list box is Sorted while ParametersToCreate keeps sheet order. The two are
            ' matched later by name, not by index.
            ReDim Preserve ParametersToCreate(0)
            For i = 0 To AllParametersFromExcel.Length - 1
                If AllParametersFromExcel(i).ParameterScheduleType = CurrentScheduleType Then
                    ReDim Preserve ParametersToCreate(j)
                    Dim myEntry As String = AllParametersFromExcel(i).ParameterToCreateName
                    ParameterListBox.Items.Add(myEntry)
                    ' Fill in ParametersToCreate list as all parameters belonging to scheduletype are set to be selected
                    ParametersToCreate(j).ParameterToCreateName = myEntry
                    ParametersToCreate(j).ParameterScheduleType = AllParametersFromExcel(i).ParameterScheduleType
                    ParametersToCreate(j).GroupUnder = AllParametersFromExcel(i).GroupUnder
                    ParametersToCreate(j).ParameterIsInstance = AllParametersFromExcel(i).ParameterIsInstance
                    j = j + 1
                End If
            Next
            ' Select all parameters found with the same scheduletype as the default
            For i = 0 To ParameterListBox.Items.Count - 1
                ' Selecting every item makes the whole schedule type the default. The user can
                ' then deselect names to leave them out.
                ParameterListBox.SetSelected(i, True)
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try


    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Dim strFolderLocation As String = FileRoutines.GetParameterWriterFolder()
        ' Starting a folder path opens it in the shell's file browser.
        Process.Start(strFolderLocation)
    End Sub

    ''' <summary>
    ''' The chosen path replaces the placeholder text. The Set handler reads it as the directory to
    ''' scan for .rfa files.
    ''' </summary>
    Private Sub SelectFolderButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectFolderButton.Click
        Dim myFolderSelect As New FolderBrowserDialog()
        myFolderSelect.Description = "Select the Folder"
        myFolderSelect.ShowNewFolderButton = False
        Dim myResult As System.Windows.Forms.DialogResult = myFolderSelect.ShowDialog
        If myResult = DialogResult.OK Then
            FamilyNameBox.Text = myFolderSelect.SelectedPath()
        End If
    End Sub

    ''' <summary>
    ''' Writes the working document's parameters as definitions into a chosen text file. Each
    ''' definition receives a fresh GUID from Revit. Every fresh GUID is paired with the source
    ''' parameter's GUID, and the file is rewritten so it carries the source GUIDs. The
    ''' application's shared-parameter file setting is restored afterwards.
    ''' </summary>
    Private Sub ExportParamsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportParamsButton.Click
        Dim pcMydocs As String
        pcMydocs = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        ' creates a folder in the "My Documents" folder
        My.Computer.FileSystem.CreateDirectory(pcMydocs + "\RFTools Files\")
        Dim initDir As String = pcMydocs + "\RFTools Files\"

        Dim myFileDialog As New SaveFileDialog()
        myFileDialog.InitialDirectory = initDir
        myFileDialog.FileName = "ExportedSharedParams.txt"
        myFileDialog.Filter = "Text|*.txt|All files (*.*)|*.*"
        ' No overwrite prompt, because an existing file is appended to rather than replaced.
        myFileDialog.OverwritePrompt = False
        Dim myResult As System.Windows.Forms.DialogResult = myFileDialog.ShowDialog

        If myResult = DialogResult.OK Then
            Try
                Dim app As Application = MyOpeningDoc.Application
                '
                ' we save the filename currently in the Revit options
                '
                Dim origFilename As String = app.SharedParametersFilename
                ' The chosen file becomes the application's shared-parameter file so that groups
                ' and definitions can be created in it. It stays registered until the restore
                ' after the GUID rewrite.
                Dim defFile As DefinitionFile = CreateOrAppendSharedParamsFile(app, myFileDialog.FileName)
                Dim OptionVisible As String = "1"
                Dim grpName As String = "Exported Params"
                Dim grp As DefinitionGroup = GetOrCreateSharedParamsGroup(defFile, grpName)
                Dim GUIDList As IList(Of GUIDPair) = New List(Of GUIDPair)
                Dim defNew As Definition
                If MyOpeningDoc.IsFamilyDocument Then

                    ' load the shared param file
                    Dim parIter As FamilyParameterSetIterator = MyOpeningDoc.FamilyManager.Parameters.GetEnumerator()
                    Dim FamParam As FamilyParameter

                    While parIter.MoveNext()
                        FamParam = parIter.Current
                        ' Create exported parameter in new shared parameter file
                        Try
                            ' Parameters whose GUID cannot be read or whose definition cannot be
                            ' made end in the empty Catch and are left out of the export.
                            Dim GuidNumber As Guid = FamParam.GUID
                            ' If a definition of that name already exists in the group, it is
                            ' reused and its GUID is the one paired. Otherwise the new definition
                            ' gets the source parameter's type and name.
                            defNew = GetOrCreateSharedParamDefinition(grp, FamParam.Definition.ParameterType, FamParam.Definition.Name, True)

                            Dim pDefExternal As Autodesk.Revit.DB.ExternalDefinition = TryCast(defNew, ExternalDefinition)
                            Dim tempGUIDPair As New GUIDPair
                            tempGUIDPair.GUIDToFind = pDefExternal.GUID.ToString
                            tempGUIDPair.GUIDNew = GuidNumber.ToString
                            GUIDList.Add(tempGUIDPair)
                        Catch ex As Exception
                        End Try
                    End While
                Else
                    ' Everything done on the project, the temporary wall and the rebinding,
                    ' happens in this transaction and is rolled back at the end, so the project is
                    ' left as it was.
                    Dim t As New Transaction(MyOpeningDoc, "TempParameter")
                    t.Start()
                    Dim bmBind As DefinitionBindingMapIterator = Nothing
                    Dim tempDefinition As Definition = Nothing
                    bmBind = MyOpeningDoc.ParameterBindings.ForwardIterator
                    ' Only non-type Level elements are returned. The first one found hosts the
                    ' temporary wall.
                    Dim ec As ElementSet = GetElementSetFromCategory(BuiltInCategory.OST_Levels, MyOpeningDoc)
                    Dim ele As Element
                    Dim RelevantLevel As Level = Nothing
                    For Each ele In ec
                        RelevantLevel = TryCast(ele, Level)
                        Exit For
                    Next

                    ' create wall
                    Dim pt0 As New XYZ(0, 0, 0)
                    Dim pt1 As New XYZ(5, 0, 0)
                    Dim app2 As Autodesk.Revit.Creation.Application = MyOpeningDoc.Application.Create
                    Dim tempLine As Autodesk.Revit.DB.Line = app2.NewLineBound(pt0, pt1)
                    Dim c As Autodesk.Revit.DB.Curve
                    c = tempLine
                    ' A 5-unit wall along X gives one element whose Parameters list can expose the
                    ' project parameters once they are bound to walls.
                    Dim tempWall As Autodesk.Revit.DB.Wall = Wall.Create(MyOpeningDoc, c, RelevantLevel.Id, False)

                    ' Keep track of the parameter's name
                    Dim strList As List(Of String) = New List(Of String)()
                    ' Iterate over the binding map to get a complete list of parameter name
                    While bmBind.MoveNext
                        tempDefinition = bmBind.Key
                        If strList.Contains(tempDefinition.Name) Then
                            Continue While
                        End If

                        ' Get Current Binding from Iterator
                        Dim tempBinding As Binding
                        tempBinding = bmBind.Current
                        Dim bindingcategories As CategorySet = CType(tempBinding, ElementBinding).Categories

                        If bindingcategories.Contains(tempWall.Category) Then
                            Continue While
                        End If
                        Dim myCategorySet As CategorySet = app.Create.NewCategorySet
                        myCategorySet.Insert(tempWall.Category)   ' change to desired binding
                        Dim typebind As InstanceBinding = Nothing
                        typebind = app.Create.NewInstanceBinding(myCategorySet)
                        ' Add next param name to the list
                        strList.Add(tempDefinition.Name)
                        MyOpeningDoc.ParameterBindings.ReInsert(tempDefinition, typebind)
                        bmBind.Reset()      'this reinitializes the iterator to first element

                    End While
                    Dim bIter As DefinitionBindingMapIterator = MyOpeningDoc.ParameterBindings.ForwardIterator()
                    ' For each bound definition, the wall's parameter of the same name supplies
                    ' the GUID. Exit While stops at the first match, so each definition is
                    ' exported at most once.
                    While bIter.MoveNext()
                        Try
                            Dim Dfn As Definition = bIter.Key
                            Dim ParamIter As ParameterSetIterator = tempWall.Parameters.GetEnumerator()
                            Dim Param As Parameter
                            While ParamIter.MoveNext()
                                Param = ParamIter.Current
                                If (Param.Definition.Name = Dfn.Name) Then
                                    '  Add shared parameters to new file
                                    Dim GUIDparam As Guid = Nothing
                                    Dim ParamVariable As String = ""
                                    Try
                                        ' Reading a GUID from a parameter that cannot supply one
                                        ' raises an exception. That parameter is then skipped and
                                        ' no pair is recorded for it.
                                        GUIDparam = Param.GUID

                                        ParamVariable = Param.Definition.Name
                                        defNew = GetOrCreateSharedParamDefinition(grp, Param.Definition.ParameterType, Param.Definition.Name, True)
                                        Dim pDefExternal As Autodesk.Revit.DB.ExternalDefinition = TryCast(defNew, ExternalDefinition)
                                        Dim tempGUIDPair As New GUIDPair
                                        tempGUIDPair.GUIDToFind = pDefExternal.GUID.ToString
                                        tempGUIDPair.GUIDNew = GUIDparam.ToString
                                        GUIDList.Add(tempGUIDPair)
                                        Exit While
                                    Catch tempex As Exception
                                        ParamVariable = Param.Definition.Name
                                    End Try
                                End If
                            End While
                        Catch ex As Exception
                        End Try
                    End While
                    t.RollBack()
                End If
                ' Runs after the definitions are written, so the fresh GUIDs are in the file and
                ' can be swapped for the originals.
                ReplaceGUIsForSharedParameters(myFileDialog.FileName, GUIDList)
                app.SharedParametersFilename = origFilename
                MsgBox("Shared parameters have been exported to: " & myFileDialog.FileName, MsgBoxStyle.OkOnly, "Finished Export")
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Swaps each GUIDToFind for its GUIDNew in every line of the file and writes the lines back as
    ''' UTF-16 with a byte-order mark. Pairs are applied one after another over all lines. It
    ''' returns False without touching anything when Dir finds no such file.
    ''' </summary>
    Private Function ReplaceGUIsForSharedParameters(ByVal FileName As String, ByVal GUIDPairs As IList(Of GUIDPair)) As Boolean
        If Dir(FileName, vbNormal) = "" Then
            Return False
        End If
        Dim lst As New List(Of String)
        ' The whole file is read into memory, so the rewrite replaces its full content in one
        ' write.
        Dim arr As Array = System.IO.File.ReadAllLines(FileName)
        lst.AddRange(arr.OfType(Of String)())
        Array.Clear(arr, 0, arr.Length)

        For Each p2 In GUIDPairs
            For i As Integer = 0 To lst.Count - 1
                lst(i) = lst(i).Replace(p2.GUIDToFind, p2.GUIDNew)
            Next
        Next
        arr = lst.ToArray()
        Dim arrString As IEnumerable(Of String) = arr
        ' Encoding.Unicode writes UTF-16 with a byte-order mark, the same encoding used when the
        ' file was created.
        IO.File.WriteAllLines(FileName, arrString, System.Text.Encoding.Unicode)
        Return True
    End Function

    ''' <summary>
    ''' Returns the placed elements of one category, excluding element types: the class filter is
    ''' inverted by its True argument. The loop re-checks the category by comparing its integer id
    ''' with the enum value before adding each element.
    ''' </summary>
    Public Function GetElementSetFromCategory(ByVal CategoryToFilter As BuiltInCategory, ByVal MyDoc As Document) As ElementSet
        Dim SetToReturn As New ElementSet
        SetToReturn.Clear()
        Dim MyCollector As New FilteredElementCollector(MyDoc)
        Dim ElementFilter1 As New ElementCategoryFilter(CategoryToFilter)
        Dim typeFilter As New ElementClassFilter(GetType(ElementType), True)
        Dim andFilter As New LogicalAndFilter(ElementFilter1, typeFilter)
        Dim allElements As ICollection(Of Element) = MyCollector.WherePasses(andFilter).ToElements()
        For Each tempElement As Element In allElements
            If tempElement.Category.Id.IntegerValue = CategoryToFilter Then
                SetToReturn.Insert(tempElement)
            End If
        Next
        Return SetToReturn

    End Function
    ''' <summary>
    ''' Binds a shared parameter to a category as an instance parameter. It returns True at once if
    ''' a same-named binding, compared without regard to case, already covers the category with the
    ''' same parameter type and binding kind. It returns False if that binding differs in type or
    ''' kind. Otherwise it adds the category to the existing categories and inserts the binding, or
    ''' reinserts it when the definition is already bound.
    ''' </summary>
    Public Shared Function BindSharedParam(ByVal doc As Document, ByVal cat As Category, ByVal paramName As String, ByVal grpName As String, ByVal paramType As Autodesk.Revit.DB.ParameterType, ByVal visible As Boolean, ByVal instanceBinding As Boolean) As Boolean

        Try
            ' Get access to the application object
            Dim app As Application = doc.Application

            ' create a category set for binding - multiple categories can be added to the set, but we are just using the one we were passed for this binding
            Dim myCategories As CategorySet = app.Create.NewCategorySet

            ' Determine if the parameter is already bound
            Dim defRet As Definition = Nothing
            Dim bmBind As DefinitionBindingMapIterator = doc.ParameterBindings.ForwardIterator
            ' iterate through bindings
            While bmBind.MoveNext
                Dim def As Definition = bmBind.Key
                Dim elemBinding As ElementBinding = bmBind.Current
                ' Name matching ignores case, so "Load" and "load" count as the same parameter.
                If paramName.Equals(def.Name, StringComparison.CurrentCultureIgnoreCase) Then
                    ' this is the parameter we are looking for.  See if it is bound to our category, if so, get the definition
                    defRet = def
                    ' are we bound?
                    If elemBinding.Categories.Contains(cat) Then
                        ' return type bound?
                        If Not (paramType = def.ParameterType) Then
                            Return False
                        End If

                        'instance or type bound?
                        If (instanceBinding) Then
                            If Not (elemBinding.GetType() Is GetType(InstanceBinding)) Then
                                Return False
                            End If
                        Else
                            If Not (elemBinding.GetType() Is GetType(TypeBinding)) Then
                                Return False
                            End If
                        End If
                        Return True
                    Else
                        ' keep any existing categories in the CategorySet which might be lost when we insert our new binding later
                        For Each oCat As Category In elemBinding.Categories
                            myCategories.Insert(oCat)
                        Next
                    End If
                End If
            End While

            ' get the shared parameter file, or create if it does not exist yet
            Dim myDefFile As DefinitionFile = GetOrCreateSharedParamsFile(app)
            ' get the shared parameter group, or create it if it does not exist yet
            Dim myDefGroup As DefinitionGroup = GetOrCreateSharedParamsGroup(myDefFile, grpName)

            ' get an existing definition, or create it if it does not exist yet
            Dim myDef As Definition
            ' A definition already bound in the document is reused rather than looked up or
            ' created in the shared-parameter file.
            If Not (defRet Is Nothing) Then
                myDef = defRet
            Else
                myDef = GetOrCreateSharedParamDefinition(myDefGroup, paramType, paramName, visible)
            End If

            ' a definition can be bound to several categories at once
            myCategories.Insert(cat)

            ' create a Binding object, Instance or Type
            Dim binding1 As Binding = Nothing
            If instanceBinding Then
                binding1 = app.Create.NewInstanceBinding(myCategories)
            Else
                ' type binding is not supported
                MsgBox("This program was not written to handle 'type parameter' binding")
            End If

            ' Binding the Category and SharedParameter (Definition)
            If doc.ParameterBindings.Insert(myDef, binding1) Then
                ' binding was successful
                Return True
            End If

            ' Insert returns False when the definition is already bound. ReInsert then replaces
            ' the binding with the merged category set.
            If doc.ParameterBindings.ReInsert(myDef, binding1) Then
                ' reinsert was successful
                Return True
            End If

        Catch ex As System.Exception
            Return False
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Opens the application's current shared-parameter file. When no file is registered, an empty
    ''' file is made in My Documents and registered first. It returns Nothing after showing a
    ''' message if anything fails.
    ''' </summary>
    Public Shared Function GetOrCreateSharedParamsFile(ByVal app As Application) As DefinitionFile
        Dim sSharedParamsFilename As String = String.Empty

        Try
            sSharedParamsFilename = app.SharedParametersFilename

            ' if file name is not null or empty, use that filename.
            ' if file name is null or empty, create a new file in the "My Documents" folder
            If (String.Empty = sSharedParamsFilename) Then

                Dim pcMydocs As String
                pcMydocs = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)

                sSharedParamsFilename = pcMydocs + "\MyRevitSharedParams.txt"

                ' if we get this far, we need to create a new file
                ' .NET will create a new file if one does not exist, but Revit needs the file to contain UniCode characters, so we
                ' have to initialize the file with a StreamWriter

                Dim fileStream As New System.IO.FileStream(sSharedParamsFilename, System.IO.FileMode.Create, System.IO.FileAccess.Write)
                Dim sw As New System.IO.StreamWriter(fileStream, System.Text.Encoding.Unicode)
                sw.Close()

                ' now register the file as our Shared Params Filename
                app.SharedParametersFilename = sSharedParamsFilename
            End If

            ' the rest of these lines will fail automatically if the file in sSharedParamsFilename does not exist or is not a valid file
            Dim defFileRet As DefinitionFile = app.OpenSharedParameterFile

            Return defFileRet

        Catch ex As System.Exception
            System.Windows.Forms.MessageBox.Show("ERROR: Failed to get or create Shared Params File: " + ex.Message)
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Registers the given file as the application's shared-parameter file and opens it. The file
    ''' is created only when missing, so an existing file keeps its groups and new definitions are
    ''' added to it. The caller must restore the previous setting itself.
    ''' </summary>
    Public Shared Function CreateOrAppendSharedParamsFile(ByVal app As Application, ByVal filename As String) As DefinitionFile
        Try
            If Not (System.IO.File.Exists(filename)) Then
                ' if the file does not exist, .NET is not creating it correctly for Revit in unicode.
                ' Revit needs the file to have the characters FF FE at the beginning of the file, which are "Unicode BOM" characters
                ' According to Microsoft, .NET, with encoding set to Unicode, should add those BOM characters, but it is not
                ' So, we create the file and writes FF FE to the file.

                ' create the file
                Dim fileStream As New System.IO.FileStream(filename, System.IO.FileMode.Create, System.IO.FileAccess.Write)
                Dim sw As New System.IO.StreamWriter(fileStream, System.Text.Encoding.Unicode)
                sw.Close()
            End If

            ' register the file as our Shared Params Filename
            app.SharedParametersFilename = filename

            ' the rest of these lines will fail automatically if the file in sSharedParamsFilename does not exist or is not a valid file
            Dim defFileRet As DefinitionFile = app.OpenSharedParameterFile()

            Return defFileRet

        Catch ex As System.Exception
            System.Windows.Forms.MessageBox.Show("ERROR: Failed to create Shared Params File: " + ex.Message)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns the named group, creating it when Groups.Item returns Nothing. It returns Nothing
    ''' after a message if the file is Nothing or creation fails.
    ''' </summary>
    Public Shared Function GetOrCreateSharedParamsGroup(ByVal defFile As DefinitionFile, ByVal grpName As String) As DefinitionGroup
        Try
            ' get the group with the specified name, or create if it does not exist yet
            Dim defGrpRet As DefinitionGroup = defFile.Groups.Item(grpName)
            If defGrpRet Is Nothing Then
                ' group not found, then create it
                defGrpRet = defFile.Groups.Create(grpName)
            End If

            Return defGrpRet

        Catch ex As System.Exception
            System.Windows.Forms.MessageBox.Show(String.Format("ERROR: Failed to get or create Shared Params Group: {0}", ex.Message))
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns the named definition from the group, creating it with the given type and visibility
    ''' only when absent. An existing definition keeps its own type even when parType differs.
    ''' </summary>
    Public Shared Function GetOrCreateSharedParamDefinition(ByVal defGrp As DefinitionGroup, ByVal parType As ParameterType, ByVal parName As String, ByVal visible As Boolean) As Definition
        Try
            ' get the parameter with the specified name, or create if it does not exist yet
            Dim defRet As Definition = defGrp.Definitions.Item(parName)
            If defRet Is Nothing Then
                ' definition not found, then create it
                defRet = defGrp.Definitions.Create(parName, parType, visible)
            End If

            Return defRet

        Catch ex As System.Exception
            System.Windows.Forms.MessageBox.Show(String.Format("ERROR: Failed to get or create Shared Params Definition: {0}", ex.Message))
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Lets the user pick a shared-parameter file. Its path goes into SPFilePathBox, which makes
    ''' the Set handler use the file route, and every definition in the file is listed and selected.
    ''' </summary>
    Private Sub ParamsFromFileButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParamsFromFileButton.Click
        'Reads a shared parameter file into the listbox
        Dim pcMydocs As String
        ' Personal and MyDocuments name the same folder, so this matches the folder the export
        ' handler uses.
        pcMydocs = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        ' creates a folder in the "MyDocuments" folder if one does not exist
        My.Computer.FileSystem.CreateDirectory(pcMydocs + "\RFTools Files\")
        Dim initDir As String = pcMydocs + "\RFTools Files\"

        Dim myFileDialog As New OpenFileDialog()
        myFileDialog.InitialDirectory = initDir
        myFileDialog.Filter = "Text|*.txt|All files (*.*)|*.*"
        Dim myResult As System.Windows.Forms.DialogResult = myFileDialog.ShowDialog

        If myResult = DialogResult.OK Then
            Try
                SPFilePathBox.Text = myFileDialog.FileName
                SetParameterListFromSPFile(SPFilePathBox.Text)
            Catch ex As Exception
                MsgBox("Cannot load File: " & myFileDialog.FileName & vbNewLine & "Error: " & ex.ToString)
            End Try
        End If


    End Sub
    ''' <summary>
    ''' Lists every definition name from every group of the file and selects them all. The
    ''' application's shared-parameter setting is pointed at the file while it is read and then
    ''' written back. The same name appearing in two groups is listed twice. Read errors are
    ''' swallowed and leave a partial list.
    ''' </summary>
    Private Sub SetParameterListFromSPFile(ByVal SPFileName As String)
        ' save current Shared Parameter File
        Dim strSPSaveFile As String = MyApp.Application.SharedParametersFilename
        MyApp.Application.SharedParametersFilename = SPFileName
        If IO.File.Exists(SPFileName) = False Then
            MsgBox("Cannot locate shared parameter file at: " & SPFileName)
            Exit Sub
        End If
        Try
            Dim MyDefinitionFile As DefinitionFile = MyApp.Application.OpenSharedParameterFile()
            ParameterListBox.Items.Clear()
            For Each tempDefinitionGroup As DefinitionGroup In MyDefinitionFile.Groups
                For Each tempExternalDefinition As ExternalDefinition In tempDefinitionGroup.Definitions
                    ParameterListBox.Items.Add(tempExternalDefinition.Name)
                Next
            Next
            For i = 0 To ParameterListBox.Items.Count - 1
                ParameterListBox.SetSelected(i, True)
            Next
        Catch ex As Exception
        End Try
        ' Writes back the setting saved on entry, so the rest of the session keeps its own
        ' shared-parameter file.
        MyApp.Application.SharedParametersFilename = strSPSaveFile
    End Sub

    ''' <summary>
    ''' One GUID substitution for the exported file. GUIDToFind is the fresh GUID Revit gave the
    ''' exported definition, and GUIDNew is the source parameter's GUID, both as GUID text.
    ''' </summary>
    Public Structure GUIDPair
        Dim GUIDToFind As String
        Dim GUIDNew As String
    End Structure
    ''' <summary>
    ''' One parameter to add. GroupUnder is compared with fixed labels to choose the built-in group.
    ''' ParameterIsInstance gives an instance parameter only when it equals "Instance".
    ''' ParameterScheduleType is the spreadsheet's column B value.
    ''' </summary>
    Public Structure ParameterToCreate
        Dim GroupUnder As String
        Dim ParameterToCreateName As String
        Dim ParameterIsInstance As String
        Dim ParameterScheduleType As String
    End Structure

End Class
