Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Reads every grid row into NewViewsToCreate, then creates the views one at a time inside a
    ''' single transaction. A missing level for a non-drafting view rolls back the whole run. Other
    ''' per-view failures are only collected by name and shown at the end, while the successful
    ''' views are committed together.
    ''' </summary>
    Private Sub CreateViewsFromLists()
        Dim TargetLevel As Level
        Dim TargetViewFamilyType As ViewFamilyType

        ' All views from one run share this transaction, so they are committed together and undo
        ' as one step.
        Dim TransStart As New Transaction(MyDoc, "Create Views")
        TransStart.Start()

        NewViewsToCreate = New List(Of ViewInfoToCreate)

        Try
            Try
                Dim SingleView As ViewInfoToCreate
                Dim iRow As Integer
                ' The columns are read by position: 0 name, 1 level, 2 sub-discipline, 3 to 6
                ' templates, 7 view type, 8 sheet number. The loop stops one row before the end,
                ' which leaves out the blank new-entry row a DataGridView shows when users may add
                ' rows.
                For iRow = 0 To ViewsToCreateDataGrid.Rows.Count - 2
                    SingleView.Name = ViewsToCreateDataGrid.Rows(iRow).Cells(0).Value
                    SingleView.LevelName = ViewsToCreateDataGrid.Rows(iRow).Cells(1).Value
                    SingleView.SubDisciplineOverride = ViewsToCreateDataGrid.Rows(iRow).Cells(2).Value
                    SingleView.ViewTemplateName1 = ViewsToCreateDataGrid.Rows(iRow).Cells(3).Value
                    SingleView.ViewTemplateName2 = ViewsToCreateDataGrid.Rows(iRow).Cells(4).Value
                    SingleView.ViewTemplateName3 = ViewsToCreateDataGrid.Rows(iRow).Cells(5).Value
                    SingleView.ViewTemplateName4 = ViewsToCreateDataGrid.Rows(iRow).Cells(6).Value

                    SingleView.ViewType = ViewsToCreateDataGrid.Rows(iRow).Cells(7).Value
                    SingleView.PlaceOnSheetNum = ViewsToCreateDataGrid.Rows(iRow).Cells(8).Value

                    NewViewsToCreate.Add(SingleView)
                Next
            Catch ex As Exception
                ' If reading a row throws, the rows already added stay in the list and creation
                ' still goes ahead with them.
                MsgBox(ex.Message)
            End Try

            Dim iView As Integer

            Dim CreateError As Boolean = False
            ' Gathers the name of each failed view, each one on a new line, for the summary
            ' message after the loop.
            Dim ErrorNames As String = ""

            ProgressBarBottom.Value = 0
            ProgressBottomLabel.Text = "Creating Views ..."
            ' One step per planned view. Every path through the loop adds exactly one step: the
            ' Continue For exits add their own, because they skip the shared increment at the
            ' bottom of the loop.
            ProgressBarBottom.Maximum = NewViewsToCreate.Count

            ProgressBottomLabel.Visible = True
            ProgressBarBottom.Visible = True

            ProgressBottomLabel.Refresh()
            ProgressBarBottom.Refresh()


            For iView = 0 To NewViewsToCreate.Count - 1

                Dim strViewName As String
                Dim strLevelName As String
                Dim strTemplateName1 As String
                Dim strTemplateName2 As String
                Dim strTemplateName3 As String
                Dim strTemplateName4 As String
                Dim strSubDisciplineName As String
                Dim strPlaceOnSheetNum As String


                strViewName = NewViewsToCreate(iView).Name
                strLevelName = NewViewsToCreate(iView).LevelName
                strTemplateName1 = NewViewsToCreate(iView).ViewTemplateName1
                strTemplateName2 = NewViewsToCreate(iView).ViewTemplateName2
                strTemplateName3 = NewViewsToCreate(iView).ViewTemplateName3
                strTemplateName4 = NewViewsToCreate(iView).ViewTemplateName4

                strSubDisciplineName = NewViewsToCreate(iView).SubDisciplineOverride
                strPlaceOnSheetNum = NewViewsToCreate(iView).PlaceOnSheetNum

                Dim CollectorLev = New FilteredElementCollector(MyDoc)
                Dim CollectorLev2 = New FilteredElementCollector(MyDoc)
                Dim LevFilter As New ElementCategoryFilter(BuiltInCategory.OST_Levels)
                Dim LevList As ICollection(Of Element)
                ' Levels are collected again for every view and matched by name. This means a
                ' level list that changes during the run is always current.
                LevList = CollectorLev2.WherePasses(LevFilter).ToElements()

                TargetLevel = Nothing
                For Each templev As Element In LevList
                    Dim levelinner As Level

                    levelinner = TryCast(templev, Level)
                    If (levelinner IsNot Nothing) Then
                        ' The comparison ignores case, so "level 1" finds "Level 1". The first
                        ' level whose name matches is used.
                        If UCase(levelinner.Name) = UCase(strLevelName) Then
                            TargetLevel = levelinner
                            Exit For

                        End If

                    End If

                Next

                ' Drafting views need no level, so only plan views stop here. The rollback
                ' discards every view already made in this run. The progress display is reset
                ' before the Return, which skips the Commit at the end of the method.
                If (TargetLevel Is Nothing) And (NewViewsToCreate(iView).ViewType <> "Drafting") Then
                    MsgBox("You have some views that are scheduled to be created on a level called '" & strLevelName & "'.  This level name cannot be found in your current project.  Check that your View List levels match existing level names and run the tool again.")
                    TransStart.RollBack()
                    ProgressBottomLabel.Text = "Idle..."
                    ProgressBarBottom.Value = 0
                    ProgressBottomLabel.Visible = False
                    ProgressBarBottom.Visible = False
                    Return
                End If

                'find view type:
                Dim CollectorVFT = New FilteredElementCollector(MyDoc)
                Dim ListVFT As ICollection(Of Element)
                ListVFT = CollectorVFT.OfClass(GetType(ViewFamilyType)).ToElements()

                ' The first ViewFamilyType whose family fits the row's type string is used.
                ' "Ceiling", "Drafting", "Area" and "Structural" map to their families, and any
                ' other value, including an empty one, gets a floor plan type. If nothing fits,
                ' the later use of TargetViewFamilyType.Id throws and the outer catch records the
                ' view as failed.
                TargetViewFamilyType = Nothing
                For Each tempVF As Element In ListVFT
                    Dim VFT As ViewFamilyType
                    VFT = TryCast(tempVF, ViewFamilyType)

                    If (VFT IsNot Nothing) Then
                        If (VFT.ViewFamily = ViewFamily.CeilingPlan) And (NewViewsToCreate(iView).ViewType = "Ceiling") Then
                            TargetViewFamilyType = VFT
                            Exit For
                        ElseIf (VFT.ViewFamily = ViewFamily.Drafting) And (NewViewsToCreate(iView).ViewType = "Drafting") Then
                            TargetViewFamilyType = VFT
                            Exit For
                        ElseIf (VFT.ViewFamily = ViewFamily.AreaPlan) And (NewViewsToCreate(iView).ViewType = "Area") Then
                            TargetViewFamilyType = VFT
                            Exit For
                        ElseIf (VFT.ViewFamily = ViewFamily.StructuralPlan) And (NewViewsToCreate(iView).ViewType = "Structural") Then
                            TargetViewFamilyType = VFT
                            Exit For
                        ElseIf (VFT.ViewFamily = ViewFamily.FloorPlan) And (NewViewsToCreate(iView).ViewType <> "Drafting") And (NewViewsToCreate(iView).ViewType <> "Ceiling") And (NewViewsToCreate(iView).ViewType <> "Area") And (NewViewsToCreate(iView).ViewType <> "Structural") Then
                            TargetViewFamilyType = VFT
                            Exit For
                        End If
                    End If
                Next

                Dim NewView As View
                Dim RestoreParam As Parameter = Nothing

                Try
                    If NewViewsToCreate(iView).ViewType = "Drafting" Then
                        NewView = MyDoc.Create.NewViewDrafting()
                        Try
                            ' Revit rejects a view name that is already taken. The half-made view
                            ' is then deleted so that no unnamed view is left in the transaction,
                            ' and the row is counted as failed.
                            NewView.Name = strViewName
                        Catch ex As Exception
                            MyDoc.Delete(NewView.Id)
                            CreateError = True
                            ErrorNames = ErrorNames & vbNewLine & NewViewsToCreate(iView).Name
                            ProgressBarBottom.Value = ProgressBarBottom.Value + 1
                            ProgressBarBottom.Refresh()
                            Continue For
                        End Try
                    Else
                        NewView = ViewPlan.Create(MyDoc, TargetViewFamilyType.Id, TargetLevel.Id)
                        Try
                            NewView.Name = strViewName
                        Catch ex As Exception
                            MyDoc.Delete(NewView.Id)
                            CreateError = True
                            ErrorNames = ErrorNames & vbNewLine & NewViewsToCreate(iView).Name
                            ProgressBarBottom.Value = ProgressBarBottom.Value + 1
                            ProgressBarBottom.Refresh()
                            Continue For
                        End Try
                    End If


                    Dim WasOn As Boolean = False

                    ' Reads an integer parameter on the new view's type element, not on the view
                    ' itself. The AndAlso chain below calls AsInteger only when the parameter
                    ' exists.
                    Dim ExcludeParam As Parameter = MyDoc.GetElement(NewView.GetTypeId()).Parameter(BuiltInParameter.ELEMENT_IS_CLASS_HIDDEN_IN_VISIBILITY_CONTROL)

                    ' When the flag is 1 and writable, it is cleared, the view is deleted and made
                    ' again under the same name rules, and the flag is set back to 1 after the
                    ' templates and parameters are applied.
                    If (ExcludeParam IsNot Nothing) AndAlso ExcludeParam.AsInteger() = 1 AndAlso Not ExcludeParam.IsReadOnly Then
                        WasOn = True
                        RestoreParam = ExcludeParam
                        ExcludeParam.Set(0)

                        'need to re-create view
                        MyDoc.Delete(NewView.Id)
                        If NewViewsToCreate(iView).ViewType = "Drafting" Then
                            NewView = MyDoc.Create.NewViewDrafting()
                            Try
                                NewView.Name = strViewName
                            Catch ex As Exception
                                MyDoc.Delete(NewView.Id)
                                ExcludeParam.Set(1)
                                CreateError = True
                                ErrorNames = ErrorNames & vbNewLine & NewViewsToCreate(iView).Name
                                ProgressBarBottom.Value = ProgressBarBottom.Value + 1
                                ProgressBarBottom.Refresh()
                                Continue For
                            End Try
                        Else
                            NewView = ViewPlan.Create(MyDoc, TargetViewFamilyType.Id, TargetLevel.Id)
                            Try
                                NewView.Name = strViewName
                            Catch ex As Exception
                                MyDoc.Delete(NewView.Id)
                                ExcludeParam.Set(1)
                                CreateError = True
                                ErrorNames = ErrorNames & vbNewLine & NewViewsToCreate(iView).Name
                                ProgressBarBottom.Value = ProgressBarBottom.Value + 1
                                ProgressBarBottom.Refresh()
                                Continue For
                            End Try
                        End If
                    End If

                    'first, apply user template:
                    If strTemplateName1 <> "" Then
                        ' Only the first template can be bound to the view through ViewTemplateId,
                        ' which keeps the view following that template. Otherwise its settings are
                        ' copied once, like the other templates.
                        If (LockViewTemplateCheckBox.Checked = True) Then
                            ApplyViewTemplateToView(NewView, strTemplateName1, True)
                        Else
                            'apply generic template and lock only some things:
                            ApplyViewTemplateToView(NewView, strTemplateName1, False)
                        End If
                    End If

                    ' Templates run in a fixed order: 1, 2, 3, then every name in column 4. Each
                    ' one that copies parameters does so onto the view as the earlier ones left
                    ' it.
                    If strTemplateName2 <> "" Then
                        'apply generic template and lock only some things:
                        ApplyViewTemplateToView(NewView, strTemplateName2, False)
                    End If

                    If strTemplateName3 <> "" Then
                        'apply generic template and lock only some things:
                        ApplyViewTemplateToView(NewView, strTemplateName3, False)
                    End If

                    If strTemplateName4 <> "" Then
                        ' Column 4 holds a comma-separated list. For example, "A, B,,C" gives "A",
                        ' " B", "" and "C"; each entry is trimmed, the empty one is skipped, and
                        ' A, B and C are applied left to right.
                        Dim AllTemplates() As String = strTemplateName4.Split(","c)


                        For Each strTempTN As String In AllTemplates
                            Dim strTn As String = Trim(strTempTN)
                            If strTn <> "" Then
                                ApplyViewTemplateToView(NewView, strTn, False)
                            End If
                        Next
                    End If

                    'then apply the subdiscipline override
                    For Each param As Parameter In NewView.Parameters

                        ' The parameter is found by its visible name. An empty sub-discipline
                        ' leaves the value alone, and a failed Set is ignored so the view is still
                        ' kept.
                        If param.Definition.Name = "Sub-Discipline" Then

                            Try
                                If strSubDisciplineName <> "" Then
                                    param.Set(strSubDisciplineName)
                                End If
                            Catch ex As Exception

                            End Try


                        End If


                        If param.Definition.Name = "Underlay" Then

                            ' ElementId(-1) is the invalid id, which sets the underlay to none.
                            ' Views that refuse the value are left unchanged.
                            Dim BaseLevelNone As New ElementId(-1)

                            Try
                                param.Set(BaseLevelNone)
                            Catch ex As Exception

                            End Try

                        End If
                    Next

                    If WasOn Then
                        ' Sets the type's flag back to the value it had before the view was made
                        ' again.
                        ExcludeParam.Set(1)
                    End If

                    If PlaceViewOnSheetCheckBox.Checked = True Then
                        Dim CollectorViewSheets = New FilteredElementCollector(MyDoc)
                        Dim ViewSheetFilter As New ElementCategoryFilter(BuiltInCategory.OST_Sheets)
                        ' With its second argument True, this class filter is inverted, so the
                        ' sheet category is reduced to sheet instances and leaves out sheet types.
                        Dim instanceFilter As ElementClassFilter = New ElementClassFilter(GetType(ElementType), True)
                        Dim vsfAndIntance As LogicalAndFilter = New LogicalAndFilter(ViewSheetFilter, instanceFilter)


                        Dim ViewSheetList As ICollection(Of Element) = CollectorViewSheets.WherePasses(vsfAndIntance).ToElements()

                        For Each tempVS As Element In ViewSheetList
                            Dim ViewSheet As ViewSheet

                            ViewSheet = TryCast(tempVS, ViewSheet)

                            If (ViewSheet Is Nothing) Then
                                Continue For
                            End If

                            ' Sheet numbers are compared without regard to case. If no sheet
                            ' matches, the view stays created but unplaced, and nothing is
                            ' reported.
                            If UCase(ViewSheet.SheetNumber) <> UCase(strPlaceOnSheetNum) Then
                                Continue For
                            End If

                            If (UseTitleOnSheetCheckBox.Checked = True) Then
                                'place title on sheet:
                                Try
                                    ' VIEW_DESCRIPTION is the view's Title on Sheet parameter.
                                    ' Here it takes the sheet's name, and a failure only shows a
                                    ' message without stopping placement.
                                    NewView.Parameter(BuiltInParameter.VIEW_DESCRIPTION).Set(ViewSheet.Name)

                                Catch ex As Exception
                                    MsgBox("Couldn't set title on sheet")
                                End Try

                            End If

                            Dim NewViewOnSheet As Viewport
                            Dim ViewOrigin As New XYZ(0, 0, 0)
                            ' The viewport is first placed at the sheet origin only so that its
                            ' box outline can be measured; it is moved into place further down.
                            NewViewOnSheet = Viewport.Create(MyDoc, ViewSheet.Id, NewView.Id, ViewOrigin)

                            Dim XPosition As Double
                            Dim YPosition As Double
                            Dim XMax As Double
                            Dim YMin As Double

                            ' U and V are the sheet outline's horizontal and vertical coordinates.
                            ' The right edge and the bottom edge are the two edges the placement
                            ' is measured from.
                            XMax = ViewSheet.Outline.Max.U
                            YMin = ViewSheet.Outline.Min.V

                            'Delete all existing Viewports in ViewSheet.
                            Dim subTrans As New SubTransaction(MyDoc)
                            ' Removes every viewport, reads the sheet outline again, and then
                            ' rolls back. The values read are those of a sheet without viewports,
                            ' and the rollback restores all viewports, including the new one.
                            If subTrans.Start() = Autodesk.Revit.DB.TransactionStatus.Started Then
                                Dim viewportId As ElementId
                                For Each viewportId In ViewSheet.GetAllViewports()
                                    MyDoc.Delete(viewportId)
                                Next
                                XPosition = ViewSheet.Outline.Min.U
                                YPosition = ViewSheet.Outline.Min.V
                                XMax = ViewSheet.Outline.Max.U
                                YMin = ViewSheet.Outline.Min.V
                                subTrans.RollBack()

                            End If

                            If (NewViewOnSheet Is Nothing) Then
                                Exit For
                            End If


                            Dim ViewportCenter As XYZ = (NewViewOnSheet.GetBoxOutline().MaximumPoint + NewViewOnSheet.GetBoxOutline().MinimumPoint) / 2
                            Dim vpOutlineWidth As Double
                            Dim vpOutlineHeight As Double
                            ' Width and height of the viewport box, which are used to line its
                            ' edges up with the sheet edges.
                            vpOutlineWidth = NewViewOnSheet.GetBoxOutline().MaximumPoint.X - NewViewOnSheet.GetBoxOutline().MinimumPoint.X
                            vpOutlineHeight = NewViewOnSheet.GetBoxOutline().MaximumPoint.Y - NewViewOnSheet.GetBoxOutline().MinimumPoint.Y

                            Dim LastViewXOffset As Double = 0
                            Dim LastViewYOffset As Double = 0
                            Try
                                Dim feetconversion As Double
                                ' The entered offsets become feet, the document's internal unit:
                                ' millimetres multiply by 0.00328084 and anything else is taken as
                                ' inches (1/12). For example, 50 mm gives about 0.164 ft and 6 in
                                ' gives 0.5 ft. Non-numeric text throws here and leaves both
                                ' offsets at 0.
                                If (UnitsComboBox.Text = "mm") Then
                                    feetconversion = 0.00328084
                                Else
                                    feetconversion = 0.0833333
                                End If
                                LastViewXOffset = XOffsetTextBox.Text * feetconversion
                                LastViewYOffset = YOffsetTextBox.Text * feetconversion
                            Catch ex As Exception

                            End Try
                            ' MoveElement treats ViewOrigin as a move vector, not a target point.
                            ' The new centre X is XMax - width/2 - xOffset, so the box's right
                            ' edge ends up xOffset inside the sheet's right edge. For example,
                            ' with XMax 2.8, width 1.0 and offset 0.1, the centre is 2.2 and the
                            ' right edge is 2.7.
                            XPosition = XMax - ViewportCenter.X - vpOutlineWidth / 2 - LastViewXOffset
                            ' In the same way, the box's bottom edge ends up yOffset above the
                            ' sheet's bottom edge YMin.
                            YPosition = YMin - ViewportCenter.Y + vpOutlineHeight / 2 + LastViewYOffset
                            ViewOrigin = New XYZ(XPosition, YPosition, 0)

                            ElementTransformUtils.MoveElement(MyDoc, NewViewOnSheet.Id, ViewOrigin)
                            ' Only the first matching sheet ever receives the view.
                            Exit For

                        Next

                    End If


                Catch ex As Exception
                    ' Any other failure while building this view records its name. Whatever was
                    ' already made for this row stays in the transaction.
                    If RestoreParam IsNot Nothing Then RestoreParam.Set(1)
                    CreateError = True
                    ErrorNames = ErrorNames & vbNewLine & NewViewsToCreate(iView).Name

                End Try
                ProgressBarBottom.Value = ProgressBarBottom.Value + 1
                ProgressBarBottom.Refresh()
            Next

            If CreateError Then
                ' Lists every failed view together. This message appears before the final "done"
                ' message, which is always shown.
                MsgBox("The following views were not created because they either already exist, the level name was incorrect, an area plan was attempted without area plan settings existing in the model, or not enough information was supplied: " & vbNewLine & ErrorNames, , "View Creation")
            End If
            MsgBox("Done creating new views.", , "View Creation")
        Catch ex As Exception
            ' An unexpected error still reaches the Commit below, so the views made before it are
            ' kept.
            MsgBox(ex.Message)
        End Try

        ProgressBottomLabel.Text = "Idle..."

        ProgressBarBottom.Value = 0

        ProgressBottomLabel.Visible = False
        ProgressBarBottom.Visible = False

        ' The views from every row that did not fail are saved here in one step.
        TransStart.Commit()


    End Sub

    ''' <summary>
    ''' Looks for a view template whose name matches exactly, with case counting. Because the loop
    ''' never exits early, the last template with that name wins, and if none matches the view is
    ''' left untouched. With LockToView the template is bound to the view; otherwise its settings
    ''' are copied onto the view once and the view stays free to change.
    ''' </summary>
    Private Sub ApplyViewTemplateToView(ByVal CurrentViewToProcess As View, ByVal TemplateName As String, ByVal LockToView As Boolean)
        Dim ViewToLock As View = Nothing
        Dim CollectorView2 = New FilteredElementCollector(MyDoc)
        Dim CollectorView = New FilteredElementCollector(MyDoc)
        Dim ViewFilter As New ElementCategoryFilter(BuiltInCategory.OST_Views)
        ' Templates are views, so they are found among all elements in the Views category and
        ' picked out by IsTemplate.
        Dim ViewList As ICollection(Of Element) = CollectorView.WherePasses(ViewFilter).ToElements()

        For Each tempView As Element In ViewList
            Dim view As View

            view = TryCast(tempView, View)

            If view IsNot Nothing Then
                If view.IsTemplate Then
                    If view.Name = TemplateName Then
                        ViewToLock = view
                    End If
                End If
            End If

        Next
        If ViewToLock IsNot Nothing Then
            If (LockToView) Then
                CurrentViewToProcess.ViewTemplateId = ViewToLock.Id
            Else
                CurrentViewToProcess.ApplyViewTemplateParameters(ViewToLock)
            End If
        End If


    End Sub


    ''' <summary>
    ''' Runs the whole creation pass and then calls RefreshProjectViewsLists with the
    ''' viewport-locations check state. The refresh runs even after a missing-level rollback,
    ''' because CreateViewsFromLists returns normally in that case.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        CreateViewsFromLists()
        RefreshProjectViewsLists(ManageViewportLocationsCheckBox.Checked)

    End Sub

    Private Sub PlaceViewOnSheetCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlaceViewOnSheetCheckBox.CheckedChanged
        ' The title option takes effect only while a view is being placed on a sheet, so its box
        ' is usable only when placement is on.
        UseTitleOnSheetCheckBox.Enabled = PlaceViewOnSheetCheckBox.Checked
    End Sub

End Class
