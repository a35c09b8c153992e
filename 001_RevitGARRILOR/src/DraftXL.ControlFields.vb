<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class DraftXL
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control is declared WithEvents, so methods elsewhere in the class can bind to its
    ''' events with Handles clauses. Assigning a new object to one of these fields moves those
    ''' handlers from the old object to the new one.
    ''' </summary>
    Friend WithEvents ProcessFileButton As System.Windows.Forms.Button
    Friend WithEvents ExcelFileNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SelectFileButton As System.Windows.Forms.Button
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents SaveAsRevitViewCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents RevitViewNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ProgressLabel As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TopLeftCellTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Listbox1Label As System.Windows.Forms.Label
    Friend WithEvents LineAsButton As System.Windows.Forms.Button
    Friend WithEvents SaveAsDXFCheckbox As System.Windows.Forms.CheckBox
    Friend WithEvents BottomRightLabel As System.Windows.Forms.Label
    Friend WithEvents TopLeftLabel As System.Windows.Forms.Label
    Friend WithEvents SpecifyRangeRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents NamedRangeRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents BottomRightCellTextbox As System.Windows.Forms.TextBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents SelectAllButton As System.Windows.Forms.Button
    Friend WithEvents SelectNoneButton As System.Windows.Forms.Button
    Friend WithEvents UpdateSelectedButton As System.Windows.Forms.Button
    Friend WithEvents RemoveSelectedButton As System.Windows.Forms.Button
    Friend WithEvents HistoryLabel As System.Windows.Forms.Label
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents DXFFilePathTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BrowseDXFButton As System.Windows.Forms.Button
    ''' <summary>
    ''' These six fields hold the columns of DataGridView1, so code can reach a column through its
    ''' field instead of by index. Inside this class an unqualified Range means this column field,
    ''' not the Excel interop Range type.
    ''' </summary>
    Friend WithEvents Status As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Source As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Range As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents RevitView As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CADFile As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DateUpdated As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents InchesVsMmComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ExcelFontSizeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents FontSizeNumeratorBox As System.Windows.Forms.TextBox
    Friend WithEvents FontDenominatorTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxWidthTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CellHeightTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CellWidthScaleTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ViewScaleFactorTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ThickLineStyleComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ThinLineStyleComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents SaveSettingsButton As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents ResetDefaultsButton As System.Windows.Forms.Button
    Friend WithEvents ResetPathLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents ChangePathLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents ProjectPathLabel As System.Windows.Forms.Label

    ''' <summary>
    ''' Boolean fields such as this one start as False, because .NET sets every field to its default
    ''' value when the form is created. Each flag therefore reads clear until some code sets it.
    ''' </summary>
    Private HasCancelled As Boolean

    ''' <summary>
    ''' The Revit API links these objects in a chain: ExternalCommandData.Application returns a
    ''' UIApplication, its ActiveUIDocument returns a UIDocument, and that object's Document returns
    ''' the Document.
    ''' </summary>
    Private revit As Autodesk.Revit.UI.ExternalCommandData

    Private MyDoc As Autodesk.Revit.DB.Document
    Private MyApp As Autodesk.Revit.UI.UIApplication
    Private MyUIDoc As Autodesk.Revit.UI.UIDocument
    Private DoneInitializing As Boolean
    Private GotSmallLineError As Boolean
    ''' <summary>
    ''' The four Excel fields follow the interop hierarchy: Application.Workbooks gives the
    ''' Workbooks collection, which opens or returns a Workbook, whose Worksheets hold a Worksheet.
    ''' Each is a COM wrapper, and the Excel process can keep running while such references stay
    ''' alive.
    ''' </summary>
    Private mExcelApplication As Microsoft.Office.Interop.Excel.Application
    Private mExcelWorkbooks As Microsoft.Office.Interop.Excel.Workbooks
    Private mExcelWorkbook As Microsoft.Office.Interop.Excel.Workbook
    Private mExcelWorksheet As Microsoft.Office.Interop.Excel.Worksheet

    ''' <summary>
    ''' GraphicsStyle is the Revit element a curve's line style refers to. Keeping these two at
    ''' class level lets every method of the form draw with the same thin and thick styles.
    ''' </summary>
    Private GlobalThinLineStyle As Autodesk.Revit.DB.GraphicsStyle
    Private GlobalThickLineStyle As Autodesk.Revit.DB.GraphicsStyle

    Private ExcelProcessIDsOnStartup As List(Of Integer)

    ''' <summary>
    ''' Binds to the Win32 SetForegroundWindow function in user32.dll. It takes a window handle,
    ''' such as a form's Handle, and asks Windows to bring that window to the front. Windows may
    ''' refuse the request under its own foreground rules.
    ''' </summary>
    Public Declare Ansi Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As Long

    ''' <summary>
    ''' The attribute makes the debugger step over this override, treating it as non-user code.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base Dispose run even if disposing the components throws.
        Try
            ' The disposing flag is False when the call comes from the finalizer, and managed
            ' objects must not be touched then. The components field is Nothing when the designer
            ' added no component to it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base Form releases its window handle and disposes its child controls here.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
