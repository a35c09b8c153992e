Imports Autodesk.Revit.DB
Imports System.Windows.Forms
Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Two passes over the selected cells. The first counts distinct views to size the progress
    ''' bar. The second looks up each view's sheet and viewport, then writes the viewport position
    ''' into that row.
    ''' </summary>
    Private Sub ComputeSelectedButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComputeSelectedButton.Click
        'Compute XY of selected viewports.


        Dim GT As New GeneralTools
        'First,lets create a list of sheets in the model.
        Dim collector As New FilteredElementCollector(MyDoc)
        ' The category filter keeps sheets, and the class filter with True inverted drops
        ' ElementType entries, so the AND of both leaves only placed sheet instances.
        Dim categoryfilter As New ElementCategoryFilter(BuiltInCategory.OST_Sheets)
        Dim classfilter As New ElementClassFilter(GetType(ElementType), True)
        Dim logicFilter As New LogicalAndFilter(categoryfilter, classfilter)
        ' Sheets are collected once here, so each view only scans this list instead of querying
        ' the document again.
        Dim allSheets As ICollection(Of Element) = collector.WherePasses(logicFilter).ToElements
        Dim computeError As String = ""

        Try
            ' Several selected cells can share one row, so IDs are deduplicated; selecting 3 cells
            ' in each of 2 rows gives 6 cells but a count of 2.
            Dim selectedViews As New List(Of Autodesk.Revit.DB.ElementId) 'This list keeps track of selected views in the datagrid
            For Each cell As DataGridViewCell In Me.ManageViewsDataGridView.SelectedCells
                Dim EntryString As String = ""
                ' Column 0 holds the view's element ID as text; text that is not a number makes
                ' CInt throw, and the outer Catch then ends the whole pass.
                EntryString = ManageViewsDataGridView.Rows(cell.RowIndex).Cells(0).EditedFormattedValue
                If EntryString = "" Then
                    Continue For
                End If
                Dim rowID As New ElementId(CInt(EntryString))
                If selectedViews.Contains(rowID) Then
                    ' we already counted it
                Else
                    selectedViews.Add(rowID)
                End If
            Next


            ProgressBottomLabel.Text = "Computing positions.." ' add progress bar
            ProgressBarBottom.Maximum = selectedViews.Count
            ProgressBarBottom.Value = 0
            ProgressBottomLabel.Visible = True
            ProgressBarBottom.Visible = True
            ' The loop runs on the UI thread without pumping messages, so the label is repainted
            ' by hand to show before the work starts.
            ProgressBottomLabel.Refresh()


            ' The same deduplication is repeated so each view is computed once, using the row of
            ' the first selected cell found for it.
            Dim updatedViews As New List(Of Autodesk.Revit.DB.ElementId) 'This list keeps track of selected views in the datagrid
            For Each cell As DataGridViewCell In Me.ManageViewsDataGridView.SelectedCells
                Dim EntryString As String = ""
                EntryString = ManageViewsDataGridView.Rows(cell.RowIndex).Cells(0).EditedFormattedValue
                If EntryString = "" Then
                    Continue For
                End If
                Dim rowID As New ElementId(CInt(EntryString))
                If updatedViews.Contains(rowID) Then
                    ' we already counted it
                Else
                    updatedViews.Add(rowID)
                    ' Progress advances before the lookup, so views with no sheet or viewport
                    ' still move the bar, and it ends at Maximum.
                    ProgressBarBottom.Value = ProgressBarBottom.Value + 1
                    ProgressBarBottom.Refresh()
                    Dim thisView As Autodesk.Revit.DB.View = MyDoc.GetElement(rowID)
                    If Not thisView Is Nothing Then
                        Try
                            'Determine position of view
                            Dim SheetNum As String = ""
                            ' The view's sheet number comes from its VIEWPORT_SHEET_NUMBER
                            ' parameter; an empty value or "---" skips the sheet search, and vp
                            ' stays Nothing.
                            Dim paramSheetnumberOfView As Parameter = thisView.Parameter(Autodesk.Revit.DB.BuiltInParameter.VIEWPORT_SHEET_NUMBER)
                            If Not paramSheetnumberOfView Is Nothing Then
                                SheetNum = paramSheetnumberOfView.AsString
                            End If
                            Dim vp As Viewport = Nothing
                            Dim scope As String = ""
                            Dim XValue As String = ""
                            Dim YValue As String = ""
                            Dim sh As ViewSheet = Nothing
                            If SheetNum <> "" And SheetNum <> "---" Then
                                'Find IDS FOR VIEWS AND SHEET.
                                'Find Sheet First
                                For Each el As Element In allSheets
                                    Dim vs As ViewSheet = TryCast(el, ViewSheet)
                                    ' The first sheet whose number matches exactly is used.
                                    If vs.SheetNumber = SheetNum Then
                                        sh = vs
                                        Exit For
                                    End If
                                Next
                                If Not sh Is Nothing Then 'if found
                                    scope = sh.Name
                                    ' Viewports on the sheet are matched by comparing their
                                    ' VIEWPORT_VIEW_NAME text with the view's name; the first
                                    ' match wins.
                                    Dim viewsOnSheet As ICollection(Of ElementId) = sh.GetAllViewports
                                    For Each vprtID As ElementId In viewsOnSheet
                                        Dim vprt As Viewport = MyDoc.GetElement(vprtID)
                                        Dim paramview As Parameter = vprt.Parameter(BuiltInParameter.VIEWPORT_VIEW_NAME)
                                        If Not paramview Is Nothing Then
                                            If paramview.AsString = thisView.ViewName Then
                                                vp = vprt
                                                Exit For
                                            End If
                                        End If
                                    Next
                                End If 'if found
                            End If
                            If Not vp Is Nothing Then
                                ' Only X and Y of the returned point are used. Each goes through
                                ' ConvertFeetToProjectUnits and is stored as text; Z is ignored.
                                Dim VPXY As XYZ = GT.GetViewPositionOnSheet(vp, sh, True, MyDoc)
                                XValue = Me.ConvertFeetToProjectUnits(VPXY.X).ToString
                                YValue = Me.ConvertFeetToProjectUnits(VPXY.Y).ToString
                                Me.DoneInitializing = False
                                ' Columns 9 and 10 take X and Y. When no viewport is found, these
                                ' cells keep their old values.
                                ManageViewsDataGridView.Rows(cell.RowIndex).Cells(9).Value = XValue
                                ManageViewsDataGridView.Rows(cell.RowIndex).Cells(10).Value = YValue
                                Me.DoneInitializing = True
                            End If

                        Catch ex As Exception
                            ' An error on one view leaves its row unchanged, and the loop goes on
                            ' to the next view.
                            Dim t As String = ""
                        End Try
                    End If

                End If

            Next
        Catch ex As Exception
            ' An error here ends the remaining views, but the progress reset below still runs
            ' and the error is reported.
            computeError = ex.Message
        End Try

        ' The progress controls are reset and hidden, and a message reports either completion
        ' or the error that ended the pass.
        ProgressBottomLabel.Text = "Idle..." ' add progress bar
        ProgressBarBottom.Value = 0
        ProgressBottomLabel.Visible = False
        ProgressBarBottom.Visible = False
        If computeError <> "" Then
            MsgBox("Computing stopped before all selected viewports were done: " & computeError, , "Compute Selected Viewports")
        Else
            MsgBox("Done computing selected viewports.", , "Compute Selected Viewports")
        End If
    End Sub
    Private Sub ManageSheetsEditInExcelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManageSheetsEditInExcelButton.Click

    End Sub

    ''' <summary>
    ''' Process.Start hands the address to the shell, which opens it in the default browser; any
    ''' failure shows a message instead.
    ''' </summary>
    Private Sub WatchVideoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WatchVideoButton.Click
        Try
            System.Diagnostics.Process.Start("https://www.youtube.com/watch?v=OecZ-h6rQhw")
        Catch ex As Exception
            MsgBox("Unable to open video.  Please go to www.bimtools.example and click on the video link.", , "Web error")
        End Try
    End Sub

    ''' <summary>
    ''' Opens the user guide the same way as the video button, with its own fallback message.
    ''' </summary>
    Private Sub ViewUserGuideButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewUserGuideButton.Click
        Try
            System.Diagnostics.Process.Start("http://www.bimtools.example/Revit_To_Excel_and_Shared_Parameters_Tools_Documentation.html")
        Catch ex As Exception
            MsgBox("Unable to open documentation.  Please go to www.bimtools.example and click on the documentation tab.", , "Web error")
        End Try
    End Sub

    ''' <summary>
    ''' Pairs a level's name with its ID, both kept as strings.
    ''' </summary>
    Public Structure LevelMap
        Private _LevelName As String
        Private _LevelID As String
        Public Property LevelName() As String
            Get
                Return _LevelName
            End Get
            Set(ByVal value As String)
                _LevelName = value
            End Set
        End Property

        Public Property LevelID() As String
            Get
                Return _LevelID
            End Get
            Set(ByVal value As String)
                _LevelID = value
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Holds a sheet's number and name as plain strings.
    ''' </summary>
    Public Structure SheetInfoToCreate
        Public Number As String
        Public Name As String
    End Structure

    ''' <summary>
    ''' Members declared with Dim in a Structure are Public, so every field here can be set
    ''' directly.
    ''' </summary>
    Public Structure ViewInfoToCreate
        Dim Name As String
        Dim LevelName As String
        Dim SubDisciplineOverride As String
        Dim ViewTemplateName1 As String
        Dim ViewTemplateName2 As String
        Dim ViewTemplateName3 As String
        Dim ViewTemplateName4 As String
        Dim ViewType As String
        Dim PlaceOnSheetNum As String
    End Structure

    ''' <summary>
    ''' Holds one managed view's details as strings, with fields matching the kinds of values shown
    ''' in the grid, such as sheet number and X/Y.
    ''' </summary>
    Public Structure ViewInfoToManage
        Dim ID As String

        Dim Name As String
        Dim SheetNum As String
        Dim ScopeBox As String
        Dim Scale As String
        Dim Level As String
        Dim ViewType As String
        Dim Phase As String
        Dim PhaseFilter As String
        Dim X As String
        Dim Y As String
        Dim Title As String
    End Structure
End Class
