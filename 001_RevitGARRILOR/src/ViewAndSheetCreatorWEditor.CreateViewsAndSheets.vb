Imports System.IO
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Partial Public Class ViewAndSheetCreatorWEditor
    Inherits System.Windows.Forms.Form

#Region " CreateViewsAndSheetsFromLists"

    ''' <summary>
    ''' Reads both grids into lists, then creates sheets and views inside one transaction that is
    ''' committed at the end. Each sheet gets its own sub-transaction, so a failed sheet is rolled
    ''' back alone. A missing level rolls back the whole transaction and stops, discarding sheets
    ''' already made in this run. Failures are gathered into text lists and reported together once
    ''' both loops finish.
    ''' </summary>
    Private Sub CreateViewsAndSheetsFromLists()
        ' Shown at the start and hidden at the end; the label text tells which loop the bar is
        ' tracking.
        ViewSheetProgressBar.Value = 0
        ViewSheetProgressBar.Visible = True
        ViewSheetProgressLabel.Visible = True
        Dim i As Integer
        Dim AllFamilySymbols As Autodesk.Revit.DB.FamilySymbolSet
        Dim t As Transaction = New Transaction(MyDoc, "View and Sheet Creator")
        AllFamilySymbols = New FamilySymbolSet
        ' The transaction must be open before any element is created, deleted or changed;
        ' everything below, including the sub-transactions, depends on it.
        t.Start()
        NewViewsToCreate = New List(Of ViewInfoToCreate)
        NewSheetsToCreate = New List(Of SheetInfoToCreate)

        Try
            ' Stops one row short of the grid's row count, so the grid's final row is never read;
            ' with 5 rows, rows 0 to 3 are taken. An error while reading shows its message and
            ' keeps the rows added before it.
            For j As Integer = 0 To SheetsToCreateDataGrid.Rows.Count - 2
                Dim NewSheetNameNumber As SheetInfoToCreate
                ' Column 0 is the sheet number and column 1 the sheet name; cell values are
                ' assigned as they stand, so an empty cell leaves the field Nothing.
                NewSheetNameNumber.Number = SheetsToCreateDataGrid.Rows(j).Cells(0).Value
                NewSheetNameNumber.Name = SheetsToCreateDataGrid.Rows(j).Cells(1).Value
                NewSheetsToCreate.Add(NewSheetNameNumber)
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        Try
            ' The same one-short rule as the sheet grid applies. Columns are read in fixed order:
            ' name, level, sub-discipline, four template names, view type and the sheet number to
            ' place on.
            For i = 0 To ViewsToCreateDataGrid.Rows.Count - 2
                Dim NewViewNameLevel As ViewInfoToCreate
                NewViewNameLevel.Name = ViewsToCreateDataGrid.Rows(i).Cells(0).Value
                NewViewNameLevel.LevelName = ViewsToCreateDataGrid.Rows(i).Cells(1).Value
                NewViewNameLevel.SubDisciplineOverride = ViewsToCreateDataGrid.Rows(i).Cells(2).Value
                NewViewNameLevel.ViewTemplateName1 = ViewsToCreateDataGrid.Rows(i).Cells(3).Value
                NewViewNameLevel.ViewTemplateName2 = ViewsToCreateDataGrid.Rows(i).Cells(4).Value
                NewViewNameLevel.ViewTemplateName3 = ViewsToCreateDataGrid.Rows(i).Cells(5).Value
                NewViewNameLevel.ViewTemplateName4 = ViewsToCreateDataGrid.Rows(i).Cells(6).Value
                NewViewNameLevel.ViewType = ViewsToCreateDataGrid.Rows(i).Cells(7).Value
                NewViewNameLevel.PlaceOnSheetNum = ViewsToCreateDataGrid.Rows(i).Cells(8).Value
                NewViewsToCreate.Add(NewViewNameLevel)
            Next

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        ' TitleBlockSet makes the fallback title-block message show once per run, and
        ' NoTitleBlockAlert does the same for the no-title-blocks message.
        Dim SheetFailure As Boolean = False
        Dim ViewFailure As Boolean = False
        Dim FailedSheetNumbers As String = ""
        Dim FailedViewNames As String = ""
        Dim TitleBlockSet As Boolean = False
        Dim NoTitleBlockAlert As Boolean = False

        Try
            If CreateSheetsCheckBox.Checked Then
                ViewSheetProgressLabel.Text = "Creating Sheets ..."
                ' One step per sheet entry, so the bar fills once every sheet has been tried.
                ViewSheetProgressBar.Maximum = NewSheetsToCreate.Count
                For i = 0 To NewSheetsToCreate.Count - 1
                    Dim TitleBlockToUse As FamilySymbol
                    TitleBlockToUse = Nothing
                    Dim TitleBlockTypeName As String
                    ' The combo text is compared without case against "Family: Type" built for
                    ' each title block; for example "A1 Sheet: Standard" matches family "a1 sheet"
                    ' with type "STANDARD".
                    TitleBlockTypeName = TitleBlockComboBox.Text
                    AllFamilySymbols = MyDoc.TitleBlocks
                    If String.IsNullOrEmpty(TitleBlockTypeName) <> True Then
                        For Each aFamSymb As FamilySymbol In AllFamilySymbols
                            Dim ThisTBName As String = aFamSymb.Family.Name & ": " & aFamSymb.Name
                            If UCase(TitleBlockTypeName) = UCase(ThisTBName) Then
                                TitleBlockToUse = aFamSymb
                                Exit For
                            End If
                        Next
                    End If
                    ' With no match, the first title block in the project is used, and the message
                    ' naming it shows for the first sheet only. If the project has none,
                    ' TitleBlockToUse stays Nothing, the create call below throws and the sheet is
                    ' listed as failed.
                    If TitleBlockToUse Is Nothing Then
                        If (AllFamilySymbols.Size = 0) And NoTitleBlockAlert = False Then
                            MsgBox("There are no title blocks found in the project.")
                            NoTitleBlockAlert = True
                        End If
                        For Each aFamSymb As FamilySymbol In AllFamilySymbols
                            TitleBlockToUse = aFamSymb
                            If TitleBlockSet = True Then
                                Exit For
                            Else
                                MsgBox("A Valid Titleblock Name was not listed.  Using project title block '" & aFamSymb.Name & "'.")
                                TitleBlockSet = True
                                Exit For
                            End If
                        Next
                    End If
                    Dim StSubSheet As SubTransaction
                    StSubSheet = New SubTransaction(MyDoc)
                    ' Each sheet is created in its own sub-transaction, so a failed create, name
                    ' or number (for example a number already in use) undoes only that sheet.
                    StSubSheet.Start()
                    Try
                        Dim CurrentSheet As ViewSheet
                        ' Name and number are set after creation inside the same sub-transaction;
                        ' if either is rejected, the whole sheet is undone, not just the value.
                        CurrentSheet = ViewSheet.Create(MyDoc, TitleBlockToUse.Id)
                        CurrentSheet.Name = NewSheetsToCreate(i).Name
                        CurrentSheet.SheetNumber = NewSheetsToCreate(i).Number
                        StSubSheet.Commit()
                    Catch ex As Exception
                        SheetFailure = True
                        FailedSheetNumbers = FailedSheetNumbers & vbNewLine & "Sheet " & NewSheetsToCreate(i).Number
                        StSubSheet.RollBack()
                    End Try
                    ViewSheetProgressBar.Value = ViewSheetProgressBar.Value + 1
                    ' Refresh repaints the form during the long loop so the bar and label update.
                    Me.Refresh()
                Next
            End If

            If CreateViewsCheckBox.Checked Then
                ' The same progress bar is reused: it is reset to zero and sized to the number of
                ' view rows.
                ViewSheetProgressBar.Value = 0
                ViewSheetProgressLabel.Text = "Creating Views ..."
                ViewSheetProgressBar.Maximum = NewViewsToCreate.Count
                Me.Refresh()

                For i = 0 To NewViewsToCreate.Count - 1

                    Dim ViewName As String = NewViewsToCreate(i).Name
                    Dim LevelName As String = NewViewsToCreate(i).LevelName
                    Dim ViewTemplateName1 As String = NewViewsToCreate(i).ViewTemplateName1
                    Dim ViewTemplateName2 As String = NewViewsToCreate(i).ViewTemplateName2
                    Dim ViewTemplateName3 As String = NewViewsToCreate(i).ViewTemplateName3
                    Dim ViewTemplateName4 As String = NewViewsToCreate(i).ViewTemplateName4
                    Dim SubDisciplineOverride As String = NewViewsToCreate(i).SubDisciplineOverride
                    Dim PlaceOnSheetNumber As String = NewViewsToCreate(i).PlaceOnSheetNum
                    Dim LevelFilter As FilteredElementCollector
                    Dim LevelValueFilter As FilteredElementCollector
                    Dim CategoryFilter As ElementCategoryFilter
                    Dim AllLevels As ICollection(Of Element)
                    ' Levels are matched by name without case, and the first match wins.
                    LevelFilter = New FilteredElementCollector(MyDoc)
                    LevelValueFilter = New FilteredElementCollector(MyDoc)
                    CategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_Levels)
                    AllLevels = LevelValueFilter.WherePasses(CategoryFilter).ToElements
                    Dim LevelToUse As Level
                    LevelToUse = Nothing
                    For Each aLevel In AllLevels
                        If TypeOf aLevel Is Level Then
                            Dim aLevel2 As Level
                            aLevel2 = aLevel
                            If UCase(aLevel2.Name) = UCase(LevelName) Then
                                LevelToUse = aLevel2
                                Exit For
                            End If
                        End If
                    Next
                    ' Drafting views need no level, so only plan rows stop the run here; the
                    ' rollback discards every sheet and view created so far in this run.
                    If (LevelToUse Is Nothing) And NewViewsToCreate(i).ViewType <> "Drafting" Then
                        MsgBox("You have some views that are scheduled to be created on a level called '" & LevelName & "'.  This level name cannot be found in your current project.  Check that your View List levels match existing level names and run the tool again.")
                        t.RollBack()
                        ViewSheetProgressBar.Visible = False
                        ViewSheetProgressLabel.Visible = False
                        Exit Sub
                    End If

                    ' The first view family type of the needed kind is taken: ceiling plan for
                    ' "Ceiling", drafting for "Drafting", and floor plan for any other text,
                    ' including an empty view-type cell.
                    Dim aViewFamSymbCollector As FilteredElementCollector, aViewFamSymbCollection As ICollection(Of Element)
                    aViewFamSymbCollector = New FilteredElementCollector(MyDoc)
                    aViewFamSymbCollection = aViewFamSymbCollector.OfClass(GetType(ViewFamilyType)).ToElements
                    Dim ViewFamTypeToUse As ViewFamilyType = Nothing
                    For Each elem2 As Element In aViewFamSymbCollection
                        Dim ThisVFS As ViewFamilyType
                        ThisVFS = TryCast(elem2, ViewFamilyType)

                        If ThisVFS IsNot Nothing AndAlso _
                            ThisVFS.ViewFamily = ViewFamily.CeilingPlan AndAlso _
                            NewViewsToCreate(i).ViewType = "Ceiling" Then
                            ViewFamTypeToUse = ThisVFS
                            Exit For

                        ElseIf ThisVFS IsNot Nothing AndAlso _
                            ThisVFS.ViewFamily = ViewFamily.Drafting AndAlso _
                            NewViewsToCreate(i).ViewType = "Drafting" Then
                            ViewFamTypeToUse = ThisVFS
                            Exit For

                        ElseIf ThisVFS IsNot Nothing AndAlso _
                            ThisVFS.ViewFamily = ViewFamily.FloorPlan AndAlso _
                            NewViewsToCreate(i).ViewType <> "Drafting" AndAlso _
                            NewViewsToCreate(i).ViewType <> "Ceiling" Then
                            ViewFamTypeToUse = ThisVFS
                            Exit For
                        End If
                    Next
                    Dim MyView As View = Nothing
                    Dim AlteredDependency As Boolean = False
                    Dim DependentParam As Autodesk.Revit.DB.Parameter = Nothing
                    Try
                        ' Both branches delete the new view and record it as failed when its name
                        ' cannot be set, for example when a view of that name already exists, then
                        ' move on to the next row.
                        If NewViewsToCreate(i).ViewType = "Drafting" Then
                            MyView = MyDoc.Create.NewViewDrafting()
                            Try
                                MyView.Name = ViewName
                            Catch ex As Exception
                                MyDoc.Delete(MyView.Id)
                                ViewFailure = True
                                FailedViewNames = FailedViewNames & vbNewLine & NewViewsToCreate(i).Name
                                ViewSheetProgressBar.Value = ViewSheetProgressBar.Value + 1
                                Me.Refresh()
                                Continue For
                            End Try

                        Else
                            ' If no view family type of the wanted kind was found, this call
                            ' throws and the outer handler lists the view as failed.
                            MyView = ViewPlan.Create(MyDoc, ViewFamTypeToUse.Id, LevelToUse.Id)
                            Try
                                MyView.Name = ViewName
                            Catch ex As Exception
                                MyDoc.Delete(MyView.Id)
                                ViewFailure = True
                                FailedViewNames = FailedViewNames & vbNewLine & NewViewsToCreate(i).Name
                                ViewSheetProgressBar.Value = ViewSheetProgressBar.Value + 1
                                Me.Refresh()
                                Continue For
                            End Try
                        End If


                        'Check for ViewType Paramater to set accordingly
                        ' Read from the view's type. When it is 1 and writable, it is cleared and
                        ' the view is deleted and made again, so the new view is created while the
                        ' setting is off. The setting is put back to 1 after the parameters below
                        ' are set.
                        DependentParam = MyDoc.GetElement(MyView.GetTypeId).Parameter("New views are dependent on template")

                        If DependentParam IsNot Nothing AndAlso DependentParam.AsInteger = 1 AndAlso Not DependentParam.IsReadOnly Then
                            AlteredDependency = True
                            DependentParam.Set(0)

                            MyDoc.Delete(MyView.Id)
                            If NewViewsToCreate(i).ViewType = "Drafting" Then
                                MyView = MyDoc.Create.NewViewDrafting()
                                Try
                                    MyView.Name = ViewName
                                Catch ex As Exception
                                    DependentParam.Set(1)
                                    MyDoc.Delete(MyView.Id)
                                    ViewFailure = True
                                    FailedViewNames = FailedViewNames & vbNewLine & NewViewsToCreate(i).Name
                                    ViewSheetProgressBar.Value = ViewSheetProgressBar.Value + 1
                                    Me.Refresh()
                                    Continue For
                                End Try

                            Else
                                MyView = ViewPlan.Create(MyDoc, ViewFamTypeToUse.Id, LevelToUse.Id)
                                Try
                                    MyView.Name = ViewName
                                Catch ex As Exception
                                    DependentParam.Set(1)
                                    MyDoc.Delete(MyView.Id)
                                    ViewFailure = True
                                    FailedViewNames = FailedViewNames & vbNewLine & NewViewsToCreate(i).Name
                                    ViewSheetProgressBar.Value = ViewSheetProgressBar.Value + 1
                                    Me.Refresh()
                                    Continue For
                                End Try
                            End If

                        End If

                        ' A blank cell compares equal to "" in VB, so that template is skipped.
                        ' Templates are applied in column order, so a later template's settings
                        ' overwrite an earlier one's where they overlap.
                        If ViewTemplateName1 <> "" Then
                            If LockViewTemplateCheckBox.Checked Then
                                ApplyViewTemplateToView(MyView, ViewTemplateName1, True)
                            Else
                                ApplyViewTemplateToView(MyView, ViewTemplateName1, False)
                            End If
                        End If
                        If ViewTemplateName2 <> "" Then
                            ApplyViewTemplateToView(MyView, ViewTemplateName2, False)
                        End If
                        If ViewTemplateName3 <> "" Then
                            ApplyViewTemplateToView(MyView, ViewTemplateName3, False)
                        End If
                        If ViewTemplateName4 <> "" Then
                            ApplyViewTemplateToView(MyView, ViewTemplateName4, False)
                        End If

                        'Sub-Discipline Override here
                        For Each aParam As Autodesk.Revit.DB.Parameter In MyView.Parameters

                            If aParam.Definition.Name = "Sub-Discipline" Then
                                aParam.Set(SubDisciplineOverride)
                            End If
                            If aParam.Definition.Name = "Underlay" Then
                                Dim Underlayid As New ElementId(-1)
                                aParam.Set(Underlayid)
                            End If
                        Next
                        ' Restores the type setting cleared above, so the change lasts only while
                        ' views from this tool are made.
                        If AlteredDependency = True Then
                            DependentParam.Set(1)
                        End If

                        'Check for PlaceOnSheet and do necessary.
                        If PlaceViewOnSheetCheckBox.Checked = True Then
                            Dim SheetCategoryFilter As ElementCategoryFilter
                            SheetCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_Sheets)
                            Dim TypeFilter As ElementClassFilter
                            TypeFilter = New ElementClassFilter(GetType(ElementType), True)
                            Dim AndFilter As LogicalAndFilter
                            AndFilter = New LogicalAndFilter(SheetCategoryFilter, TypeFilter)
                            Dim AllSheets As FilteredElementCollector
                            AllSheets = New FilteredElementCollector(MyDoc)
                            Dim SheetsColl As ICollection(Of Element)
                            SheetsColl = AllSheets.WherePasses(AndFilter).ToElements
                            For Each aSheetElem As Element In SheetsColl
                                Dim aSheet As ViewSheet
                                aSheet = TryCast(aSheetElem, ViewSheet)
                                If aSheet Is Nothing Then Continue For
                                If UCase(aSheet.SheetNumber) = UCase(PlaceOnSheetNumber) Then
                                    'Check Use Title on sheet checkbox and apply title as current name on sheet.
                                    If UseTitleOnSheetCheckBox.Checked = True Then
                                        Try
                                            ' Sets the view's title on sheet to the target sheet's
                                            ' name; a failure only shows a message, and placement
                                            ' continues.
                                            MyView.Parameter("Title on Sheet").Set(aSheet.Name)
                                        Catch ex As Exception
                                            MsgBox("Couldn't set title on sheet")
                                        End Try
                                    End If
                                    Dim ThisViewPort As Viewport, ViewPortLocation As XYZ, SheetLowerLeft As Double, SheetLowerRight As Double, ViewLowerLeftFromOrigin As Double
                                    Dim ViewLowerRightFromOrigin As Double, ViewportLowerLeftFromOrigin As Double, ViewportLowerRightFromOrigin As Double
                                    Dim LeftDiff As Double, RightDiff As Double
                                    ViewPortLocation = New XYZ(0, 0, 0)
                                    ' The viewport is first placed at the sheet origin so its box
                                    ' outline can be measured, then moved once into position.
                                    ThisViewPort = Viewport.Create(MyDoc, aSheet.Id, MyView.Id, ViewPortLocation)
                                    SheetLowerLeft = aSheet.Outline.Max.U
                                    SheetLowerRight = aSheet.Outline.Min.V
                                    Dim VizSub As SubTransaction
                                    VizSub = New SubTransaction(MyDoc)
                                    ' Viewports are deleted inside a sub-transaction only to read
                                    ' the sheet outline without them. The sub-transaction is
                                    ' rolled back, so they all return, including the new one.
                                    If VizSub.Start = TransactionStatus.Started Then
                                        For Each VPid As ElementId In aSheet.GetAllViewports
                                            MyDoc.Delete(VPid)
                                        Next
                                        ViewLowerLeftFromOrigin = aSheet.Outline.Min.U
                                        ViewLowerRightFromOrigin = aSheet.Outline.Min.V
                                        SheetLowerLeft = aSheet.Outline.Max.U
                                        SheetLowerRight = aSheet.Outline.Min.V
                                        VizSub.RollBack()
                                    End If

                                    ' Centre, width and height of the new viewport's box on the
                                    ' sheet, used by the move below.
                                    ViewPortLocation = (ThisViewPort.GetBoxOutline.MaximumPoint + ThisViewPort.GetBoxOutline.MinimumPoint) / 2
                                    ViewportLowerRightFromOrigin = (ThisViewPort.GetBoxOutline.MaximumPoint.X - ThisViewPort.GetBoxOutline.MinimumPoint.X)
                                    ViewportLowerLeftFromOrigin = (ThisViewPort.GetBoxOutline.MaximumPoint.Y - ThisViewPort.GetBoxOutline.MinimumPoint.Y)

                                    LeftDiff = 0
                                    RightDiff = 0

                                    Try
                                        Dim ConversionFactor As Double
                                        ' Revit lengths are in feet, so millimetres are multiplied
                                        ' by 0.00328084 and inches by 0.0833333; 100 mm gives
                                        ' 0.328 ft. Non-numeric text throws and is caught, and any
                                        ' offset not yet set stays zero, so a bad Y box still
                                        ' keeps a valid X.
                                        If UnitsComboBox.Text = "mm" Then
                                            ConversionFactor = 0.00328084
                                        Else
                                            ConversionFactor = 0.0833333
                                        End If

                                        LeftDiff = XOffsetTextBox.Text * ConversionFactor
                                        RightDiff = YOffsetTextBox.Text * ConversionFactor
                                    Catch ex As Exception
                                    End Try

                                    Dim difx As Double
                                    Dim dify As Double
                                    ' The move puts the viewport's right edge at the outline's max
                                    ' U less the X offset, and its bottom edge at the outline's
                                    ' min V plus the Y offset. Example: max U 2.5, viewport centre
                                    ' 0, width 1 and X offset 0.1 give difx = 2.5 - 0 - 0.5 - 0.1
                                    ' = 1.9. The centre lands at 1.9 and the right edge at 2.4.
                                    difx = SheetLowerLeft - ViewPortLocation.X - (ViewportLowerRightFromOrigin / 2) - LeftDiff
                                    dify = SheetLowerRight - ViewPortLocation.Y + (ViewportLowerLeftFromOrigin / 2) + RightDiff

                                    ViewPortLocation = New XYZ(difx, dify, 0)
                                    ElementTransformUtils.MoveElement(MyDoc, ThisViewPort.Id, ViewPortLocation)

                                    ' Stops at the first matching sheet, so a view is placed once
                                    ' even if several sheets share the number.
                                    Exit For
                                End If
                            Next
                        End If

                    Catch ex As Exception
                        ' Any other error in creating, templating or placing marks the row failed;
                        ' the row still counts toward the progress bar.
                        If AlteredDependency = True Then
                            DependentParam.Set(1)
                        End If
                        If MyView IsNot Nothing AndAlso MyView.IsValidObject Then
                            MyDoc.Delete(MyView.Id)
                        End If
                        ViewFailure = True
                        FailedViewNames = FailedViewNames & vbNewLine & NewViewsToCreate(i).Name
                    End Try
                    ViewSheetProgressBar.Value = ViewSheetProgressBar.Value + 1
                    Me.Refresh()
                Next
            End If

            ' Reports after both loops, views first and then sheets, followed by the completion
            ' message.
            If ViewFailure Then
                MsgBox("The following views were not created because they either already exist, the level name was incorrect, or not enough information was supplied: " & vbNewLine & FailedViewNames, MsgBoxStyle.OkOnly, "View Creation")
            End If
            If SheetFailure Then
                MsgBox("The following sheets were not created because they either already exist or not enough information was supplied: " & vbNewLine & FailedSheetNumbers, MsgBoxStyle.OkOnly, "Sheet Creation")
            End If
            MsgBox("Done creating new sheets/views.", , "Sheet and View Creation")
        Catch ex As Exception
            ' An error outside the per-row handlers ends the loops early, but the transaction is
            ' still committed below, keeping everything created up to that point.
            MsgBox(ex.Message)
        End Try

        ViewSheetProgressBar.Visible = False
        ViewSheetProgressLabel.Visible = False
        ' Keeps all sheets and views from this run; this line is skipped only when a missing level
        ' caused the early exit.
        t.Commit()
    End Sub
#End Region

#Region "Apply View Templates"
    ''' <summary>
    ''' Finds a view template by name and applies it to the given view. With LockToView, the
    ''' template is assigned so it keeps controlling the view; otherwise its settings are copied
    ''' once and the view stays free to edit.
    ''' </summary>
    Private Sub ApplyViewTemplateToView(ByVal CurrentViewToProcess As View, ByVal TemplateName As String, ByVal LockToView As Boolean)
        Dim ThisTemplate As View = Nothing
        Dim Filter As FilteredElementCollector
        Dim LevelValueFilter As FilteredElementCollector
        Dim CategoryFilter As ElementCategoryFilter
        Dim AllLevels As ICollection(Of Element)
        Filter = New FilteredElementCollector(MyDoc)
        LevelValueFilter = New FilteredElementCollector(MyDoc)
        CategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_Views)
        AllLevels = LevelValueFilter.WherePasses(CategoryFilter).ToElements
        ' Every view in the project is checked without an early exit, so when several templates
        ' share the name, the last one found is used. The name comparison is case-sensitive,
        ' unlike the level and sheet matches. With no match, the view is left unchanged and no
        ' message is shown.
        For Each aLevel As Element In AllLevels
            If TypeOf aLevel Is View Then
                Dim aView As View
                aView = TryCast(aLevel, View)
                If aView.IsTemplate AndAlso aView.Name = TemplateName Then
                    ThisTemplate = aView
                End If
            End If
        Next

        If ThisTemplate IsNot Nothing Then
            If LockToView Then
                ' The view stays tied to the template, so later template edits also change this
                ' view.
                CurrentViewToProcess.ViewTemplateId = ThisTemplate.Id
            Else
                CurrentViewToProcess.ApplyViewTemplateParameters(ThisTemplate)
            End If
        End If

    End Sub
#End Region

#Region "This is all code that is in the Properties file"
    ''' <summary>
    ''' Overwrites the data workbook in a folder under the user's Documents with the bytes embedded
    ''' in the resources. It then reloads the form's data from that file and shows its path.
    ''' </summary>
    Private Sub ResetButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResetButton.Click

        Dim AppDataFolder As String
        AppDataFolder = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim RevitFilesFolder As String = AppDataFolder & "\RFTools Files\"
        ' Creating a folder that already exists does nothing, so this only makes sure the folder
        ' is there before the write.
        My.Computer.FileSystem.CreateDirectory(RevitFilesFolder)
        Dim SelTempName As String
        ' Users on one particular domain get a workbook with a different file name; everyone else
        ' gets the shared default name.
        If Environment.UserDomainName.ToUpper.Contains("GARNETRA") Then
            SelTempName = RevitFilesFolder & "View And Sheet Creator Data-GARNETRA.xlsx"
        Else
            SelTempName = RevitFilesFolder & "View And Sheet Creator Data.xlsx"
        End If

        Try
            ' The file is always overwritten in full; a copy held open elsewhere keeps a lock and
            ' makes this throw.
            File.WriteAllBytes(SelTempName, My.Resources.View_And_Sheet_Creator_Data)
        Catch ex As Exception
            ' A locked file is recognised from the exception text; any other error shows the full
            ' exception.
            If ex.Message.Contains("cannot access") Then
                MsgBox("Excel File is in use: '" & SelTempName & "'." & vbNewLine & vbNewLine & "Please close the current Excel file before overwriting it.", MsgBoxStyle.OkOnly, "File In Use")
            Else
                MsgBox("Failed to create new Excel File: " & SelTempName & " from template." & vbNewLine & "Error: " & ex.ToString)
            End If
        End Try

        ' These run even when the write failed, so the form then reloads from whatever file is
        ' already at that path.
        SetupLevelMapper()
        SetTemplateArraysFromExcel(SelTempName)
        SelectedTemplateTextBox.Text = SelTempName
        MsgBox("Finished Reset.", , "Reset to Defaults")
    End Sub


#End Region
End Class
