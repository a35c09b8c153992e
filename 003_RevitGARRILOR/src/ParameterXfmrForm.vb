#Region "Imports"

Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.Attributes
Imports System.Windows.Forms
Imports System.Threading.Thread
Imports System.IO
Imports System.Text.RegularExpressions

#End Region

''' <summary>
''' A dialog to allow you to modify the values of parameters assigned to objects in Revit.
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Journaling(Autodesk.Revit.Attributes.JournalingMode.UsingCommandData)> _
Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure MyBase.Dispose still runs, releasing the window handle and
        ' the child controls, even when disposing the component container throws.
        Try
            ' disposing is True only when Dispose is called explicitly, for example through Close
            ' on a modeless form. When it is False the call comes from finalization, where other
            ' managed objects may already be finalized, so the container is left alone. components
            ' stays Nothing if nothing was ever assigned to it, hence the null check.
            If disposing AndAlso components IsNot Nothing Then
                ' Disposing the container disposes every component it holds in turn, so anything
                ' registered with it needs no separate cleanup in this method.
                components.Dispose()
            End If
        Finally
            ' The base Form cleanup runs after the container is released, so components in the
            ' container are gone before the controls and handle are torn down.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Every control field here is Friend WithEvents. Handles clauses elsewhere in this partial
    ''' class therefore bind to whatever object the field currently holds. Assigning a new object to
    ''' a field detaches those handlers from the old one and attaches them to the new one. Each
    ''' field is Nothing until something assigns it.
    ''' </summary>
    Friend WithEvents FormSkin1 As Skinner.FormSkin
    ''' <summary>
    ''' Windows Forms makes radio buttons mutually exclusive only among siblings in the same parent
    ''' container. Which of these buttons clear one another therefore depends on the group box or
    ''' tab page each is placed in, not on the order of these declarations.
    ''' </summary>
    Friend WithEvents RadioButton_selecteditemsonly As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_sequential As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_value As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_contains As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_byname As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_entireproject As System.Windows.Forms.RadioButton
    Friend WithEvents button_runvaluechanger As System.Windows.Forms.Button
    Friend WithEvents ItemListBox As System.Windows.Forms.ListBox
    ''' <summary>
    ''' A GroupBox is a container, so setting its Enabled or Visible to False also disables or hides
    ''' every control inside it without touching their own properties.
    ''' </summary>
    Friend WithEvents ItemTypeGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ParameterGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ValueGroup As System.Windows.Forms.GroupBox
    Friend WithEvents SelectionGroup As System.Windows.Forms.GroupBox
    Friend WithEvents SequenceGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ParameterLocationGroup As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton_TypeOrInstance As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_TypeOnly As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_InstanceOnly As System.Windows.Forms.RadioButton
    Friend WithEvents Label_StartAt As System.Windows.Forms.Label
    Friend WithEvents Label_truefalse As System.Windows.Forms.Label
    Friend WithEvents Label_listbox As System.Windows.Forms.Label
    Friend WithEvents CheckBox_useparamasprefix As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_Prefix As System.Windows.Forms.CheckBox
    Friend WithEvents Label_digits As System.Windows.Forms.Label
    Friend WithEvents Label_Maintain As System.Windows.Forms.Label
    Friend WithEvents CheckBox_ForceZeros As System.Windows.Forms.CheckBox
    Friend WithEvents FilterSelectionButton As System.Windows.Forms.Button
    Friend WithEvents ContainsLabel As System.Windows.Forms.Label
    Friend WithEvents Label_truefalse2 As System.Windows.Forms.Label
    Friend WithEvents OtherRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ParamStatsButton As System.Windows.Forms.Button
    Friend WithEvents CheckBox_FindReplace As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Although their names start with textbox, these seven fields are ComboBox controls. Each one
    ''' accepts typed text through its Text property and can also offer a drop-down list of items.
    ''' </summary>
    Friend WithEvents textbox_byname As System.Windows.Forms.ComboBox
    Friend WithEvents textbox_value As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox_replace As System.Windows.Forms.ComboBox
    Friend WithEvents textbox_useparamasprefix As System.Windows.Forms.ComboBox
    Friend WithEvents textbox_prefix As System.Windows.Forms.ComboBox
    Friend WithEvents textbox_startat As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox_digits As System.Windows.Forms.ComboBox
    Friend WithEvents CategoryListBox As System.Windows.Forms.ListBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents RegisterButton As System.Windows.Forms.Button
    Friend WithEvents TextBoxCategoryFilter As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents DisciplineComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ItemizeTypesCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents RegLabel As System.Windows.Forms.Label
    Friend WithEvents FilterByParamComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents FilterByValueTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FilterByParamGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents FilterByCompareTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents FilterByEitherRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents FilterByTypeRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents FilterByInstanceRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents FilterWholeSelectionButton As System.Windows.Forms.Button
    ''' <summary>
    ''' The tab control has four page fields declared beside it. Controls placed on a page that is
    ''' not showing still exist and keep their values, so code can read them whichever tab is
    ''' active.
    ''' </summary>
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents EditExistingButton As System.Windows.Forms.Button
    Friend WithEvents MoveUpButton As System.Windows.Forms.Button
    Friend WithEvents MoveDownButton As System.Windows.Forms.Button
    Friend WithEvents RemoveFromListButton As System.Windows.Forms.Button
    Friend WithEvents AddToListButton As System.Windows.Forms.Button
    ''' <summary>
    ''' A ListBox keeps items in the order they were inserted unless Sorted is True. Reordering
    ''' therefore means removing an item and inserting it at a new index, which shifts the indices
    ''' of the items between the two positions.
    ''' </summary>
    Friend WithEvents ListBoxParamsToExport As System.Windows.Forms.ListBox
    Friend WithEvents ListBoxParams As System.Windows.Forms.ListBox
    Friend WithEvents ListBoxSchedules As System.Windows.Forms.ListBox
    Friend WithEvents RadioButtonSelectedParams As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonScheduledParams As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonExistingTemplate As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' A ProgressBar accepts a Value only between its Minimum and Maximum; a value outside that
    ''' range raises ArgumentOutOfRangeException. Any count shown here must be clamped to those
    ''' bounds or have them set first.
    ''' </summary>
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents ExportToExcelButton As System.Windows.Forms.Button
    Friend WithEvents WriteParamFromXLButton As System.Windows.Forms.Button
    Friend WithEvents ImportLabel As System.Windows.Forms.Label
    Friend WithEvents ExportLabel As System.Windows.Forms.Label
    Friend WithEvents PresetsComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents PresetsRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ClearCategoriesButton As System.Windows.Forms.Button
    Friend WithEvents RemoveCategoryFromListButton As System.Windows.Forms.Button
    Friend WithEvents AddCategoryToListButton As System.Windows.Forms.Button
    Friend WithEvents CategoriesToUseListBox As System.Windows.Forms.ListBox
    Friend WithEvents ClearParamToUseButton As System.Windows.Forms.Button
    Friend WithEvents DeleteElementsButton As System.Windows.Forms.Button
    Friend WithEvents EnableParamCreateCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ExcelCancelButton As System.Windows.Forms.Button
    Friend WithEvents FinishedLabel As System.Windows.Forms.Label
    Friend WithEvents ItemCountLabel As System.Windows.Forms.Label
    Friend WithEvents EnableDataValidationCheckbox As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ImportDataNotInFilterCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents ListOfRevisedSheetsButton As System.Windows.Forms.Button
    ''' <summary>
    ''' A single ToolTip component can supply tips for any number of controls through SetToolTip,
    ''' keyed by control. One instance is therefore enough for the whole form.
    ''' </summary>
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents AdditionalToolsCancelButton As System.Windows.Forms.Button
    ''' <summary>
    ''' This is a second progress bar with the same Minimum and Maximum range rule as ProgressBar1.
    ''' Each bar is updated independently of the other.
    ''' </summary>
    Friend WithEvents AdditionalToolsProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents AdditionalProgressLabel As System.Windows.Forms.Label
    Friend WithEvents TemplateBrowseButton As System.Windows.Forms.Button
    Friend WithEvents TemplatePathTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RadioButtonExistingFile As System.Windows.Forms.RadioButton
    Friend WithEvents IncludeLinkedFilesCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents RadioButton_CurrentView As System.Windows.Forms.RadioButton
    Friend WithEvents ViewUserGuideButton As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    ''' <summary>
    ''' This is a plain TextBox rather than a numeric control. A count read from it arrives as free
    ''' text and must be parsed and range-checked before it can be used as an Integer; empty or
    ''' non-numeric input will not parse.
    ''' </summary>
    Friend WithEvents ParallelProcessesCountTextBox As System.Windows.Forms.TextBox
    Friend WithEvents UseScheduledElementsButton As System.Windows.Forms.Button
    Friend WithEvents ExportOneInstancePerTypeCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SearchLabel As System.Windows.Forms.Label
    Friend WithEvents ParamListSearchTextBox As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents PurgeButton As System.Windows.Forms.Button
    ''' <summary>
    ''' In a CheckedListBox, checking an item is separate from selecting it. The items to act on are
    ''' found through CheckedItems or CheckedIndices, and SetItemChecked changes the check state for
    ''' a given index.
    ''' </summary>
    Friend WithEvents PurgeItemsListBox As System.Windows.Forms.CheckedListBox
    Friend WithEvents SelectNoneButton As System.Windows.Forms.Button
    Friend WithEvents SelectAllButton As System.Windows.Forms.Button
    Friend WithEvents UseProjectPathCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SaveAsPresetButton As System.Windows.Forms.Button
    Friend WithEvents ManagePresetsButton As System.Windows.Forms.Button

#Region "Commands"

#Region "Common"

    ''' <summary>
    ''' Currently displayed progress.
    ''' </summary>
    Private ProgCurrent As Integer

    ''' <summary>
    ''' A helper counter to know where to insert logging text.
    ''' </summary>
    Private InsertIndex As Integer

    ''' <summary>
    ''' Keeps track of whether or not the threads have finished running.
    '''     Prevents calling them more than once.
    ''' </summary>
    Private CompletedAllThreads As Boolean

    ''' <summary>
    ''' Keeps track of the current element in the loops for debugging.
    ''' </summary>
    Private currentElement As Element

    ''' <summary>
    ''' Marks what Version this is
    ''' </summary>
    Private Const Version As Integer = 2014

    ''' <summary>
    ''' Holds the number for the Version as an integer digit.
    ''' </summary>
    Private Const Yearnum As Integer = 14

#End Region

#End Region

#Region "Class variables"

    ''' <summary>
    ''' The command data.
    ''' </summary>
    Private RevitData As ExternalCommandData

    ''' <summary>
    ''' Holds all elements fed into this task.
    ''' </summary>
    Private AllElements As ElementSet

    ''' <summary>
    ''' The number of processes to use.
    ''' </summary>
    Private NumberOfThreadsToUse As Integer

#Region "Background worker"
    ''' <summary>
    ''' Holds the collected data to be transferred between families.
    ''' </summary>
    Private MyTransferArray(,) As Object

    ''' <summary>
    ''' Stores whether the operation was cancelled or not.
    ''' </summary>
    Private HasCancelled As Boolean


#End Region
#End Region

    'Declare Structures
#Region "Structures"

    ''' <summary>
    ''' String fields start as Nothing rather than an empty string. Code that concatenates or
    ''' compares this value before assigning it sees Nothing.
    ''' </summary>
    Private CentralFolder As String
    ''' <summary>
    ''' Like CentralFolder, this starts as Nothing until assigned. String methods called on it
    ''' before assignment throw NullReferenceException.
    ''' </summary>
    Private MyFilePath As String
#End Region

    ''' <summary>
    ''' Used to hold a list of all parameters from the Excel template file.  Only for extracting excel and back to excel.
    ''' </summary>
    Private AllParametersFromExcel() As XLParameterInfo

    ''' <summary>
    ''' Used to hold a string indicating the first parameter's name to match against.
    ''' </summary>
    Private ParameterNameToMatch1 As String

    ''' <summary>
    ''' Used to hold a string indicating a second parameter's name to match against.
    ''' </summary>
    Private ParameterNameToMatch2 As String

    ''' <summary>
    ''' Holds an ordered list of parameter names to be written, in order.
    ''' </summary>
    Private ParameterNamesToWrite() As String

    ''' <summary>
    ''' The instance of Revit.
    ''' </summary>
    Private MyApp As UIApplication

    ''' <summary>
    ''' The project document.
    ''' </summary>
    Private MyDoc As Document

    ''' <summary>
    ''' This reference has the form's own type, so one instance can hold a reference to another
    ''' instance of the same dialog. It stays Nothing until assigned.
    ''' </summary>
    Private CallingForm As ParameterXfmrForm

    ''' <summary>
    ''' Holds the Excel application.
    ''' </summary>
    Private mExcelApplication As Microsoft.Office.Interop.Excel.Application

    ''' <summary>
    ''' Holds the Excel workbook.
    ''' </summary>
    Private mExcelWorkbook As Microsoft.Office.Interop.Excel.Workbook

    ''' <summary>
    ''' Holds the Excel worksheet
    ''' </summary>
    Private mExcelWorksheet As Microsoft.Office.Interop.Excel.Worksheet

    ''' <summary>
    ''' Holds an ordered list of strings representing parameters to be used.
    ''' </summary>
    Private ListOfParamsForUse() As String

    ''' <summary>
    ''' Holds the list of geometry to export
    ''' </summary>
    Private GeometryExportList As List(Of String)

    ''' <summary>
    ''' Holds the text property value
    ''' </summary>
    Private TextPropertyVariable As String

    ''' <summary>
    ''' Holds the list of visible sheets.
    ''' </summary>
    Private GlobalSheetElementResult As ICollection(Of Element)

    ''' <summary>
    ''' This is a plain Integer field. When it is read and incremented from more than one thread,
    ''' those updates must be serialized, for example through Interlocked.Increment or a SyncLock,
    ''' or increments can be lost.
    ''' </summary>
    Private _completedCount As Integer

    ''' <summary>
    ''' Uses the SetForegroundWindow API call to change the window focus.
    ''' </summary>
    ''' <param name="hWnd"></param>
    ''' <returns></returns>
    Public Declare Function SetForegroundWindow Lib "user32" Alias "SetForegroundWindow" (ByVal hWnd As Long) As Long

    ''' <summary>
    ''' This second Declare shares its name with the Long version above. VB picks the overload from
    ''' the argument type, so an IntPtr handle such as Control.Handle binds here without conversion.
    ''' The native call returns nonzero when the window was brought to the foreground and zero
    ''' otherwise.
    ''' </summary>
    Public Declare Function SetForegroundWindow Lib "user32" Alias "SetForegroundWindow" (ByVal hwnd As IntPtr) As Long

End Class
