Imports System.Linq
Imports Autodesk.Revit.DB
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Windows.Forms
Imports System.Windows.Interop
Imports System.Windows
Imports Autodesk.Revit.UI
Partial Public Class DraftXL
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The Revit references are captured before InitializeComponent, so they are already set
    ''' whenever code reached from that call or from later steps in this constructor reads them.
    ''' </summary>
    Public Sub New(ByVal RevitData As ExternalCommandData)

        revit = RevitData
        MyApp = revit.Application
        MyUIDoc = MyApp.ActiveUIDocument
        ' ActiveUIDocument is read twice and must not be Nothing, or this line throws before any
        ' control exists.
        MyDoc = MyApp.ActiveUIDocument.Document


        ' The flag is False only while the designer builds the controls and True for everything
        ' after, so code that checks it can tell setup events from user changes.
        DoneInitializing = False
        InitializeComponent()

        DoneInitializing = True


        ' The history grid is filled from the resolved path before any settings are loaded, so it
        ' does not depend on the settings file.
        Dim ProjectPath As String = GetDraftXLFilePath()
        RefreshDataGridWithProjectFiles(ProjectPath)

        ' Only users whose upper-cased domain name contains this text get the 7/64 font fraction;
        ' the Integer values become the strings "7" and "64" through implicit conversion, and a
        ' saved settings line still replaces them below.
        If Environment.UserDomainName.ToUpper.Contains("EXAMPLEDOMAIN") Then
            FontSizeNumeratorBox.Text = 7
            FontDenominatorTextBox.Text = 64
        End If


        ' The subcategories of the Lines category are the document's line styles, and both combo
        ' boxes receive the same names in the same order.
        Dim LinesCategory As Category = MyDoc.Settings.Categories(BuiltInCategory.OST_Lines)
        Dim FamilyCategory As Category
        For Each FamilyCategory In LinesCategory.SubCategories
            ThickLineStyleComboBox.Items.Add(FamilyCategory.Name)
            ThinLineStyleComboBox.Items.Add(FamilyCategory.Name)
        Next

        ' These names are only starting choices; saved values at indices 8 and 9 replace them when
        ' the settings file supplies a full line.
        ThickLineStyleComboBox.Text = "Wide Lines"
        ThinLineStyleComboBox.Text = "Thin Lines"

        Dim Mydocs As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments)
        ' The settings file sits at MyDocuments\RFTools Files\RFSettings.ini; if it does not
        ' exist, every default set above stays as it is.
        Dim MyDataDir As String = Mydocs & "\RFTools Files\"
        Dim settingsstring As String
        Dim SettingsFile As String
        SettingsFile = MyDataDir + "RFSettings.ini"
        If IO.File.Exists(SettingsFile) Then
            Try
                settingsstring = FileRoutines.ReadValueFromIni("DraftXLSettings", SettingsFile)
                ' An empty value skips the whole block, leaving the defaults untouched.
                If settingsstring <> "" Then
                    Dim SettingsArray() As String
                    ' The line must hold at least ten tab-separated fields in a fixed order: Excel
                    ' font size, font numerator, font denominator, units, cell width scale, cell
                    ' height, text box width, view scale factor, thin style, thick style.
                    SettingsArray = settingsstring.Split(vbTab)
                    ' Fields are applied one at a time, so a short line, for example five fields,
                    ' fills the first five boxes and then throws at index 5, leaving the rest at
                    ' their defaults.
                    ExcelFontSizeTextBox.Text = SettingsArray(0)
                    FontSizeNumeratorBox.Text = SettingsArray(1)
                    FontDenominatorTextBox.Text = SettingsArray(2)
                    InchesVsMmComboBox.Text = SettingsArray(3)
                    CellWidthScaleTextBox.Text = SettingsArray(4)
                    CellHeightTextBox.Text = SettingsArray(5)
                    TextBoxWidthTextBox.Text = SettingsArray(6)
                    ViewScaleFactorTextBox.Text = SettingsArray(7)
                    ThinLineStyleComboBox.Text = SettingsArray(8)
                    ThickLineStyleComboBox.Text = SettingsArray(9)
                End If
            Catch ex As Exception
                ' Any failure while reading or applying the settings lands here, and the form
                ' still opens with whatever values were already set.
                MsgBox("Error reading default values from .ini", vbOKOnly, "Error reading file")
            End Try
        End If
    End Sub
End Class
