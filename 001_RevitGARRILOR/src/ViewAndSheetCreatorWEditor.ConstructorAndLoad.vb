Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Collections.Generic
Imports DB = Autodesk.Revit.DB

Partial Public Class ViewAndSheetCreatorWEditor
    Inherits System.Windows.Forms.Form

    Dim DoneInitializing As Boolean = False

    Public Sub New(ByVal RevitData As Autodesk.Revit.UI.ExternalCommandData)
        revit = RevitData
        InitializeComponent()
        ' The flag turns true right after the designer controls are built and before any document
        ' data is read.
        DoneInitializing = True
        MyApp = revit.Application
        MyUIDoc = MyApp.ActiveUIDocument
        MyDoc = MyApp.ActiveUIDocument.Document


        Dim path As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        Dim newpath As String = path + "\RFTools Files\"
        ' The tools folder under the user's Documents folder is created if absent; an existing
        ' folder causes no error.
        My.Computer.FileSystem.CreateDirectory(newpath)

        ''''Change File Path by domain
        If Environment.UserDomainName.ToUpper.Contains("GARNETRA") Then
            ' Users whose domain name contains this text get a differently named file in the same
            ' folder.
            MyFilePath = newpath + "View And Sheet Creator Data-GARNETRA.xlsx"
        Else
            MyFilePath = newpath + "View And Sheet Creator Data.xlsx"
        End If
    End Sub

    Private Sub ViewAndSheetCreatorWEditor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ''Change File Path by domain
        Dim MyFilePath As String
        ' The path is rebuilt here into a local that hides the field of the same name, so
        ' everything below in this handler uses the local.
        Dim path As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        Dim newpath As String = path + "\RFTools Files\"
        My.Computer.FileSystem.CreateDirectory(newpath)
        If Environment.UserDomainName.ToUpper.Contains("GARNETRA") Then
            MyFilePath = newpath + "View And Sheet Creator Data-GARNETRA.xlsx"
        Else
            MyFilePath = newpath + "View And Sheet Creator Data.xlsx"
        End If

        ' An existing file is left as it is, so any edits the user made to it survive; the
        ' template is written only when the file is missing.
        If System.IO.File.Exists(MyFilePath) Then
        Else
            Try
                ' The spreadsheet template is copied byte for byte from the embedded resource into
                ' the user's folder.
                System.IO.File.WriteAllBytes(MyFilePath, My.Resources.View_And_Sheet_Creator_Data)
            Catch ex As Exception
                ' An error message containing "cannot access" is taken to mean the file is open in
                ' another program; any other error is shown in full.
                If ex.Message.Contains("cannot access") Then
                    MsgBox("Excel File is in use: '" & MyFilePath & "'." & vbNewLine & vbNewLine & _
                           "Please close the current Excel file before overwriting it.", _
                           MsgBoxStyle.OkOnly, "File In Use")
                Else
                    MsgBox("Failed to create new Excel File: " & MyFilePath & " from template." & vbNewLine & "Error: " & ex.ToString)
                End If
            End Try
        End If

        ' The title block list and level grid are filled before the template data is read from the
        ' spreadsheet at the path.
        SetupLevelMapper()
        SetTemplateArraysFromExcel(MyFilePath)

        ' The path is shown even if writing the template failed above.
        SelectedTemplateTextBox.Text = MyFilePath

    End Sub

    Private Sub SetupLevelMapper()
        Dim sArr As String()

        Dim elemset As FamilySymbolSet = New FamilySymbolSet
        elemset = MyDoc.TitleBlocks ''Populate the set
        Dim i As Integer = 0

        'Get all the titleblocks in the doc
        For Each fs As FamilySymbol In elemset
            ' The array grows by one slot per title block, so three title blocks give indices 0 to
            ' 2; with none, sArr stays Nothing.
            ReDim Preserve sArr(i)
            sArr(i) = fs.Family.Name & ": " & fs.Name
            i = i + 1
        Next

        'add titleblocks into combobox
        Me.TitleBlockComboBox.Items.Clear()
        ' A Nothing array means the project has no title blocks, so the combo box is left empty
        ' with no selection.
        If sArr Is Nothing Then
            MsgBox("There are no Titleblocks loaded in the project.  Sheet creator tools will not function properly without a Titleblock.  Please load a Titleblock into the project before creating sheets.", _
                   MsgBoxStyle.OkOnly, "Missing Titleblock")
        Else
            Me.TitleBlockComboBox.Items.AddRange(sArr)
            ' The first title block, in the order the document returns them, is preselected.
            Me.TitleBlockComboBox.SelectedIndex = 0
        End If

        ''''
        'Get all the levels from the doc 
        Dim elemset2 As ElementSet = GetElementSetFromCategory(CType(BuiltInCategory.OST_Levels, BuiltInCategory))
        LevelsInProject = New List(Of LevelMap)

        Dim levelIdText As String
        ' The grid and the list are both cleared before the loop, so calling this again rebuilds
        ' them instead of appending.
        Me.LevelDataGrid.Rows.Clear()
        i = 0
        Dim mapEntry As LevelMap
        For Each minilev As DB.Element In elemset2
            Try
                ''numbers
                If InStr(minilev.Name, "first") <> 0 Then
                    levelIdText = "1"
                ElseIf InStr(minilev.Name, "second") <> 0 Then
                    levelIdText = "2"
                ElseIf InStr(minilev.Name, "third") <> 0 Then
                    levelIdText = "3"
                ElseIf InStr(minilev.Name, "fourth") <> 0 Then
                    levelIdText = "4"
                ElseIf InStr(minilev.Name, "fifth") <> 0 Then
                    levelIdText = "5"
                ElseIf InStr(minilev.Name, "sixth") <> 0 Then
                    levelIdText = "6"
                ElseIf InStr(minilev.Name, "seventh") <> 0 Then
                    levelIdText = "7"
                ElseIf InStr(minilev.Name, "eighth") <> 0 Then
                    levelIdText = "8"
                ElseIf InStr(minilev.Name, "ninth") <> 0 Then
                    levelIdText = "9"
                ElseIf InStr(minilev.Name, "tenth") <> 0 Then
                    levelIdText = "10"
                Else
            
                'just get rid of word "level" in levelname
                levelIdText = Trim(UCase(minilev.Name).Replace("LEVEL", ""))
                End If

                ' A name that is only the word, such as "Level", leaves an empty string and gets
                ' "X"; "Level 2" becomes "LEVEL 2", then " 2", then "2", and "Roof" becomes
                ' "ROOF".
                If levelIdText = "" Then
                    levelIdText = "X"
                End If

            Catch ex As Exception
                ' Any failure while reading the name gives the level the code "X", so every level
                ' still gets a row.
                levelIdText = "X"
            End Try

            mapEntry = Nothing
            ' The name keeps its original case, while the code derived from it is in upper case.
            mapEntry.LevelName = minilev.Name
            mapEntry.LevelID = levelIdText
            LevelsInProject.Add(mapEntry)
            ' Each row holds the level name followed by its code, the same pair just added to
            ' LevelsInProject.
            Me.LevelDataGrid.Rows.Add(New Object() {minilev.Name, levelIdText})
            i = i + 1
        Next

        Me.LevelDataGrid.Refresh()

    End Sub

End Class
