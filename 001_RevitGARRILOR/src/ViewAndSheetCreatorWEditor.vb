Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Analysis
Imports Autodesk.Revit.UI
Imports Microsoft.Office.Interop

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ViewAndSheetCreatorWEditor
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure the base form still releases its handle and child controls
        ' even if disposing the component container throws.
        Try
            ' Disposing is False when called from the finalizer, where other managed objects may
            ' already be gone, so the container is disposed only on an explicit Dispose call. It
            ' stays Nothing when the form has no non-visual components.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ViewsPerLevelTemplate1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ViewsPerLevelTemplate2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ViewsPerLevelTemplate3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ViewsPerLevelTemplate4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ViewsPerLevelViewType As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents VeiwsPerLevelSheet As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ViewsToCreateName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ViewsToCreateLevel As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ViewsToCreateSubDiscipline As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ViewsToCreateTemplate1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ViewsToCreateTemplate2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ViewsToCreateTemplate3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ViewsToCreateTemplate4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ViewsToCreateViewType As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ViewsToCreatePlaceOnSheet As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LevelName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LevelID As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' The selected item can be Nothing until the user or code picks one, so any code that reads it
    ''' must allow for that case.
    ''' </summary>
    Friend WithEvents UnitsComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents UseTitleOnSheetCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents EditTemplateLabel As System.Windows.Forms.Label
    Friend WithEvents GoToListsTabButton As System.Windows.Forms.Button
    Friend WithEvents ResetLevelsButton As System.Windows.Forms.Button

#Region " Declarations "

    ''' <summary>
    ''' Two overloads declare the same user32 entry point, and VB picks one by the argument's type.
    ''' A window handle passed as IntPtr, such as Form.Handle, binds to the overload below.
    ''' </summary>
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long

    ''' <summary>
    ''' Win32 SetForegroundWindow returns nonzero when the window was brought to the front and zero
    ''' when it was not.
    ''' </summary>
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As Long

#End Region

#Region " Form Declarations "

    ''' <summary>
    ''' These fields hold the Revit session state for the form, so every method that creates views
    ''' or sheets works on the same document through them.
    ''' </summary>
    Private revit As ExternalCommandData
    Private MyApp As UIApplication
    Private MyUIDoc As UIDocument
    Private MyDoc As Document
    ''' <summary>
    ''' A DocumentSet can hold several open documents, while MyDoc refers to a single one of them.
    ''' </summary>
    Private docs As DocumentSet
    ''' <summary>
    ''' An ElementSet is a collection of Revit elements, and it may be empty when nothing is
    ''' selected.
    ''' </summary>
    Private SelectedElements As ElementSet
    ''' <summary>
    ''' This path stays Nothing until it is assigned, so code that opens or saves the template must
    ''' check it first.
    ''' </summary>
    Private MyFilePath As String

#Region " Excel Stuff "

    ''' <summary>
    ''' These are COM objects, and the Excel process stays alive until Quit is called and the
    ''' references are released, so they must be cleaned up once the template work is finished.
    ''' </summary>
    Private mExcelApplication As Excel.Application
    Private mExcelWorkbook As Excel.Workbook
    ''' <summary>
    ''' A Worksheet belongs to its Workbook, so it becomes unusable once that workbook is closed.
    ''' </summary>
    Private mExcelWorksheet As Excel.Worksheet

#End Region

    ''' <summary>
    ''' All of these lists are Nothing until they are assigned, so reading them before the template
    ''' or the levels have loaded throws a NullReferenceException.
    ''' </summary>
    Private NewViewsToCreate As IList(Of ViewInfoToCreate)
    Private NewSheetsToCreate As IList(Of SheetInfoToCreate)
    Private ViewsPerLevel As IList(Of ViewInfoToCreate)
    Private ViewsPerProject As IList(Of ViewInfoToCreate)
    Private SheetsPerLevel As IList(Of SheetInfoToCreate)
    Private SheetsPerProject As IList(Of SheetInfoToCreate)
    ''' <summary>
    ''' This list is kept apart from the view and sheet lists, so each per-level entry must be
    ''' matched against it to find its level.
    ''' </summary>
    Private LevelsInProject As IList(Of LevelMap)

#End Region

End Class
