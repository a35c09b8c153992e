Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.Windows.Forms
Imports Microsoft.Office.Interop

Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.Exceptions

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ViewsPerProjectTemplate2 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ViewsPerProjectTemplate3 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ViewsPerProjectTemplate4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ViewsPerProjectViewType As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents VeiwsPerProjectSheet As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn27 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn29 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn28 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnPlaceholder As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' AppearsInSheetList is a combo box column, so its cells take one value from a fixed set of
    ''' choices rather than a check mark.
    ''' </summary>
    Friend WithEvents AppearsInSheetList As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents WatchVideoButton As System.Windows.Forms.Button
    Friend WithEvents ViewUserGuideButton As System.Windows.Forms.Button

    'Declaration of Win32 function for focus issues with System.Windows.Forms and EA window
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long
    ''' <summary>
    ''' The two Declare statements overload SetForegroundWindow from user32. Visual Basic picks this
    ''' overload when the argument is an IntPtr such as a Form's Handle, which has the platform's
    ''' pointer width in both 32-bit and 64-bit processes.
    ''' </summary>
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As System.IntPtr) As Long

    ''' <summary>
    ''' A class-level Dim declares a Private field, which starts as Nothing until a grid's
    ''' SelectedCells collection is stored in it. Code using it must handle the Nothing case.
    ''' </summary>
    Dim selected As Global.System.Windows.Forms.DataGridViewSelectedCellCollection
    ''' <summary>
    ''' Kept apart from the field above, so a sheet grid's selected cells and another grid's
    ''' selected cells can be held side by side without one replacing the other.
    ''' </summary>
    Dim selectedSheetcells As Global.System.Windows.Forms.DataGridViewSelectedCellCollection

    'application element of Revit
    Dim MyApp As UIApplication
    'Document Element of Revit
    Dim MyUIDoc As UIDocument
    'Document Element of Revit
    Dim MyDoc As Document

    ''' <summary>
    ''' ExternalCommandData exposes the running UIApplication through its Application property. From
    ''' there the active UIDocument and its Document are reached, which are the same types as the
    ''' three fields above.
    ''' </summary>
    Dim RevitCommandData As ExternalCommandData

    'Declarations for SpreadsheetAPI Objects

    Dim mExcelApplication As Microsoft.Office.Interop.Excel.Application
    ''' <summary>
    ''' The workbook and worksheet fields are COM interop references, and each one held keeps its
    ''' Excel object alive until it is released. ReleaseComObject is callable without qualification
    ''' here through the Marshal import.
    ''' </summary>
    Dim mExcelWorkbook As Microsoft.Office.Interop.Excel.Workbook
    ''' <summary>
    ''' The worksheet belongs to the workbook in the field above, which belongs to the application
    ''' field. Assigning a different workbook leaves this field pointing at a sheet of the old
    ''' workbook until it is reassigned.
    ''' </summary>
    Dim mExcelWorksheet As Microsoft.Office.Interop.Excel.Worksheet


    ''' <summary>
    ''' Starts as Nothing, which String.IsNullOrEmpty treats the same as an empty path.
    ''' </summary>
    Dim MyFilePath As String

    ''' <summary>
    ''' A String field that starts as Nothing, not as an empty string.
    ''' </summary>
    Dim StatusCommandVariable As String


    ''' <summary>
    ''' Global forces name resolution from the root namespace, so a namespace or type named System
    ''' inside Revit.GARRILOR can't capture these names. The field is typed as IList, so an array
    ''' could be assigned here, and calling Add on an array throws NotSupportedException.
    ''' </summary>
    Dim NewViewsToCreate As Global.System.Collections.Generic.IList(Of ProjectSetup.ViewInfoToCreate)
    ''' <summary>
    ''' The sheet counterpart of the field above. It holds SheetInfoToCreate entries, a type nested
    ''' in ProjectSetup.
    ''' </summary>
    Dim NewSheetsToCreate As Global.System.Collections.Generic.IList(Of ProjectSetup.SheetInfoToCreate)

    ''' <summary>
    ''' ViewsPerLevel and ViewsPerProject share the ViewInfoToCreate element type with
    ''' NewViewsToCreate. Entries from either can be added to that list without conversion.
    ''' </summary>
    Dim ViewsPerLevel As Global.System.Collections.Generic.IList(Of ProjectSetup.ViewInfoToCreate)
    Dim ViewsPerProject As Global.System.Collections.Generic.IList(Of ProjectSetup.ViewInfoToCreate)
    ''' <summary>
    ''' SheetsPerLevel and SheetsPerProject share SheetInfoToCreate with NewSheetsToCreate, so their
    ''' entries can be added to that list directly.
    ''' </summary>
    Dim SheetsPerLevel As Global.System.Collections.Generic.IList(Of ProjectSetup.SheetInfoToCreate)
    Dim SheetsPerProject As Global.System.Collections.Generic.IList(Of ProjectSetup.SheetInfoToCreate)
    ''' <summary>
    ''' Holds LevelMap entries and is Nothing until a list is assigned. Enumerating it earlier
    ''' throws NullReferenceException.
    ''' </summary>
    Dim LevelsInProject As Global.System.Collections.Generic.IList(Of ProjectSetup.LevelMap)


End Class
