Imports System.Windows.Forms
Imports System.Collections
Imports System.ComponentModel

Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Creation

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PSched2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Container whose members Dispose releases together. It may stay Nothing, which Dispose checks
    ''' before calling into it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control is declared WithEvents, so any method with a Handles clause naming the field
    ''' stays wired when the field is given a new instance: VB detaches the handlers from the old
    ''' object and attaches them to the new one. Friend makes these fields reachable from any code
    ''' in the same assembly, not only from this form.
    ''' </summary>
    Friend WithEvents FormSkin1 As Skinner.FormSkin
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents SelectedParamsDataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents SPListDataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents RemoveFromListButton As System.Windows.Forms.Button
    Friend WithEvents AddToListButton As System.Windows.Forms.Button
    Friend WithEvents NewParamButton As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SPListSearchBox As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents SPFileRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents CurrentDocumentRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ScheduleTemplatesRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents SPBrowseButton As System.Windows.Forms.Button
    Friend WithEvents SPFilePathBox As System.Windows.Forms.ComboBox
    Friend WithEvents ScheduleTypeListBox As System.Windows.Forms.ListBox
    Friend WithEvents ScheduleTypeLabel As System.Windows.Forms.Label
    Friend WithEvents ClearSelectedSPListBox As System.Windows.Forms.Button
    Friend WithEvents ApplySelectedParametersButton As System.Windows.Forms.Button
    Friend WithEvents ExportToFileButton As System.Windows.Forms.Button
    Friend WithEvents DeleteFromSourceButton As System.Windows.Forms.Button
    Friend WithEvents IndividualCategorySelectionCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents TemplateBrowseButton As System.Windows.Forms.Button
    Friend WithEvents CurrentTemplateFileBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents SaveTemplateButton As System.Windows.Forms.Button
    Friend WithEvents WaitLabel As System.Windows.Forms.Label
    Friend WithEvents CreateBackupButton As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ViewUserGuideButton As System.Windows.Forms.Button
    Friend WithEvents ProcessFolderOfFamiliesButton As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents AddToSelectedElementsButton As System.Windows.Forms.Button
    Friend WithEvents ProjectGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ListBoxSchedules As System.Windows.Forms.ListBox
    Friend WithEvents ProjectParamsRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ScheduledParamsRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents SelectedElemsRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents DontSetFormulasCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SetScheduledElementsButton As System.Windows.Forms.Button
    Friend WithEvents SetSelectedFamiliesButton As System.Windows.Forms.Button
    Friend WithEvents SelectedFamiliesListBox As System.Windows.Forms.ListBox
    Friend WithEvents NoFoundParametersLabel As System.Windows.Forms.Label
    Friend WithEvents ExtractValuesCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ExtractFormulasCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ProjectOptionsLabel As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents ProjectReviewParamenterDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents ProjectReviewScheduledParametersListBox As System.Windows.Forms.ListBox
    Friend WithEvents ProjectReviewFamiliesListBox As System.Windows.Forms.ListBox
    Friend WithEvents ProjectReviewSchedulesListbox As System.Windows.Forms.ListBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' A combo box column accepts only values found in its Items or DataSource. A cell holding any
    ''' other value makes the grid raise its DataError event when the cell is formatted or painted,
    ''' so values written into cells of these columns must match the column's list exactly.
    ''' </summary>
    Friend WithEvents DataGridViewComboBoxColumn1 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Family As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewComboBoxColumn2 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewComboBoxColumn3 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents MissingGrid_ParamToReplace As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents DataGridViewComboBoxColumn5 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents RemoveParamFromMissingListButton As System.Windows.Forms.Button
    Friend WithEvents FixMissingParametersButton As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgressCancelButton As System.Windows.Forms.Button
    Friend WithEvents NoMissingLabel As System.Windows.Forms.Label
    Friend WithEvents FoundMissingLabel As System.Windows.Forms.Label
    Friend WithEvents WatchVideoButton As System.Windows.Forms.Button
    Friend WithEvents RenameButton As System.Windows.Forms.Button
    Friend WithEvents SelectedParamsShowDetailsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SPListName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SPListDataType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SPListGUID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SPListValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SPListFormula As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ShowDetailsSPListCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents ParamName As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' ParamInstanceType, ParamGroupUnder, ParamVisible, ParamParamToReplace and
    ''' ParamMapToElecConnector are combo columns and keep the same rule: a value outside the
    ''' column's list triggers DataError, not a silent blank.
    ''' </summary>
    Friend WithEvents ParamInstanceType As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ParamGroupUnder As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ParamDataType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ParamSource As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ParamSPGroupName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ParamGUID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ParamVisible As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ParamParamToReplace As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ParamMapToElecConnector As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Data As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Formula As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' DataGridView.SelectedCells builds a new collection each time it is read. A stored collection
    ''' keeps the cells chosen at that moment and does not follow later selection changes. Its cells
    ''' can also outlive their rows if those rows are removed afterwards.
    ''' </summary>
    Private selected As DataGridViewSelectedCellCollection
    ''' <summary>
    ''' ExternalCommandData.Application yields a UIApplication. Its ActiveUIDocument yields a
    ''' UIDocument, and UIDocument.Document is the database that element queries and transactions
    ''' run against. These fields hold the links of that chain, and each one is Nothing until
    ''' assigned.
    ''' </summary>
    Private revit As Autodesk.Revit.UI.ExternalCommandData
    Private MyApp As Autodesk.Revit.UI.UIApplication
    Private MyUIDoc As Autodesk.Revit.UI.UIDocument
    Private MyDoc As Autodesk.Revit.DB.Document
    ''' <summary>
    ''' A DocumentSet and an ElementSet are Revit API collections. They are enumerated with For
    ''' Each, and their Size and IsEmpty properties report their contents.
    ''' </summary>
    Private docs As Autodesk.Revit.DB.DocumentSet
    Private SelectedElements As Autodesk.Revit.DB.ElementSet
    ''' <summary>
    ''' Plain string paths, Nothing until assigned. Concatenating Nothing into a path yields only
    ''' the other part, so an unset folder silently becomes a relative path.
    ''' </summary>
    Private MyDocsPath As String
    Private RFToolsFilesPath As String
    Private MyTemplatesFilePath As String
    Private LastReadTemplateFile As String
    ''' <summary>
    ''' These fields are Excel interop COM references. The Excel process behind the Application
    ''' object keeps running until Quit is called and the references are released. Dispose below
    ''' releases only components, so it does not free these fields.
    ''' </summary>
    Private mExcelApplication As Microsoft.Office.Interop.Excel.Application
    Private mExcelWorkbook As Microsoft.Office.Interop.Excel.Workbook
    Private mExcelWorksheet As Microsoft.Office.Interop.Excel.Worksheet

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base Dispose run even if components.Dispose throws. The window
        ' handle and child controls owned by the Form base are then still released.
        Try
            ' disposing is False when the call comes from the finalizer. In that case other
            ' managed objects may already be finalized, so the container is touched only on an
            ' explicit Dispose and only when it exists.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Control.Dispose also disposes the controls in the form's Controls collection. This
            ' covers the WithEvents controls above that were added to it, even though they are not
            ' members of components.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
