Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Windows.Forms
Imports System.Xml.Serialization
Imports Selection = Autodesk.Revit.UI.Selection
Imports System.Diagnostics
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PLink
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes the base Form cleanup run even if disposing the component
        ' container throws, so the window handle and child controls are still released.
        Try
            ' When disposing is False the call comes from the finalizer, so other managed
            ' objects are left alone; components stays Nothing when the form holds no designer
            ' components that need disposal.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base call must come last: the form's own resources are released only after
            ' the contained components are gone.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ShowLinkedElementsButton As System.Windows.Forms.Button
    Friend WithEvents UpdateAllElementMapsButton As System.Windows.Forms.Button
    Friend WithEvents Element1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Element2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Dim at class level declares a Private field; it is not WithEvents and starts as Nothing
    ''' until a row selection is stored in it.
    ''' </summary>
    Dim selected As DataGridViewSelectedRowCollection
    Friend WithEvents CreateByMatchRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents CreateByPickRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents EmptySetLabel As System.Windows.Forms.Label
    ''' <summary>
    ''' The columns from here to DestinationUniqueID describe one map per row, with source
    ''' values on one side and destination values on the other.
    ''' </summary>
    Friend WithEvents MapType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ExpansionColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SourceFamilyType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SourceID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SourceParameterSet As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DestinationParameterSet As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DestinationID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DestinationFamilyType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SourceUniqueID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DestinationUniqueID As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' ExternalCommandData is the object Revit passes to an external command; it starts as
    ''' Nothing and gives no access to the application until it is assigned.
    ''' </summary>
    Private revit As ExternalCommandData
    Friend WithEvents UnregisteredLabel As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents ExpandDiscrepanciesButton As System.Windows.Forms.Button
    Friend WithEvents ExpandSelectedButton As System.Windows.Forms.Button
    Friend WithEvents CollapseAllButton As System.Windows.Forms.Button
    Friend WithEvents ExpandAllButton As System.Windows.Forms.Button
    ''' <summary>
    ''' One button serves both states of automatic updating, so its caption or state has to be
    ''' kept in step with the current setting.
    ''' </summary>
    Friend WithEvents ToggleAutoUpdatesButton As System.Windows.Forms.Button
    Friend WithEvents ViewUserGuideButton As System.Windows.Forms.Button
    Friend WithEvents SelectMultipleElementsButton As System.Windows.Forms.Button
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents WatchVideoButton As System.Windows.Forms.Button
    Friend WithEvents ResetPathLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents ChangePathLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents ManageRulesButton As System.Windows.Forms.Button
    Friend WithEvents ApplyRuleButton As System.Windows.Forms.Button
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents DeleteButton As System.Windows.Forms.Button
    ''' <summary>
    ''' The Match text boxes come in source and destination pairs for document, category,
    ''' family, type and parameter, plus one box for the parameter set.
    ''' </summary>
    Friend WithEvents MatchParameterDestinationTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MatchTypeDestinationTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MatchFamilyDestinationTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MatchCategoryDestinationTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MatchDocumentDestinationTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents MatchParameterSetTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MatchParameterSourceTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MatchTypeSourceTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MatchFamilySourceTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MatchCategorySourceTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MatchDocumentSourceTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RuleNameListBox As System.Windows.Forms.ListBox
    Friend WithEvents ApplyValuesButton As System.Windows.Forms.Button
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents ImportRulesButton As System.Windows.Forms.Button
    ''' <summary>
    ''' The Revit API fields below carry no WithEvents, so no Handles clause can bind to them.
    ''' </summary>
    Friend WithEvents LinkToSelfCheckBox As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' UIApplication is the user-interface level entry point of the Revit session, from which
    ''' the active UIDocument is reached.
    ''' </summary>
    Private MyApp As Autodesk.Revit.UI.UIApplication

    ''' <summary>
    ''' A UIDocument exposes its model through its Document property, so MyUIDoc and MyDoc can
    ''' refer to the same model.
    ''' </summary>
    Private MyUIDoc As UIDocument
    Private MyDoc As Autodesk.Revit.DB.Document
    ''' <summary>
    ''' DocumentSet is a Revit collection of Document objects and can hold linked models
    ''' alongside the host model.
    ''' </summary>
    Private docs As DocumentSet
    ''' <summary>
    ''' ElementSet is Revit's own element collection, distinct from the generic lists below.
    ''' </summary>
    Private SelectedElements As ElementSet
    Private MyDocsPath As String
    Private RFToolsFilesPath As String
    Private MyTemplatesFilePath As String
    Private LastReadTemplateFile As String

    ''' <summary>
    ''' Starts False; a flag of this kind lets control event handlers tell changes made while
    ''' the form is being filled from changes made by the user.
    ''' </summary>
    Private DoneInitializing As Boolean

    ''These are for the User Interface of the main form PLink:


    ''These are for the data map:

    ''' <summary>
    ''' A DateTime field starts at DateTime.MinValue, so any real file time compares as later
    ''' than it until a time is stored here.
    ''' </summary>
    Private DateMapsFileLastModified As DateTime

    ''Variables used elsewhere:
    ''' <summary>
    ''' A String field starts as Nothing, not an empty string, so comparisons should allow for
    ''' Nothing.
    ''' </summary>
    Private StatusCommandVariable As String


End Class
