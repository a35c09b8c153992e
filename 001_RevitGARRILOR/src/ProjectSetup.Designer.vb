Partial Class ProjectSetup
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProjectSetup))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.OpenOrigCreatorButton = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.EditRoomsInExcelButton = New System.Windows.Forms.Button()
        Me.ReloadRoomsFromExcelButton = New System.Windows.Forms.Button()
        Me.CreateUnplacedRoomsButton = New System.Windows.Forms.Button()
        Me.UnplacedRoomsDataGrid = New System.Windows.Forms.DataGridView()
        Me.SheetsToCreateNumber = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SheetsToCreateName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.CopyCurrentModelRoomsRadioButton = New System.Windows.Forms.RadioButton()
        Me.SpaceProgressBar = New System.Windows.Forms.ProgressBar()
        Me.UpdateSpaceNamesButton = New System.Windows.Forms.Button()
        Me.SpacesAutoCreateRadioButton = New System.Windows.Forms.RadioButton()
        Me.CreateSpacesButton = New System.Windows.Forms.Button()
        Me.CreateSpacesIfDontExistCheckBox = New System.Windows.Forms.CheckBox()
        Me.PurgeExistingSpacesCheckBox = New System.Windows.Forms.CheckBox()
        Me.CopyLinkedSpacesRadio = New System.Windows.Forms.RadioButton()
        Me.CopyLinkedRoomsRadio = New System.Windows.Forms.RadioButton()
        Me.ProgressLabel = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.RenameScopeBoxesButton = New System.Windows.Forms.Button()
        Me.ScopeBoxDataGrid = New System.Windows.Forms.DataGridView()
        Me.ScopeBoxName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NewName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CreateNewScopeBoxButton = New System.Windows.Forms.Button()
        Me.CopyScopeBoxesButton = New System.Windows.Forms.Button()
        Me.NoneScopeBoxesButton = New System.Windows.Forms.Button()
        Me.AllScopeBoxesButton = New System.Windows.Forms.Button()
        Me.ScopeBoxesInLinkCheckedListBox = New System.Windows.Forms.CheckedListBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.BatchCopyFromLinkedButton = New System.Windows.Forms.Button()
        Me.LinkedItemsCheckedListBox = New System.Windows.Forms.CheckedListBox()
        Me.IsRoomBoundingComboBox = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LinkedModelComboBox = New System.Windows.Forms.ComboBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.ShowLinkedSheetsCheckBox = New System.Windows.Forms.CheckBox()
        Me.GroupBox14 = New System.Windows.Forms.GroupBox()
        Me.BuildSheetListRadioButton = New System.Windows.Forms.RadioButton()
        Me.InputSheetListRadioButton = New System.Windows.Forms.RadioButton()
        Me.ResetButton = New System.Windows.Forms.Button()
        Me.BaseTemplateLabel = New System.Windows.Forms.Label()
        Me.BrowseButton = New System.Windows.Forms.Button()
        Me.SelectedTemplateTextBox = New System.Windows.Forms.ComboBox()
        Me.LevelMapperGroupBox = New System.Windows.Forms.GroupBox()
        Me.ResetLevelsButton = New System.Windows.Forms.Button()
        Me.LevelDataGrid = New System.Windows.Forms.DataGridView()
        Me.LevelName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LevelID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.LinkedSheetsGroupBox = New System.Windows.Forms.GroupBox()
        Me.AppendLinkedSheetsButton = New System.Windows.Forms.Button()
        Me.LinkedModelSheetsDataGridView = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.PlaceHoldersOnlyCheckBox = New System.Windows.Forms.CheckBox()
        Me.CreateViewsSheetsButton = New System.Windows.Forms.Button()
        Me.TitleBlockComboBox = New System.Windows.Forms.ComboBox()
        Me.TitleblockLabel = New System.Windows.Forms.Label()
        Me.EditListsButton = New System.Windows.Forms.Button()
        Me.ReloadListsButton = New System.Windows.Forms.Button()
        Me.ClearButton = New System.Windows.Forms.Button()
        Me.ManualInputSheetsRadioButton = New System.Windows.Forms.RadioButton()
        Me.SheetsToCreateDataGrid = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LinkSheetListRadioButton = New System.Windows.Forms.RadioButton()
        Me.SheetsPerProjectGroupBox = New System.Windows.Forms.GroupBox()
        Me.ReloadTemplateButton = New System.Windows.Forms.Button()
        Me.SheetsPerLevelDataGrid = New System.Windows.Forms.DataGridView()
        Me.SheetNumber1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SheetName1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.SheetsPerProjectDataGrid = New System.Windows.Forms.DataGridView()
        Me.SheesPerProjectNumber = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SheetsPerProjectName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ModifySheetsExcelTemplateButton = New System.Windows.Forms.Button()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.SeeLinkedViewsCheckBox = New System.Windows.Forms.CheckBox()
        Me.GroupBox16 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.ViewsPerLevelDataGrid = New System.Windows.Forms.DataGridView()
        Me.ViewsPerLevelName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsPerLevelSubDiscipline = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsPerLevelTemplate1 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ViewsPerLevelTemplate2 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ViewsPerLevelTemplate3 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ViewsPerLevelTemplate4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsPerLevelViewType = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.VeiwsPerLevelSheet = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsPerProjectDataGrid = New System.Windows.Forms.DataGridView()
        Me.ViewsPerProjectName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsPerProjectSubDiscipline = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsPerProjectTemplate1 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ViewsPerProjectTemplate2 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ViewsPerProjectTemplate3 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ViewsPerProjectTemplate4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsPerProjectViewType = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.VeiwsPerProjectSheet = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ReloadViewsTemplateFromExcelButton = New System.Windows.Forms.Button()
        Me.ModifyViewsExcelTemplateButton = New System.Windows.Forms.Button()
        Me.GroupBoxLinkedViews = New System.Windows.Forms.GroupBox()
        Me.LinkedViewPlansForCreateTabDataGridView = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBoxViewsToCreate = New System.Windows.Forms.GroupBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.ManualInputViewsRadioButton = New System.Windows.Forms.RadioButton()
        Me.ClearViewsToBeCreatedButton = New System.Windows.Forms.Button()
        Me.LinkViewsListRadioButton = New System.Windows.Forms.RadioButton()
        Me.EditViewsToCreateInExcelButton = New System.Windows.Forms.Button()
        Me.ReloadViewsToCreateFromExcelButton = New System.Windows.Forms.Button()
        Me.ViewsToCreateDataGrid = New System.Windows.Forms.DataGridView()
        Me.ViewsToCreateName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsToCreateLevel = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsToCreateSubDiscipline = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsToCreateTemplate1 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ViewsToCreateTemplate2 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ViewsToCreateTemplate3 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ViewsToCreateTemplate4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsToCreateViewType = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ViewsToCreatePlaceOnSheet = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.UnitsComboBox = New System.Windows.Forms.ComboBox()
        Me.YOffsetTextBox = New System.Windows.Forms.TextBox()
        Me.XOffsetTextBox = New System.Windows.Forms.TextBox()
        Me.LockViewTemplateCheckBox = New System.Windows.Forms.CheckBox()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.YLabel = New System.Windows.Forms.Label()
        Me.XLabel = New System.Windows.Forms.Label()
        Me.PlaceViewOnSheetCheckBox = New System.Windows.Forms.CheckBox()
        Me.UseTitleOnSheetCheckBox = New System.Windows.Forms.CheckBox()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.LinkedDependentsGroupBox = New System.Windows.Forms.GroupBox()
        Me.LinkedDependentViewsForReferenceDataGridView = New System.Windows.Forms.DataGridView()
        Me.LinkedDepViewName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LinkedDepViewScopeBox = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LinkedDepViewScale = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LinkedDepViewDependency = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.RemoveDependentsButton = New System.Windows.Forms.Button()
        Me.SelectParentViewsDataGridView = New System.Windows.Forms.DataGridView()
        Me.ParentViewName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ParentViewScale = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ParentViewLevel = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ParentViewHasDependents = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ParentElemIDColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.CreateDependentsFromLinkRadioButton = New System.Windows.Forms.RadioButton()
        Me.DepLinkNamingLabel = New System.Windows.Forms.Label()
        Me.DependentNamesDataGridView = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DependentViewExtentsColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CreateDependentsFromScopeRadioButton = New System.Windows.Forms.RadioButton()
        Me.CreateDependentsFromScopeBoxButton = New System.Windows.Forms.Button()
        Me.DepScopeNamingLabel = New System.Windows.Forms.Label()
        Me.ProjectScopeBoxesCheckedListBox = New System.Windows.Forms.CheckedListBox()
        Me.SelectScopeBoxLabel = New System.Windows.Forms.Label()
        Me.SelectParentLabel = New System.Windows.Forms.Label()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ManageViewsSearchTextBox = New System.Windows.Forms.TextBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.ComputeSelectedButton = New System.Windows.Forms.Button()
        Me.ManageViewportLocationsCheckBox = New System.Windows.Forms.CheckBox()
        Me.ManageviewspasteLabel = New System.Windows.Forms.Label()
        Me.ManageViewsPasteXYButton = New System.Windows.Forms.Button()
        Me.LinkedViewportsDataGridView = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn20 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn21 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewportColumnY = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ManageViewsEditInExcelButton = New System.Windows.Forms.Button()
        Me.GroupBox17 = New System.Windows.Forms.GroupBox()
        Me.ManageViewsReplaceButton = New System.Windows.Forms.Button()
        Me.ManageViewsReplaceTextBox = New System.Windows.Forms.TextBox()
        Me.ManageViewsFindTextBox = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.ManageViewsReloadExcelButton = New System.Windows.Forms.Button()
        Me.ManageViewsApplyChangesButton = New System.Windows.Forms.Button()
        Me.GroupBox18 = New System.Windows.Forms.GroupBox()
        Me.ResetViewportButton = New System.Windows.Forms.Button()
        Me.ManageViewsDeleteButton = New System.Windows.Forms.Button()
        Me.ManageViewsLockTemplateButton = New System.Windows.Forms.Button()
        Me.ManageViewsApplyTemplateButton = New System.Windows.Forms.Button()
        Me.ManageViewsTagRoomsButton = New System.Windows.Forms.Button()
        Me.ManageViewsDuplicateButton = New System.Windows.Forms.Button()
        Me.ManageViewsDiscardButton = New System.Windows.Forms.Button()
        Me.ManageViewsDataGridView = New System.Windows.Forms.DataGridView()
        Me.ColumnElementID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ManageViewsGridSheetNum = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ManageViewsGridScopeBox = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ScaleColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ManageViewsGridPhase = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ManageViewsGridPhaseFilter = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ManageViewsGridViewportX = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ManageViewsGridViewportY = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnTitleOnSheet = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LinkedViewportsLabel = New System.Windows.Forms.Label()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.GroupBox19 = New System.Windows.Forms.GroupBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.RevisionToManageComboBox = New System.Windows.Forms.ComboBox()
        Me.ManageSheetsEditInExcelButton = New System.Windows.Forms.Button()
        Me.GroupBox20 = New System.Windows.Forms.GroupBox()
        Me.ManageSheetsReplaceButton = New System.Windows.Forms.Button()
        Me.ManageSheetsReplaceTextBox = New System.Windows.Forms.TextBox()
        Me.ManageSheetsFindTextBox = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.ManageSheetsReloadExcelButton = New System.Windows.Forms.Button()
        Me.ManageSheetsApplyChangesButton = New System.Windows.Forms.Button()
        Me.GroupBox21 = New System.Windows.Forms.GroupBox()
        Me.ManageSheetsConvertPlaceholderButton = New System.Windows.Forms.Button()
        Me.ManageSheetsDeleteButton = New System.Windows.Forms.Button()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.ManageSheetsDiscardButton = New System.Windows.Forms.Button()
        Me.ManageSheetsDataGridView = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn27 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn29 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn28 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnPlaceholder = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AppearsInSheetList = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ProgressBottomLabel = New System.Windows.Forms.Label()
        Me.ProgressBarBottom = New System.Windows.Forms.ProgressBar()
        Me.WatchVideoButton = New System.Windows.Forms.Button()
        Me.ViewUserGuideButton = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.UnplacedRoomsDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.ScopeBoxDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox14.SuspendLayout()
        Me.LevelMapperGroupBox.SuspendLayout()
        CType(Me.LevelDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LinkedSheetsGroupBox.SuspendLayout()
        CType(Me.LinkedModelSheetsDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox8.SuspendLayout()
        CType(Me.SheetsToCreateDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SheetsPerProjectGroupBox.SuspendLayout()
        CType(Me.SheetsPerLevelDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SheetsPerProjectDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox16.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.ViewsPerLevelDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ViewsPerProjectDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxLinkedViews.SuspendLayout()
        CType(Me.LinkedViewPlansForCreateTabDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxViewsToCreate.SuspendLayout()
        CType(Me.ViewsToCreateDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage4.SuspendLayout()
        Me.LinkedDependentsGroupBox.SuspendLayout()
        CType(Me.LinkedDependentViewsForReferenceDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox11.SuspendLayout()
        CType(Me.SelectParentViewsDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox6.SuspendLayout()
        CType(Me.DependentNamesDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage5.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.LinkedViewportsDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox17.SuspendLayout()
        Me.GroupBox18.SuspendLayout()
        CType(Me.ManageViewsDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage6.SuspendLayout()
        Me.GroupBox19.SuspendLayout()
        Me.GroupBox20.SuspendLayout()
        Me.GroupBox21.SuspendLayout()
        CType(Me.ManageSheetsDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Alignment = System.Windows.Forms.TabAlignment.Left
        Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.TabControl1.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.TabControl1.ItemSize = New System.Drawing.Size(50, 200)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Multiline = True
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1243, 592)
        Me.TabControl1.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.White
        Me.TabPage1.Controls.Add(Me.WatchVideoButton)
        Me.TabPage1.Controls.Add(Me.ViewUserGuideButton)
        Me.TabPage1.Controls.Add(Me.OpenOrigCreatorButton)
        Me.TabPage1.Controls.Add(Me.GroupBox4)
        Me.TabPage1.Controls.Add(Me.GroupBox3)
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.IsRoomBoundingComboBox)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.LinkedModelComboBox)
        Me.TabPage1.Location = New System.Drawing.Point(204, 4)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(1035, 584)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "PROJECT SETUP"
        '
        'OpenOrigCreatorButton
        '
        Me.OpenOrigCreatorButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OpenOrigCreatorButton.Location = New System.Drawing.Point(814, 556)
        Me.OpenOrigCreatorButton.Name = "OpenOrigCreatorButton"
        Me.OpenOrigCreatorButton.Size = New System.Drawing.Size(215, 23)
        Me.OpenOrigCreatorButton.TabIndex = 10
        Me.OpenOrigCreatorButton.Text = "Open Original View/Sheet Creator"
        Me.OpenOrigCreatorButton.UseVisualStyleBackColor = True
        Me.OpenOrigCreatorButton.Visible = False
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.EditRoomsInExcelButton)
        Me.GroupBox4.Controls.Add(Me.ReloadRoomsFromExcelButton)
        Me.GroupBox4.Controls.Add(Me.CreateUnplacedRoomsButton)
        Me.GroupBox4.Controls.Add(Me.UnplacedRoomsDataGrid)
        Me.GroupBox4.Location = New System.Drawing.Point(506, 62)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(289, 302)
        Me.GroupBox4.TabIndex = 8
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Unplaced Rooms to Create"
        '
        'EditRoomsInExcelButton
        '
        Me.EditRoomsInExcelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EditRoomsInExcelButton.Location = New System.Drawing.Point(197, 233)
        Me.EditRoomsInExcelButton.Name = "EditRoomsInExcelButton"
        Me.EditRoomsInExcelButton.Size = New System.Drawing.Size(78, 23)
        Me.EditRoomsInExcelButton.TabIndex = 38
        Me.EditRoomsInExcelButton.Text = "Edit in Excel"
        Me.EditRoomsInExcelButton.UseVisualStyleBackColor = True
        '
        'ReloadRoomsFromExcelButton
        '
        Me.ReloadRoomsFromExcelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ReloadRoomsFromExcelButton.Location = New System.Drawing.Point(75, 233)
        Me.ReloadRoomsFromExcelButton.Name = "ReloadRoomsFromExcelButton"
        Me.ReloadRoomsFromExcelButton.Size = New System.Drawing.Size(116, 23)
        Me.ReloadRoomsFromExcelButton.TabIndex = 39
        Me.ReloadRoomsFromExcelButton.Text = "Reload from Excel"
        Me.ReloadRoomsFromExcelButton.UseVisualStyleBackColor = True
        '
        'CreateUnplacedRoomsButton
        '
        Me.CreateUnplacedRoomsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CreateUnplacedRoomsButton.Location = New System.Drawing.Point(131, 273)
        Me.CreateUnplacedRoomsButton.Name = "CreateUnplacedRoomsButton"
        Me.CreateUnplacedRoomsButton.Size = New System.Drawing.Size(144, 23)
        Me.CreateUnplacedRoomsButton.TabIndex = 4
        Me.CreateUnplacedRoomsButton.Text = "Create Unplaced Rooms"
        Me.CreateUnplacedRoomsButton.UseVisualStyleBackColor = True
        '
        'UnplacedRoomsDataGrid
        '
        Me.UnplacedRoomsDataGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UnplacedRoomsDataGrid.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.UnplacedRoomsDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.UnplacedRoomsDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SheetsToCreateNumber, Me.SheetsToCreateName})
        Me.UnplacedRoomsDataGrid.Location = New System.Drawing.Point(16, 25)
        Me.UnplacedRoomsDataGrid.Name = "UnplacedRoomsDataGrid"
        Me.UnplacedRoomsDataGrid.RowHeadersWidth = 25
        Me.UnplacedRoomsDataGrid.Size = New System.Drawing.Size(259, 202)
        Me.UnplacedRoomsDataGrid.TabIndex = 3
        '
        'SheetsToCreateNumber
        '
        Me.SheetsToCreateNumber.HeaderText = "Number"
        Me.SheetsToCreateNumber.Name = "SheetsToCreateNumber"
        Me.SheetsToCreateNumber.Width = 50
        '
        'SheetsToCreateName
        '
        Me.SheetsToCreateName.HeaderText = "Name"
        Me.SheetsToCreateName.Name = "SheetsToCreateName"
        Me.SheetsToCreateName.Width = 166
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.CopyCurrentModelRoomsRadioButton)
        Me.GroupBox3.Controls.Add(Me.SpaceProgressBar)
        Me.GroupBox3.Controls.Add(Me.UpdateSpaceNamesButton)
        Me.GroupBox3.Controls.Add(Me.SpacesAutoCreateRadioButton)
        Me.GroupBox3.Controls.Add(Me.CreateSpacesButton)
        Me.GroupBox3.Controls.Add(Me.CreateSpacesIfDontExistCheckBox)
        Me.GroupBox3.Controls.Add(Me.PurgeExistingSpacesCheckBox)
        Me.GroupBox3.Controls.Add(Me.CopyLinkedSpacesRadio)
        Me.GroupBox3.Controls.Add(Me.CopyLinkedRoomsRadio)
        Me.GroupBox3.Controls.Add(Me.ProgressLabel)
        Me.GroupBox3.Location = New System.Drawing.Point(252, 62)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(237, 263)
        Me.GroupBox3.TabIndex = 6
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Space Creation"
        '
        'CopyCurrentModelRoomsRadioButton
        '
        Me.CopyCurrentModelRoomsRadioButton.AutoSize = True
        Me.CopyCurrentModelRoomsRadioButton.Location = New System.Drawing.Point(34, 89)
        Me.CopyCurrentModelRoomsRadioButton.Name = "CopyCurrentModelRoomsRadioButton"
        Me.CopyCurrentModelRoomsRadioButton.Size = New System.Drawing.Size(192, 17)
        Me.CopyCurrentModelRoomsRadioButton.TabIndex = 9
        Me.CopyCurrentModelRoomsRadioButton.Text = "One Space/Room in Current Model"
        Me.CopyCurrentModelRoomsRadioButton.UseVisualStyleBackColor = True
        '
        'SpaceProgressBar
        '
        Me.SpaceProgressBar.Location = New System.Drawing.Point(12, 232)
        Me.SpaceProgressBar.Name = "SpaceProgressBar"
        Me.SpaceProgressBar.Size = New System.Drawing.Size(212, 13)
        Me.SpaceProgressBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.SpaceProgressBar.TabIndex = 7
        Me.SpaceProgressBar.Visible = False
        '
        'UpdateSpaceNamesButton
        '
        Me.UpdateSpaceNamesButton.Location = New System.Drawing.Point(16, 188)
        Me.UpdateSpaceNamesButton.Name = "UpdateSpaceNamesButton"
        Me.UpdateSpaceNamesButton.Size = New System.Drawing.Size(200, 23)
        Me.UpdateSpaceNamesButton.TabIndex = 6
        Me.UpdateSpaceNamesButton.Text = "Space Rename from Linked Rooms"
        Me.ToolTip1.SetToolTip(Me.UpdateSpaceNamesButton, "Copy room names and numbers from the link specified in the source link model box")
        Me.UpdateSpaceNamesButton.UseVisualStyleBackColor = True
        '
        'SpacesAutoCreateRadioButton
        '
        Me.SpacesAutoCreateRadioButton.AutoSize = True
        Me.SpacesAutoCreateRadioButton.Location = New System.Drawing.Point(34, 66)
        Me.SpacesAutoCreateRadioButton.Name = "SpacesAutoCreateRadioButton"
        Me.SpacesAutoCreateRadioButton.Size = New System.Drawing.Size(144, 17)
        Me.SpacesAutoCreateRadioButton.TabIndex = 5
        Me.SpacesAutoCreateRadioButton.Text = "Auto Create for All Levels"
        Me.SpacesAutoCreateRadioButton.UseVisualStyleBackColor = True
        '
        'CreateSpacesButton
        '
        Me.CreateSpacesButton.Location = New System.Drawing.Point(16, 159)
        Me.CreateSpacesButton.Name = "CreateSpacesButton"
        Me.CreateSpacesButton.Size = New System.Drawing.Size(200, 23)
        Me.CreateSpacesButton.TabIndex = 4
        Me.CreateSpacesButton.Text = "Create Spaces"
        Me.CreateSpacesButton.UseVisualStyleBackColor = True
        '
        'CreateSpacesIfDontExistCheckBox
        '
        Me.CreateSpacesIfDontExistCheckBox.AutoSize = True
        Me.CreateSpacesIfDontExistCheckBox.Checked = True
        Me.CreateSpacesIfDontExistCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CreateSpacesIfDontExistCheckBox.Location = New System.Drawing.Point(16, 136)
        Me.CreateSpacesIfDontExistCheckBox.Name = "CreateSpacesIfDontExistCheckBox"
        Me.CreateSpacesIfDontExistCheckBox.Size = New System.Drawing.Size(182, 17)
        Me.CreateSpacesIfDontExistCheckBox.TabIndex = 3
        Me.CreateSpacesIfDontExistCheckBox.Text = "Create Spaces Only If Don't Exist"
        Me.CreateSpacesIfDontExistCheckBox.UseVisualStyleBackColor = True
        '
        'PurgeExistingSpacesCheckBox
        '
        Me.PurgeExistingSpacesCheckBox.AutoSize = True
        Me.PurgeExistingSpacesCheckBox.Checked = True
        Me.PurgeExistingSpacesCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.PurgeExistingSpacesCheckBox.Location = New System.Drawing.Point(16, 113)
        Me.PurgeExistingSpacesCheckBox.Name = "PurgeExistingSpacesCheckBox"
        Me.PurgeExistingSpacesCheckBox.Size = New System.Drawing.Size(132, 17)
        Me.PurgeExistingSpacesCheckBox.TabIndex = 2
        Me.PurgeExistingSpacesCheckBox.Text = "Purge Existing Spaces"
        Me.PurgeExistingSpacesCheckBox.UseVisualStyleBackColor = True
        '
        'CopyLinkedSpacesRadio
        '
        Me.CopyLinkedSpacesRadio.AutoSize = True
        Me.CopyLinkedSpacesRadio.Location = New System.Drawing.Point(34, 43)
        Me.CopyLinkedSpacesRadio.Name = "CopyLinkedSpacesRadio"
        Me.CopyLinkedSpacesRadio.Size = New System.Drawing.Size(150, 17)
        Me.CopyLinkedSpacesRadio.TabIndex = 1
        Me.CopyLinkedSpacesRadio.Text = "One Space/Linked Space"
        Me.CopyLinkedSpacesRadio.UseVisualStyleBackColor = True
        '
        'CopyLinkedRoomsRadio
        '
        Me.CopyLinkedRoomsRadio.AutoSize = True
        Me.CopyLinkedRoomsRadio.Checked = True
        Me.CopyLinkedRoomsRadio.Location = New System.Drawing.Point(34, 20)
        Me.CopyLinkedRoomsRadio.Name = "CopyLinkedRoomsRadio"
        Me.CopyLinkedRoomsRadio.Size = New System.Drawing.Size(147, 17)
        Me.CopyLinkedRoomsRadio.TabIndex = 0
        Me.CopyLinkedRoomsRadio.TabStop = True
        Me.CopyLinkedRoomsRadio.Text = "One Space/Linked Room"
        Me.CopyLinkedRoomsRadio.UseVisualStyleBackColor = True
        '
        'ProgressLabel
        '
        Me.ProgressLabel.AutoSize = True
        Me.ProgressLabel.Location = New System.Drawing.Point(10, 216)
        Me.ProgressLabel.Name = "ProgressLabel"
        Me.ProgressLabel.Size = New System.Drawing.Size(33, 13)
        Me.ProgressLabel.TabIndex = 8
        Me.ProgressLabel.Text = "Idle..."
        Me.ProgressLabel.Visible = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.RenameScopeBoxesButton)
        Me.GroupBox2.Controls.Add(Me.ScopeBoxDataGrid)
        Me.GroupBox2.Controls.Add(Me.CreateNewScopeBoxButton)
        Me.GroupBox2.Controls.Add(Me.CopyScopeBoxesButton)
        Me.GroupBox2.Controls.Add(Me.NoneScopeBoxesButton)
        Me.GroupBox2.Controls.Add(Me.AllScopeBoxesButton)
        Me.GroupBox2.Controls.Add(Me.ScopeBoxesInLinkCheckedListBox)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Location = New System.Drawing.Point(41, 331)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(448, 248)
        Me.GroupBox2.TabIndex = 5
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Scope Boxes"
        '
        'RenameScopeBoxesButton
        '
        Me.RenameScopeBoxesButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RenameScopeBoxesButton.Location = New System.Drawing.Point(352, 179)
        Me.RenameScopeBoxesButton.Name = "RenameScopeBoxesButton"
        Me.RenameScopeBoxesButton.Size = New System.Drawing.Size(75, 23)
        Me.RenameScopeBoxesButton.TabIndex = 8
        Me.RenameScopeBoxesButton.Text = "Rename"
        Me.RenameScopeBoxesButton.UseVisualStyleBackColor = True
        '
        'ScopeBoxDataGrid
        '
        Me.ScopeBoxDataGrid.AllowUserToAddRows = False
        Me.ScopeBoxDataGrid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ScopeBoxDataGrid.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ScopeBoxDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ScopeBoxDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ScopeBoxName, Me.NewName})
        Me.ScopeBoxDataGrid.Location = New System.Drawing.Point(223, 38)
        Me.ScopeBoxDataGrid.Name = "ScopeBoxDataGrid"
        Me.ScopeBoxDataGrid.RowHeadersVisible = False
        Me.ScopeBoxDataGrid.Size = New System.Drawing.Size(204, 135)
        Me.ScopeBoxDataGrid.TabIndex = 7
        '
        'ScopeBoxName
        '
        Me.ScopeBoxName.HeaderText = "Name"
        Me.ScopeBoxName.Name = "ScopeBoxName"
        Me.ScopeBoxName.ReadOnly = True
        '
        'NewName
        '
        Me.NewName.HeaderText = "New Name"
        Me.NewName.Name = "NewName"
        '
        'CreateNewScopeBoxButton
        '
        Me.CreateNewScopeBoxButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CreateNewScopeBoxButton.Location = New System.Drawing.Point(17, 215)
        Me.CreateNewScopeBoxButton.Name = "CreateNewScopeBoxButton"
        Me.CreateNewScopeBoxButton.Size = New System.Drawing.Size(199, 23)
        Me.CreateNewScopeBoxButton.TabIndex = 5
        Me.CreateNewScopeBoxButton.Text = "Create New: Pick Points"
        Me.CreateNewScopeBoxButton.UseVisualStyleBackColor = True
        '
        'CopyScopeBoxesButton
        '
        Me.CopyScopeBoxesButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CopyScopeBoxesButton.Location = New System.Drawing.Point(126, 179)
        Me.CopyScopeBoxesButton.Name = "CopyScopeBoxesButton"
        Me.CopyScopeBoxesButton.Size = New System.Drawing.Size(146, 23)
        Me.CopyScopeBoxesButton.TabIndex = 4
        Me.CopyScopeBoxesButton.Text = "Copy to Current Model ->"
        Me.CopyScopeBoxesButton.UseVisualStyleBackColor = True
        '
        'NoneScopeBoxesButton
        '
        Me.NoneScopeBoxesButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.NoneScopeBoxesButton.Location = New System.Drawing.Point(61, 179)
        Me.NoneScopeBoxesButton.Name = "NoneScopeBoxesButton"
        Me.NoneScopeBoxesButton.Size = New System.Drawing.Size(44, 23)
        Me.NoneScopeBoxesButton.TabIndex = 3
        Me.NoneScopeBoxesButton.Text = "None"
        Me.NoneScopeBoxesButton.UseVisualStyleBackColor = True
        '
        'AllScopeBoxesButton
        '
        Me.AllScopeBoxesButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.AllScopeBoxesButton.Location = New System.Drawing.Point(16, 179)
        Me.AllScopeBoxesButton.Name = "AllScopeBoxesButton"
        Me.AllScopeBoxesButton.Size = New System.Drawing.Size(39, 23)
        Me.AllScopeBoxesButton.TabIndex = 2
        Me.AllScopeBoxesButton.Text = "All"
        Me.AllScopeBoxesButton.UseVisualStyleBackColor = True
        '
        'ScopeBoxesInLinkCheckedListBox
        '
        Me.ScopeBoxesInLinkCheckedListBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ScopeBoxesInLinkCheckedListBox.CheckOnClick = True
        Me.ScopeBoxesInLinkCheckedListBox.FormattingEnabled = True
        Me.ScopeBoxesInLinkCheckedListBox.Location = New System.Drawing.Point(16, 38)
        Me.ScopeBoxesInLinkCheckedListBox.Name = "ScopeBoxesInLinkCheckedListBox"
        Me.ScopeBoxesInLinkCheckedListBox.Size = New System.Drawing.Size(157, 139)
        Me.ScopeBoxesInLinkCheckedListBox.Sorted = True
        Me.ScopeBoxesInLinkCheckedListBox.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(220, 22)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "In Current Model:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(13, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(42, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "In Link:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.BatchCopyFromLinkedButton)
        Me.GroupBox1.Controls.Add(Me.LinkedItemsCheckedListBox)
        Me.GroupBox1.Location = New System.Drawing.Point(41, 62)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(194, 263)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Copy from Linked Model"
        '
        'BatchCopyFromLinkedButton
        '
        Me.BatchCopyFromLinkedButton.Location = New System.Drawing.Point(128, 188)
        Me.BatchCopyFromLinkedButton.Name = "BatchCopyFromLinkedButton"
        Me.BatchCopyFromLinkedButton.Size = New System.Drawing.Size(47, 23)
        Me.BatchCopyFromLinkedButton.TabIndex = 1
        Me.BatchCopyFromLinkedButton.Text = "Copy"
        Me.BatchCopyFromLinkedButton.UseVisualStyleBackColor = True
        '
        'LinkedItemsCheckedListBox
        '
        Me.LinkedItemsCheckedListBox.CheckOnClick = True
        Me.LinkedItemsCheckedListBox.FormattingEnabled = True
        Me.LinkedItemsCheckedListBox.Items.AddRange(New Object() {"Title Blocks In Use", "Project Information", "Match Lines", "True North"})
        Me.LinkedItemsCheckedListBox.Location = New System.Drawing.Point(16, 28)
        Me.LinkedItemsCheckedListBox.Name = "LinkedItemsCheckedListBox"
        Me.LinkedItemsCheckedListBox.Size = New System.Drawing.Size(159, 154)
        Me.LinkedItemsCheckedListBox.TabIndex = 0
        '
        'IsRoomBoundingComboBox
        '
        Me.IsRoomBoundingComboBox.FormattingEnabled = True
        Me.IsRoomBoundingComboBox.Items.AddRange(New Object() {"True", "False"})
        Me.IsRoomBoundingComboBox.Location = New System.Drawing.Point(540, 13)
        Me.IsRoomBoundingComboBox.Name = "IsRoomBoundingComboBox"
        Me.IsRoomBoundingComboBox.Size = New System.Drawing.Size(121, 21)
        Me.IsRoomBoundingComboBox.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(437, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(97, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Is Room Bounding:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(38, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(108, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Source Linked Model"
        '
        'LinkedModelComboBox
        '
        Me.LinkedModelComboBox.FormattingEnabled = True
        Me.LinkedModelComboBox.Location = New System.Drawing.Point(152, 13)
        Me.LinkedModelComboBox.Name = "LinkedModelComboBox"
        Me.LinkedModelComboBox.Size = New System.Drawing.Size(257, 21)
        Me.LinkedModelComboBox.Sorted = True
        Me.LinkedModelComboBox.TabIndex = 0
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.ShowLinkedSheetsCheckBox)
        Me.TabPage2.Controls.Add(Me.GroupBox14)
        Me.TabPage2.Controls.Add(Me.LevelMapperGroupBox)
        Me.TabPage2.Controls.Add(Me.LinkedSheetsGroupBox)
        Me.TabPage2.Controls.Add(Me.GroupBox8)
        Me.TabPage2.Controls.Add(Me.SheetsPerProjectGroupBox)
        Me.TabPage2.Location = New System.Drawing.Point(204, 4)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(1035, 584)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "CREATE SHEETS"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'ShowLinkedSheetsCheckBox
        '
        Me.ShowLinkedSheetsCheckBox.AutoSize = True
        Me.ShowLinkedSheetsCheckBox.Location = New System.Drawing.Point(349, 326)
        Me.ShowLinkedSheetsCheckBox.Name = "ShowLinkedSheetsCheckBox"
        Me.ShowLinkedSheetsCheckBox.Size = New System.Drawing.Size(283, 17)
        Me.ShowLinkedSheetsCheckBox.TabIndex = 38
        Me.ShowLinkedSheetsCheckBox.Text = "Show Sheets of Linked Model (Selected in Setup Tab)"
        Me.ShowLinkedSheetsCheckBox.UseVisualStyleBackColor = True
        '
        'GroupBox14
        '
        Me.GroupBox14.Controls.Add(Me.BuildSheetListRadioButton)
        Me.GroupBox14.Controls.Add(Me.InputSheetListRadioButton)
        Me.GroupBox14.Controls.Add(Me.ResetButton)
        Me.GroupBox14.Controls.Add(Me.BaseTemplateLabel)
        Me.GroupBox14.Controls.Add(Me.BrowseButton)
        Me.GroupBox14.Controls.Add(Me.SelectedTemplateTextBox)
        Me.GroupBox14.Location = New System.Drawing.Point(21, 10)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Size = New System.Drawing.Size(639, 62)
        Me.GroupBox14.TabIndex = 37
        Me.GroupBox14.TabStop = False
        Me.GroupBox14.Text = "Input Method"
        '
        'BuildSheetListRadioButton
        '
        Me.BuildSheetListRadioButton.AutoSize = True
        Me.BuildSheetListRadioButton.Location = New System.Drawing.Point(26, 34)
        Me.BuildSheetListRadioButton.Name = "BuildSheetListRadioButton"
        Me.BuildSheetListRadioButton.Size = New System.Drawing.Size(176, 17)
        Me.BuildSheetListRadioButton.TabIndex = 1
        Me.BuildSheetListRadioButton.Text = "Build list using rules or templates"
        Me.BuildSheetListRadioButton.UseVisualStyleBackColor = True
        '
        'InputSheetListRadioButton
        '
        Me.InputSheetListRadioButton.AutoSize = True
        Me.InputSheetListRadioButton.Checked = True
        Me.InputSheetListRadioButton.Location = New System.Drawing.Point(26, 16)
        Me.InputSheetListRadioButton.Name = "InputSheetListRadioButton"
        Me.InputSheetListRadioButton.Size = New System.Drawing.Size(138, 17)
        Me.InputSheetListRadioButton.TabIndex = 0
        Me.InputSheetListRadioButton.TabStop = True
        Me.InputSheetListRadioButton.Text = "Let me type or import list"
        Me.InputSheetListRadioButton.UseVisualStyleBackColor = True
        '
        'ResetButton
        '
        Me.ResetButton.Enabled = False
        Me.ResetButton.Location = New System.Drawing.Point(378, 34)
        Me.ResetButton.Name = "ResetButton"
        Me.ResetButton.Size = New System.Drawing.Size(174, 23)
        Me.ResetButton.TabIndex = 22
        Me.ResetButton.Text = "Reset to Preset MEP Template"
        Me.ResetButton.UseVisualStyleBackColor = True
        '
        'BaseTemplateLabel
        '
        Me.BaseTemplateLabel.AutoSize = True
        Me.BaseTemplateLabel.Enabled = False
        Me.BaseTemplateLabel.Location = New System.Drawing.Point(185, 13)
        Me.BaseTemplateLabel.Name = "BaseTemplateLabel"
        Me.BaseTemplateLabel.Size = New System.Drawing.Size(81, 13)
        Me.BaseTemplateLabel.TabIndex = 33
        Me.BaseTemplateLabel.Text = "Base Template:"
        '
        'BrowseButton
        '
        Me.BrowseButton.Enabled = False
        Me.BrowseButton.Location = New System.Drawing.Point(558, 34)
        Me.BrowseButton.Name = "BrowseButton"
        Me.BrowseButton.Size = New System.Drawing.Size(75, 23)
        Me.BrowseButton.TabIndex = 21
        Me.BrowseButton.Text = "Browse"
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'SelectedTemplateTextBox
        '
        Me.SelectedTemplateTextBox.Enabled = False
        Me.SelectedTemplateTextBox.FormattingEnabled = True
        Me.SelectedTemplateTextBox.Location = New System.Drawing.Point(272, 10)
        Me.SelectedTemplateTextBox.Name = "SelectedTemplateTextBox"
        Me.SelectedTemplateTextBox.Size = New System.Drawing.Size(361, 21)
        Me.SelectedTemplateTextBox.TabIndex = 25
        '
        'LevelMapperGroupBox
        '
        Me.LevelMapperGroupBox.Controls.Add(Me.ResetLevelsButton)
        Me.LevelMapperGroupBox.Controls.Add(Me.LevelDataGrid)
        Me.LevelMapperGroupBox.Controls.Add(Me.Label5)
        Me.LevelMapperGroupBox.Location = New System.Drawing.Point(349, 78)
        Me.LevelMapperGroupBox.Name = "LevelMapperGroupBox"
        Me.LevelMapperGroupBox.Size = New System.Drawing.Size(311, 242)
        Me.LevelMapperGroupBox.TabIndex = 36
        Me.LevelMapperGroupBox.TabStop = False
        Me.LevelMapperGroupBox.Text = "Level Names Mapper used for Templates"
        '
        'ResetLevelsButton
        '
        Me.ResetLevelsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ResetLevelsButton.Location = New System.Drawing.Point(250, 14)
        Me.ResetLevelsButton.Name = "ResetLevelsButton"
        Me.ResetLevelsButton.Size = New System.Drawing.Size(45, 23)
        Me.ResetLevelsButton.TabIndex = 24
        Me.ResetLevelsButton.Text = "Reset"
        Me.ResetLevelsButton.UseVisualStyleBackColor = True
        '
        'LevelDataGrid
        '
        Me.LevelDataGrid.AllowUserToAddRows = False
        Me.LevelDataGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LevelDataGrid.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.LevelDataGrid.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.LevelDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.LevelDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.LevelName, Me.LevelID})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.LevelDataGrid.DefaultCellStyle = DataGridViewCellStyle1
        Me.LevelDataGrid.Location = New System.Drawing.Point(18, 43)
        Me.LevelDataGrid.Name = "LevelDataGrid"
        Me.LevelDataGrid.RowHeadersWidth = 25
        Me.LevelDataGrid.Size = New System.Drawing.Size(277, 193)
        Me.LevelDataGrid.TabIndex = 18
        '
        'LevelName
        '
        Me.LevelName.HeaderText = "Level Name"
        Me.LevelName.Name = "LevelName"
        Me.LevelName.ReadOnly = True
        Me.LevelName.Width = 180
        '
        'LevelID
        '
        Me.LevelID.HeaderText = "Level ID"
        Me.LevelID.Name = "LevelID"
        Me.LevelID.Width = 70
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(15, 27)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(214, 13)
        Me.Label5.TabIndex = 25
        Me.Label5.Text = "Used in place of '#' in typical sheet numbers"
        '
        'LinkedSheetsGroupBox
        '
        Me.LinkedSheetsGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LinkedSheetsGroupBox.BackColor = System.Drawing.Color.WhiteSmoke
        Me.LinkedSheetsGroupBox.Controls.Add(Me.AppendLinkedSheetsButton)
        Me.LinkedSheetsGroupBox.Controls.Add(Me.LinkedModelSheetsDataGridView)
        Me.LinkedSheetsGroupBox.Location = New System.Drawing.Point(349, 347)
        Me.LinkedSheetsGroupBox.Name = "LinkedSheetsGroupBox"
        Me.LinkedSheetsGroupBox.Size = New System.Drawing.Size(313, 228)
        Me.LinkedSheetsGroupBox.TabIndex = 35
        Me.LinkedSheetsGroupBox.TabStop = False
        Me.LinkedSheetsGroupBox.Text = "Linked Model Sheets (Select Link in Project Setup Tab)"
        Me.LinkedSheetsGroupBox.Visible = False
        '
        'AppendLinkedSheetsButton
        '
        Me.AppendLinkedSheetsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AppendLinkedSheetsButton.Location = New System.Drawing.Point(91, 199)
        Me.AppendLinkedSheetsButton.Name = "AppendLinkedSheetsButton"
        Me.AppendLinkedSheetsButton.Size = New System.Drawing.Size(204, 23)
        Me.AppendLinkedSheetsButton.TabIndex = 35
        Me.AppendLinkedSheetsButton.Text = "Append Selected to Sheet List ->"
        Me.AppendLinkedSheetsButton.UseVisualStyleBackColor = True
        '
        'LinkedModelSheetsDataGridView
        '
        Me.LinkedModelSheetsDataGridView.AllowUserToAddRows = False
        Me.LinkedModelSheetsDataGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkedModelSheetsDataGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.LinkedModelSheetsDataGridView.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.LinkedModelSheetsDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.LinkedModelSheetsDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.LinkedModelSheetsDataGridView.DefaultCellStyle = DataGridViewCellStyle2
        Me.LinkedModelSheetsDataGridView.Location = New System.Drawing.Point(18, 19)
        Me.LinkedModelSheetsDataGridView.Name = "LinkedModelSheetsDataGridView"
        Me.LinkedModelSheetsDataGridView.RowHeadersWidth = 25
        Me.LinkedModelSheetsDataGridView.Size = New System.Drawing.Size(277, 174)
        Me.LinkedModelSheetsDataGridView.TabIndex = 34
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "Number"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.Width = 50
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.Width = 200
        '
        'GroupBox8
        '
        Me.GroupBox8.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox8.BackColor = System.Drawing.Color.AliceBlue
        Me.GroupBox8.Controls.Add(Me.PlaceHoldersOnlyCheckBox)
        Me.GroupBox8.Controls.Add(Me.CreateViewsSheetsButton)
        Me.GroupBox8.Controls.Add(Me.TitleBlockComboBox)
        Me.GroupBox8.Controls.Add(Me.TitleblockLabel)
        Me.GroupBox8.Controls.Add(Me.EditListsButton)
        Me.GroupBox8.Controls.Add(Me.ReloadListsButton)
        Me.GroupBox8.Controls.Add(Me.ClearButton)
        Me.GroupBox8.Controls.Add(Me.ManualInputSheetsRadioButton)
        Me.GroupBox8.Controls.Add(Me.SheetsToCreateDataGrid)
        Me.GroupBox8.Controls.Add(Me.LinkSheetListRadioButton)
        Me.GroupBox8.Location = New System.Drawing.Point(702, 10)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(313, 565)
        Me.GroupBox8.TabIndex = 33
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Sheets To Be Created"
        '
        'PlaceHoldersOnlyCheckBox
        '
        Me.PlaceHoldersOnlyCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PlaceHoldersOnlyCheckBox.AutoSize = True
        Me.PlaceHoldersOnlyCheckBox.Location = New System.Drawing.Point(6, 451)
        Me.PlaceHoldersOnlyCheckBox.Name = "PlaceHoldersOnlyCheckBox"
        Me.PlaceHoldersOnlyCheckBox.Size = New System.Drawing.Size(191, 17)
        Me.PlaceHoldersOnlyCheckBox.TabIndex = 43
        Me.PlaceHoldersOnlyCheckBox.Text = "Create as Place Holder sheets only"
        Me.PlaceHoldersOnlyCheckBox.UseVisualStyleBackColor = True
        '
        'CreateViewsSheetsButton
        '
        Me.CreateViewsSheetsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CreateViewsSheetsButton.Location = New System.Drawing.Point(69, 514)
        Me.CreateViewsSheetsButton.Name = "CreateViewsSheetsButton"
        Me.CreateViewsSheetsButton.Size = New System.Drawing.Size(174, 23)
        Me.CreateViewsSheetsButton.TabIndex = 38
        Me.CreateViewsSheetsButton.Text = "Create Sheets"
        Me.CreateViewsSheetsButton.UseVisualStyleBackColor = True
        '
        'TitleBlockComboBox
        '
        Me.TitleBlockComboBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TitleBlockComboBox.FormattingEnabled = True
        Me.TitleBlockComboBox.Location = New System.Drawing.Point(6, 487)
        Me.TitleBlockComboBox.Name = "TitleBlockComboBox"
        Me.TitleBlockComboBox.Size = New System.Drawing.Size(301, 21)
        Me.TitleBlockComboBox.Sorted = True
        Me.TitleBlockComboBox.TabIndex = 39
        '
        'TitleblockLabel
        '
        Me.TitleblockLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TitleblockLabel.AutoSize = True
        Me.TitleblockLabel.Location = New System.Drawing.Point(3, 471)
        Me.TitleblockLabel.Name = "TitleblockLabel"
        Me.TitleblockLabel.Size = New System.Drawing.Size(141, 13)
        Me.TitleblockLabel.TabIndex = 40
        Me.TitleblockLabel.Text = "Title Block to use for sheets:"
        '
        'EditListsButton
        '
        Me.EditListsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EditListsButton.Location = New System.Drawing.Point(217, 422)
        Me.EditListsButton.Name = "EditListsButton"
        Me.EditListsButton.Size = New System.Drawing.Size(78, 23)
        Me.EditListsButton.TabIndex = 36
        Me.EditListsButton.Text = "Edit in Excel"
        Me.EditListsButton.UseVisualStyleBackColor = True
        '
        'ReloadListsButton
        '
        Me.ReloadListsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ReloadListsButton.Location = New System.Drawing.Point(97, 422)
        Me.ReloadListsButton.Name = "ReloadListsButton"
        Me.ReloadListsButton.Size = New System.Drawing.Size(116, 23)
        Me.ReloadListsButton.TabIndex = 37
        Me.ReloadListsButton.Text = "Reload from Excel"
        Me.ReloadListsButton.UseVisualStyleBackColor = True
        '
        'ClearButton
        '
        Me.ClearButton.Location = New System.Drawing.Point(244, 33)
        Me.ClearButton.Name = "ClearButton"
        Me.ClearButton.Size = New System.Drawing.Size(51, 23)
        Me.ClearButton.TabIndex = 2
        Me.ClearButton.Text = "Clear"
        Me.ClearButton.UseVisualStyleBackColor = True
        '
        'ManualInputSheetsRadioButton
        '
        Me.ManualInputSheetsRadioButton.AutoSize = True
        Me.ManualInputSheetsRadioButton.Checked = True
        Me.ManualInputSheetsRadioButton.Location = New System.Drawing.Point(18, 39)
        Me.ManualInputSheetsRadioButton.Name = "ManualInputSheetsRadioButton"
        Me.ManualInputSheetsRadioButton.Size = New System.Drawing.Size(87, 17)
        Me.ManualInputSheetsRadioButton.TabIndex = 1
        Me.ManualInputSheetsRadioButton.TabStop = True
        Me.ManualInputSheetsRadioButton.Text = "Manual Input"
        Me.ManualInputSheetsRadioButton.UseVisualStyleBackColor = True
        '
        'SheetsToCreateDataGrid
        '
        Me.SheetsToCreateDataGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SheetsToCreateDataGrid.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.SheetsToCreateDataGrid.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.SheetsToCreateDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SheetsToCreateDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn3})
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.SheetsToCreateDataGrid.DefaultCellStyle = DataGridViewCellStyle3
        Me.SheetsToCreateDataGrid.Location = New System.Drawing.Point(18, 62)
        Me.SheetsToCreateDataGrid.Name = "SheetsToCreateDataGrid"
        Me.SheetsToCreateDataGrid.RowHeadersWidth = 25
        Me.SheetsToCreateDataGrid.Size = New System.Drawing.Size(277, 354)
        Me.SheetsToCreateDataGrid.TabIndex = 34
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Number"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.Width = 50
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.Width = 200
        '
        'LinkSheetListRadioButton
        '
        Me.LinkSheetListRadioButton.AutoSize = True
        Me.LinkSheetListRadioButton.Location = New System.Drawing.Point(18, 16)
        Me.LinkSheetListRadioButton.Name = "LinkSheetListRadioButton"
        Me.LinkSheetListRadioButton.Size = New System.Drawing.Size(147, 17)
        Me.LinkSheetListRadioButton.TabIndex = 0
        Me.LinkSheetListRadioButton.Text = "Link to Modified Template"
        Me.LinkSheetListRadioButton.UseVisualStyleBackColor = True
        '
        'SheetsPerProjectGroupBox
        '
        Me.SheetsPerProjectGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SheetsPerProjectGroupBox.Controls.Add(Me.ReloadTemplateButton)
        Me.SheetsPerProjectGroupBox.Controls.Add(Me.SheetsPerLevelDataGrid)
        Me.SheetsPerProjectGroupBox.Controls.Add(Me.Label14)
        Me.SheetsPerProjectGroupBox.Controls.Add(Me.SheetsPerProjectDataGrid)
        Me.SheetsPerProjectGroupBox.Controls.Add(Me.ModifySheetsExcelTemplateButton)
        Me.SheetsPerProjectGroupBox.Controls.Add(Me.Label13)
        Me.SheetsPerProjectGroupBox.Location = New System.Drawing.Point(21, 72)
        Me.SheetsPerProjectGroupBox.Name = "SheetsPerProjectGroupBox"
        Me.SheetsPerProjectGroupBox.Size = New System.Drawing.Size(310, 503)
        Me.SheetsPerProjectGroupBox.TabIndex = 34
        Me.SheetsPerProjectGroupBox.TabStop = False
        Me.SheetsPerProjectGroupBox.Text = "Modify Base Template To Fit Project"
        Me.SheetsPerProjectGroupBox.Visible = False
        '
        'ReloadTemplateButton
        '
        Me.ReloadTemplateButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ReloadTemplateButton.Location = New System.Drawing.Point(26, 474)
        Me.ReloadTemplateButton.Name = "ReloadTemplateButton"
        Me.ReloadTemplateButton.Size = New System.Drawing.Size(116, 23)
        Me.ReloadTemplateButton.TabIndex = 30
        Me.ReloadTemplateButton.Text = "Reload from Excel"
        Me.ReloadTemplateButton.UseVisualStyleBackColor = True
        '
        'SheetsPerLevelDataGrid
        '
        Me.SheetsPerLevelDataGrid.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.SheetsPerLevelDataGrid.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.SheetsPerLevelDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SheetsPerLevelDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SheetNumber1, Me.SheetName1})
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.SheetsPerLevelDataGrid.DefaultCellStyle = DataGridViewCellStyle4
        Me.SheetsPerLevelDataGrid.Location = New System.Drawing.Point(16, 36)
        Me.SheetsPerLevelDataGrid.Name = "SheetsPerLevelDataGrid"
        Me.SheetsPerLevelDataGrid.RowHeadersWidth = 25
        Me.SheetsPerLevelDataGrid.Size = New System.Drawing.Size(277, 189)
        Me.SheetsPerLevelDataGrid.TabIndex = 26
        '
        'SheetNumber1
        '
        Me.SheetNumber1.HeaderText = "Number"
        Me.SheetNumber1.Name = "SheetNumber1"
        Me.SheetNumber1.Width = 50
        '
        'SheetName1
        '
        Me.SheetName1.HeaderText = "Name"
        Me.SheetName1.Name = "SheetName1"
        Me.SheetName1.Width = 200
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(13, 20)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(249, 13)
        Me.Label14.TabIndex = 28
        Me.Label14.Text = "Sheets per Level ('#' indicates insertion of Level ID)"
        '
        'SheetsPerProjectDataGrid
        '
        Me.SheetsPerProjectDataGrid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SheetsPerProjectDataGrid.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.SheetsPerProjectDataGrid.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.SheetsPerProjectDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SheetsPerProjectDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SheesPerProjectNumber, Me.SheetsPerProjectName})
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.SheetsPerProjectDataGrid.DefaultCellStyle = DataGridViewCellStyle5
        Me.SheetsPerProjectDataGrid.Location = New System.Drawing.Point(16, 253)
        Me.SheetsPerProjectDataGrid.Name = "SheetsPerProjectDataGrid"
        Me.SheetsPerProjectDataGrid.RowHeadersWidth = 25
        Me.SheetsPerProjectDataGrid.Size = New System.Drawing.Size(277, 215)
        Me.SheetsPerProjectDataGrid.TabIndex = 27
        '
        'SheesPerProjectNumber
        '
        Me.SheesPerProjectNumber.HeaderText = "Number"
        Me.SheesPerProjectNumber.Name = "SheesPerProjectNumber"
        Me.SheesPerProjectNumber.Width = 50
        '
        'SheetsPerProjectName
        '
        Me.SheetsPerProjectName.HeaderText = "Name"
        Me.SheetsPerProjectName.Name = "SheetsPerProjectName"
        Me.SheetsPerProjectName.Width = 200
        '
        'ModifySheetsExcelTemplateButton
        '
        Me.ModifySheetsExcelTemplateButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ModifySheetsExcelTemplateButton.Location = New System.Drawing.Point(148, 474)
        Me.ModifySheetsExcelTemplateButton.Name = "ModifySheetsExcelTemplateButton"
        Me.ModifySheetsExcelTemplateButton.Size = New System.Drawing.Size(145, 23)
        Me.ModifySheetsExcelTemplateButton.TabIndex = 32
        Me.ModifySheetsExcelTemplateButton.Text = "Export/Modify In Excel"
        Me.ModifySheetsExcelTemplateButton.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(13, 237)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(94, 13)
        Me.Label13.TabIndex = 29
        Me.Label13.Text = "Sheets per Project"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Label15)
        Me.TabPage3.Controls.Add(Me.SeeLinkedViewsCheckBox)
        Me.TabPage3.Controls.Add(Me.GroupBox16)
        Me.TabPage3.Controls.Add(Me.GroupBoxLinkedViews)
        Me.TabPage3.Controls.Add(Me.GroupBoxViewsToCreate)
        Me.TabPage3.Location = New System.Drawing.Point(204, 4)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(1035, 584)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "CREATE VIEWS"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(703, 223)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(284, 13)
        Me.Label15.TabIndex = 46
        Me.Label15.Text = "Click and drag or hold CTRL or SHIFT to edit multiple fields"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'SeeLinkedViewsCheckBox
        '
        Me.SeeLinkedViewsCheckBox.AutoSize = True
        Me.SeeLinkedViewsCheckBox.Location = New System.Drawing.Point(20, 219)
        Me.SeeLinkedViewsCheckBox.Name = "SeeLinkedViewsCheckBox"
        Me.SeeLinkedViewsCheckBox.Size = New System.Drawing.Size(314, 17)
        Me.SeeLinkedViewsCheckBox.TabIndex = 45
        Me.SeeLinkedViewsCheckBox.Text = "Show View Settings of Linked Model (Selected in Setup Tab)"
        Me.SeeLinkedViewsCheckBox.UseVisualStyleBackColor = True
        '
        'GroupBox16
        '
        Me.GroupBox16.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox16.Controls.Add(Me.TableLayoutPanel1)
        Me.GroupBox16.Controls.Add(Me.ReloadViewsTemplateFromExcelButton)
        Me.GroupBox16.Controls.Add(Me.ModifyViewsExcelTemplateButton)
        Me.GroupBox16.Location = New System.Drawing.Point(20, 11)
        Me.GroupBox16.Name = "GroupBox16"
        Me.GroupBox16.Size = New System.Drawing.Size(998, 202)
        Me.GroupBox16.TabIndex = 44
        Me.GroupBox16.TabStop = False
        Me.GroupBox16.Text = "Modify Base Template To Fit Project (Select Template in Create Sheets Tab)"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.ViewsPerLevelDataGrid, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.ViewsPerProjectDataGrid, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label11, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label6, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(6, 19)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 8.783784!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 91.21622!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(986, 148)
        Me.TableLayoutPanel1.TabIndex = 35
        '
        'ViewsPerLevelDataGrid
        '
        Me.ViewsPerLevelDataGrid.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ViewsPerLevelDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ViewsPerLevelDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ViewsPerLevelName, Me.ViewsPerLevelSubDiscipline, Me.ViewsPerLevelTemplate1, Me.ViewsPerLevelTemplate2, Me.ViewsPerLevelTemplate3, Me.ViewsPerLevelTemplate4, Me.ViewsPerLevelViewType, Me.VeiwsPerLevelSheet})
        Me.ViewsPerLevelDataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.ViewsPerLevelDataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ViewsPerLevelDataGrid.Location = New System.Drawing.Point(3, 16)
        Me.ViewsPerLevelDataGrid.Name = "ViewsPerLevelDataGrid"
        Me.ViewsPerLevelDataGrid.RowHeadersWidth = 25
        Me.ViewsPerLevelDataGrid.Size = New System.Drawing.Size(487, 129)
        Me.ViewsPerLevelDataGrid.TabIndex = 4
        '
        'ViewsPerLevelName
        '
        Me.ViewsPerLevelName.HeaderText = "Name"
        Me.ViewsPerLevelName.Name = "ViewsPerLevelName"
        Me.ViewsPerLevelName.Width = 60
        '
        'ViewsPerLevelSubDiscipline
        '
        Me.ViewsPerLevelSubDiscipline.HeaderText = "SubDiscipline"
        Me.ViewsPerLevelSubDiscipline.Name = "ViewsPerLevelSubDiscipline"
        Me.ViewsPerLevelSubDiscipline.Width = 96
        '
        'ViewsPerLevelTemplate1
        '
        Me.ViewsPerLevelTemplate1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewsPerLevelTemplate1.HeaderText = "Template 1"
        Me.ViewsPerLevelTemplate1.Name = "ViewsPerLevelTemplate1"
        Me.ViewsPerLevelTemplate1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ViewsPerLevelTemplate1.Sorted = True
        Me.ViewsPerLevelTemplate1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ViewsPerLevelTemplate1.Width = 78
        '
        'ViewsPerLevelTemplate2
        '
        Me.ViewsPerLevelTemplate2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewsPerLevelTemplate2.HeaderText = "Template 2"
        Me.ViewsPerLevelTemplate2.Name = "ViewsPerLevelTemplate2"
        Me.ViewsPerLevelTemplate2.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ViewsPerLevelTemplate2.Sorted = True
        Me.ViewsPerLevelTemplate2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ViewsPerLevelTemplate2.Width = 78
        '
        'ViewsPerLevelTemplate3
        '
        Me.ViewsPerLevelTemplate3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewsPerLevelTemplate3.HeaderText = "Template 3"
        Me.ViewsPerLevelTemplate3.Name = "ViewsPerLevelTemplate3"
        Me.ViewsPerLevelTemplate3.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ViewsPerLevelTemplate3.Sorted = True
        Me.ViewsPerLevelTemplate3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ViewsPerLevelTemplate3.Width = 78
        '
        'ViewsPerLevelTemplate4
        '
        Me.ViewsPerLevelTemplate4.HeaderText = "Additional Templates (csv)"
        Me.ViewsPerLevelTemplate4.Name = "ViewsPerLevelTemplate4"
        Me.ViewsPerLevelTemplate4.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ViewsPerLevelTemplate4.Width = 122
        '
        'ViewsPerLevelViewType
        '
        Me.ViewsPerLevelViewType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewsPerLevelViewType.HeaderText = "View Type"
        Me.ViewsPerLevelViewType.Items.AddRange(New Object() {"Plan", "Ceiling", "Drafting", "Area", "Structural"})
        Me.ViewsPerLevelViewType.Name = "ViewsPerLevelViewType"
        Me.ViewsPerLevelViewType.Width = 57
        '
        'VeiwsPerLevelSheet
        '
        Me.VeiwsPerLevelSheet.HeaderText = "Place on Sheet #"
        Me.VeiwsPerLevelSheet.Name = "VeiwsPerLevelSheet"
        Me.VeiwsPerLevelSheet.Width = 96
        '
        'ViewsPerProjectDataGrid
        '
        Me.ViewsPerProjectDataGrid.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ViewsPerProjectDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ViewsPerProjectDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ViewsPerProjectName, Me.ViewsPerProjectSubDiscipline, Me.ViewsPerProjectTemplate1, Me.ViewsPerProjectTemplate2, Me.ViewsPerProjectTemplate3, Me.ViewsPerProjectTemplate4, Me.ViewsPerProjectViewType, Me.VeiwsPerProjectSheet})
        Me.ViewsPerProjectDataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.ViewsPerProjectDataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ViewsPerProjectDataGrid.Location = New System.Drawing.Point(496, 16)
        Me.ViewsPerProjectDataGrid.Name = "ViewsPerProjectDataGrid"
        Me.ViewsPerProjectDataGrid.RowHeadersWidth = 25
        Me.ViewsPerProjectDataGrid.Size = New System.Drawing.Size(487, 129)
        Me.ViewsPerProjectDataGrid.TabIndex = 5
        '
        'ViewsPerProjectName
        '
        Me.ViewsPerProjectName.HeaderText = "Name"
        Me.ViewsPerProjectName.Name = "ViewsPerProjectName"
        Me.ViewsPerProjectName.Width = 60
        '
        'ViewsPerProjectSubDiscipline
        '
        Me.ViewsPerProjectSubDiscipline.HeaderText = "SubDiscipline"
        Me.ViewsPerProjectSubDiscipline.Name = "ViewsPerProjectSubDiscipline"
        Me.ViewsPerProjectSubDiscipline.Width = 96
        '
        'ViewsPerProjectTemplate1
        '
        Me.ViewsPerProjectTemplate1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewsPerProjectTemplate1.HeaderText = "Template 1"
        Me.ViewsPerProjectTemplate1.Name = "ViewsPerProjectTemplate1"
        Me.ViewsPerProjectTemplate1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ViewsPerProjectTemplate1.Sorted = True
        Me.ViewsPerProjectTemplate1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ViewsPerProjectTemplate1.Width = 78
        '
        'ViewsPerProjectTemplate2
        '
        Me.ViewsPerProjectTemplate2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewsPerProjectTemplate2.HeaderText = "Template2"
        Me.ViewsPerProjectTemplate2.Name = "ViewsPerProjectTemplate2"
        Me.ViewsPerProjectTemplate2.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ViewsPerProjectTemplate2.Sorted = True
        Me.ViewsPerProjectTemplate2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ViewsPerProjectTemplate2.Width = 82
        '
        'ViewsPerProjectTemplate3
        '
        Me.ViewsPerProjectTemplate3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewsPerProjectTemplate3.HeaderText = "Template 3"
        Me.ViewsPerProjectTemplate3.Name = "ViewsPerProjectTemplate3"
        Me.ViewsPerProjectTemplate3.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ViewsPerProjectTemplate3.Sorted = True
        Me.ViewsPerProjectTemplate3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ViewsPerProjectTemplate3.Width = 78
        '
        'ViewsPerProjectTemplate4
        '
        Me.ViewsPerProjectTemplate4.HeaderText = "Additional Templates (csv)"
        Me.ViewsPerProjectTemplate4.Name = "ViewsPerProjectTemplate4"
        Me.ViewsPerProjectTemplate4.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ViewsPerProjectTemplate4.Width = 122
        '
        'ViewsPerProjectViewType
        '
        Me.ViewsPerProjectViewType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewsPerProjectViewType.HeaderText = "View Type"
        Me.ViewsPerProjectViewType.Items.AddRange(New Object() {"Plan", "Ceiling", "Drafting", "Area", "Structural"})
        Me.ViewsPerProjectViewType.Name = "ViewsPerProjectViewType"
        Me.ViewsPerProjectViewType.Width = 57
        '
        'VeiwsPerProjectSheet
        '
        Me.VeiwsPerProjectSheet.HeaderText = "Place on Sheet #"
        Me.VeiwsPerProjectSheet.Name = "VeiwsPerProjectSheet"
        Me.VeiwsPerProjectSheet.Width = 96
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(3, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(356, 13)
        Me.Label11.TabIndex = 6
        Me.Label11.Text = "Views per Level ('#' indicates insertion of Level ID as shown in Sheet Tab)"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(496, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(89, 13)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "Views per Project"
        '
        'ReloadViewsTemplateFromExcelButton
        '
        Me.ReloadViewsTemplateFromExcelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ReloadViewsTemplateFromExcelButton.Location = New System.Drawing.Point(718, 173)
        Me.ReloadViewsTemplateFromExcelButton.Name = "ReloadViewsTemplateFromExcelButton"
        Me.ReloadViewsTemplateFromExcelButton.Size = New System.Drawing.Size(116, 23)
        Me.ReloadViewsTemplateFromExcelButton.TabIndex = 33
        Me.ReloadViewsTemplateFromExcelButton.Text = "Reload from Excel"
        Me.ReloadViewsTemplateFromExcelButton.UseVisualStyleBackColor = True
        '
        'ModifyViewsExcelTemplateButton
        '
        Me.ModifyViewsExcelTemplateButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ModifyViewsExcelTemplateButton.Location = New System.Drawing.Point(840, 173)
        Me.ModifyViewsExcelTemplateButton.Name = "ModifyViewsExcelTemplateButton"
        Me.ModifyViewsExcelTemplateButton.Size = New System.Drawing.Size(143, 23)
        Me.ModifyViewsExcelTemplateButton.TabIndex = 34
        Me.ModifyViewsExcelTemplateButton.Text = "Export/Modify In Excel"
        Me.ModifyViewsExcelTemplateButton.UseVisualStyleBackColor = True
        '
        'GroupBoxLinkedViews
        '
        Me.GroupBoxLinkedViews.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBoxLinkedViews.BackColor = System.Drawing.Color.WhiteSmoke
        Me.GroupBoxLinkedViews.Controls.Add(Me.LinkedViewPlansForCreateTabDataGridView)
        Me.GroupBoxLinkedViews.Location = New System.Drawing.Point(20, 240)
        Me.GroupBoxLinkedViews.Name = "GroupBoxLinkedViews"
        Me.GroupBoxLinkedViews.Size = New System.Drawing.Size(412, 331)
        Me.GroupBoxLinkedViews.TabIndex = 43
        Me.GroupBoxLinkedViews.TabStop = False
        Me.GroupBoxLinkedViews.Text = "Linked Model Plan Views for Reference (Select Link in Project Setup Tab)"
        Me.GroupBoxLinkedViews.Visible = False
        '
        'LinkedViewPlansForCreateTabDataGridView
        '
        Me.LinkedViewPlansForCreateTabDataGridView.AllowUserToAddRows = False
        Me.LinkedViewPlansForCreateTabDataGridView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LinkedViewPlansForCreateTabDataGridView.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.LinkedViewPlansForCreateTabDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.LinkedViewPlansForCreateTabDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn7, Me.DataGridViewTextBoxColumn8, Me.DataGridViewTextBoxColumn9})
        Me.LinkedViewPlansForCreateTabDataGridView.Location = New System.Drawing.Point(18, 19)
        Me.LinkedViewPlansForCreateTabDataGridView.Name = "LinkedViewPlansForCreateTabDataGridView"
        Me.LinkedViewPlansForCreateTabDataGridView.RowHeadersVisible = False
        Me.LinkedViewPlansForCreateTabDataGridView.Size = New System.Drawing.Size(388, 297)
        Me.LinkedViewPlansForCreateTabDataGridView.TabIndex = 8
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        Me.DataGridViewTextBoxColumn6.Width = 200
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "Scope Box"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = "Scale"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        Me.DataGridViewTextBoxColumn8.Width = 50
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.HeaderText = "Dependency"
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.ReadOnly = True
        Me.DataGridViewTextBoxColumn9.Width = 200
        '
        'GroupBoxViewsToCreate
        '
        Me.GroupBoxViewsToCreate.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBoxViewsToCreate.BackColor = System.Drawing.Color.AliceBlue
        Me.GroupBoxViewsToCreate.Controls.Add(Me.Label16)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.ManualInputViewsRadioButton)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.ClearViewsToBeCreatedButton)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.LinkViewsListRadioButton)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.EditViewsToCreateInExcelButton)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.ReloadViewsToCreateFromExcelButton)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.ViewsToCreateDataGrid)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.UnitsComboBox)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.YOffsetTextBox)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.XOffsetTextBox)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.LockViewTemplateCheckBox)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.Button9)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.YLabel)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.XLabel)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.PlaceViewOnSheetCheckBox)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.UseTitleOnSheetCheckBox)
        Me.GroupBoxViewsToCreate.Location = New System.Drawing.Point(20, 240)
        Me.GroupBoxViewsToCreate.Name = "GroupBoxViewsToCreate"
        Me.GroupBoxViewsToCreate.Size = New System.Drawing.Size(998, 331)
        Me.GroupBoxViewsToCreate.TabIndex = 42
        Me.GroupBoxViewsToCreate.TabStop = False
        Me.GroupBoxViewsToCreate.Text = "Views To Be Created (Modify Levels in Create Sheets Tab)"
        '
        'Label16
        '
        Me.Label16.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(56, 264)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(485, 13)
        Me.Label16.TabIndex = 19
        Me.Label16.Text = "Note: Views may be place on sheets after creation using Manage Views or the Param" & _
            "eter Transformer"
        '
        'ManualInputViewsRadioButton
        '
        Me.ManualInputViewsRadioButton.AutoSize = True
        Me.ManualInputViewsRadioButton.Location = New System.Drawing.Point(169, 19)
        Me.ManualInputViewsRadioButton.Name = "ManualInputViewsRadioButton"
        Me.ManualInputViewsRadioButton.Size = New System.Drawing.Size(87, 17)
        Me.ManualInputViewsRadioButton.TabIndex = 38
        Me.ManualInputViewsRadioButton.Text = "Manual Input"
        Me.ManualInputViewsRadioButton.UseVisualStyleBackColor = True
        '
        'ClearViewsToBeCreatedButton
        '
        Me.ClearViewsToBeCreatedButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ClearViewsToBeCreatedButton.Location = New System.Drawing.Point(932, 16)
        Me.ClearViewsToBeCreatedButton.Name = "ClearViewsToBeCreatedButton"
        Me.ClearViewsToBeCreatedButton.Size = New System.Drawing.Size(51, 23)
        Me.ClearViewsToBeCreatedButton.TabIndex = 39
        Me.ClearViewsToBeCreatedButton.Text = "Clear"
        Me.ClearViewsToBeCreatedButton.UseVisualStyleBackColor = True
        Me.ClearViewsToBeCreatedButton.Visible = False
        '
        'LinkViewsListRadioButton
        '
        Me.LinkViewsListRadioButton.AutoSize = True
        Me.LinkViewsListRadioButton.Checked = True
        Me.LinkViewsListRadioButton.Location = New System.Drawing.Point(16, 19)
        Me.LinkViewsListRadioButton.Name = "LinkViewsListRadioButton"
        Me.LinkViewsListRadioButton.Size = New System.Drawing.Size(147, 17)
        Me.LinkViewsListRadioButton.TabIndex = 37
        Me.LinkViewsListRadioButton.TabStop = True
        Me.LinkViewsListRadioButton.Text = "Link to Modified Template"
        Me.LinkViewsListRadioButton.UseVisualStyleBackColor = True
        '
        'EditViewsToCreateInExcelButton
        '
        Me.EditViewsToCreateInExcelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EditViewsToCreateInExcelButton.Location = New System.Drawing.Point(905, 194)
        Me.EditViewsToCreateInExcelButton.Name = "EditViewsToCreateInExcelButton"
        Me.EditViewsToCreateInExcelButton.Size = New System.Drawing.Size(78, 23)
        Me.EditViewsToCreateInExcelButton.TabIndex = 40
        Me.EditViewsToCreateInExcelButton.Text = "Edit in Excel"
        Me.EditViewsToCreateInExcelButton.UseVisualStyleBackColor = True
        '
        'ReloadViewsToCreateFromExcelButton
        '
        Me.ReloadViewsToCreateFromExcelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ReloadViewsToCreateFromExcelButton.Location = New System.Drawing.Point(783, 194)
        Me.ReloadViewsToCreateFromExcelButton.Name = "ReloadViewsToCreateFromExcelButton"
        Me.ReloadViewsToCreateFromExcelButton.Size = New System.Drawing.Size(116, 23)
        Me.ReloadViewsToCreateFromExcelButton.TabIndex = 41
        Me.ReloadViewsToCreateFromExcelButton.Text = "Reload from Excel"
        Me.ReloadViewsToCreateFromExcelButton.UseVisualStyleBackColor = True
        '
        'ViewsToCreateDataGrid
        '
        Me.ViewsToCreateDataGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ViewsToCreateDataGrid.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ViewsToCreateDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ViewsToCreateDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ViewsToCreateName, Me.ViewsToCreateLevel, Me.ViewsToCreateSubDiscipline, Me.ViewsToCreateTemplate1, Me.ViewsToCreateTemplate2, Me.ViewsToCreateTemplate3, Me.ViewsToCreateTemplate4, Me.ViewsToCreateViewType, Me.ViewsToCreatePlaceOnSheet})
        Me.ViewsToCreateDataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.ViewsToCreateDataGrid.Location = New System.Drawing.Point(16, 42)
        Me.ViewsToCreateDataGrid.Name = "ViewsToCreateDataGrid"
        Me.ViewsToCreateDataGrid.RowHeadersWidth = 25
        Me.ViewsToCreateDataGrid.Size = New System.Drawing.Size(967, 146)
        Me.ViewsToCreateDataGrid.TabIndex = 35
        '
        'ViewsToCreateName
        '
        Me.ViewsToCreateName.HeaderText = "Name"
        Me.ViewsToCreateName.Name = "ViewsToCreateName"
        Me.ViewsToCreateName.Width = 60
        '
        'ViewsToCreateLevel
        '
        Me.ViewsToCreateLevel.HeaderText = "Level"
        Me.ViewsToCreateLevel.Name = "ViewsToCreateLevel"
        Me.ViewsToCreateLevel.Width = 58
        '
        'ViewsToCreateSubDiscipline
        '
        Me.ViewsToCreateSubDiscipline.HeaderText = "SubDiscipline"
        Me.ViewsToCreateSubDiscipline.Name = "ViewsToCreateSubDiscipline"
        Me.ViewsToCreateSubDiscipline.Width = 96
        '
        'ViewsToCreateTemplate1
        '
        Me.ViewsToCreateTemplate1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewsToCreateTemplate1.HeaderText = "ViewTemplate1"
        Me.ViewsToCreateTemplate1.Name = "ViewsToCreateTemplate1"
        Me.ViewsToCreateTemplate1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ViewsToCreateTemplate1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ViewsToCreateTemplate1.Width = 105
        '
        'ViewsToCreateTemplate2
        '
        Me.ViewsToCreateTemplate2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewsToCreateTemplate2.HeaderText = "ViewTemplate2"
        Me.ViewsToCreateTemplate2.Name = "ViewsToCreateTemplate2"
        Me.ViewsToCreateTemplate2.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ViewsToCreateTemplate2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ViewsToCreateTemplate2.Width = 105
        '
        'ViewsToCreateTemplate3
        '
        Me.ViewsToCreateTemplate3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewsToCreateTemplate3.HeaderText = "ViewTemplate3"
        Me.ViewsToCreateTemplate3.Name = "ViewsToCreateTemplate3"
        Me.ViewsToCreateTemplate3.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ViewsToCreateTemplate3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ViewsToCreateTemplate3.Width = 105
        '
        'ViewsToCreateTemplate4
        '
        Me.ViewsToCreateTemplate4.HeaderText = "Add'l Templates (csv)"
        Me.ViewsToCreateTemplate4.Name = "ViewsToCreateTemplate4"
        Me.ViewsToCreateTemplate4.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ViewsToCreateTemplate4.Width = 122
        '
        'ViewsToCreateViewType
        '
        Me.ViewsToCreateViewType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewsToCreateViewType.HeaderText = "View Type"
        Me.ViewsToCreateViewType.Items.AddRange(New Object() {"Plan", "Ceiling", "Drafting", "Area", "Structural"})
        Me.ViewsToCreateViewType.Name = "ViewsToCreateViewType"
        Me.ViewsToCreateViewType.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ViewsToCreateViewType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ViewsToCreateViewType.Width = 76
        '
        'ViewsToCreatePlaceOnSheet
        '
        Me.ViewsToCreatePlaceOnSheet.HeaderText = "Place On Sheet #"
        Me.ViewsToCreatePlaceOnSheet.Name = "ViewsToCreatePlaceOnSheet"
        Me.ViewsToCreatePlaceOnSheet.Width = 98
        '
        'UnitsComboBox
        '
        Me.UnitsComboBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.UnitsComboBox.FormattingEnabled = True
        Me.UnitsComboBox.Items.AddRange(New Object() {"inches", "mm"})
        Me.UnitsComboBox.Location = New System.Drawing.Point(427, 240)
        Me.UnitsComboBox.Name = "UnitsComboBox"
        Me.UnitsComboBox.Size = New System.Drawing.Size(79, 21)
        Me.UnitsComboBox.TabIndex = 17
        Me.UnitsComboBox.Text = "inches"
        '
        'YOffsetTextBox
        '
        Me.YOffsetTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.YOffsetTextBox.Location = New System.Drawing.Point(389, 241)
        Me.YOffsetTextBox.Name = "YOffsetTextBox"
        Me.YOffsetTextBox.Size = New System.Drawing.Size(32, 20)
        Me.YOffsetTextBox.TabIndex = 15
        Me.YOffsetTextBox.Text = "2.5"
        Me.YOffsetTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'XOffsetTextBox
        '
        Me.XOffsetTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.XOffsetTextBox.Location = New System.Drawing.Point(330, 241)
        Me.XOffsetTextBox.Name = "XOffsetTextBox"
        Me.XOffsetTextBox.Size = New System.Drawing.Size(32, 20)
        Me.XOffsetTextBox.TabIndex = 14
        Me.XOffsetTextBox.Text = "7"
        Me.XOffsetTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'LockViewTemplateCheckBox
        '
        Me.LockViewTemplateCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LockViewTemplateCheckBox.AutoSize = True
        Me.LockViewTemplateCheckBox.Location = New System.Drawing.Point(29, 221)
        Me.LockViewTemplateCheckBox.Name = "LockViewTemplateCheckBox"
        Me.LockViewTemplateCheckBox.Size = New System.Drawing.Size(177, 17)
        Me.LockViewTemplateCheckBox.TabIndex = 8
        Me.LockViewTemplateCheckBox.Text = "Lock View Template #1 to View"
        Me.LockViewTemplateCheckBox.UseVisualStyleBackColor = True
        '
        'Button9
        '
        Me.Button9.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button9.Location = New System.Drawing.Point(59, 280)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(371, 23)
        Me.Button9.TabIndex = 2
        Me.Button9.Text = "Create Views"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'YLabel
        '
        Me.YLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.YLabel.AutoSize = True
        Me.YLabel.Location = New System.Drawing.Point(371, 244)
        Me.YLabel.Name = "YLabel"
        Me.YLabel.Size = New System.Drawing.Size(17, 13)
        Me.YLabel.TabIndex = 13
        Me.YLabel.Text = "Y:"
        '
        'XLabel
        '
        Me.XLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.XLabel.AutoSize = True
        Me.XLabel.Location = New System.Drawing.Point(309, 244)
        Me.XLabel.Name = "XLabel"
        Me.XLabel.Size = New System.Drawing.Size(20, 13)
        Me.XLabel.TabIndex = 12
        Me.XLabel.Text = "-X:"
        '
        'PlaceViewOnSheetCheckBox
        '
        Me.PlaceViewOnSheetCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PlaceViewOnSheetCheckBox.AutoSize = True
        Me.PlaceViewOnSheetCheckBox.Location = New System.Drawing.Point(29, 244)
        Me.PlaceViewOnSheetCheckBox.Name = "PlaceViewOnSheetCheckBox"
        Me.PlaceViewOnSheetCheckBox.Size = New System.Drawing.Size(261, 17)
        Me.PlaceViewOnSheetCheckBox.TabIndex = 5
        Me.PlaceViewOnSheetCheckBox.Text = "Place Views on Sheets: Offset from lower right (ft):"
        Me.PlaceViewOnSheetCheckBox.UseVisualStyleBackColor = True
        '
        'UseTitleOnSheetCheckBox
        '
        Me.UseTitleOnSheetCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.UseTitleOnSheetCheckBox.AutoSize = True
        Me.UseTitleOnSheetCheckBox.Enabled = False
        Me.UseTitleOnSheetCheckBox.Location = New System.Drawing.Point(224, 221)
        Me.UseTitleOnSheetCheckBox.Name = "UseTitleOnSheetCheckBox"
        Me.UseTitleOnSheetCheckBox.Size = New System.Drawing.Size(218, 17)
        Me.UseTitleOnSheetCheckBox.TabIndex = 18
        Me.UseTitleOnSheetCheckBox.Text = "Set 'Title on Sheet' value to Sheet Name"
        Me.UseTitleOnSheetCheckBox.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.LinkedDependentsGroupBox)
        Me.TabPage4.Controls.Add(Me.GroupBox11)
        Me.TabPage4.Controls.Add(Me.GroupBox6)
        Me.TabPage4.Location = New System.Drawing.Point(204, 4)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(1035, 584)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "DEPENDENT VIEWS"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'LinkedDependentsGroupBox
        '
        Me.LinkedDependentsGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.LinkedDependentsGroupBox.BackColor = System.Drawing.Color.WhiteSmoke
        Me.LinkedDependentsGroupBox.Controls.Add(Me.LinkedDependentViewsForReferenceDataGridView)
        Me.LinkedDependentsGroupBox.Location = New System.Drawing.Point(577, 17)
        Me.LinkedDependentsGroupBox.Name = "LinkedDependentsGroupBox"
        Me.LinkedDependentsGroupBox.Size = New System.Drawing.Size(452, 553)
        Me.LinkedDependentsGroupBox.TabIndex = 16
        Me.LinkedDependentsGroupBox.TabStop = False
        Me.LinkedDependentsGroupBox.Text = "Linked Model Plan Views for Reference (Select Link in Project Setup Tab)"
        Me.LinkedDependentsGroupBox.Visible = False
        '
        'LinkedDependentViewsForReferenceDataGridView
        '
        Me.LinkedDependentViewsForReferenceDataGridView.AllowUserToAddRows = False
        Me.LinkedDependentViewsForReferenceDataGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkedDependentViewsForReferenceDataGridView.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.LinkedDependentViewsForReferenceDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.LinkedDependentViewsForReferenceDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.LinkedDepViewName, Me.LinkedDepViewScopeBox, Me.LinkedDepViewScale, Me.LinkedDepViewDependency})
        Me.LinkedDependentViewsForReferenceDataGridView.Location = New System.Drawing.Point(18, 19)
        Me.LinkedDependentViewsForReferenceDataGridView.Name = "LinkedDependentViewsForReferenceDataGridView"
        Me.LinkedDependentViewsForReferenceDataGridView.RowHeadersVisible = False
        Me.LinkedDependentViewsForReferenceDataGridView.Size = New System.Drawing.Size(428, 519)
        Me.LinkedDependentViewsForReferenceDataGridView.TabIndex = 8
        '
        'LinkedDepViewName
        '
        Me.LinkedDepViewName.HeaderText = "Name"
        Me.LinkedDepViewName.Name = "LinkedDepViewName"
        Me.LinkedDepViewName.ReadOnly = True
        Me.LinkedDepViewName.Width = 200
        '
        'LinkedDepViewScopeBox
        '
        Me.LinkedDepViewScopeBox.HeaderText = "Scope Box"
        Me.LinkedDepViewScopeBox.Name = "LinkedDepViewScopeBox"
        Me.LinkedDepViewScopeBox.ReadOnly = True
        '
        'LinkedDepViewScale
        '
        Me.LinkedDepViewScale.HeaderText = "Scale"
        Me.LinkedDepViewScale.Name = "LinkedDepViewScale"
        Me.LinkedDepViewScale.ReadOnly = True
        Me.LinkedDepViewScale.Width = 50
        '
        'LinkedDepViewDependency
        '
        Me.LinkedDepViewDependency.HeaderText = "Dependency"
        Me.LinkedDepViewDependency.Name = "LinkedDepViewDependency"
        Me.LinkedDepViewDependency.ReadOnly = True
        Me.LinkedDepViewDependency.Width = 200
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.RemoveDependentsButton)
        Me.GroupBox11.Controls.Add(Me.SelectParentViewsDataGridView)
        Me.GroupBox11.Location = New System.Drawing.Point(23, 17)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(541, 273)
        Me.GroupBox11.TabIndex = 15
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Select Existing Parent Plan Views from Current Model"
        '
        'RemoveDependentsButton
        '
        Me.RemoveDependentsButton.Location = New System.Drawing.Point(221, 244)
        Me.RemoveDependentsButton.Name = "RemoveDependentsButton"
        Me.RemoveDependentsButton.Size = New System.Drawing.Size(300, 23)
        Me.RemoveDependentsButton.TabIndex = 14
        Me.RemoveDependentsButton.Text = "Remove Existing Dependents from Selected"
        Me.RemoveDependentsButton.UseVisualStyleBackColor = True
        '
        'SelectParentViewsDataGridView
        '
        Me.SelectParentViewsDataGridView.AllowUserToAddRows = False
        Me.SelectParentViewsDataGridView.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.SelectParentViewsDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SelectParentViewsDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ParentViewName, Me.ParentViewScale, Me.ParentViewLevel, Me.ParentViewHasDependents, Me.ParentElemIDColumn})
        Me.SelectParentViewsDataGridView.Location = New System.Drawing.Point(15, 19)
        Me.SelectParentViewsDataGridView.Name = "SelectParentViewsDataGridView"
        Me.SelectParentViewsDataGridView.RowHeadersVisible = False
        Me.SelectParentViewsDataGridView.Size = New System.Drawing.Size(506, 209)
        Me.SelectParentViewsDataGridView.TabIndex = 10
        '
        'ParentViewName
        '
        Me.ParentViewName.HeaderText = "Name"
        Me.ParentViewName.Name = "ParentViewName"
        Me.ParentViewName.ReadOnly = True
        Me.ParentViewName.Width = 200
        '
        'ParentViewScale
        '
        Me.ParentViewScale.HeaderText = "Scale"
        Me.ParentViewScale.Name = "ParentViewScale"
        Me.ParentViewScale.ReadOnly = True
        Me.ParentViewScale.Width = 50
        '
        'ParentViewLevel
        '
        Me.ParentViewLevel.HeaderText = "Level"
        Me.ParentViewLevel.Name = "ParentViewLevel"
        Me.ParentViewLevel.ReadOnly = True
        '
        'ParentViewHasDependents
        '
        Me.ParentViewHasDependents.HeaderText = "Has Dependents?"
        Me.ParentViewHasDependents.Name = "ParentViewHasDependents"
        Me.ParentViewHasDependents.ReadOnly = True
        Me.ParentViewHasDependents.Width = 87
        '
        'ParentElemIDColumn
        '
        Me.ParentElemIDColumn.HeaderText = "ElementID"
        Me.ParentElemIDColumn.Name = "ParentElemIDColumn"
        Me.ParentElemIDColumn.Visible = False
        '
        'GroupBox6
        '
        Me.GroupBox6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox6.BackColor = System.Drawing.Color.AliceBlue
        Me.GroupBox6.Controls.Add(Me.CreateDependentsFromLinkRadioButton)
        Me.GroupBox6.Controls.Add(Me.DepLinkNamingLabel)
        Me.GroupBox6.Controls.Add(Me.DependentNamesDataGridView)
        Me.GroupBox6.Controls.Add(Me.CreateDependentsFromScopeRadioButton)
        Me.GroupBox6.Controls.Add(Me.CreateDependentsFromScopeBoxButton)
        Me.GroupBox6.Controls.Add(Me.DepScopeNamingLabel)
        Me.GroupBox6.Controls.Add(Me.ProjectScopeBoxesCheckedListBox)
        Me.GroupBox6.Controls.Add(Me.SelectScopeBoxLabel)
        Me.GroupBox6.Controls.Add(Me.SelectParentLabel)
        Me.GroupBox6.Location = New System.Drawing.Point(23, 296)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(541, 274)
        Me.GroupBox6.TabIndex = 12
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Create Dependents"
        '
        'CreateDependentsFromLinkRadioButton
        '
        Me.CreateDependentsFromLinkRadioButton.AutoSize = True
        Me.CreateDependentsFromLinkRadioButton.Location = New System.Drawing.Point(229, 16)
        Me.CreateDependentsFromLinkRadioButton.Name = "CreateDependentsFromLinkRadioButton"
        Me.CreateDependentsFromLinkRadioButton.Size = New System.Drawing.Size(210, 17)
        Me.CreateDependentsFromLinkRadioButton.TabIndex = 7
        Me.CreateDependentsFromLinkRadioButton.Text = "To Match Dependents in Linked Model"
        Me.CreateDependentsFromLinkRadioButton.UseVisualStyleBackColor = True
        '
        'DepLinkNamingLabel
        '
        Me.DepLinkNamingLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DepLinkNamingLabel.AutoSize = True
        Me.DepLinkNamingLabel.Location = New System.Drawing.Point(14, 213)
        Me.DepLinkNamingLabel.Name = "DepLinkNamingLabel"
        Me.DepLinkNamingLabel.Size = New System.Drawing.Size(174, 26)
        Me.DepLinkNamingLabel.TabIndex = 8
        Me.DepLinkNamingLabel.Text = "Naming Convention:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "   [Parent Name] - [Name Appendix]"
        Me.DepLinkNamingLabel.Visible = False
        '
        'DependentNamesDataGridView
        '
        Me.DependentNamesDataGridView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DependentNamesDataGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.DependentNamesDataGridView.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.DependentNamesDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DependentNamesDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn2, Me.DependentViewExtentsColumn})
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DependentNamesDataGridView.DefaultCellStyle = DataGridViewCellStyle6
        Me.DependentNamesDataGridView.Location = New System.Drawing.Point(17, 52)
        Me.DependentNamesDataGridView.Name = "DependentNamesDataGridView"
        Me.DependentNamesDataGridView.RowHeadersWidth = 25
        Me.DependentNamesDataGridView.Size = New System.Drawing.Size(504, 153)
        Me.DependentNamesDataGridView.TabIndex = 4
        Me.DependentNamesDataGridView.Visible = False
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Name Appendix"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.Width = 227
        '
        'DependentViewExtentsColumn
        '
        Me.DependentViewExtentsColumn.HeaderText = "View Crop Region"
        Me.DependentViewExtentsColumn.Name = "DependentViewExtentsColumn"
        Me.DependentViewExtentsColumn.ReadOnly = True
        Me.DependentViewExtentsColumn.Width = 250
        '
        'CreateDependentsFromScopeRadioButton
        '
        Me.CreateDependentsFromScopeRadioButton.AutoSize = True
        Me.CreateDependentsFromScopeRadioButton.Checked = True
        Me.CreateDependentsFromScopeRadioButton.Location = New System.Drawing.Point(27, 16)
        Me.CreateDependentsFromScopeRadioButton.Name = "CreateDependentsFromScopeRadioButton"
        Me.CreateDependentsFromScopeRadioButton.Size = New System.Drawing.Size(114, 17)
        Me.CreateDependentsFromScopeRadioButton.TabIndex = 6
        Me.CreateDependentsFromScopeRadioButton.TabStop = True
        Me.CreateDependentsFromScopeRadioButton.Text = "From Scope Boxes"
        Me.CreateDependentsFromScopeRadioButton.UseVisualStyleBackColor = True
        '
        'CreateDependentsFromScopeBoxButton
        '
        Me.CreateDependentsFromScopeBoxButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CreateDependentsFromScopeBoxButton.Location = New System.Drawing.Point(15, 245)
        Me.CreateDependentsFromScopeBoxButton.Name = "CreateDependentsFromScopeBoxButton"
        Me.CreateDependentsFromScopeBoxButton.Size = New System.Drawing.Size(506, 23)
        Me.CreateDependentsFromScopeBoxButton.TabIndex = 5
        Me.CreateDependentsFromScopeBoxButton.Text = "Create for Selected Parent Views"
        Me.CreateDependentsFromScopeBoxButton.UseVisualStyleBackColor = True
        '
        'DepScopeNamingLabel
        '
        Me.DepScopeNamingLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DepScopeNamingLabel.AutoSize = True
        Me.DepScopeNamingLabel.Location = New System.Drawing.Point(14, 213)
        Me.DepScopeNamingLabel.Name = "DepScopeNamingLabel"
        Me.DepScopeNamingLabel.Size = New System.Drawing.Size(182, 26)
        Me.DepScopeNamingLabel.TabIndex = 4
        Me.DepScopeNamingLabel.Text = "Naming Convention:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "   [Parent Name] - [Scope Box Name]"
        '
        'ProjectScopeBoxesCheckedListBox
        '
        Me.ProjectScopeBoxesCheckedListBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ProjectScopeBoxesCheckedListBox.CheckOnClick = True
        Me.ProjectScopeBoxesCheckedListBox.FormattingEnabled = True
        Me.ProjectScopeBoxesCheckedListBox.Location = New System.Drawing.Point(17, 52)
        Me.ProjectScopeBoxesCheckedListBox.Name = "ProjectScopeBoxesCheckedListBox"
        Me.ProjectScopeBoxesCheckedListBox.Size = New System.Drawing.Size(504, 139)
        Me.ProjectScopeBoxesCheckedListBox.Sorted = True
        Me.ProjectScopeBoxesCheckedListBox.TabIndex = 2
        '
        'SelectScopeBoxLabel
        '
        Me.SelectScopeBoxLabel.AutoSize = True
        Me.SelectScopeBoxLabel.Location = New System.Drawing.Point(14, 37)
        Me.SelectScopeBoxLabel.Name = "SelectScopeBoxLabel"
        Me.SelectScopeBoxLabel.Size = New System.Drawing.Size(171, 13)
        Me.SelectScopeBoxLabel.TabIndex = 3
        Me.SelectScopeBoxLabel.Text = "Select Project Scope Boxes Below"
        '
        'SelectParentLabel
        '
        Me.SelectParentLabel.AutoSize = True
        Me.SelectParentLabel.Location = New System.Drawing.Point(14, 37)
        Me.SelectParentLabel.Name = "SelectParentLabel"
        Me.SelectParentLabel.Size = New System.Drawing.Size(214, 13)
        Me.SelectParentLabel.TabIndex = 7
        Me.SelectParentLabel.Text = "Select Parent in Linked View List at Right ->"
        Me.SelectParentLabel.Visible = False
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.Label7)
        Me.TabPage5.Controls.Add(Me.ManageViewsSearchTextBox)
        Me.TabPage5.Controls.Add(Me.GroupBox5)
        Me.TabPage5.Location = New System.Drawing.Point(204, 4)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(1035, 584)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "MANAGE VIEWS AND VIEWPORTS"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(811, 9)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(112, 13)
        Me.Label7.TabIndex = 15
        Me.Label7.Text = "Search in View Name:"
        '
        'ManageViewsSearchTextBox
        '
        Me.ManageViewsSearchTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ManageViewsSearchTextBox.Location = New System.Drawing.Point(929, 6)
        Me.ManageViewsSearchTextBox.Name = "ManageViewsSearchTextBox"
        Me.ManageViewsSearchTextBox.Size = New System.Drawing.Size(100, 20)
        Me.ManageViewsSearchTextBox.TabIndex = 14
        '
        'GroupBox5
        '
        Me.GroupBox5.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox5.Controls.Add(Me.ComputeSelectedButton)
        Me.GroupBox5.Controls.Add(Me.ManageViewportLocationsCheckBox)
        Me.GroupBox5.Controls.Add(Me.ManageviewspasteLabel)
        Me.GroupBox5.Controls.Add(Me.ManageViewsPasteXYButton)
        Me.GroupBox5.Controls.Add(Me.LinkedViewportsDataGridView)
        Me.GroupBox5.Controls.Add(Me.ManageViewsEditInExcelButton)
        Me.GroupBox5.Controls.Add(Me.GroupBox17)
        Me.GroupBox5.Controls.Add(Me.ManageViewsReloadExcelButton)
        Me.GroupBox5.Controls.Add(Me.ManageViewsApplyChangesButton)
        Me.GroupBox5.Controls.Add(Me.GroupBox18)
        Me.GroupBox5.Controls.Add(Me.ManageViewsDiscardButton)
        Me.GroupBox5.Controls.Add(Me.ManageViewsDataGridView)
        Me.GroupBox5.Controls.Add(Me.LinkedViewportsLabel)
        Me.GroupBox5.Location = New System.Drawing.Point(20, 27)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(1009, 551)
        Me.GroupBox5.TabIndex = 13
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Manage Views (Make edits then click 'Apply Changes') [Use the Parameter Transform" & _
            "er for control over additional parameters and properties]"
        '
        'ComputeSelectedButton
        '
        Me.ComputeSelectedButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComputeSelectedButton.Location = New System.Drawing.Point(721, 426)
        Me.ComputeSelectedButton.Name = "ComputeSelectedButton"
        Me.ComputeSelectedButton.Size = New System.Drawing.Size(126, 23)
        Me.ComputeSelectedButton.TabIndex = 50
        Me.ComputeSelectedButton.Text = "Compute Selected"
        Me.ToolTip1.SetToolTip(Me.ComputeSelectedButton, "Compute the viewport locations for only the selected items.")
        Me.ComputeSelectedButton.UseVisualStyleBackColor = True
        '
        'ManageViewportLocationsCheckBox
        '
        Me.ManageViewportLocationsCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ManageViewportLocationsCheckBox.AutoSize = True
        Me.ManageViewportLocationsCheckBox.Location = New System.Drawing.Point(513, 430)
        Me.ManageViewportLocationsCheckBox.Name = "ManageViewportLocationsCheckBox"
        Me.ManageViewportLocationsCheckBox.Size = New System.Drawing.Size(202, 17)
        Me.ManageViewportLocationsCheckBox.TabIndex = 49
        Me.ManageViewportLocationsCheckBox.Text = "Compute Viewport Locations (Slower)"
        Me.ManageViewportLocationsCheckBox.UseVisualStyleBackColor = True
        '
        'ManageviewspasteLabel
        '
        Me.ManageviewspasteLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ManageviewspasteLabel.AutoSize = True
        Me.ManageviewspasteLabel.Location = New System.Drawing.Point(730, 452)
        Me.ManageviewspasteLabel.Name = "ManageviewspasteLabel"
        Me.ManageviewspasteLabel.Size = New System.Drawing.Size(248, 13)
        Me.ManageviewspasteLabel.TabIndex = 47
        Me.ManageviewspasteLabel.Text = "Note: Only applies to views w/ viewports on sheets"
        Me.ManageviewspasteLabel.Visible = False
        '
        'ManageViewsPasteXYButton
        '
        Me.ManageViewsPasteXYButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ManageViewsPasteXYButton.Location = New System.Drawing.Point(721, 426)
        Me.ManageViewsPasteXYButton.Name = "ManageViewsPasteXYButton"
        Me.ManageViewsPasteXYButton.Size = New System.Drawing.Size(270, 23)
        Me.ManageViewsPasteXYButton.TabIndex = 46
        Me.ManageViewsPasteXYButton.Text = "<-- Paste X, Y to Selected Views/Viewports"
        Me.ManageViewsPasteXYButton.UseVisualStyleBackColor = True
        Me.ManageViewsPasteXYButton.Visible = False
        '
        'LinkedViewportsDataGridView
        '
        Me.LinkedViewportsDataGridView.AllowUserToAddRows = False
        Me.LinkedViewportsDataGridView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkedViewportsDataGridView.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.LinkedViewportsDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.LinkedViewportsDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn18, Me.DataGridViewTextBoxColumn19, Me.DataGridViewTextBoxColumn20, Me.DataGridViewTextBoxColumn21, Me.ViewportColumnY})
        Me.LinkedViewportsDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.LinkedViewportsDataGridView.Location = New System.Drawing.Point(721, 32)
        Me.LinkedViewportsDataGridView.MultiSelect = False
        Me.LinkedViewportsDataGridView.Name = "LinkedViewportsDataGridView"
        Me.LinkedViewportsDataGridView.RowHeadersVisible = False
        Me.LinkedViewportsDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.LinkedViewportsDataGridView.Size = New System.Drawing.Size(270, 388)
        Me.LinkedViewportsDataGridView.TabIndex = 45
        Me.LinkedViewportsDataGridView.Visible = False
        '
        'DataGridViewTextBoxColumn18
        '
        Me.DataGridViewTextBoxColumn18.HeaderText = "Sheet Num"
        Me.DataGridViewTextBoxColumn18.Name = "DataGridViewTextBoxColumn18"
        Me.DataGridViewTextBoxColumn18.ReadOnly = True
        Me.DataGridViewTextBoxColumn18.Width = 85
        '
        'DataGridViewTextBoxColumn19
        '
        Me.DataGridViewTextBoxColumn19.HeaderText = "Sheet Name"
        Me.DataGridViewTextBoxColumn19.Name = "DataGridViewTextBoxColumn19"
        Me.DataGridViewTextBoxColumn19.ReadOnly = True
        Me.DataGridViewTextBoxColumn19.Width = 91
        '
        'DataGridViewTextBoxColumn20
        '
        Me.DataGridViewTextBoxColumn20.HeaderText = "View Name"
        Me.DataGridViewTextBoxColumn20.Name = "DataGridViewTextBoxColumn20"
        Me.DataGridViewTextBoxColumn20.ReadOnly = True
        Me.DataGridViewTextBoxColumn20.Width = 86
        '
        'DataGridViewTextBoxColumn21
        '
        Me.DataGridViewTextBoxColumn21.HeaderText = "X"
        Me.DataGridViewTextBoxColumn21.Name = "DataGridViewTextBoxColumn21"
        Me.DataGridViewTextBoxColumn21.ReadOnly = True
        Me.DataGridViewTextBoxColumn21.Width = 39
        '
        'ViewportColumnY
        '
        Me.ViewportColumnY.HeaderText = "Y"
        Me.ViewportColumnY.Name = "ViewportColumnY"
        Me.ViewportColumnY.ReadOnly = True
        Me.ViewportColumnY.Width = 39
        '
        'ManageViewsEditInExcelButton
        '
        Me.ManageViewsEditInExcelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ManageViewsEditInExcelButton.Location = New System.Drawing.Point(137, 426)
        Me.ManageViewsEditInExcelButton.Name = "ManageViewsEditInExcelButton"
        Me.ManageViewsEditInExcelButton.Size = New System.Drawing.Size(78, 23)
        Me.ManageViewsEditInExcelButton.TabIndex = 43
        Me.ManageViewsEditInExcelButton.Text = "Edit in Excel"
        Me.ManageViewsEditInExcelButton.UseVisualStyleBackColor = True
        '
        'GroupBox17
        '
        Me.GroupBox17.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox17.Controls.Add(Me.ManageViewsReplaceButton)
        Me.GroupBox17.Controls.Add(Me.ManageViewsReplaceTextBox)
        Me.GroupBox17.Controls.Add(Me.ManageViewsFindTextBox)
        Me.GroupBox17.Controls.Add(Me.Label19)
        Me.GroupBox17.Controls.Add(Me.Label17)
        Me.GroupBox17.Location = New System.Drawing.Point(519, 472)
        Me.GroupBox17.Name = "GroupBox17"
        Me.GroupBox17.Size = New System.Drawing.Size(292, 73)
        Me.GroupBox17.TabIndex = 40
        Me.GroupBox17.TabStop = False
        Me.GroupBox17.Text = "Find/Replace in Selected View Names"
        '
        'ManageViewsReplaceButton
        '
        Me.ManageViewsReplaceButton.Location = New System.Drawing.Point(205, 40)
        Me.ManageViewsReplaceButton.Name = "ManageViewsReplaceButton"
        Me.ManageViewsReplaceButton.Size = New System.Drawing.Size(75, 23)
        Me.ManageViewsReplaceButton.TabIndex = 4
        Me.ManageViewsReplaceButton.Text = "Replace"
        Me.ToolTip1.SetToolTip(Me.ManageViewsReplaceButton, "Applies changes to list above.  You must use the 'Apply Changes' button to make t" & _
                "he changes to the model.")
        Me.ManageViewsReplaceButton.UseVisualStyleBackColor = True
        '
        'ManageViewsReplaceTextBox
        '
        Me.ManageViewsReplaceTextBox.Location = New System.Drawing.Point(99, 42)
        Me.ManageViewsReplaceTextBox.Name = "ManageViewsReplaceTextBox"
        Me.ManageViewsReplaceTextBox.Size = New System.Drawing.Size(100, 20)
        Me.ManageViewsReplaceTextBox.TabIndex = 3
        '
        'ManageViewsFindTextBox
        '
        Me.ManageViewsFindTextBox.Location = New System.Drawing.Point(99, 17)
        Me.ManageViewsFindTextBox.Name = "ManageViewsFindTextBox"
        Me.ManageViewsFindTextBox.Size = New System.Drawing.Size(100, 20)
        Me.ManageViewsFindTextBox.TabIndex = 2
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(18, 45)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(75, 13)
        Me.Label19.TabIndex = 1
        Me.Label19.Text = "Replace With:"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(18, 20)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(30, 13)
        Me.Label17.TabIndex = 0
        Me.Label17.Text = "Find:"
        '
        'ManageViewsReloadExcelButton
        '
        Me.ManageViewsReloadExcelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ManageViewsReloadExcelButton.Location = New System.Drawing.Point(15, 426)
        Me.ManageViewsReloadExcelButton.Name = "ManageViewsReloadExcelButton"
        Me.ManageViewsReloadExcelButton.Size = New System.Drawing.Size(116, 23)
        Me.ManageViewsReloadExcelButton.TabIndex = 44
        Me.ManageViewsReloadExcelButton.Text = "Reload from Excel"
        Me.ManageViewsReloadExcelButton.UseVisualStyleBackColor = True
        '
        'ManageViewsApplyChangesButton
        '
        Me.ManageViewsApplyChangesButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ManageViewsApplyChangesButton.Location = New System.Drawing.Point(374, 426)
        Me.ManageViewsApplyChangesButton.Name = "ManageViewsApplyChangesButton"
        Me.ManageViewsApplyChangesButton.Size = New System.Drawing.Size(98, 23)
        Me.ManageViewsApplyChangesButton.TabIndex = 42
        Me.ManageViewsApplyChangesButton.Text = "Apply Changes"
        Me.ManageViewsApplyChangesButton.UseVisualStyleBackColor = True
        '
        'GroupBox18
        '
        Me.GroupBox18.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox18.Controls.Add(Me.ResetViewportButton)
        Me.GroupBox18.Controls.Add(Me.ManageViewsDeleteButton)
        Me.GroupBox18.Controls.Add(Me.ManageViewsLockTemplateButton)
        Me.GroupBox18.Controls.Add(Me.ManageViewsApplyTemplateButton)
        Me.GroupBox18.Controls.Add(Me.ManageViewsTagRoomsButton)
        Me.GroupBox18.Controls.Add(Me.ManageViewsDuplicateButton)
        Me.GroupBox18.Location = New System.Drawing.Point(15, 472)
        Me.GroupBox18.Name = "GroupBox18"
        Me.GroupBox18.Size = New System.Drawing.Size(488, 73)
        Me.GroupBox18.TabIndex = 41
        Me.GroupBox18.TabStop = False
        Me.GroupBox18.Text = "For Selected Views:"
        '
        'ResetViewportButton
        '
        Me.ResetViewportButton.Location = New System.Drawing.Point(314, 15)
        Me.ResetViewportButton.Name = "ResetViewportButton"
        Me.ResetViewportButton.Size = New System.Drawing.Size(164, 23)
        Me.ResetViewportButton.TabIndex = 46
        Me.ResetViewportButton.Text = "Reset Viewport Title Position"
        Me.ResetViewportButton.UseVisualStyleBackColor = True
        '
        'ManageViewsDeleteButton
        '
        Me.ManageViewsDeleteButton.Location = New System.Drawing.Point(12, 15)
        Me.ManageViewsDeleteButton.Name = "ManageViewsDeleteButton"
        Me.ManageViewsDeleteButton.Size = New System.Drawing.Size(104, 23)
        Me.ManageViewsDeleteButton.TabIndex = 45
        Me.ManageViewsDeleteButton.Text = "Delete"
        Me.ManageViewsDeleteButton.UseVisualStyleBackColor = True
        '
        'ManageViewsLockTemplateButton
        '
        Me.ManageViewsLockTemplateButton.Location = New System.Drawing.Point(122, 44)
        Me.ManageViewsLockTemplateButton.Name = "ManageViewsLockTemplateButton"
        Me.ManageViewsLockTemplateButton.Size = New System.Drawing.Size(186, 23)
        Me.ManageViewsLockTemplateButton.TabIndex = 44
        Me.ManageViewsLockTemplateButton.Text = "Lock to view template..."
        Me.ManageViewsLockTemplateButton.UseVisualStyleBackColor = True
        '
        'ManageViewsApplyTemplateButton
        '
        Me.ManageViewsApplyTemplateButton.Location = New System.Drawing.Point(122, 15)
        Me.ManageViewsApplyTemplateButton.Name = "ManageViewsApplyTemplateButton"
        Me.ManageViewsApplyTemplateButton.Size = New System.Drawing.Size(186, 23)
        Me.ManageViewsApplyTemplateButton.TabIndex = 43
        Me.ManageViewsApplyTemplateButton.Text = "Apply View Template Settings..."
        Me.ManageViewsApplyTemplateButton.UseVisualStyleBackColor = True
        '
        'ManageViewsTagRoomsButton
        '
        Me.ManageViewsTagRoomsButton.Location = New System.Drawing.Point(12, 44)
        Me.ManageViewsTagRoomsButton.Name = "ManageViewsTagRoomsButton"
        Me.ManageViewsTagRoomsButton.Size = New System.Drawing.Size(104, 23)
        Me.ManageViewsTagRoomsButton.TabIndex = 42
        Me.ManageViewsTagRoomsButton.Text = "Tag All Rooms"
        Me.ManageViewsTagRoomsButton.UseVisualStyleBackColor = True
        '
        'ManageViewsDuplicateButton
        '
        Me.ManageViewsDuplicateButton.Location = New System.Drawing.Point(314, 44)
        Me.ManageViewsDuplicateButton.Name = "ManageViewsDuplicateButton"
        Me.ManageViewsDuplicateButton.Size = New System.Drawing.Size(164, 23)
        Me.ManageViewsDuplicateButton.TabIndex = 41
        Me.ManageViewsDuplicateButton.Text = "Duplicate"
        Me.ManageViewsDuplicateButton.UseVisualStyleBackColor = True
        '
        'ManageViewsDiscardButton
        '
        Me.ManageViewsDiscardButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ManageViewsDiscardButton.Location = New System.Drawing.Point(250, 426)
        Me.ManageViewsDiscardButton.Name = "ManageViewsDiscardButton"
        Me.ManageViewsDiscardButton.Size = New System.Drawing.Size(118, 23)
        Me.ManageViewsDiscardButton.TabIndex = 39
        Me.ManageViewsDiscardButton.Text = "Discard Changes"
        Me.ManageViewsDiscardButton.UseVisualStyleBackColor = True
        '
        'ManageViewsDataGridView
        '
        Me.ManageViewsDataGridView.AllowUserToAddRows = False
        Me.ManageViewsDataGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ManageViewsDataGridView.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ManageViewsDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ManageViewsDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnElementID, Me.DataGridViewTextBoxColumn10, Me.ManageViewsGridSheetNum, Me.ManageViewsGridScopeBox, Me.ScaleColumn1, Me.DataGridViewTextBoxColumn13, Me.DataGridViewTextBoxColumn14, Me.ManageViewsGridPhase, Me.ManageViewsGridPhaseFilter, Me.ManageViewsGridViewportX, Me.ManageViewsGridViewportY, Me.ColumnTitleOnSheet})
        Me.ManageViewsDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.ManageViewsDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.ManageViewsDataGridView.Location = New System.Drawing.Point(15, 19)
        Me.ManageViewsDataGridView.Name = "ManageViewsDataGridView"
        Me.ManageViewsDataGridView.RowHeadersWidth = 25
        Me.ManageViewsDataGridView.Size = New System.Drawing.Size(976, 401)
        Me.ManageViewsDataGridView.TabIndex = 36
        '
        'ColumnElementID
        '
        Me.ColumnElementID.HeaderText = "ElementID"
        Me.ColumnElementID.Name = "ColumnElementID"
        Me.ColumnElementID.ReadOnly = True
        Me.ColumnElementID.Visible = False
        Me.ColumnElementID.Width = 81
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.HeaderText = "View Name"
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.Width = 86
        '
        'ManageViewsGridSheetNum
        '
        Me.ManageViewsGridSheetNum.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ManageViewsGridSheetNum.HeaderText = "Sheet Num"
        Me.ManageViewsGridSheetNum.Name = "ManageViewsGridSheetNum"
        Me.ManageViewsGridSheetNum.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ManageViewsGridSheetNum.Sorted = True
        Me.ManageViewsGridSheetNum.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ManageViewsGridSheetNum.Width = 85
        '
        'ManageViewsGridScopeBox
        '
        Me.ManageViewsGridScopeBox.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ManageViewsGridScopeBox.HeaderText = "Scope Box"
        Me.ManageViewsGridScopeBox.Name = "ManageViewsGridScopeBox"
        Me.ManageViewsGridScopeBox.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ManageViewsGridScopeBox.Sorted = True
        Me.ManageViewsGridScopeBox.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ManageViewsGridScopeBox.Width = 84
        '
        'ScaleColumn1
        '
        Me.ScaleColumn1.HeaderText = "Scale"
        Me.ScaleColumn1.Name = "ScaleColumn1"
        Me.ScaleColumn1.Width = 59
        '
        'DataGridViewTextBoxColumn13
        '
        Me.DataGridViewTextBoxColumn13.HeaderText = "Level"
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.ReadOnly = True
        Me.DataGridViewTextBoxColumn13.Width = 58
        '
        'DataGridViewTextBoxColumn14
        '
        Me.DataGridViewTextBoxColumn14.HeaderText = "View Type"
        Me.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        Me.DataGridViewTextBoxColumn14.ReadOnly = True
        Me.DataGridViewTextBoxColumn14.Width = 82
        '
        'ManageViewsGridPhase
        '
        Me.ManageViewsGridPhase.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ManageViewsGridPhase.HeaderText = "Phase"
        Me.ManageViewsGridPhase.Name = "ManageViewsGridPhase"
        Me.ManageViewsGridPhase.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ManageViewsGridPhase.Sorted = True
        Me.ManageViewsGridPhase.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ManageViewsGridPhase.Width = 62
        '
        'ManageViewsGridPhaseFilter
        '
        Me.ManageViewsGridPhaseFilter.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ManageViewsGridPhaseFilter.HeaderText = "Phase Filter"
        Me.ManageViewsGridPhaseFilter.Name = "ManageViewsGridPhaseFilter"
        Me.ManageViewsGridPhaseFilter.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ManageViewsGridPhaseFilter.Sorted = True
        Me.ManageViewsGridPhaseFilter.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ManageViewsGridPhaseFilter.Width = 87
        '
        'ManageViewsGridViewportX
        '
        Me.ManageViewsGridViewportX.HeaderText = "Viewport X"
        Me.ManageViewsGridViewportX.Name = "ManageViewsGridViewportX"
        Me.ManageViewsGridViewportX.Width = 83
        '
        'ManageViewsGridViewportY
        '
        Me.ManageViewsGridViewportY.HeaderText = "Viewport Y"
        Me.ManageViewsGridViewportY.Name = "ManageViewsGridViewportY"
        Me.ManageViewsGridViewportY.Width = 83
        '
        'ColumnTitleOnSheet
        '
        Me.ColumnTitleOnSheet.HeaderText = "Title On Sheet"
        Me.ColumnTitleOnSheet.Name = "ColumnTitleOnSheet"
        '
        'LinkedViewportsLabel
        '
        Me.LinkedViewportsLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkedViewportsLabel.AutoSize = True
        Me.LinkedViewportsLabel.Location = New System.Drawing.Point(718, 16)
        Me.LinkedViewportsLabel.Name = "LinkedViewportsLabel"
        Me.LinkedViewportsLabel.Size = New System.Drawing.Size(210, 13)
        Me.LinkedViewportsLabel.TabIndex = 48
        Me.LinkedViewportsLabel.Text = "Linked Model Viewport Locations on Sheet"
        Me.LinkedViewportsLabel.Visible = False
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.GroupBox19)
        Me.TabPage6.Location = New System.Drawing.Point(204, 4)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage6.Size = New System.Drawing.Size(1035, 584)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "MANAGE SHEETS"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'GroupBox19
        '
        Me.GroupBox19.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox19.Controls.Add(Me.Label8)
        Me.GroupBox19.Controls.Add(Me.RevisionToManageComboBox)
        Me.GroupBox19.Controls.Add(Me.ManageSheetsEditInExcelButton)
        Me.GroupBox19.Controls.Add(Me.GroupBox20)
        Me.GroupBox19.Controls.Add(Me.ManageSheetsReloadExcelButton)
        Me.GroupBox19.Controls.Add(Me.ManageSheetsApplyChangesButton)
        Me.GroupBox19.Controls.Add(Me.GroupBox21)
        Me.GroupBox19.Controls.Add(Me.ManageSheetsDiscardButton)
        Me.GroupBox19.Controls.Add(Me.ManageSheetsDataGridView)
        Me.GroupBox19.Location = New System.Drawing.Point(20, 11)
        Me.GroupBox19.Name = "GroupBox19"
        Me.GroupBox19.Size = New System.Drawing.Size(1009, 567)
        Me.GroupBox19.TabIndex = 14
        Me.GroupBox19.TabStop = False
        Me.GroupBox19.Text = "Manage Sheets (Make edits then click 'Apply Changes') [Use the Parameter Transfor" & _
            "mer for control over additional parameters and properties]"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(683, 22)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(109, 13)
        Me.Label8.TabIndex = 46
        Me.Label8.Text = "Revision To Manage:"
        Me.Label8.Visible = False
        '
        'RevisionToManageComboBox
        '
        Me.RevisionToManageComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RevisionToManageComboBox.FormattingEnabled = True
        Me.RevisionToManageComboBox.Location = New System.Drawing.Point(798, 19)
        Me.RevisionToManageComboBox.Name = "RevisionToManageComboBox"
        Me.RevisionToManageComboBox.Size = New System.Drawing.Size(193, 21)
        Me.RevisionToManageComboBox.Sorted = True
        Me.RevisionToManageComboBox.TabIndex = 45
        Me.RevisionToManageComboBox.Visible = False
        '
        'ManageSheetsEditInExcelButton
        '
        Me.ManageSheetsEditInExcelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ManageSheetsEditInExcelButton.Location = New System.Drawing.Point(137, 442)
        Me.ManageSheetsEditInExcelButton.Name = "ManageSheetsEditInExcelButton"
        Me.ManageSheetsEditInExcelButton.Size = New System.Drawing.Size(78, 23)
        Me.ManageSheetsEditInExcelButton.TabIndex = 43
        Me.ManageSheetsEditInExcelButton.Text = "Edit in Excel"
        Me.ManageSheetsEditInExcelButton.UseVisualStyleBackColor = True
        Me.ManageSheetsEditInExcelButton.Visible = False
        '
        'GroupBox20
        '
        Me.GroupBox20.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox20.Controls.Add(Me.ManageSheetsReplaceButton)
        Me.GroupBox20.Controls.Add(Me.ManageSheetsReplaceTextBox)
        Me.GroupBox20.Controls.Add(Me.ManageSheetsFindTextBox)
        Me.GroupBox20.Controls.Add(Me.Label24)
        Me.GroupBox20.Controls.Add(Me.Label25)
        Me.GroupBox20.Location = New System.Drawing.Point(395, 488)
        Me.GroupBox20.Name = "GroupBox20"
        Me.GroupBox20.Size = New System.Drawing.Size(292, 73)
        Me.GroupBox20.TabIndex = 40
        Me.GroupBox20.TabStop = False
        Me.GroupBox20.Text = "Find/Replace in Selected Sheet Names"
        '
        'ManageSheetsReplaceButton
        '
        Me.ManageSheetsReplaceButton.Location = New System.Drawing.Point(205, 40)
        Me.ManageSheetsReplaceButton.Name = "ManageSheetsReplaceButton"
        Me.ManageSheetsReplaceButton.Size = New System.Drawing.Size(75, 23)
        Me.ManageSheetsReplaceButton.TabIndex = 4
        Me.ManageSheetsReplaceButton.Text = "Replace"
        Me.ManageSheetsReplaceButton.UseVisualStyleBackColor = True
        '
        'ManageSheetsReplaceTextBox
        '
        Me.ManageSheetsReplaceTextBox.Location = New System.Drawing.Point(99, 42)
        Me.ManageSheetsReplaceTextBox.Name = "ManageSheetsReplaceTextBox"
        Me.ManageSheetsReplaceTextBox.Size = New System.Drawing.Size(100, 20)
        Me.ManageSheetsReplaceTextBox.TabIndex = 3
        '
        'ManageSheetsFindTextBox
        '
        Me.ManageSheetsFindTextBox.Location = New System.Drawing.Point(99, 17)
        Me.ManageSheetsFindTextBox.Name = "ManageSheetsFindTextBox"
        Me.ManageSheetsFindTextBox.Size = New System.Drawing.Size(100, 20)
        Me.ManageSheetsFindTextBox.TabIndex = 2
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(18, 45)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(75, 13)
        Me.Label24.TabIndex = 1
        Me.Label24.Text = "Replace With:"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(18, 20)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(30, 13)
        Me.Label25.TabIndex = 0
        Me.Label25.Text = "Find:"
        '
        'ManageSheetsReloadExcelButton
        '
        Me.ManageSheetsReloadExcelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ManageSheetsReloadExcelButton.Location = New System.Drawing.Point(15, 442)
        Me.ManageSheetsReloadExcelButton.Name = "ManageSheetsReloadExcelButton"
        Me.ManageSheetsReloadExcelButton.Size = New System.Drawing.Size(116, 23)
        Me.ManageSheetsReloadExcelButton.TabIndex = 44
        Me.ManageSheetsReloadExcelButton.Text = "Reload from Excel"
        Me.ManageSheetsReloadExcelButton.UseVisualStyleBackColor = True
        Me.ManageSheetsReloadExcelButton.Visible = False
        '
        'ManageSheetsApplyChangesButton
        '
        Me.ManageSheetsApplyChangesButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ManageSheetsApplyChangesButton.Location = New System.Drawing.Point(893, 442)
        Me.ManageSheetsApplyChangesButton.Name = "ManageSheetsApplyChangesButton"
        Me.ManageSheetsApplyChangesButton.Size = New System.Drawing.Size(98, 23)
        Me.ManageSheetsApplyChangesButton.TabIndex = 42
        Me.ManageSheetsApplyChangesButton.Text = "Apply Changes"
        Me.ManageSheetsApplyChangesButton.UseVisualStyleBackColor = True
        '
        'GroupBox21
        '
        Me.GroupBox21.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox21.Controls.Add(Me.ManageSheetsConvertPlaceholderButton)
        Me.GroupBox21.Controls.Add(Me.ManageSheetsDeleteButton)
        Me.GroupBox21.Controls.Add(Me.Button15)
        Me.GroupBox21.Location = New System.Drawing.Point(15, 488)
        Me.GroupBox21.Name = "GroupBox21"
        Me.GroupBox21.Size = New System.Drawing.Size(364, 73)
        Me.GroupBox21.TabIndex = 41
        Me.GroupBox21.TabStop = False
        Me.GroupBox21.Text = "For Selected Sheets:"
        '
        'ManageSheetsConvertPlaceholderButton
        '
        Me.ManageSheetsConvertPlaceholderButton.Location = New System.Drawing.Point(122, 15)
        Me.ManageSheetsConvertPlaceholderButton.Name = "ManageSheetsConvertPlaceholderButton"
        Me.ManageSheetsConvertPlaceholderButton.Size = New System.Drawing.Size(224, 23)
        Me.ManageSheetsConvertPlaceholderButton.TabIndex = 46
        Me.ManageSheetsConvertPlaceholderButton.Text = "Convert from Placeholder to Real"
        Me.ManageSheetsConvertPlaceholderButton.UseVisualStyleBackColor = True
        '
        'ManageSheetsDeleteButton
        '
        Me.ManageSheetsDeleteButton.Location = New System.Drawing.Point(12, 15)
        Me.ManageSheetsDeleteButton.Name = "ManageSheetsDeleteButton"
        Me.ManageSheetsDeleteButton.Size = New System.Drawing.Size(104, 23)
        Me.ManageSheetsDeleteButton.TabIndex = 45
        Me.ManageSheetsDeleteButton.Text = "Delete"
        Me.ManageSheetsDeleteButton.UseVisualStyleBackColor = True
        '
        'Button15
        '
        Me.Button15.Location = New System.Drawing.Point(12, 44)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(104, 23)
        Me.Button15.TabIndex = 41
        Me.Button15.Text = "Duplicate"
        Me.Button15.UseVisualStyleBackColor = True
        Me.Button15.Visible = False
        '
        'ManageSheetsDiscardButton
        '
        Me.ManageSheetsDiscardButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ManageSheetsDiscardButton.Location = New System.Drawing.Point(769, 442)
        Me.ManageSheetsDiscardButton.Name = "ManageSheetsDiscardButton"
        Me.ManageSheetsDiscardButton.Size = New System.Drawing.Size(118, 23)
        Me.ManageSheetsDiscardButton.TabIndex = 39
        Me.ManageSheetsDiscardButton.Text = "Discard Changes"
        Me.ManageSheetsDiscardButton.UseVisualStyleBackColor = True
        '
        'ManageSheetsDataGridView
        '
        Me.ManageSheetsDataGridView.AllowUserToAddRows = False
        Me.ManageSheetsDataGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ManageSheetsDataGridView.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ManageSheetsDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ManageSheetsDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn27, Me.DataGridViewTextBoxColumn29, Me.DataGridViewTextBoxColumn28, Me.ColumnPlaceholder, Me.AppearsInSheetList})
        Me.ManageSheetsDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.ManageSheetsDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.ManageSheetsDataGridView.Location = New System.Drawing.Point(15, 46)
        Me.ManageSheetsDataGridView.Name = "ManageSheetsDataGridView"
        Me.ManageSheetsDataGridView.RowHeadersWidth = 25
        Me.ManageSheetsDataGridView.Size = New System.Drawing.Size(976, 390)
        Me.ManageSheetsDataGridView.TabIndex = 36
        '
        'DataGridViewTextBoxColumn27
        '
        Me.DataGridViewTextBoxColumn27.HeaderText = "ElementID"
        Me.DataGridViewTextBoxColumn27.Name = "DataGridViewTextBoxColumn27"
        Me.DataGridViewTextBoxColumn27.ReadOnly = True
        Me.DataGridViewTextBoxColumn27.Visible = False
        Me.DataGridViewTextBoxColumn27.Width = 81
        '
        'DataGridViewTextBoxColumn29
        '
        Me.DataGridViewTextBoxColumn29.HeaderText = "Sheet Num"
        Me.DataGridViewTextBoxColumn29.Name = "DataGridViewTextBoxColumn29"
        Me.DataGridViewTextBoxColumn29.Width = 78
        '
        'DataGridViewTextBoxColumn28
        '
        Me.DataGridViewTextBoxColumn28.HeaderText = "Sheet Name"
        Me.DataGridViewTextBoxColumn28.Name = "DataGridViewTextBoxColumn28"
        Me.DataGridViewTextBoxColumn28.Width = 84
        '
        'ColumnPlaceholder
        '
        Me.ColumnPlaceholder.HeaderText = "Is Placeholder"
        Me.ColumnPlaceholder.Name = "ColumnPlaceholder"
        Me.ColumnPlaceholder.ReadOnly = True
        Me.ColumnPlaceholder.Width = 91
        '
        'AppearsInSheetList
        '
        Me.AppearsInSheetList.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.AppearsInSheetList.HeaderText = "Appears In Sheet List"
        Me.AppearsInSheetList.Items.AddRange(New Object() {"True", "False"})
        Me.AppearsInSheetList.Name = "AppearsInSheetList"
        Me.AppearsInSheetList.Width = 88
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 7000
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.ReshowDelay = 100
        Me.ToolTip1.Tag = ""
        '
        'ProgressBottomLabel
        '
        Me.ProgressBottomLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ProgressBottomLabel.AutoSize = True
        Me.ProgressBottomLabel.Location = New System.Drawing.Point(213, 607)
        Me.ProgressBottomLabel.Name = "ProgressBottomLabel"
        Me.ProgressBottomLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ProgressBottomLabel.Size = New System.Drawing.Size(42, 13)
        Me.ProgressBottomLabel.TabIndex = 1
        Me.ProgressBottomLabel.Text = "   Idle..."
        Me.ProgressBottomLabel.Visible = False
        '
        'ProgressBarBottom
        '
        Me.ProgressBarBottom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBarBottom.Location = New System.Drawing.Point(359, 607)
        Me.ProgressBarBottom.Name = "ProgressBarBottom"
        Me.ProgressBarBottom.Size = New System.Drawing.Size(896, 13)
        Me.ProgressBarBottom.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBarBottom.TabIndex = 2
        Me.ProgressBarBottom.Visible = False
        '
        'WatchVideoButton
        '
        Me.WatchVideoButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WatchVideoButton.FlatAppearance.BorderSize = 3
        Me.WatchVideoButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.WatchVideoButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WatchVideoButton.ForeColor = System.Drawing.Color.Blue
        Me.WatchVideoButton.Location = New System.Drawing.Point(715, 9)
        Me.WatchVideoButton.Name = "WatchVideoButton"
        Me.WatchVideoButton.Size = New System.Drawing.Size(162, 27)
        Me.WatchVideoButton.TabIndex = 65
        Me.WatchVideoButton.Text = "WATCH DEMO VIDEO"
        Me.WatchVideoButton.UseVisualStyleBackColor = True
        Me.WatchVideoButton.Visible = False
        '
        'ViewUserGuideButton
        '
        Me.ViewUserGuideButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ViewUserGuideButton.FlatAppearance.BorderSize = 3
        Me.ViewUserGuideButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewUserGuideButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ViewUserGuideButton.ForeColor = System.Drawing.Color.Blue
        Me.ViewUserGuideButton.Location = New System.Drawing.Point(883, 9)
        Me.ViewUserGuideButton.Name = "ViewUserGuideButton"
        Me.ViewUserGuideButton.Size = New System.Drawing.Size(146, 27)
        Me.ViewUserGuideButton.TabIndex = 64
        Me.ViewUserGuideButton.Text = "VIEW USER GUIDE"
        Me.ViewUserGuideButton.UseVisualStyleBackColor = True
        Me.ViewUserGuideButton.Visible = False
        '
        'ProjectSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1267, 627)
        Me.Controls.Add(Me.ProgressBarBottom)
        Me.Controls.Add(Me.ProgressBottomLabel)
        Me.Controls.Add(Me.TabControl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(1283, 656)
        Me.Name = "ProjectSetup"
        Me.Text = "Project Setup"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        CType(Me.UnplacedRoomsDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.ScopeBoxDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.GroupBox14.ResumeLayout(False)
        Me.GroupBox14.PerformLayout()
        Me.LevelMapperGroupBox.ResumeLayout(False)
        Me.LevelMapperGroupBox.PerformLayout()
        CType(Me.LevelDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LinkedSheetsGroupBox.ResumeLayout(False)
        CType(Me.LinkedModelSheetsDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        CType(Me.SheetsToCreateDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SheetsPerProjectGroupBox.ResumeLayout(False)
        Me.SheetsPerProjectGroupBox.PerformLayout()
        CType(Me.SheetsPerLevelDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SheetsPerProjectDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.GroupBox16.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.ViewsPerLevelDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ViewsPerProjectDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxLinkedViews.ResumeLayout(False)
        CType(Me.LinkedViewPlansForCreateTabDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxViewsToCreate.ResumeLayout(False)
        Me.GroupBoxViewsToCreate.PerformLayout()
        CType(Me.ViewsToCreateDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage4.ResumeLayout(False)
        Me.LinkedDependentsGroupBox.ResumeLayout(False)
        CType(Me.LinkedDependentViewsForReferenceDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox11.ResumeLayout(False)
        CType(Me.SelectParentViewsDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        CType(Me.DependentNamesDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        CType(Me.LinkedViewportsDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox17.ResumeLayout(False)
        Me.GroupBox17.PerformLayout()
        Me.GroupBox18.ResumeLayout(False)
        CType(Me.ManageViewsDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage6.ResumeLayout(False)
        Me.GroupBox19.ResumeLayout(False)
        Me.GroupBox19.PerformLayout()
        Me.GroupBox20.ResumeLayout(False)
        Me.GroupBox20.PerformLayout()
        Me.GroupBox21.ResumeLayout(False)
        CType(Me.ManageSheetsDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
