Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports RFToolsFormControlRoutines

Partial Public Class DraftXL
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The view name can be edited only while saving as a Revit view is checked.
    ''' </summary>
    Private Sub SaveAsRevitViewCheckBox_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles SaveAsRevitViewCheckBox.CheckedChanged
        RevitViewNameTextBox.Enabled = SaveAsRevitViewCheckBox.Checked
    End Sub

    ''' <summary>
    ''' The file path box and the Browse button are enabled or disabled together, following the
    ''' checkbox.
    ''' </summary>
    Private Sub SaveAsDXFCheckbox_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles SaveAsDXFCheckbox.CheckedChanged
        BrowseDXFButton.Enabled = SaveAsDXFCheckbox.Checked
        DXFFilePathTextBox.Enabled = SaveAsDXFCheckbox.Checked
    End Sub

    ''' <summary>
    ''' The dialog only picks a path. It writes no file, and the chosen path goes into the text box
    ''' only when the user confirms with OK.
    ''' </summary>
    Private Sub BrowseDXFButton_Click(sender As System.Object, e As System.EventArgs) Handles BrowseDXFButton.Click
        Dim DirectoryString As String

        ' For a workshared model, the dialog starts in the folder of the central model's
        ' user-visible path. Otherwise the starting directory is left unset.
        If Not (MyDoc.GetWorksharingCentralModelPath Is Nothing) Then
            DirectoryString = IO.Path.GetDirectoryName(ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath))
        End If
        Dim saveFileDialog1 As New System.Windows.Forms.SaveFileDialog()
        saveFileDialog1.InitialDirectory = DirectoryString
        If Not (ListBox1.SelectedItem Is Nothing) Then
            ' The suggested name is the selected item minus its first character, plus ".dxf". For
            ' example, "XSummary" gives "Summary.dxf".
            saveFileDialog1.FileName = Strings.Right(ListBox1.SelectedItem.ToString, Len(ListBox1.SelectedItem.ToString) - 1) & ".dxf"
        End If

        saveFileDialog1.Title = "Select Location for CAD Output File ..."
        saveFileDialog1.Filter = "CAD DXF Files|*.dxf"
        ' An existing file can be picked with no overwrite confirmation.
        saveFileDialog1.OverwritePrompt = False


        Dim Response As Windows.Forms.DialogResult = saveFileDialog1.ShowDialog()

        If Response = Windows.Forms.DialogResult.OK Then
            Me.DXFFilePathTextBox.Text = saveFileDialog1.FileName
        End If
    End Sub

    ''' <summary>
    ''' Builds a default view name from the workbook name and the selected item. This happens again
    ''' each time the selection changes, so any name the user typed is replaced.
    ''' </summary>
    Private Sub ListBox1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        Dim ExcelFileinfo As New IO.FileInfo(ExcelFileNameTextBox.Text)
        Dim ExcelFileName As String = ExcelFileinfo.Name
        ' Only the text before the first dot is kept. For example, "Budget.v2.xlsx" gives
        ' "Budget", and with "XSummary" selected the view name becomes "Budget_Summary".
        Dim arrExcelFileName() As String = ExcelFileName.Split("."c)
        If Not (ListBox1.SelectedItem Is Nothing) Then
            Me.RevitViewNameTextBox.Text = arrExcelFileName(0) & "_" & Strings.Right(ListBox1.SelectedItem.ToString, Len(ListBox1.SelectedItem.ToString) - 1)
        End If
    End Sub

    ''' <summary>
    ''' In millimetres a font size is a single number, so the denominator box and its label are
    ''' hidden. Inch sizes use both the numerator and the denominator, such as 3 over 32.
    ''' </summary>
    Private Sub InchesVsMmComboBox_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles InchesVsMmComboBox.SelectedIndexChanged
        If InchesVsMmComboBox.Text = "mm" Then
            FontDenominatorTextBox.Visible = False
            Label4.Visible = False
        Else
            FontDenominatorTextBox.Visible = True
            Label4.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Saves the current form values as one line under the DraftXLSettings key in RFSettings.ini,
    ''' in the user's Documents folder. The folder is created first.
    ''' </summary>
    Private Sub SaveSettingsButton_Click(sender As System.Object, e As System.EventArgs) Handles SaveSettingsButton.Click
        Dim SettingsFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\RFTools Files\"
        My.Computer.FileSystem.CreateDirectory(SettingsFolder)
        Dim SettingsFilename As String = SettingsFolder & "RFSettings.ini"

        ' The values are positional, each known only by its place between tabs. In order they are:
        ' spreadsheet font size, numerator, denominator, units, cell width scale, cell height,
        ' text box width, view scale, thin line style and thick line style, followed by empty tab
        ' slots.
        Dim Settings As String = ExcelFontSizeTextBox.Text & vbTab & FontSizeNumeratorBox.Text & vbTab & _
            FontDenominatorTextBox.Text & vbTab & _
            InchesVsMmComboBox.Text & vbTab & CellWidthScaleTextBox.Text & vbTab & _
            CellHeightTextBox.Text & vbTab & _
            TextBoxWidthTextBox.Text & vbTab & ViewScaleFactorTextBox.Text & vbTab & _
            ThinLineStyleComboBox.Text & vbTab & ThickLineStyleComboBox.Text & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab

        FileRoutines.WriteorCreateValueAndIni(SettingsFilename, "DraftXLSettings", Settings)
        MsgBox("Defaults saved to " & SettingsFilename, vbOKOnly, "Write Default Settings")

    End Sub

    ''' <summary>
    ''' Blanks the stored DraftXLSettings value and then refills the form with built-in defaults.
    ''' The defaults are not written to the file until Save is pressed.
    ''' </summary>
    Private Sub ResetDefaultsButton_Click(sender As System.Object, e As System.EventArgs) Handles ResetDefaultsButton.Click
        Dim SettingsFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\RFTools Files\"
        My.Computer.FileSystem.CreateDirectory(SettingsFolder)
        Dim SettingsFilename As String = SettingsFolder & "RFSettings.ini"

        Dim Settings As String = ""

        FileRoutines.WriteorCreateValueAndIni(SettingsFilename, "DraftXLSettings", Settings)

        ' Integer literals are converted to text on assignment. A font size of 11 becomes "11".
        ExcelFontSizeTextBox.Text = 11
        ' Users on one particular domain get 7/64 inch text. Everyone else gets 3/32 inch.
        If System.Environment.UserDomainName.ToUpper.Contains("GARNETRA") Then
            FontSizeNumeratorBox.Text = 7 ' for 7/64"
            FontDenominatorTextBox.Text = 64
        Else
            FontSizeNumeratorBox.Text = 3 ' for 3/32"
            FontDenominatorTextBox.Text = 32
        End If
        InchesVsMmComboBox.Text = "inches"
        CellWidthScaleTextBox.Text = 1
        CellHeightTextBox.Text = 1
        TextBoxWidthTextBox.Text = 1
        ViewScaleFactorTextBox.Text = 1

        ThinLineStyleComboBox.Text = "Thin Lines"
        ThickLineStyleComboBox.Text = "Thick Lines"

        MsgBox("Defaults have been reset.", vbOKOnly, "Write Default Settings")
    End Sub

    ''' <summary>
    ''' Removes the project-path entity from the model's Project Information element, then reloads
    ''' the grid from whatever path GetDraftXLFilePath now returns.
    ''' </summary>
    Private Sub ResetPathLinkLabel_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles ResetPathLinkLabel.LinkClicked
        ' Delete the stored Project Path from the Revit model
        Using t As Transaction = New Transaction(MyDoc, "RemoveProjectPath")
        ' Deleting an entity changes the document, so the change must run inside a started
        ' transaction. It is committed before the path is read again.
        t.Start()
        'http://thebuildingcoder.typepad.com/blog/2009/12/extensible-storage-entity-read-write-test.html

        ' Schema and field names
        Dim schemaGuid As New Guid("DF0080CB-DA99-40DC-9415-E53F280AA1FD") '"DF0080CB-DA99-40DC-9415-E53F280AA1FD"
        ' The schema is described with the same GUID, schema name and single string field as the
        ' stored data, so DeleteEntity targets the entity stored under that schema.
        Dim storageSchemaBuilder = New SchemaBuilder(schemaGuid)
        storageSchemaBuilder.SetReadAccessLevel(AccessLevel.Public)
        storageSchemaBuilder.SetWriteAccessLevel(AccessLevel.Vendor)
        storageSchemaBuilder.SetVendorId("RUSH")
        Dim fieldBuilder = storageSchemaBuilder.AddSimpleField("RFSharedFilesPath", GetType(String))
        storageSchemaBuilder.SetSchemaName("RFProjects")
        Dim schema = storageSchemaBuilder.Finish()

        ' Create and write entity
        Dim projectEntity = New Entity(schema)
        Dim field = schema.GetField("RFSharedFilesPath")

        ' Only this schema's entity on Project Information is removed. Other extensible-storage
        ' data stays in place.
        MyDoc.ProjectInformation.DeleteEntity(schema)
        t.Commit()
        End Using
        Dim ProjectDirectoryString As String = GetDraftXLFilePath()
        ' Rows are cleared before refilling so that files from the old path are not left in the
        ' grid.
        DataGridView1.Rows.Clear()

        RefreshDataGridWithProjectFiles(ProjectDirectoryString)
    End Sub

    ''' <summary>
    ''' Lets the user choose and store a new project folder, then rebuilds the grid from the path as
    ''' it is read back after storing.
    ''' </summary>
    Private Sub ChangePathLinkLabel_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles ChangePathLinkLabel.LinkClicked
        GetAndStoreUserSelectedProjectFilesPath(MyDoc)
        Dim ProjectDirectoryString As String = GetDraftXLFilePath()
        ' clear current data grid
        DataGridView1.Rows.Clear()
        ' populate data grid with updated file names 
        RefreshDataGridWithProjectFiles(ProjectDirectoryString)

    End Sub

    ''' <summary>
    ''' One grid row's worth of data: the source workbook, the range, the Revit view, the CAD file
    ''' and the last update. Every value is kept as text.
    ''' </summary>
    Public Structure DraftXLProjectFile
        Property Source As String
        Property Range As String
        Property RevitView As String
        Property CADFile As String
        Property DateUpdated As String
    End Structure

    ''' <summary>
    ''' A named drawing command of a given type with up to fifteen text inputs. The meaning of each
    ''' input depends on the type.
    ''' </summary>
    Public Structure DrawingCommand
        Property TypeName As String
        Property Name As String
        Property Input1 As String
        Property Input2 As String
        Property Input3 As String
        Property Input4 As String
        Property Input5 As String
        Property Input6 As String
        Property Input7 As String
        Property Input8 As String
        Property Input9 As String
        Property Input10 As String
        Property Input11 As String
        Property Input12 As String
        Property Input13 As String
        Property Input14 As String
        Property Input15 As String

    End Structure


End Class ' Form
