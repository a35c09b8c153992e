Imports System.IO
Imports System.Reflection
Imports Microsoft.Office.Interop

Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI


Partial Public Class DraftXL
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Builds a type name from size, units, font and style flags. It returns the existing text note
    ''' type with that name, compared case-insensitively, or else duplicates an existing type under
    ''' that name and sets its font, size and flags. For mm, Size 2.5, Arial and bold, the name is
    ''' "Imported_2.5mm Arial(Bold)"; in inches, Size 0.125 gives Imported_1/8" Arial. It returns
    ''' Nothing when duplication fails, and it needs an open transaction because it may create an
    ''' element.
    ''' </summary>
    Private Function GetOrSetTextTypeID(Size As Double, IsBold As String, IsItalic As String, IsUnderline As String, FontName As String, MyDoc As Document) As ElementId
        'See if a text type with the desired info exists in the project or has to be created
        'If the text type doesn't exist, it is created.


        Dim TextTypeID As ElementId = Nothing

        Dim TextTypeName As String = ""

        ' The style flags are compared with the text "True", so the caller passes them as strings.
        If InchesVsMmComboBox.Text = "mm" Then
            TextTypeName = "mm"
            TextTypeName = "Imported_" & Math.Round(Size, 2).ToString & TextTypeName & " " & FontName
        Else
            TextTypeName = Chr(34)
            TextTypeName = "Imported_" & GetFraction(Size) & TextTypeName & " " & FontName

        End If

        If IsBold = "True" Then
            TextTypeName = TextTypeName & "(Bold)"
        End If
        If IsItalic = "True" Then
            TextTypeName = TextTypeName & "(Italic)"
        End If
        If IsUnderline = "True" Then
            TextTypeName = TextTypeName & "(Underline)"
        End If

        ' Converts Size to feet, the unit the Text Size parameter is stored in: 2.5 mm becomes 2.5
        ' / 25.4 / 12 ≈ 0.0082 ft, and 0.125 in becomes about 0.0104 ft. The name above was built
        ' from the unconverted value.
        If InchesVsMmComboBox.Text = "mm" Then
            Size = Size / 25.4 / 12
        Else
            Size = Size / 12
        End If

        'First check if an appropriate text type already exists in this file
        Dim fec As New FilteredElementCollector(MyDoc)
        Dim textTypeIds As ICollection(Of ElementId) = fec.OfClass(GetType(TextNoteType)).ToElementIds()

        Dim thisTextNoteTypeId As ElementId
        Dim thisTextNoteType As TextNoteType

        For Each thisTextNoteTypeId In textTypeIds
            thisTextNoteType = TryCast(MyDoc.GetElement(thisTextNoteTypeId), TextNoteType)
            ' Matching by name lets repeated imports reuse the same type instead of creating a new
            ' one on each run.
            If thisTextNoteType.Name.ToLower = TextTypeName.ToLower Then
                TextTypeID = thisTextNoteType.Id
                Return TextTypeID
            End If
        Next


        Dim NewTextIsolate As TextNoteType
        Dim NewTextIsolateID As ElementId
        'if it gets here, then it didn't find a text note sub-type
        For Each NewTextIsolateID In textTypeIds
            NewTextIsolate = TryCast(MyDoc.GetElement(NewTextIsolateID), TextNoteType)
            Try
                Dim NewTextType As Element = NewTextIsolate.Duplicate(TextTypeName)
                Dim MyTextType As TextNoteType = TryCast(NewTextType, TextNoteType)

                If MyTextType IsNot Nothing Then

                    ' Parameters are looked up by their displayed names. If one is missing,
                    ' get_Parameter returns Nothing and the Set call throws, which lands in the
                    ' Catch below.
                    MyTextType.get_Parameter("Text Font").Set(FontName)
                    MyTextType.get_Parameter("Text Size").Set(Size)
                    MyTextType.get_Parameter("Background").Set(1)
                    If IsBold = "True" Then
                        MyTextType.get_Parameter("Bold").Set(1)
                    Else
                        MyTextType.get_Parameter("Bold").Set(0)
                    End If
                    If IsItalic = "True" Then
                        MyTextType.get_Parameter("Italic").Set(1)
                    Else
                        MyTextType.get_Parameter("Italic").Set(0)
                    End If
                    If IsUnderline = "True" Then
                        MyTextType.get_Parameter("Underline").Set(1)
                    Else
                        MyTextType.get_Parameter("Underline").Set(0)
                    End If
                    TextTypeID = MyTextType.Id

                    Exit For
                End If
            Catch
                ' Any failure, such as a name clash, ends the search and leaves TextTypeID as
                ' Nothing. DrawTextOnView then keeps the note's default type.
                Exit For
            End Try
        Next

        Return TextTypeID
    End Function

    ''' <summary>
    ''' Writes the decimal part of d over a power of ten and divides both by their greatest common
    ''' divisor. For 0.125 the digits are "125", so N1 = 125 and D1 = 10^3 = 1000; the loop finds
    ''' 125, giving "1/8". A nonzero whole-number part is put in front, so 1.5 gives "1 1/2". Whole numbers
    ''' have no index 1 after the split, and long decimal parts overflow an Integer; both fall back
    ''' to d rounded to three places, so 2 returns "2".
    ''' </summary>
    Public Function GetFraction(ByVal d As Double) As String
        Try
            Const m As Double = 1 'just set to 1 in this case
            Const n As Double = 10
            ' Chr(46) is the period. Double.ToString follows the current culture, so where the
            ' decimal separator differs the split yields one part and the fallback is used.
            Dim D1 As Integer = CInt(m * (n ^ d.ToString.Split(Chr(46))(1).Length))
            Dim N1 As Integer = CInt(d.ToString.Split(Chr(46))(1))
            Dim Y As Integer = N1
            Dim X As Integer = D1
            Dim r As Integer = 0
            ' Euclid's algorithm: when X reaches 0, Y holds the greatest common divisor of N1 and
            ' D1.
            Do Until X = 0
                r = X
                X = Y Mod X
                Y = r
            Loop
            Dim WholeSide As String = d.ToString.Split(Chr(46))(0)

            If WholeSide <> "0" Then Return WholeSide & " " & (N1 / Y & "/" & D1 / Y)
            Return (N1 / Y & "/" & D1 / Y)
        Catch ex As Exception
            Return Math.Round(d, 3).ToString
        End Try
    End Function

    ''' <summary>
    ''' Draws one detail line in the view and gives it a line style; it must run inside an open
    ''' transaction.
    ''' </summary>
    Private Sub DrawLineOnView(StartPoint As XYZ, EndPoint As XYZ, LineWeight As String, CurrentView As View, MyDoc As Document)
        Try
            Dim MyLine As Line = Line.CreateBound(StartPoint, EndPoint)
            Dim MyDetailCurve As DetailCurve = MyDoc.Create.NewDetailCurve(CurrentView, MyLine)

            Dim LineStyle As GraphicsStyle
            If LineWeight = "Thick" Then
                LineStyle = GlobalThickLineStyle
            Else
                LineStyle = GlobalThinLineStyle
            End If

            MyDetailCurve.LineStyle = LineStyle
        Catch ex As Exception
            ' Segments below Revit's minimum curve length fail here and are only recorded in
            ' GotSmallLineError. Any other error is shown at once, and drawing continues either
            ' way.
            If ex.Message.Contains("too small") Then
                GotSmallLineError = True
            Else
                TaskDialog.Show("Line Error", ex.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns the projection style of the Lines subcategory "Imported_ThickLine", creating it with
    ''' line weight 6 when it is absent; creation needs an open transaction. The name is searched
    ''' first because NewSubcategory fails for a name that already exists.
    ''' </summary>
    Private Function GetOrCreateThickLineStyle(ByVal MyDoc As Document) As GraphicsStyle
        Dim documentCategories As Categories = MyDoc.Settings.Categories

        Dim OSTypeThickLine As Category = documentCategories.Item(BuiltInCategory.OST_Lines)

        For Each mySubCat As Category In OSTypeThickLine.SubCategories
            If mySubCat.Name = "Imported_ThickLine" Then
                Return mySubCat.GetGraphicsStyle(GraphicsStyleType.Projection)
            End If
        Next

        ' didn't find an appropriate style, so add one

        Dim newSubCat As Category = MyDoc.Settings.Categories.NewSubcategory(OSTypeThickLine, "Imported_ThickLine")
        newSubCat.SetLineWeight(6, GraphicsStyleType.Projection)

        Return newSubCat.GetGraphicsStyle(GraphicsStyleType.Projection)

    End Function
    ''' <summary>
    ''' Returns the first Lines subcategory, in SubCategories order, whose name equals the text of
    ''' ThickLineStyleComboBox or "Imported_NormalLine". Otherwise it creates "Imported_NormalLine"
    ''' with line weight 4.
    ''' </summary>
    Private Function GetOrCreateNormalLineStyle(ByVal MyDoc As Document) As GraphicsStyle
        Dim documentCategories As Categories = MyDoc.Settings.Categories

        Dim OSTypeThickLine As Category = documentCategories.Item(BuiltInCategory.OST_Lines)

        For Each mySubCat As Category In OSTypeThickLine.SubCategories
            If mySubCat.Name = ThickLineStyleComboBox.Text Or mySubCat.Name = "Imported_NormalLine" Then
                Return mySubCat.GetGraphicsStyle(GraphicsStyleType.Projection)
            End If
        Next

        ' didn't find an appropriate style, so add one

        Dim newSubCat As Category = MyDoc.Settings.Categories.NewSubcategory(OSTypeThickLine, "Imported_NormalLine")
        newSubCat.SetLineWeight(4, GraphicsStyleType.Projection)

        Return newSubCat.GetGraphicsStyle(GraphicsStyleType.Projection)

    End Function
    ''' <summary>
    ''' Same lookup as the other style methods: it matches the name chosen in ThinLineStyleComboBox
    ''' or "Imported_ThinLine", and creates "Imported_ThinLine" with line weight 2 when neither
    ''' exists.
    ''' </summary>
    Private Function GetOrCreateThinLineStyle(ByVal MyDoc As Document) As GraphicsStyle

        Dim documentCategories As Categories = MyDoc.Settings.Categories
        Dim OSTypeThickLine As Category = documentCategories.Item(BuiltInCategory.OST_Lines)

        For Each mySubCat As Category In OSTypeThickLine.SubCategories
            If mySubCat.Name = ThinLineStyleComboBox.Text Or mySubCat.Name = "Imported_ThinLine" Then
                Return mySubCat.GetGraphicsStyle(GraphicsStyleType.Projection)
            End If
        Next

        Dim newSubCat As Category = MyDoc.Settings.Categories.NewSubcategory(OSTypeThickLine, "Imported_ThinLine")
        newSubCat.SetLineWeight(2, GraphicsStyleType.Projection)

        Return newSubCat.GetGraphicsStyle(GraphicsStyleType.Projection)
    End Function

    ''' <summary>
    ''' (X, Y) is the cell's top-left corner; Height extends downward and Length to the right. A
    ''' border code of 1 draws a "Normal" line, 2 draws a "Thick" line, and any other value draws
    ''' nothing. For X = 0, Y = 0, Length = 0.5 and Height = 0.1, the top runs from (0,0) to (0.5,0)
    ''' and the right from (0.5,0) to (0.5,-0.1). The sides are drawn clockwise.
    ''' </summary>
    Private Sub DrawCellOnView(X As Double, Y As Double, Height As Double, Length As Double, TopBorder As Integer, BottomBorder As Integer, LeftBorder As Integer, RightBorder As Integer, CurrentView As View, MyDoc As Document)

        If TopBorder = 1 Then
            DrawLineOnView(New XYZ(X, Y, 0), New XYZ(X + Length, Y, 0), "Normal", CurrentView, MyDoc)
        End If
        If RightBorder = 1 Then
            DrawLineOnView(New XYZ(X + Length, Y, 0), New XYZ(X + Length, Y - Height, 0), "Normal", CurrentView, MyDoc)
        End If
        If BottomBorder = 1 Then
            DrawLineOnView(New XYZ(X + Length, Y - Height, 0), New XYZ(X, Y - Height, 0), "Normal", CurrentView, MyDoc)
        End If
        If LeftBorder = 1 Then
            DrawLineOnView(New XYZ(X, Y - Height, 0), New XYZ(X, Y, 0), "Normal", CurrentView, MyDoc)
        End If

        ' All normal-weight sides are drawn before any thick side.
        If TopBorder = 2 Then
            DrawLineOnView(New XYZ(X, Y, 0), New XYZ(X + Length, Y, 0), "Thick", CurrentView, MyDoc)
        End If
        If RightBorder = 2 Then
            DrawLineOnView(New XYZ(X + Length, Y, 0), New XYZ(X + Length, Y - Height, 0), "Thick", CurrentView, MyDoc)
        End If
        If BottomBorder = 2 Then
            DrawLineOnView(New XYZ(X + Length, Y - Height, 0), New XYZ(X, Y - Height, 0), "Thick", CurrentView, MyDoc)
        End If
        If LeftBorder = 2 Then
            DrawLineOnView(New XYZ(X, Y - Height, 0), New XYZ(X, Y, 0), "Thick", CurrentView, MyDoc)
        End If
    End Sub

    ''' <summary>
    ''' Creates an arc from StartPoint to EndPoint that passes through MidPoint, using the default
    ''' line style. There is no Try, so any error goes to the caller.
    ''' </summary>
    Private Sub DrawArcOnView(StartPoint As XYZ, EndPoint As XYZ, MidPoint As XYZ, CurrentView As View, MyDoc As Document)
        Dim MyArc As Arc = Arc.Create(StartPoint, EndPoint, MidPoint)
        Dim MyDetailCurve As DetailCurve = MyDoc.Create.NewDetailCurve(CurrentView, MyArc)

    End Sub
    Private Sub DrawCircleOnView(Center As XYZ, Radius As Double, CurrentView As View, MyDoc As Document)
        ' Creates a full circle in the XY plane, sweeping from angle 0 to 2π along the X and Y
        ' axes.
        Dim MyArc As Arc = Arc.Create(Center, Radius, 0, 2 * Math.PI, New XYZ(1, 0, 0), New XYZ(0, 1, 0))
        Dim MyDetailCurve As DetailCurve = MyDoc.Create.NewDetailCurve(CurrentView, MyArc)

    End Sub
    ''' <summary>
    ''' Places a text note with one of nine alignments, chosen by a justification code from 1 to 9.
    ''' The note is rotated by 0, 90 or -90 degrees, and TextTypeID is applied when it is given.
    ''' </summary>
    Private Sub DrawTextOnView(InsertionPoint As XYZ, LineWidth As Double, Justification As String, MyAngle As Double, MyText As String, CurrentView As View, MyDoc As Document, TextTypeID As ElementId)
        Dim MyTextAlignment As TextAlignFlags = 0

        'MyTextAlignment:
        '    TextAlignLeftTop = 576,
        '    TextAlignCenterTop = 640,
        '    TextAlignRightTop = 768,
        '    TextAlignLeftMiddle = 1088,
        '    TextAlignCenterMiddle = 1152,
        '    TextAlignRightMiddle = 1280,
        '    TextAlignLeftBottom = 2112,
        '    TextAlignCenterBottom = 2176,
        '    TextAlignRightBottom = 2304, 

        If Justification = 1 Then 'TL 
            MyTextAlignment = TextAlignFlags.TextAlignLeftTop
        ElseIf Justification = 2 Then '"TC"
            MyTextAlignment = TextAlignFlags.TextAlignCenterTop
        ElseIf Justification = 3 Then  '"TR"
            MyTextAlignment = TextAlignFlags.TextAlignRightTop
        ElseIf Justification = 4 Then  '"ML"
            MyTextAlignment = TextAlignFlags.TextAlignLeftMiddle
        ElseIf Justification = 5 Then  '"MC"
            MyTextAlignment = TextAlignFlags.TextAlignCenterMiddle
        ElseIf Justification = 6 Then  '"MR"
            MyTextAlignment = TextAlignFlags.TextAlignRightMiddle
        ElseIf Justification = 7 Then  '"BL"
            MyTextAlignment = TextAlignFlags.TextAlignLeftBottom
        ElseIf Justification = 8 Then  '"BC"
            MyTextAlignment = TextAlignFlags.TextAlignCenterBottom
        ElseIf Justification = 9 Then  '"BR"
            MyTextAlignment = TextAlignFlags.TextAlignRightBottom
        Else
            ' Codes outside 1 to 9, including 0, fall back to left-top alignment.
            MyTextAlignment = TextAlignFlags.TextAlignLeftTop
        End If
        ' Moves the insertion point down by 0.025 / 12 ft, which is 0.025 inch.
        InsertionPoint = InsertionPoint - (New XYZ(0, 0.025, 0) / 12)

        ' Insert a text note. 
        Dim MyWidthDir As XYZ = New XYZ(1, 0, 0)
        Dim MyUpDir As XYZ = New XYZ(0, 1, 0)
        ' At 90 degrees the text reads upward, with width along +Y and up along -X; at -90 it
        ' reads downward. Any other angle keeps the text horizontal.
        If MyAngle = 90 Then
            MyWidthDir = New XYZ(0, 1, 0)
            MyUpDir = New XYZ(-1, 0, 0)
        ElseIf MyAngle = -90 Then
            MyWidthDir = New XYZ(0, -1, 0)
            MyUpDir = New XYZ(1, 0, 0)
        End If

        ' make the text note:
        Dim MyTextNote As TextNote = MyDoc.Create.NewTextNote(CurrentView, InsertionPoint,
                                                              MyWidthDir,
                                                              MyUpDir, LineWidth, MyTextAlignment,
                                                              MyText)
        ' With no type id, the note keeps the type NewTextNote gave it. Keep Readable is set to 0
        ' only after the type change.
        If TextTypeID IsNot Nothing And MyTextNote IsNot Nothing Then
            MyTextNote.ChangeTypeId(TextTypeID)

            MyTextNote.get_Parameter("Keep Readable").Set(0)
        End If

    End Sub

    ''' <summary>
    ''' Returns a drafting view named ViewName. An existing non-template view with that name is
    ''' emptied of text, curves and detail components and then reused; otherwise a new drafting view
    ''' is created and renamed. It returns Nothing when renaming fails. It opens and commits its own
    ''' transaction, so it must not be called while another transaction is open.
    ''' </summary>
    Private Function CreateOrReplaceDraftingView(MyDoc As Document, MyUIDoc As UIDocument, ViewName As String, ReplaceExisting As Boolean) As View
        ' When the target is the active view, the first other open view is made active before the
        ' transaction starts. If no other view is open, the active view stays unchanged.
        If MyDoc.ActiveView.Name = ViewName Then
            Dim uiviews = MyUIDoc.GetOpenUIViews()
            For Each UIView As UIView In uiviews
                If UIView.ViewId <> MyDoc.ActiveView.Id Then
                    MyUIDoc.ActiveView = MyDoc.GetElement(UIView.ViewId)
                    Exit For
                End If
            Next
        End If

        'THEN check for existing view of same name:
        Dim MyViewTransaction As New Transaction(MyDoc, "Create drafting view")
        MyViewTransaction.Start()
        Dim fec As New FilteredElementCollector(MyDoc)
        Dim ViewElementFilter As New ElementCategoryFilter(BuiltInCategory.OST_Views)
        Dim ViewColl As ICollection(Of Element) = fec.WherePasses(ViewElementFilter).ToElements
        For Each MyElement As Element In ViewColl
            If TypeOf (MyElement) Is View = True Then
                Dim MyView As View = TryCast(MyElement, View)
                If MyView.IsTemplate = False Then
                    If MyView.Name = ViewName Then
                        ' Whatever ReplaceExisting holds, a matching view is emptied and returned,
                        ' and the transaction is committed before returning.
                        If ReplaceExisting Then
                            If MyDoc.ActiveView.Name = ViewName Then
                                DeleteAllLineworkInView(MyView)
                                MyViewTransaction.Commit()
                                Return MyView
                            Else
                                DeleteAllLineworkInView(MyView)
                                MyViewTransaction.Commit()
                                Return MyView
                            End If
                        Else
                            DeleteAllLineworkInView(MyView)
                            MyViewTransaction.Commit()
                            Return MyView
                        End If
                    End If
                End If
            End If
        Next
        Dim ViewDidNotWork As Boolean = False
        Dim fec3 As New FilteredElementCollector(MyDoc)
        Dim ViewFamilyTypes As ICollection(Of Element) = fec3.OfClass(GetType(ViewFamilyType)).ToElements
        Dim DraftingViewFamilyType As ViewFamilyType
        For Each MyElement As Element In ViewFamilyTypes
            Dim MyViewFamilyType As ViewFamilyType = TryCast(MyElement, ViewFamilyType)
            If MyViewFamilyType IsNot Nothing Then
                If MyViewFamilyType.ViewFamily = ViewFamily.Drafting Then

                    DraftingViewFamilyType = MyViewFamilyType
                    Exit For
                End If
            End If
        Next
        Dim MyView2 As View = MyDoc.Create.NewViewDrafting

        'Change View Name
        Try
            ' When Revit rejects the name, the new view is deleted, the message is shown and
            ' Nothing is returned. The commit below still runs, so the deletion is kept.
            MyView2.Name = ViewName
        Catch ex As Exception
            MyDoc.Delete(MyView2.Id)
            ViewDidNotWork = True
            TaskDialog.Show("Error", ex.Message)
        End Try

        MyViewTransaction.Commit()
        If ViewDidNotWork = False Then
            Return MyView2
        Else
            Return Nothing
        End If


    End Function

    ''' <summary>
    ''' Deletes every text note, curve element and detail component owned by the view, using the
    ''' MyDoc field, and needs an open transaction. A new collector is built for each kind because
    ''' filters added to one collector combine, and two class filters together would match nothing.
    ''' </summary>
    Private Sub DeleteAllLineworkInView(CurrentView As View)
        Dim fec As New FilteredElementCollector(MyDoc, CurrentView.Id)
        Dim ElementIds As ICollection(Of ElementId) = fec.OfClass(GetType(TextNote)).ToElementIds()
        For Each MyElementID As ElementId In ElementIds
            MyDoc.Delete(MyElementID)
        Next
        Dim fec2 As New FilteredElementCollector(MyDoc, CurrentView.Id)
        Dim CurveIDList As ICollection(Of ElementId) = fec2.OfClass(GetType(CurveElement)).ToElementIds
        For Each MyCurveID As ElementId In CurveIDList
            MyDoc.Delete(MyCurveID)
        Next
        Dim fec3 As New FilteredElementCollector(MyDoc, CurrentView.Id)
        Dim DetailItemIDList As ICollection(Of ElementId) = fec3.OfCategoryId(MyDoc.Settings.Categories.Item(BuiltInCategory.OST_DetailComponents).Id).ToElementIds
        For Each MyDetailItemID As ElementId In DetailItemIDList
            MyDoc.Delete(MyDetailItemID)
        Next
    End Sub

    ''' <summary>
    ''' Lets the user choose a spreadsheet and puts its path in ExcelFileNameTextBox, which raises
    ''' TextChanged. It then proposes a view name from the file and enables GroupBox1.
    ''' </summary>
    Private Sub SelectFileButton_Click(sender As System.Object, e As System.EventArgs) Handles SelectFileButton.Click
        'allow the user to select the Excel file
        Dim fileName As String = ""
        ' For a workshared model, the dialog starts in the central model's folder; otherwise the
        ' dialog uses its own default.
        Dim CentralModelPath As ModelPath = MyDoc.GetWorksharingCentralModelPath
        If CentralModelPath IsNot Nothing Then
            Dim worksharedPath As String = ModelPathUtils.ConvertModelPathToUserVisiblePath(CentralModelPath)
            fileName = IO.Path.GetDirectoryName(worksharedPath)
        End If

        Dim FD As New OpenFileDialog
        If fileName <> "" Then
            FD.InitialDirectory = fileName
        End If
        FD.Filter = "Excel files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*"
        Dim DR As System.Windows.Forms.DialogResult
        DR = FD.ShowDialog()
        If DR = DialogResult.OK Then
            Try
                ExcelFileNameTextBox.Text = FD.FileName
                'Be nice to the user, make a guess as to what the Revit FloorPlanViewName should be based on the file name:
                Dim MyFile As New IO.FileInfo(ExcelFileNameTextBox.Text)
                Dim FileNameStr As String = MyFile.Name
                ' The suggested name is the file name up to its first period, plus "_" and the
                ' selected list item without its first character. "Doors.xlsx" with item "XSheet1"
                ' gives "Doors_Sheet1". Failures here are ignored and leave the name box as it
                ' was.
                Dim FN() As String = FileNameStr.Split(Chr(46))
                Try
                    If ListBox1.SelectedItem IsNot Nothing Then
                        RevitViewNameTextBox.Text = FN(0) & "_" & Microsoft.VisualBasic.Strings.Right(ListBox1.SelectedItem.ToString, Len(ListBox1.SelectedItem.ToString) - 1)
                    Else
                        RevitViewNameTextBox.Text = FN(0)
                    End If

                Catch regularEX As Exception

                End Try
                GroupBox1.Enabled = True

            Catch IOEX As Exception
                ' Any other failure shows the error and returns before GroupBox1 is enabled.
                MsgBox("Cannot load File: " & FD.FileName & vbCrLf & "Error: " & IOEX.ToString)
                Exit Sub
            End Try


        End If
    End Sub

    Private Sub ExcelFileNameTextBox_TextChanged(sender As Object, e As EventArgs) Handles ExcelFileNameTextBox.TextChanged
        ' Runs on every text change, including when SelectFileButton_Click fills the box.
        RefreshRadioVisibilityOptions()

    End Sub

    ''' <summary>
    ''' Closes and kills every Excel process that is not in ExcelProcessIDsOnStartup, discarding
    ''' unsaved changes. All errors are caught and ignored, so when the startup list is Nothing,
    ''' nothing is closed.
    ''' </summary>
    Private Sub CloseExcelWithoutSave()
        Try
            Dim processes As Process() = Process.GetProcessesByName("Excel")

            For Each p As Process In processes

                ' For the first such process, the workbook is closed without saving, Excel is quit
                ' if no workbooks remain, and the COM objects are released and cleared. For later
                ' processes the fields are already Nothing, so that step throws into the inner
                ' Catch, but the process is still killed.
                If Not (Me.ExcelProcessIDsOnStartup.Contains(p.Id)) Then
                    Try
                        mExcelWorkbook.Close(False, Missing.Value, Missing.Value)

                        If Me.mExcelApplication.Workbooks.Count = 0 Then
                            Me.mExcelApplication.Quit()
                        End If

                        System.Runtime.InteropServices.Marshal.ReleaseComObject(Me.mExcelWorkbook)
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(Me.mExcelApplication)
                        If Me.mExcelWorkbooks IsNot Nothing Then
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(mExcelWorkbooks)
                        End If

                        System.GC.Collect()

                        Me.mExcelWorkbook = Nothing
                        Me.mExcelApplication = Nothing
                        Me.mExcelWorkbooks = Nothing
                    Catch TryEX As Exception
                        Dim TryEX2 As String = TryEX.Message
                        Dim TryEX3 As String = TryEX2
                    End Try

                    ' Killing runs whether or not the close above succeeded.
                    p.Kill()
                End If


            Next
        Catch EX As Exception
            Dim EX2 As String = EX.Message
            Dim Ex3 As String = EX2
        End Try
    End Sub

    ''' <summary>
    ''' Reports whether the file cannot be opened for exclusive read-write access. Only an
    ''' IOException counts as locked; other errors, such as missing permission, go to the caller.
    ''' The stream is closed in Finally, so the check itself leaves the file unlocked.
    ''' </summary>
    Protected Overridable Function IsFileLocked(ByVal file As FileInfo) As Boolean
        Dim stream As FileStream = Nothing

        Try

            stream = file.Open(FileMode.Open, FileAccess.ReadWrite, FileShare.None)

        Catch ex As IOException

            Return True

        Finally

            If stream IsNot Nothing Then
                stream.Close()
            End If

        End Try

        Return False
    End Function

End Class
