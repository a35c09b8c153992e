Imports Autodesk.Revit.ApplicationServices.Application
Imports Autodesk.Revit.DB

Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Imports System.IO

Public Class XLParamWriterForm

    ''' <summary>
    ''' ExternalCommandData handed in when the form is created. The constructor takes the UI
    ''' application from it, and through that the active document, which every collector, lookup and
    ''' transaction in this form uses.
    ''' </summary>
    Dim RevitData As Autodesk.Revit.UI.ExternalCommandData
    ''' <summary>
    ''' The filtered element set that both import and export walk. The progress bar maximum comes
    ''' from its Size, and so does the row count of the exported named range. The Load handler
    ''' closes the form when this set is empty.
    ''' </summary>
    Dim ElementsToModify As Autodesk.Revit.DB.ElementSet
    Dim CentralFolder As String
    ''' <summary>
    ''' Workbook path shared by every action. The constructor sets a default file in the
    ''' configuration folder under Documents. Each open or save dialog and each template setup
    ''' overwrites it, so the last file chosen is the one later actions reuse.
    ''' </summary>
    Dim MyFilePath As String

    ''' <summary>
    ''' One data row of the sheet as ReadXLToArray stores it. The two key values come from columns A
    ''' and B. Every value from column C rightward is joined into one tab-separated string with a
    ''' trailing tab, which GetSpecificValueFromString later splits by column index.
    ''' </summary>
    Structure XLParameterInfo
        Dim Value1ToMatch As String
        Dim Value2ToMatch As String
        Dim ValuesToWrite As String
    End Structure

    ''' <summary>
    ''' Rows read from row 7 downward, each ReDim Preserve setting the upper bound to the current
    ''' row index, so after a read the length equals the number of rows found. When a read finds no
    ''' data row the array is Nothing.
    ''' </summary>
    Dim AllParametersFromExcel() As XLParameterInfo
    ''' <summary>
    ''' Header texts from A5 and B5 that name the one or two key parameters. "ElementId" in any
    ''' letter case means the element's integer id instead of a parameter value. An empty B5 makes
    ''' rows match on the first key alone.
    ''' </summary>
    Dim ParameterNameToMatch1 As String
    Dim ParameterNameToMatch2 As String
    ''' <summary>
    ''' Header texts from row 5, from column C rightward up to the first blank cell. Index k here
    ''' belongs to sheet column k+3, so index 0 is column C, and to field k of each row's
    ''' tab-separated values.
    ''' </summary>
    Dim ParameterNamesToWrite() As String
    Dim MyApp As Autodesk.Revit.UI.UIApplication
    Dim MyDoc As Autodesk.Revit.DB.Document

    ''' <summary>
    ''' Owning form that does all parameter reading and writing. This form only routes text between
    ''' the sheet and its GetParameterValuebyName, WriteElementParameters, MoveAtoB, GetSymbolRef
    ''' and GetListOfPropertiesAndParametersFromSet calls.
    ''' </summary>
    Dim CallingForm As ParameterXfmrForm

    ''' <summary>
    ''' Excel objects set by InitializeExcel and kept for the life of the form. ReadXLToArray and
    ''' the export loop read and write only through mExcelWorksheet, so InitializeExcel must run
    ''' before either of them.
    ''' </summary>
    Private mExcelApplication As Microsoft.Office.Interop.Excel.Application
    Private mExcelWorkbook As Microsoft.Office.Interop.Excel.Workbook
    Private mExcelWorksheet As Microsoft.Office.Interop.Excel.Worksheet

    ''' <summary>
    ''' The fields are filled before InitializeComponent runs. The designer code sets the
    ''' selected-parameters option to checked, and its CheckedChanged handler calls RunRadioRefresh,
    ''' which reads CallingForm and MyDoc.
    ''' </summary>
    Public Sub New(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByVal ElementsList As Autodesk.Revit.DB.ElementSet, ByVal MyCallingForm As ParameterXfmrForm)

        Me.RevitData = revit
        Me.ElementsToModify = ElementsList
        Me.CallingForm = MyCallingForm
        MyApp = RevitData.Application
        MyDoc = MyApp.ActiveUIDocument.Document

        ' Builds the default workbook path. CreateDirectory leaves an existing folder as it is, so
        ' repeating it on every opening does no harm to files already there.
        Dim UserConfigurationFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim LocalConfigurationFolder As String = UserConfigurationFolder & "\RFTools Files\"
        My.Computer.FileSystem.CreateDirectory(LocalConfigurationFolder)
        MyFilePath = LocalConfigurationFolder & "XLParameterWriterData.xlsx"

        ' This call is required by the designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Import. The user picks a workbook, which is read into memory. The user then chooses which
    ''' missing parameters may be created. Next, every element in the filtered set is matched
    ''' against the rows and written inside one transaction, and finally the collected problems and
    ''' created parameter names are shown.
    ''' </summary>
    Private Sub WriteParamFromXLButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WriteParamFromXLButton.Click

        Dim myFilePicker As System.Windows.Forms.OpenFileDialog

        myFilePicker = New System.Windows.Forms.OpenFileDialog()
        Dim SetupFolder As String
        Dim UserConfigurationFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim LocalConfigurationFolder As String = UserConfigurationFolder & "\RFTools Files\"
        My.Computer.FileSystem.CreateDirectory(LocalConfigurationFolder)
        SetupFolder = LocalConfigurationFolder
        myFilePicker.FileName = "XLParameterWriterData.xlsx"
        myFilePicker.InitialDirectory = SetupFolder
        myFilePicker.Filter = "Excel files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*"
        ' Cancelling the dialog returns before the transaction starts or Excel is touched, so
        ' nothing in the model or the workbook changes.
        Dim ReturnValue As DialogResult = myFilePicker.ShowDialog()
        If ReturnValue = DialogResult.OK Then

            ' Storing the chosen path makes later template and export actions open this same file
            ' by default.
            MyFilePath = myFilePicker.FileName 'Remember the folder that user chose for next time

            Dim thisElement As Autodesk.Revit.DB.Element
            Dim strThisElement, strPreviousType, strPreviousFamily As String
            ' Holds distinct problem messages and per-element failure notes for the closing
            ' report. It has room for 10001 entries, and j is both the next free index and the
            ' count shown.
            Dim strElementsWithExcessiveParamValueLength(10000) As String
            Dim strValue As String
            strThisElement = ""
            strPreviousType = ""
            strPreviousFamily = ""
            strValue = ""
            Dim counter, i As Integer
            Dim j As Integer = 0
            Dim t As Transaction
            ' The whole import runs as one transaction. It starts before the workbook is read and
            ' before the creation dialog opens. It is committed after the element loop even when
            ' that loop ends in its outer catch, so every change made before a failure stays in
            ' the model.
            t = New Transaction(MyDoc, "Parameter Xfmr")
            t.Start()
            ' The workbook window is opened visible and read into the fields. It is then saved,
            ' which writes any unsaved edits in the open workbook to disk before Revit is changed.
            Try
                Me.InitializeExcel(MyFilePath, True)
                ReadXLToArray()
                mExcelWorkbook.Save()
            Catch ex As Exception
                t.RollBack()
                MsgBox("Cannot load Excel File: " & MyFilePath & vbCrLf & "Error: " & ex.ToString)
                Exit Sub
            End Try

            'Need to check if parameter exists and create it before writing to it.  Need to do this
            'before running the write routine because when using Length_Sec the value will change if a new
            'paramter is created.
            Dim PNTC As ParameterToCreateSelector
            ' The creation dialog is offered every column name from row 5. Its NamesToCreate
            ' result can be Nothing, which the creation step checks before searching it.
            PNTC = New ParameterToCreateSelector(ParameterNamesToWrite)
            PNTC.ShowDialog()


            Dim ParamNamesToCreate() As String = PNTC.NamesToCreate
            Dim NewParamNames() As String

            ' Progress counts elements, not sheet rows. Refresh and DoEvents keep the form
            ' repainting during what can be a long loop over a large set.
            ProgressBar1.Maximum = ElementsToModify.Size
            ProgressBar1.Value = 0
            Me.Refresh()
            Dim ParametersCreated As Integer = 0
            Try
                ' Each element tries the rows in sheet order, and the first matching row wins.
                ' After that row's columns are written, Exit For leaves the row loop, so a later
                ' row with the same key never applies to the same element.
                For Each thisElement In ElementsToModify

                    strThisElement = thisElement.Name
                    ProgressBar1.Value += 1
                    Me.Refresh()
                    System.Windows.Forms.Application.DoEvents()

                    ' These family and type names serve only as text in failure notes. For an
                    ' element that is not a family instance, TryCast gives Nothing and reading
                    ' Symbol throws, so the catch uses the element name for both.
                    Dim iFamInst As Autodesk.Revit.DB.FamilyInstance
                    Try
                        iFamInst = TryCast(thisElement, Autodesk.Revit.DB.FamilyInstance)
                        strPreviousType = iFamInst.Symbol.Name
                        strPreviousFamily = iFamInst.Symbol.Family.Name
                    Catch ex As Exception
                        strPreviousType = thisElement.Name
                        strPreviousFamily = strPreviousType
                    End Try

                    ' Loops over the stored rows. If the last read found no rows,
                    ' AllParametersFromExcel is Nothing, Length throws, and control goes to the
                    ' outer catch, which reports the element being processed.
                    For counter = 0 To AllParametersFromExcel.Length - 1
                        Try
                            Dim Value1 As String
                            Dim Value2 As String
                            Dim ParameterNamesExist As Boolean
                            ' The key values are looked up through the calling form with "Either"
                            ' and False on every row pass. The special key name ElementId bypasses
                            ' the lookup and uses the integer id text instead.
                            If UCase(ParameterNameToMatch1) = "ELEMENTID" Then
                                Value1 = thisElement.Id.IntegerValue.ToString
                            Else
                                Value1 = CallingForm.GetParameterValuebyName(thisElement, ParameterNameToMatch1, MyDoc, "Either", False)
                            End If
                            If ParameterNameToMatch2 <> "" Then
                                If UCase(ParameterNameToMatch2) = "ELEMENTID" Then
                                    Value2 = thisElement.Id.IntegerValue.ToString
                                Else
                                    Value2 = CallingForm.GetParameterValuebyName(thisElement, ParameterNameToMatch2, MyDoc, "Either", False)
                                End If
                            Else
                                Value2 = ""
                            End If

                            ' Compares case-insensitively, and both keys must match when B5 is
                            ' set. Example: A5 "ElementId", B5 blank, row 7 column A "123456". The
                            ' element with id 123456 gives Value1 "123456", and the empty second
                            ' key makes the right side true, so row 7 applies. With two keys,
                            ' "LEVEL 1" and "d-101" in the sheet match element values "Level 1"
                            ' and "D-101".
                            If UCase(AllParametersFromExcel(counter).Value1ToMatch) = UCase(Value1) And (ParameterNameToMatch2 = "" Or UCase(AllParametersFromExcel(counter).Value2ToMatch) = UCase(Value2)) Then
                                ParameterNamesExist = True
                                Dim c1 As Integer = 0
                                ' Walks the header columns in order. Column c1 of the sheet row is
                                ' field c1 of ValuesToWrite, so the writes follow the
                                ' left-to-right order of row 5.
                                For c1 = 0 To ParameterNamesToWrite.Length - 1
                                    ' Takes field c1 of the tab-joined row. Example: ValuesToWrite
                                    ' "Door A\t3\t" splits into "Door A", "3" and an empty
                                    ' trailing field, and c1 = 1 gives "3".
                                    Dim strValueToWrite As String = GetSpecificValueFromString(AllParametersFromExcel(counter).ValuesToWrite, c1)
                                    strValue = ""

                                    'Customization should go here***************************************************************************************************
                                    If ParameterNamesToWrite(c1).ToLower = "element.type" Or ParameterNamesToWrite(c1).ToLower = "type" Then
                                        ' A type column changes the element's type. The enum scan
                                        ' finds the BuiltInCategory whose integer equals the
                                        ' element's category id. If none matches, builtInCat keeps
                                        ' its default. An element whose Category is Nothing throws
                                        ' here, and the row catch records it.
                                        strPreviousType = ""
                                        strPreviousFamily = ""
                                        Dim builtInCat As Autodesk.Revit.DB.BuiltInCategory
                                        For Each enuBuiltInCategory As Autodesk.Revit.DB.BuiltInCategory In System.Enum.GetValues(GetType(Autodesk.Revit.DB.BuiltInCategory))
                                            If (thisElement.Category.Id.IntegerValue = enuBuiltInCategory) Then
                                                builtInCat = enuBuiltInCategory
                                                Exit For
                                            End If
                                        Next
                                        Dim CatTypes As ICollection(Of Element)
                                        Dim oTypeCollector As Autodesk.Revit.DB.FilteredElementCollector
                                        Dim oCategoryFilter As Autodesk.Revit.DB.ElementCategoryFilter
                                        Dim oClassFilter As Autodesk.Revit.DB.ElementClassFilter
                                        Dim oAND As Autodesk.Revit.DB.LogicalAndFilter
                                        Try
                                            ' Collects the element types of that category. If
                                            ' building the collector throws, CatTypes stays
                                            ' Nothing, and the Count test below throws into the
                                            ' row catch.
                                            oTypeCollector = New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
                                            oCategoryFilter = New Autodesk.Revit.DB.ElementCategoryFilter(builtInCat)
                                            oClassFilter = New Autodesk.Revit.DB.ElementClassFilter(GetType(Autodesk.Revit.DB.ElementType))
                                            oAND = New Autodesk.Revit.DB.LogicalAndFilter(oCategoryFilter, oClassFilter)
                                            CatTypes = oTypeCollector.WherePasses(oAND).ToElements
                                        Catch ex As Exception
                                            Dim MESS As String = ex.Message
                                        End Try
                                        If CatTypes.Count > 0 Then
                                            Dim MyFamilyInstance As Autodesk.Revit.DB.FamilyInstance
                                            Dim MyFamilyType As Autodesk.Revit.DB.FamilySymbol
                                            Dim MyWall As Autodesk.Revit.DB.Wall
                                            Dim MyWallType As Autodesk.Revit.DB.WallType
                                            Dim MyFloor As Autodesk.Revit.DB.Floor
                                            Dim MyFloorType As Autodesk.Revit.DB.FloorType
                                            ' For family instances, only symbols of the element's
                                            ' own family are candidates, and the name must equal
                                            ' the cell text exactly, letter case included. With no
                                            ' match the symbol stays as it was and no problem is
                                            ' recorded.
                                            MyFamilyInstance = TryCast(thisElement, Autodesk.Revit.DB.FamilyInstance)
                                            If (MyFamilyInstance IsNot Nothing) Then
                                                strPreviousType = MyFamilyInstance.Symbol.Name
                                                strPreviousFamily = MyFamilyInstance.Symbol.Family.Name
                                                Dim strUsedTypeNameList As String = ""
                                                MyFamilyType = Nothing
                                                For Each ThisITypeElement As Element In CatTypes 'Find the family type that has this value as its name.
                                                    Dim CandidateFamilyType As Autodesk.Revit.DB.FamilySymbol = TryCast(ThisITypeElement, Autodesk.Revit.DB.FamilySymbol)
                                                    If CandidateFamilyType Is Nothing Then
                                                    ElseIf (CandidateFamilyType.Family.Name = strPreviousFamily AndAlso CandidateFamilyType.Name = strValueToWrite) Then
                                                        MyFamilyType = CandidateFamilyType
                                                        Exit For
                                                    End If
                                                Next
                                                If Not MyFamilyType Is Nothing Then
                                                    MyFamilyInstance.Symbol = MyFamilyType
                                                End If
                                            Else
                                                ' Walls and floors search every wall or floor type
                                                ' of the category for an exact name match. Element
                                                ' kinds other than family instance, wall and floor
                                                ' are left unchanged by a type column.
                                                MyWall = TryCast(thisElement, Autodesk.Revit.DB.Wall)
                                                If (MyWall IsNot Nothing) Then
                                                    Dim strUsedTypeNameList As String = ""
                                                    MyWallType = Nothing
                                                    For Each ThisITypeElement As Element In CatTypes 'Find the wall type that has this value as its name.
                                                        Dim CandidateWallType As Autodesk.Revit.DB.WallType = TryCast(ThisITypeElement, Autodesk.Revit.DB.WallType)
                                                        If CandidateWallType Is Nothing Then
                                                        ElseIf (CandidateWallType.Name = strValueToWrite) Then
                                                            MyWallType = CandidateWallType
                                                            Exit For
                                                        End If
                                                    Next
                                                    If Not MyWallType Is Nothing Then
                                                        MyWall.WallType = MyWallType
                                                    End If
                                                Else
                                                    MyFloor = TryCast(thisElement, Autodesk.Revit.DB.Floor)
                                                    If (MyFloor IsNot Nothing) Then
                                                        Dim strUsedTypeNameList As String = ""
                                                        MyFloorType = Nothing
                                                        For Each ThisITypeElement As Element In CatTypes 'Find the floor type that has this value as its name.
                                                            Dim CandidateFloorType As Autodesk.Revit.DB.FloorType = TryCast(ThisITypeElement, Autodesk.Revit.DB.FloorType)
                                                            If CandidateFloorType Is Nothing Then
                                                            ElseIf (CandidateFloorType.Name = strValueToWrite) Then
                                                                MyFloorType = CandidateFloorType
                                                                Exit For
                                                            End If
                                                        Next
                                                        If Not MyFloorType Is Nothing Then
                                                            MyFloor.FloorType = MyFloorType
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                        ' Cleared so the check after the branches sees nothing to
                                        ' report for this column.
                                        strValue = ""
                                    ElseIf ParameterNamesToWrite(c1).ToLower = "family" Then
                                        ' Family, family-and-type and category columns are written
                                        ' by the export only; on import they change nothing. They
                                        ' also blank the family and type names that a later
                                        ' failure note on this element would show.
                                        strPreviousType = ""
                                        strPreviousFamily = ""
                                        strValue = ""
                                    ElseIf ParameterNamesToWrite(c1).ToLower = "family and type" Then
                                        strPreviousType = ""
                                        strPreviousFamily = ""
                                        strValue = ""
                                    ElseIf ParameterNamesToWrite(c1).ToLower = "category" Then
                                        ' Category is likewise export-only. Clearing strValue
                                        ' keeps a message from an earlier column from being
                                        ' handled again here.
                                        strValue = ""
                                    ElseIf ParameterNamesToWrite(c1).ToLower = "space.boundary" Then
                                    ElseIf ParameterNamesToWrite(c1).ToLower = "property.host" Then
                                    ElseIf ParameterNamesToWrite(c1).ToLower = "location.endpointx" Then
                                    ElseIf ParameterNamesToWrite(c1).ToLower = "location.endpointy" Then
                                    ElseIf ParameterNamesToWrite(c1).ToLower = "location.endpointz" Then
                                    ElseIf ParameterNamesToWrite(c1).ToLower = "wall.width" Then
                                    ElseIf ParameterNamesToWrite(c1).ToLower = "location.x" Then 'This code moves elements.
                                        ' The current point is the LocationPoint, else the start
                                        ' of the LocationCurve, else the origin. The export
                                        ' derives the location columns the same way, so an
                                        ' unedited exported value yields equal from and to points.
                                        ' Example: an element at (10, 5, 0) with 12.5 in this
                                        ' column hands MoveAtoB (10, 5, 0) and (12.5, 5, 0).
                                        Dim lp As Autodesk.Revit.DB.LocationPoint
                                        Dim lc As Autodesk.Revit.DB.LocationCurve
                                        Dim xyzOldJunctionBoxPoint As Autodesk.Revit.DB.XYZ
                                        lp = TryCast(thisElement.Location, Autodesk.Revit.DB.LocationPoint)
                                        If (lp Is Nothing) Then
                                            lc = TryCast(thisElement.Location, Autodesk.Revit.DB.LocationCurve)
                                            If (lc Is Nothing) Then
                                                xyzOldJunctionBoxPoint = New Autodesk.Revit.DB.XYZ(0, 0, 0)
                                            Else
                                                xyzOldJunctionBoxPoint = New Autodesk.Revit.DB.XYZ(lc.Curve.EndPoint(0).X, lc.Curve.EndPoint(0).Y, lc.Curve.EndPoint(0).Z)
                                            End If
                                        Else
                                            xyzOldJunctionBoxPoint = New Autodesk.Revit.DB.XYZ(lp.Point.X, lp.Point.Y, lp.Point.Z)
                                        End If
                                        ' The string-to-Double conversion follows the current
                                        ' culture. A blank or non-numeric cell throws here, and
                                        ' the row catch lists the element with its family and type
                                        ' names.
                                        Dim xyzNewJunctionBoxPoint As New Autodesk.Revit.DB.XYZ(CType(strValueToWrite, Double), xyzOldJunctionBoxPoint.Y, xyzOldJunctionBoxPoint.Z)
                                        CallingForm.MoveAtoB(MyDoc, thisElement, xyzOldJunctionBoxPoint, xyzNewJunctionBoxPoint)
                                        strValue = ""
                                    ElseIf ParameterNamesToWrite(c1).ToLower = "location.y" Then
                                        ' Same derivation of the current point as the X column,
                                        ' but only Y is replaced by the cell value. X and Z are
                                        ' copied from the current point.
                                        Dim lp As Autodesk.Revit.DB.LocationPoint
                                        Dim lc As Autodesk.Revit.DB.LocationCurve
                                        Dim xyzOldJunctionBoxPoint As Autodesk.Revit.DB.XYZ
                                        lp = TryCast(thisElement.Location, Autodesk.Revit.DB.LocationPoint)
                                        If (lp Is Nothing) Then
                                            lc = TryCast(thisElement.Location, Autodesk.Revit.DB.LocationCurve)
                                            If (lc Is Nothing) Then
                                                xyzOldJunctionBoxPoint = New Autodesk.Revit.DB.XYZ(0, 0, 0)
                                            Else
                                                xyzOldJunctionBoxPoint = New Autodesk.Revit.DB.XYZ(lc.Curve.EndPoint(0).X, lc.Curve.EndPoint(0).Y, lc.Curve.EndPoint(0).Z)
                                            End If
                                        Else
                                            xyzOldJunctionBoxPoint = New Autodesk.Revit.DB.XYZ(lp.Point.X, lp.Point.Y, lp.Point.Z)
                                        End If
                                        Dim xyzNewJunctionBoxPoint As New Autodesk.Revit.DB.XYZ(xyzOldJunctionBoxPoint.X, CType(strValueToWrite, Double), xyzOldJunctionBoxPoint.Z)
                                        CallingForm.MoveAtoB(MyDoc, thisElement, xyzOldJunctionBoxPoint, xyzNewJunctionBoxPoint)
                                        strValue = ""
                                    ElseIf ParameterNamesToWrite(c1).ToLower = "location.z" Then
                                        ' Same derivation again, replacing only Z. Values are
                                        ' Revit internal coordinates, the same numbers the export
                                        ' wrote for this column.
                                        Dim lp As Autodesk.Revit.DB.LocationPoint
                                        Dim lc As Autodesk.Revit.DB.LocationCurve
                                        Dim xyzOldJunctionBoxPoint As Autodesk.Revit.DB.XYZ
                                        lp = TryCast(thisElement.Location, Autodesk.Revit.DB.LocationPoint)
                                        If (lp Is Nothing) Then
                                            lc = TryCast(thisElement.Location, Autodesk.Revit.DB.LocationCurve)
                                            If (lc Is Nothing) Then
                                                xyzOldJunctionBoxPoint = New Autodesk.Revit.DB.XYZ(0, 0, 0)
                                            Else
                                                xyzOldJunctionBoxPoint = New Autodesk.Revit.DB.XYZ(lc.Curve.EndPoint(0).X, lc.Curve.EndPoint(0).Y, lc.Curve.EndPoint(0).Z)
                                            End If
                                        Else
                                            xyzOldJunctionBoxPoint = New Autodesk.Revit.DB.XYZ(lp.Point.X, lp.Point.Y, lp.Point.Z)
                                        End If
                                        Dim xyzNewJunctionBoxPoint As New Autodesk.Revit.DB.XYZ(xyzOldJunctionBoxPoint.X, xyzOldJunctionBoxPoint.Y, CType(strValueToWrite, Double))
                                        CallingForm.MoveAtoB(MyDoc, thisElement, xyzOldJunctionBoxPoint, xyzNewJunctionBoxPoint)
                                        strValue = ""
                                    ElseIf ParameterNamesToWrite(c1).ToLower = "property.isworkplaneflipped" Then
                                        ' The string-to-Boolean conversion accepts "True" and
                                        ' "False" as well as numeric text, where any nonzero value
                                        ' means True. The "1" and "0" the export writes therefore
                                        ' read back correctly. Elements that are not family
                                        ' instances, and any failure while setting the flag, are
                                        ' skipped without a report.
                                        Dim flipFamInst As Autodesk.Revit.DB.FamilyInstance
                                        flipFamInst = TryCast(thisElement, Autodesk.Revit.DB.FamilyInstance)
                                        Try
                                            If (flipFamInst IsNot Nothing) Then
                                                flipFamInst.IsWorkPlaneFlipped = CType(strValueToWrite, Boolean)
                                            End If
                                        Catch ex As Exception
                                            Dim MESS As String = ex.Message
                                        End Try
                                    ElseIf ParameterNamesToWrite(c1).ToLower = "view.visualstyle" Then
                                        Try
                                            ' The text is matched without regard to letter case.
                                            ' Anything else, including a blank cell, keeps the HLR
                                            ' default, so an unrecognised value switches the view
                                            ' to hidden line. The export writes "HiddenLine" for
                                            ' HLR and the enum name for the other styles.
                                            Dim MyNewDisplayStyle As Autodesk.Revit.DB.DisplayStyle = DisplayStyle.HLR
                                            If strValueToWrite.ToLower = "hiddenline" Then
                                                MyNewDisplayStyle = DisplayStyle.HLR
                                            ElseIf strValueToWrite.ToLower = "wireframe" Then
                                                MyNewDisplayStyle = DisplayStyle.Wireframe
                                            ElseIf strValueToWrite.ToLower = "shadingwithedges" Then
                                                MyNewDisplayStyle = DisplayStyle.ShadingWithEdges
                                            ElseIf strValueToWrite.ToLower = "flatcolors" Then
                                                MyNewDisplayStyle = DisplayStyle.FlatColors
                                            ElseIf strValueToWrite.ToLower = "realisticwithedges" Then
                                                MyNewDisplayStyle = DisplayStyle.RealisticWithEdges
                                            End If
                                            ' The most specific view classes are tried first and
                                            ' View last. The same DisplayStyle property is set
                                            ' whichever class matches. Failures, such as a style a
                                            ' view does not accept, are swallowed without a
                                            ' report.
                                            Dim ThisView As Autodesk.Revit.DB.ViewPlan = TryCast(thisElement, Autodesk.Revit.DB.ViewPlan)
                                            If (ThisView IsNot Nothing) Then
                                                ThisView.DisplayStyle = MyNewDisplayStyle
                                            Else
                                                Dim ThisView3d As Autodesk.Revit.DB.View3D = TryCast(thisElement, Autodesk.Revit.DB.View3D)
                                                If (ThisView3d IsNot Nothing) Then
                                                    ThisView3d.DisplayStyle = MyNewDisplayStyle
                                                Else
                                                    Dim ThisViewSection As Autodesk.Revit.DB.ViewSection = TryCast(thisElement, Autodesk.Revit.DB.ViewSection)
                                                    If (ThisViewSection IsNot Nothing) Then
                                                        ThisViewSection.DisplayStyle = MyNewDisplayStyle
                                                    Else
                                                        Dim ThisAnyView As Autodesk.Revit.DB.View = TryCast(thisElement, Autodesk.Revit.DB.View)
                                                        If Not ThisAnyView Is Nothing Then
                                                            ThisAnyView.DisplayStyle = MyNewDisplayStyle
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Catch ex As Exception
                                            Dim mess As String = ex.Message
                                        End Try
                                    ElseIf ParameterNamesToWrite(c1).ToLower = "rotation.degrees" Then
                                        ' The cell holds an absolute angle in degrees. The current
                                        ' angle is the direction of the hand orientation in the XY
                                        ' plane, the same angle the export writes, and only the
                                        ' difference is applied as a rotation.
                                        Dim rotFamInst As Autodesk.Revit.DB.FamilyInstance
                                        rotFamInst = TryCast(thisElement, Autodesk.Revit.DB.FamilyInstance)
                                        Dim xyzNewRotated As Autodesk.Revit.DB.XYZ
                                        Dim xyzNewOriented As Autodesk.Revit.DB.XYZ
                                        Dim dblRotAngle As Double
                                        If (rotFamInst IsNot Nothing) Then
                                            xyzNewRotated = New Autodesk.Revit.DB.XYZ()
                                            xyzNewRotated = rotFamInst.FacingOrientation
                                            xyzNewOriented = New Autodesk.Revit.DB.XYZ()
                                            xyzNewOriented = rotFamInst.HandOrientation
                                            ' When the facing vector has X and Y both under
                                            ' 0.0001, the hand vector is turned a quarter turn in
                                            ' the plane: (x, y) becomes (y, -x), so (1, 0, 0)
                                            ' becomes (0, -1, 0). The second assignment is
                                            ' computed from the already turned hand vector.
                                            If Math.Abs(xyzNewRotated.X) < 0.0001 And Math.Abs(xyzNewRotated.Y) < 0.0001 Then
                                                'This temporary fix is required for handling vertical families.  It is still in-accurate, but better.
                                                xyzNewOriented = New Autodesk.Revit.DB.XYZ(xyzNewOriented.Y, -xyzNewOriented.X, xyzNewOriented.Z)
                                                xyzNewRotated = New Autodesk.Revit.DB.XYZ(xyzNewOriented.Y, -xyzNewOriented.X, xyzNewOriented.Z)
                                            End If
                                            ' Atan2 gives the current angle in radians, in the
                                            ' range -pi to pi. Example: hand (0, 1, 0) gives pi/2,
                                            ' or 90 degrees. A cell value of 180 then gives a
                                            ' rotation of pi/2. A cell value of 270 against a
                                            ' current -90 gives a full 360-degree turn.
                                            Dim OldOrientationRadians As Double = Math.Atan2(xyzNewOriented.Y, xyzNewOriented.X)

                                            dblRotAngle = CType(strValueToWrite, Double) * Math.PI / 180 - OldOrientationRadians
                                            ' Differences under 0.0001 radians are skipped. The
                                            ' export rounds angles to 3 decimals, an error of at
                                            ' most 0.0005 degrees, or about 0.0000087 radians, so
                                            ' an unedited exported angle never triggers a
                                            ' rotation.
                                            If dblRotAngle < 0.0001 And dblRotAngle > -0.0001 Then  'Check for uselessly small number

                                            Else
                                                Dim lineAxis As Autodesk.Revit.DB.Line
                                                Dim xyzOldJunctionBoxPoint As Autodesk.Revit.DB.XYZ
                                                Dim lp As Autodesk.Revit.DB.LocationPoint
                                                ' The axis is a vertical line through the element's
                                                ' point, from z 0 to z 1. An element with no
                                                ' LocationPoint is rotated about a vertical line
                                                ' through the project origin instead of about
                                                ' itself.
                                                lp = TryCast(thisElement.Location, Autodesk.Revit.DB.LocationPoint)
                                                If (lp Is Nothing) Then
                                                    xyzOldJunctionBoxPoint = New Autodesk.Revit.DB.XYZ(0, 0, 0)
                                                Else
                                                    xyzOldJunctionBoxPoint = New Autodesk.Revit.DB.XYZ(lp.Point.X, lp.Point.Y, lp.Point.Z)
                                                End If
                                                lineAxis = MyApp.Application.Create.NewLineBound(New XYZ(xyzOldJunctionBoxPoint.X, xyzOldJunctionBoxPoint.Y, 0.0), New XYZ(xyzOldJunctionBoxPoint.X, xyzOldJunctionBoxPoint.Y, 1.0))
                                                ElementTransformUtils.RotateElement(MyDoc, thisElement.Id, lineAxis, dblRotAngle)
                                            End If
                                        Else
                                            Dim MyWall As Autodesk.Revit.DB.Wall
                                            MyWall = TryCast(thisElement, Autodesk.Revit.DB.Wall)
                                            ' Walls measure their current angle from the
                                            ' Orientation vector. They rotate about a vertical
                                            ' line through the start point of their location
                                            ' curve, or through the origin when they have none.
                                            If MyWall IsNot Nothing Then
                                                xyzNewRotated = New Autodesk.Revit.DB.XYZ()
                                                xyzNewRotated = MyWall.Orientation
                                                Dim OldOrientationRadians As Double = Math.Atan2(xyzNewRotated.Y, xyzNewRotated.X)

                                                dblRotAngle = CType(strValueToWrite, Double) * Math.PI / 180 - OldOrientationRadians
                                                If dblRotAngle < 0.0001 And dblRotAngle > -0.0001 Then  'Check for uselessly small number

                                                Else
                                                    Dim lineAxis As Autodesk.Revit.DB.Line
                                                    Dim xyzOldJunctionBoxPoint As Autodesk.Revit.DB.XYZ
                                                    Dim lc As Autodesk.Revit.DB.LocationCurve
                                                    lc = TryCast(thisElement.Location, Autodesk.Revit.DB.LocationCurve)
                                                    If (lc Is Nothing) Then
                                                        xyzOldJunctionBoxPoint = New Autodesk.Revit.DB.XYZ(0, 0, 0)
                                                    Else
                                                        xyzOldJunctionBoxPoint = New Autodesk.Revit.DB.XYZ(lc.Curve.EndPoint(0).X, lc.Curve.EndPoint(0).Y, lc.Curve.EndPoint(0).Z)
                                                    End If
                                                    lineAxis = MyApp.Application.Create.NewLineBound(New XYZ(xyzOldJunctionBoxPoint.X, xyzOldJunctionBoxPoint.Y, 0.0), New XYZ(xyzOldJunctionBoxPoint.X, xyzOldJunctionBoxPoint.Y, 1.0))
                                                    ElementTransformUtils.RotateElement(MyDoc, thisElement.Id, lineAxis, dblRotAngle)
                                                End If
                                            End If
                                        End If
                                        strValue = ""
                                    Else
                                        ' Every other column goes to WriteElementParameters inside
                                        ' the open transaction. Its returned text is handled next.
                                        ' Empty text means nothing to report. One exact message
                                        ' asks for the parameter to be created. Any other text is
                                        ' added to the problem list.
                                        strValue = CallingForm.WriteElementParameters(thisElement, "Both", ParameterNamesExist, ParameterNamesToWrite(c1), strValueToWrite, t, MyDoc)
                                    End If
                                    'Customization should end here***************************************************************************************************

                                    If strValue = "Parameter matching criteria could not be found on one or more elements." Then
                                        ' A parameter is created only when the user ticked this
                                        ' column name in the creation dialog. Otherwise GoTo skip3
                                        ' moves on to the next column, and no problem is recorded
                                        ' for this element.
                                        Dim CreateParamName As String = ParameterNamesToWrite(c1)
                                        Dim CreateThisParameter As Boolean = False
                                        If Not ParamNamesToCreate Is Nothing Then
                                            For Each MyCreateThisParamName As String In ParamNamesToCreate
                                                If MyCreateThisParamName = CreateParamName Then
                                                    CreateThisParameter = True
                                                End If
                                            Next
                                        End If

                                        If CreateThisParameter Then
                                            ' The application's shared parameters file is pointed
                                            ' at a new empty file for the bind, so the new
                                            ' definition is written there instead of into the file
                                            ' configured before. BindSharedParam catches its own
                                            ' exceptions, so the restore and delete that follow
                                            ' are always reached.
                                            Dim revitApp As Autodesk.Revit.ApplicationServices.Application = MyDoc.Application

                                            Dim originalFile As String = revitApp.SharedParametersFilename
                                            ' GetTempFileName returns a unique name, and adding
                                            ' ".txt" gives a second name, which File.Create makes
                                            ' as an empty file. Leaving the Using block closes the
                                            ' handle, so Revit can open the file.
                                            Dim tempName As String = System.IO.Path.GetTempFileName()
                                            Dim path As String = tempName & ".txt"
                                            Using System.IO.File.Create(path)
                                            End Using
                                            revitApp.SharedParametersFilename = path
                                            Dim myCategory As Autodesk.Revit.DB.Category
                                            ' New parameters are always visible text instance
                                            ' parameters. They are bound to this element's
                                            ' category, plus any categories an existing parameter
                                            ' of the same name is already bound to.
                                            Dim pType As Autodesk.Revit.DB.ParameterType = Autodesk.Revit.DB.ParameterType.Text

                                            myCategory = thisElement.Category
                                            Dim Result As Boolean = BindSharedParam(MyDoc, myCategory, CreateParamName, "GARRILOR Params Group", pType, True, True)
                                            revitApp.SharedParametersFilename = originalFile
                                            System.IO.File.Delete(path)
                                            System.IO.File.Delete(tempName)

                                            ' On success strValue is cleared, so this element is
                                            ' not listed as a problem, and the name is stored once
                                            ' for the closing message. Array.IndexOf stops the
                                            ' same name being added again when later elements of
                                            ' the category reach this step. The loop then
                                            ' continues with the next column.
                                            If Result = True Then   'A new param name was created, so write the values to it (since there are many elements called with the same param name, make shure that the name is not already in the list.
                                                CallingForm.WriteElementParameters(thisElement, "Both", ParameterNamesExist, CreateParamName, strValueToWrite, t, MyDoc)
                                                strValue = ""   'Now that the shared param name has been added update the value.
                                                If Not NewParamNames Is Nothing Then
                                                    If Array.IndexOf(NewParamNames, CreateParamName) > -1 Then 'Value is in the array, so don't add it again
                                                        GoTo skip3
                                                    End If
                                                End If
                                                ' ReDim Preserve grows the list by one slot.
                                                ' ParametersCreated is both the count and the next
                                                ' index.
                                                ReDim Preserve NewParamNames(ParametersCreated)
                                                NewParamNames(ParametersCreated) = CreateParamName
                                                ParametersCreated += 1
                                            Else
                                                GoTo skip3
                                            End If
                                        Else
                                            GoTo skip3
                                        End If
                                    ElseIf strValue <> "" Then
                                        ' Other non-empty results are stored once. The scan over
                                        ' indexes 0 through j drops exact repeats, so a message
                                        ' returned for hundreds of elements appears once in the
                                        ' report.
                                        Dim StringWasAlreadyAdded As Boolean = False
                                        If j > 0 Then
                                            For i = 0 To j
                                                If strElementsWithExcessiveParamValueLength(i) = strValue Then
                                                    StringWasAlreadyAdded = True
                                                End If
                                            Next
                                        End If
                                        If StringWasAlreadyAdded = False Then
                                            strElementsWithExcessiveParamValueLength(j) = strValue
                                            j += 1
                                        End If
                                    End If
skip3:
                                Next
                                Exit For
                            End If
                        Catch ex As Exception
                            Try
                                ' Any failure while handling a row records the element id with the
                                ' family and type names last set. These notes skip the repeat
                                ' check, so an element failing on several rows can appear several
                                ' times. The nested empty catch keeps a failure while recording
                                ' from stopping the loop.
                                strValue = "ElementID: " & thisElement.Id.IntegerValue.ToString & " Family: " & strPreviousFamily & " Type: " & strPreviousType
                                strElementsWithExcessiveParamValueLength(j) = strValue
                                j += 1
                            Catch

                            End Try
                        End Try
                    Next
                Next
            Catch ex As Exception
                ' Reaching this handler ends processing of all remaining elements. The named
                ' element is the last one started, and writes already made are still committed
                ' below.
                MsgBox("Failed to write parameters.  Failure on element: " & strThisElement & vbCrLf & "Error: " & ex.ToString)
            End Try
            ProgressBar1.Value = 0
            Me.Refresh()
            ' Commits everything written, retyped, moved, rotated or bound during the loop. The
            ' transaction opened before the creation dialog is closed only here.
            t.Commit()

            'Show Errors that prevented some elements that were to be matched from being written to:
            '***************************************************************************************
            Try
                If (j > 0) Then
                    ' SelectedCircuits is used only as a list display. Each collected message or
                    ' failure note becomes one line, in the order it was recorded.
                    Dim SelectElementsToAdjust As New SelectedCircuits(RevitData)
                    For counter = 0 To j - 1
                        SelectElementsToAdjust.CircuitsListBox.Items.Add(strElementsWithExcessiveParamValueLength(counter))
                    Next
                    SelectElementsToAdjust.ShowDialog()
                End If
            Catch ex As Exception
                MsgBox("Unable to display list of errors.")
            End Try

            ' NewParamNames is Nothing unless at least one bind succeeded. The names are joined
            ' with ", " for the closing message.
            If Not NewParamNames Is Nothing Then
                Dim NewParamNamesList As String = ""
                For Each NewParamName As String In NewParamNames
                    If NewParamNamesList = "" Then
                        NewParamNamesList = NewParamName
                    Else
                        NewParamNamesList = NewParamNamesList & ", " & NewParamName
                    End If
                Next
                MsgBox("Finished writing parameters." & vbCrLf & vbCrLf & "The following parameters did not exist for one or more elements, so they were created as project shared parameters and filled in with the specified values:" & vbCrLf & NewParamNamesList, , "XL Parameter Writer")
            Else
                MsgBox("Finished writing parameters.", , "XL Parameter Writer")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates or extends a project parameter binding and returns True when the named parameter
    ''' ends up bound to cat. An existing binding of the same name that already includes cat returns
    ''' True only if its type and its binding kind both match the request. Any exception returns
    ''' False.
    ''' </summary>
    Public Shared Function BindSharedParam(ByVal doc As Autodesk.Revit.DB.Document, ByVal cat As Autodesk.Revit.DB.Category, ByVal paramName As String, ByVal grpName As String, ByVal paramType As Autodesk.Revit.DB.ParameterType, ByVal visible As Boolean, ByVal instanceBinding As Boolean) As Boolean
        Try
            Dim app As Autodesk.Revit.ApplicationServices.Application = doc.Application

            Dim catSet As Autodesk.Revit.DB.CategorySet = app.Create.NewCategorySet
            Dim bind As Autodesk.Revit.DB.InstanceBinding

            Dim oExistingDefinition As Autodesk.Revit.DB.Definition = Nothing
            ' Scans every definition bound in the document. A definition whose name matches is
            ' remembered for reuse. Its current categories are copied into catSet, so extending
            ' the binding keeps the categories it already had.
            Dim iter As Autodesk.Revit.DB.DefinitionBindingMapIterator = doc.ParameterBindings.ForwardIterator()
            While iter.MoveNext()
                Dim oDefinition As Autodesk.Revit.DB.Definition = iter.Key
                Dim binding As Autodesk.Revit.DB.ElementBinding = iter.Current
                ' Names are compared without regard to letter case under the current culture, so
                ' "fire rating" finds an existing "Fire Rating".
                If paramName.Equals(oDefinition.Name, StringComparison.CurrentCultureIgnoreCase) Then
                    oExistingDefinition = oDefinition
                    If binding.Categories.Contains(cat) Then
                        ' Binding already contains category.
                        If paramType = oDefinition.ParameterType Then
                            ' Compares exact runtime types, so the requested instance or type
                            ' binding must match the kind already in the document. A mismatch
                            ' returns False rather than converting the binding.
                            If (instanceBinding AndAlso binding.GetType Is GetType(Autodesk.Revit.DB.InstanceBinding)) OrElse (Not instanceBinding AndAlso binding.GetType Is GetType(Autodesk.Revit.DB.TypeBinding)) Then
                                Return True
                            Else
                                Return False
                            End If
                        Else
                            Return False
                        End If
                    End If

                    For Each existing_cat As Autodesk.Revit.DB.Category In binding.Categories
                        catSet.Insert(existing_cat)
                    Next
                End If
            End While

            ' Opens the shared parameters file the application currently points to, which during
            ' import is the empty file set up by the caller. The group and definition are
            ' therefore created fresh in that file.
            Dim myDefinitionFile As Autodesk.Revit.DB.DefinitionFile = GetOrCreateSharedParamsFile(app)
            Dim myDefinitionGroup As Autodesk.Revit.DB.DefinitionGroup = GetOrCreateSharedParamsGroup(myDefinitionFile, grpName)
            Dim myDefinition As Autodesk.Revit.DB.Definition
            ' An existing project definition of the same name is reused, so the parameter is not
            ' duplicated. A new one is created only when no binding of that name was found.
            If oExistingDefinition Is Nothing Then
                myDefinition = GetOrCreateSharedParamDefinition(myDefinitionGroup, paramType, paramName, visible)
            Else
                myDefinition = oExistingDefinition
            End If

            ' Example: a parameter already bound to Walls is requested for Doors. catSet holds
            ' Walls and Doors, Insert returns False because the definition is already bound, and
            ' ReInsert replaces the binding with both categories.
            catSet.Insert(cat)
            bind = Nothing
            If instanceBinding Then
                bind = app.Create.NewInstanceBinding(catSet)
            Else
                ' Only instance binding is built. A type request shows this message and leaves
                ' bind as Nothing for the insert below.
                MsgBox("This program was not written to handle 'type parameter' binding")
            End If

            ' Bind the definitions to the document
            If doc.ParameterBindings.Insert(myDefinition, bind) Then
                Return True
            Else
                ' ReInsert replaces an existing binding of the definition with the new category
                ' set. False from both Insert and ReInsert ends in a False result.
                If doc.ParameterBindings.ReInsert(myDefinition, bind) Then
                    Return True
                End If
            End If

            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the application's shared parameters file, creating one under Documents when no
    ''' filename is set. Any failure shows a message and returns Nothing.
    ''' </summary>
    Public Shared Function GetOrCreateSharedParamsFile(ByVal app As Autodesk.Revit.ApplicationServices.Application) As Autodesk.Revit.DB.DefinitionFile
        Dim strMyParameterFile As String = String.Empty
        Try
            strMyParameterFile = app.SharedParametersFilename

            If String.Empty = strMyParameterFile Then
                ' A StreamWriter given a path creates the file, or truncates it to empty if it
                ' already exists. It is closed at once, leaving an empty file for Revit to open.
                strMyParameterFile = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\MyRevitSharedParams.txt"
                Dim sw As New System.IO.StreamWriter(strMyParameterFile)
                sw.Close()
                app.SharedParametersFilename = strMyParameterFile
            End If

            ' Revit opens the file at SharedParametersFilename. A Nothing result passes on to
            ' GetOrCreateSharedParamsGroup, whose own handler then also returns Nothing.
            Dim defFile As Autodesk.Revit.DB.DefinitionFile = app.OpenSharedParameterFile()
            Return defFile
        Catch ex As Exception
            MessageBox.Show("ERROR: Failed to get or create Shared Params File: " + ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Finds a group by name in the definition file and creates it when the lookup gives Nothing.
    ''' Any exception, including a Nothing defFile, shows a message and returns Nothing.
    ''' </summary>
    Public Shared Function GetOrCreateSharedParamsGroup(ByVal defFile As Autodesk.Revit.DB.DefinitionFile, ByVal grpName As String) As Autodesk.Revit.DB.DefinitionGroup
        Try
            Dim defGrp As Autodesk.Revit.DB.DefinitionGroup = defFile.Groups.Item(grpName)
            If defGrp Is Nothing Then
                defGrp = defFile.Groups.Create(grpName)
            End If
            Return defGrp
        Catch ex As Exception
            MessageBox.Show(String.Format("ERROR: Failed to get or create Shared Params Group: {0}", ex.Message))
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Finds a definition by name in the group and creates it with the given type and visibility
    ''' when the lookup gives Nothing. An existing definition is returned as it is, whatever its
    ''' type. A Nothing group fails into the handler and returns Nothing.
    ''' </summary>
    Public Shared Function GetOrCreateSharedParamDefinition(ByVal defGrp As Autodesk.Revit.DB.DefinitionGroup, ByVal parType As Autodesk.Revit.DB.ParameterType, ByVal parName As String, ByVal visible As Boolean) As Autodesk.Revit.DB.Definition
        Try
            Dim def As Autodesk.Revit.DB.Definition = defGrp.Definitions.Item(parName)
            If def Is Nothing Then
                def = defGrp.Definitions.Create(parName, parType, visible)
            End If
            Return def
        Catch ex As Exception
            MessageBox.Show(String.Format("ERROR: Failed to get or create Shared Params Definition: {0}", ex.Message))
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns field MyIndex of a tab-separated row. The trailing tab that ReadXLToArray appends
    ''' adds one empty field at the end. An index past the last field throws, which the import's row
    ''' catch records.
    ''' </summary>
    Function GetSpecificValueFromString(ByVal StringToParse As String, ByVal MyIndex As Integer) As Object
        Dim Value As String = ""

        Dim values() As String = StringToParse.Split(vbTab)

        Value = values(MyIndex)

        Return Value
    End Function

    ''' <summary>
    ''' Converts a 1-based column number to its letters; the result is valid for columns 1 to 702 (A
    ''' to ZZ). Examples: 3 gives "C", 27 gives Int(26/26)+64 = 65 and (26 Mod 26)+65 = 65, so "AA".
    ''' 53 gives Int(52/26)+64 = 66 and 0+65, so "BA".
    ''' </summary>
    Function ColumnLetter(ByVal ColumnNumber As Integer) As String
        If ColumnNumber > 26 Then
            Return Chr(Int((ColumnNumber - 1) / 26) + 64) & Chr(((ColumnNumber - 1) Mod 26) + 65)
        Else
            Return Chr(ColumnNumber + 64)
        End If
    End Function

    ''' <summary>
    ''' Reads the sheet into the fields used by both import and export. Row 5 holds the key names
    ''' and column names, and rows from 7 downward hold the data. Any failure shows its message and
    ''' leaves whatever was read up to that point.
    ''' </summary>
    Private Sub ReadXLToArray()

        Dim i As Integer = 0
        Dim ArrayCounter As Integer = 0
        ' Row 6 is the header row of Table1, which the export resizes from A6. The data row for
        ' stored index n is therefore sheet row n + 7.
        Dim StartDataAtRow As Integer = 7

        Try
            ParameterNameToMatch1 = ConvertToString(mExcelWorksheet.Range("A5").Value)
            ParameterNameToMatch2 = ConvertToString(mExcelWorksheet.Range("B5").Value)

            Dim j As Integer = 0
            ' Reads up to 1001 header names starting at column C and stops at the first blank
            ' cell. After the loop j is the number of names read, which sets how many columns each
            ' data row reads.
            For j = 0 To 1000
                Dim TheColumn As String = ColumnLetter(j + 3)
                If ConvertToString(mExcelWorksheet.Range(TheColumn & "5").Value) = "" Then
                    Exit For
                Else
                    ReDim Preserve ParameterNamesToWrite(j)
                    ParameterNamesToWrite(j) = ConvertToString(mExcelWorksheet.Range(TheColumn & "5").Value)
                End If
            Next

            AllParametersFromExcel = Nothing
            ' Reading stops at the first row whose column A is empty. A row with a blank first key
            ' therefore ends the data, even when rows below it are filled.
            Do Until ConvertToString(mExcelWorksheet.Range("A" & CType(ArrayCounter + StartDataAtRow, String)).Value) = "" 'Read until the last entry is encountered.
                ReDim Preserve AllParametersFromExcel(ArrayCounter)
                AllParametersFromExcel(ArrayCounter).Value1ToMatch = ConvertToString(mExcelWorksheet.Range("A" & CType(ArrayCounter + StartDataAtRow, String)).Value)
                AllParametersFromExcel(ArrayCounter).Value2ToMatch = ConvertToString(mExcelWorksheet.Range("B" & CType(ArrayCounter + StartDataAtRow, String)).Value)
                AllParametersFromExcel(ArrayCounter).ValuesToWrite = ""
                Dim c As Integer = 0
                For c = 0 To j - 1
                    Dim TheColumn As String = ColumnLetter(c + 3)
                    ' Each cell is appended followed by a tab, so three columns "A", "", "7" are
                    ' stored as "A\t\t7\t". An empty cell still keeps its position.
                    AllParametersFromExcel(ArrayCounter).ValuesToWrite = AllParametersFromExcel(ArrayCounter).ValuesToWrite & ConvertToString(mExcelWorksheet.Range(TheColumn & CType(ArrayCounter + StartDataAtRow, String)).Value) & vbTab
                Next
                ArrayCounter = ArrayCounter + 1
            Loop
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Turns a cell value into text. Empty cells come back from Excel as Nothing and give "". Other
    ''' values use Visual Basic conversion, so a numeric cell holding 123456 gives "123456" and a
    ''' Boolean cell gives "True".
    ''' </summary>
    Private Function ConvertToString(ByVal MyObject As Object) As String
        Dim Value As String = ""
        If MyObject Is Nothing Then
            Return Value
        Else
            Return CType(MyObject, String)
        End If
    End Function

    ''' <summary>
    ''' BindToMoniker resolves the file path through its COM file moniker. This gives the workbook,
    ''' either from an Excel instance that already has it open or by opening it. Parent is the Excel
    ''' application, which is always made visible. VisibleMode controls only the workbook's own
    ''' window.
    ''' </summary>
    Private Sub InitializeExcel(ByVal strXlsFile As String, ByVal VisibleMode As Boolean)
        mExcelWorkbook = Marshal.BindToMoniker(strXlsFile)
        mExcelApplication = mExcelWorkbook.Parent
        mExcelApplication.Visible = True
        mExcelWorkbook.Windows.Item(1).Visible = VisibleMode

        Dim xlsWorksheet As Microsoft.Office.Interop.Excel.Worksheet
        mExcelWorksheet = Nothing
        ' A sheet named "Sheet1" is preferred. The first sheet is used only when mExcelWorksheet
        ' is still Nothing afterwards.
        For Each xlsWorksheet In mExcelWorkbook.Worksheets
            If xlsWorksheet.Name = "Sheet1" Then
                mExcelWorksheet = xlsWorksheet
            End If
        Next

        If mExcelWorksheet Is Nothing Then
            mExcelWorksheet = CType(mExcelWorkbook.Worksheets.Item(1), Microsoft.Office.Interop.Excel.Worksheet)
        End If

    End Sub

    Private Sub FinalizeExcel()
        mExcelWorkbook.Windows.Item(1).Visible = True 'Sets workbook visibility. (Shows Excel in background.)
        mExcelWorkbook = Nothing
        mExcelApplication.DisplayAlerts = False
        mExcelApplication.Quit()
        mExcelApplication = Nothing
    End Sub

    ''' <summary>
    ''' Runs the template setup that matches the checked option. The selected-parameters and
    ''' schedule setups replace the workbook with a fresh template before writing the header names.
    ''' </summary>
    Private Sub OpenXLFileButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenXLFileButton.Click

        If RadioButtonNewTemplate.Checked Then
            SetupTemplateNew()
        ElseIf RadioButtonExistingTemplate.Checked Then
            SetupTemplateExisting()
        ElseIf RadioButtonScheduledParams.Checked Then
            SetupTemplateFromSchedule()
        ElseIf RadioButtonSelectedParams.Checked Then
            SetupTemplateFromParameters()
        Else
            MsgBox("Select a valid setup option")
        End If
    End Sub

    ''' <summary>
    ''' Overwrites the file at MyFilePath with the template stored in the resources, then opens it
    ''' through the shell's file association. A failed overwrite is reported, but the open is still
    ''' attempted.
    ''' </summary>
    Private Sub SetupTemplateNew()
        Try
            File.WriteAllBytes(MyFilePath, My.Resources.XLParameterWriterData)
        Catch ex As Exception
            MsgBox("Failed to create new Excel File: " & MyFilePath & " from template." & vbCrLf & "Error: " & ex.ToString)
        End Try
        Try
            Dim SI As New System.Diagnostics.ProcessStartInfo
            SI.UseShellExecute = True
            SI.FileName = MyFilePath
            System.Diagnostics.Process.Start(SI)
        Catch ex As Exception
            MsgBox("Cannot load Excel File: " & MyFilePath & vbCrLf & "Error: " & ex.ToString & vbCrLf & vbCrLf & "Try running the tool again while the file is not busy.")
        End Try
    End Sub


    ''' <summary>
    ''' Lets the user pick an existing workbook, remembers it in MyFilePath, and opens it through
    ''' the shell for editing. Cancelling changes nothing.
    ''' </summary>
    Private Sub SetupTemplateExisting()

        Dim myFilePicker As System.Windows.Forms.OpenFileDialog

        myFilePicker = New System.Windows.Forms.OpenFileDialog()
        Dim SetupFolder As String
        Dim UserConfigurationFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim LocalConfigurationFolder As String = UserConfigurationFolder & "\RFTools Files\"
        My.Computer.FileSystem.CreateDirectory(LocalConfigurationFolder)
        SetupFolder = LocalConfigurationFolder
        myFilePicker.FileName = "XLParameterWriterData.xlsx"
        myFilePicker.InitialDirectory = SetupFolder
        myFilePicker.Filter = "Excel files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*"
        Dim ReturnValue As DialogResult = myFilePicker.ShowDialog()
        If ReturnValue = DialogResult.OK Then
            MyFilePath = myFilePicker.FileName
            Try
                Dim SI As New System.Diagnostics.ProcessStartInfo
                SI.UseShellExecute = True
                SI.FileName = MyFilePath
                System.Diagnostics.Process.Start(SI)
            Catch ex As Exception
                MsgBox("Cannot load Excel File: " & MyFilePath & vbCrLf & "Error: " & ex.ToString)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Builds a template whose column names are the fields of the schedule chosen in the schedule
    ''' list. Names are matched to the selected list item exactly. Returns False when no field name
    ''' could be collected, which stops the export.
    ''' </summary>
    Private Function SetupTemplateFromSchedule() As Boolean
        Dim ParameterNames() As String
        Dim c As Integer = 0
        Dim MyViewSchedule As ViewSchedule = Nothing
        Dim fec As FilteredElementCollector = New FilteredElementCollector(MyDoc)
        Dim vsiFilter As ElementClassFilter = New ElementClassFilter(GetType(ViewSchedule))
        Dim eleList As ICollection(Of Autodesk.Revit.DB.Element) = fec.WherePasses(vsiFilter).ToElements
        Dim MyElement As Autodesk.Revit.DB.Element
        For Each MyElement In eleList
            Dim vs As ViewSchedule = TryCast(MyElement, ViewSchedule)
            If ListBoxSchedules.SelectedItem IsNot Nothing AndAlso ListBoxSchedules.SelectedItem.ToString = vs.Name Then
                MyViewSchedule = vs
                Exit For
            End If
        Next
        ' Fields whose schedulable name cannot be read are collected for a single warning and are
        ' not exported.
        ListBoxSchedules.Visible = True
        If Not MyViewSchedule Is Nothing Then 'Found a view schedule with that name
            Dim UnselectableFields As String = ""
            Dim fieldOrderIds As IList(Of ScheduleFieldId)
            fieldOrderIds = MyViewSchedule.Definition.GetFieldOrder()
            ' The array grows before each name is read, but c advances only on success, so a
            ' failed field leaves a slot that the next field overwrites. Example: with fields
            ' "Mark", a calculated field, and "Level", the result is "Mark", "Level".
            For Each scheduledFieldId As ScheduleFieldId In fieldOrderIds
                ReDim Preserve ParameterNames(c)
                Dim MyField As ScheduleField = MyViewSchedule.Definition.GetField(scheduledFieldId)
                Try
                    ParameterNames(c) = MyViewSchedule.Definition.GetField(scheduledFieldId).GetSchedulableField().GetName(MyDoc)
                    c = c + 1
                Catch ex As Exception
                    If UnselectableFields = "" Then
                        UnselectableFields = MyField.GetName()
                    Else
                        UnselectableFields = UnselectableFields & ", " & MyField.GetName()
                    End If
                End Try
            Next
            If UnselectableFields <> "" Then
                MsgBox("The following fields are not exportable as parameters: " & UnselectableFields & vbCrLf & "These may be calculated schedule fields that are not element parameters.", , "Invalid Fields")
            End If

        End If
        ' ParameterNames stays Nothing when no schedule matched the selection or when every field
        ' failed. That case reports and returns False.
        If Not ParameterNames Is Nothing Then
            Dim TSWReturn As Boolean = CreateNewExcelTemplateWithParamNames(ParameterNames)
            Return TSWReturn
        Else
            MsgBox("No Parameter Names found.")
            Return False
        End If
    End Function

    ''' <summary>
    ''' Copies the right-hand list, in its displayed order, into the header names. The order set
    ''' with Move Up and Move Down becomes the column order C, D, E and onward.
    ''' </summary>
    Private Function SetupTemplateFromParameters() As Boolean
        If ListBoxParamsToExport.Items.Count > 0 Then
            Dim Counter As Integer = 0
            Dim ParameterNames() As String
            Try
                For Each ParameterName As String In ListBoxParamsToExport.Items

                    ReDim Preserve ParameterNames(Counter)
                    ParameterNames(Counter) = ParameterName
                    Counter += 1
                Next
                If Not ParameterNames Is Nothing Then
                    Dim TSWReturn As Boolean = CreateNewExcelTemplateWithParamNames(ParameterNames)
                    Return TSWReturn
                Else
                    MsgBox("No Parameter Names found.")
                    Return False
                End If
            Catch ex As Exception
                MsgBox("Unable to Send Parameters.  " & ex.Message)
                Return False
            End Try
        Else
            MsgBox("No parameters selected.")
            Return False
        End If
    End Function

    ''' <summary>
    ''' Writes the template resource over MyFilePath, ignoring failures such as a locked file, so on
    ''' failure the existing file is used. It then writes the names into row 5 from column C, saves,
    ''' and opens the file through the shell. Always returns True.
    ''' </summary>
    Private Function CreateNewExcelTemplateWithParamNames(ByVal AllSchedulesList() As String) As Boolean
        Try
            File.WriteAllBytes(MyFilePath, My.Resources.XLParameterWriterData)
        Catch ex As Exception
        End Try
        Me.InitializeExcel(MyFilePath, True)
        Dim ColumnNumber As Integer = 0
        Dim ColumnLetterString As String = ColumnLetter(ColumnNumber + 3)
        For Each ParameterName As String In AllSchedulesList
            mExcelWorksheet.Range(ColumnLetterString & 5).Value = ParameterName
            ColumnNumber += 1
            ' Example: names "Mark", "Comments", "Level" land in C5, D5 and E5, and the letter for
            ' the next name is computed after each write.
            ColumnLetterString = ColumnLetter(ColumnNumber + 3) 'ColumnNumber ranges from 0 to n-1 (but 0 is column 3)
        Next
        ' Header cells to the right of the last name are cleared, so the header row ends at the new names.
        mExcelWorksheet.Range(mExcelWorksheet.Cells(5, ColumnNumber + 3), mExcelWorksheet.Cells(5, mExcelWorksheet.Columns.Count)).ClearContents()
        mExcelWorkbook.Save()
        Try
            Dim SI As New System.Diagnostics.ProcessStartInfo
            SI.UseShellExecute = True
            SI.FileName = MyFilePath
            System.Diagnostics.Process.Start(SI)
        Catch ex As Exception
            MsgBox("Cannot load Excel File: " & MyFilePath & vbCrLf & "Error: " & ex.ToString & vbCrLf & vbCrLf & "Try running the tool again while the file is not busy.")
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Export. After a save-file choice and an optional fresh template, the workbook is bound and
    ''' its header row read. Then one row per element is written from row 7 with one column per
    ''' header name, the named range and Table1 are resized to fit, and the workbook is saved.
    ''' </summary>
    Private Sub ExportToExcelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportToExcelButton.Click

        ' The right-hand list must hold at least one name before any export starts, whichever
        ' option is checked.
        If ListBoxParamsToExport.Items.Count = 0 Then
            MsgBox("No parameters selected for export.", , "Select Parameters for Export")
        Else
            Dim mySaveFilePicker As System.Windows.Forms.SaveFileDialog

            mySaveFilePicker = New System.Windows.Forms.SaveFileDialog()
            Dim SetupFolder As String
            Dim UserConfigurationFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            Dim LocalConfigurationFolder As String = UserConfigurationFolder & "\RFTools Files\"
            My.Computer.FileSystem.CreateDirectory(LocalConfigurationFolder)
            SetupFolder = LocalConfigurationFolder
            mySaveFilePicker.FileName = "XLParameterWriterData.xlsx"

            mySaveFilePicker.InitialDirectory = SetupFolder
            mySaveFilePicker.Filter = "Excel files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*"
            Dim ReturnValue As DialogResult = mySaveFilePicker.ShowDialog()
            If ReturnValue = DialogResult.OK Then
                MyFilePath = mySaveFilePicker.FileName
                Dim TSW As Boolean = False
                ' With the existing-template option neither branch runs, and the export uses the
                ' row 5 headers already in the chosen file. A False result from either setup ends
                ' the export before Excel is bound.
                If RadioButtonScheduledParams.Checked Then
                    TSW = SetupTemplateFromSchedule()
                    If TSW = False Then
                        Exit Sub
                    End If
                ElseIf RadioButtonSelectedParams.Checked Then
                    TSW = SetupTemplateFromParameters()
                    If TSW = False Then
                        Exit Sub
                    End If
                End If

                If ExportHiddenCheckBox.Checked Then
                    InitializeExcel(MyFilePath, False)
                Else    'Shows excel in visible mode
                    InitializeExcel(MyFilePath, True)
                End If
                ' Only the key names and column names are needed here. Any data rows already in
                ' the sheet are read too but are not used by the export.
                ReadXLToArray()

                Try
                    ' Dir returns an empty string when the file does not exist, for instance when
                    ' a template write and its save both failed.
                    If Dir(MyFilePath, vbNormal) = "" Then
                        MsgBox("Failed to find Excel File: " & MyFilePath & "." & vbCrLf & "Try using the View/Edit button first.")
                    Else
                        Dim thisType As String
                        Dim strFamily As String
                        Dim strPreviousType As String

                        thisType = ""
                        strPreviousType = ""
                        strFamily = ""
                        Dim strValue As String = ""
                        Dim strElementsWithExcessiveParamValueLength(10000) As String
                        Dim j As Integer = 0
                        Dim counter As Integer = 0
                        Dim StartDataAtRow As Integer = 7

                        ProgressBar1.Maximum = ElementsToModify.Size
                        ProgressBar1.Value = 0
                        Me.Refresh()
                        Dim ArrCount As Integer = 0
                        ' Alerts are turned off so the name and table changes below run without
                        ' Excel prompts.
                        mExcelApplication.DisplayAlerts = False
                        Dim MyName As Microsoft.Office.Interop.Excel.Name
                        Dim MyWorksheetIndex As Integer
                        Dim MyValuesRange As Microsoft.Office.Interop.Excel.Range
                        ' Looks for the named range left by an earlier export and clears its
                        ' contents. ClearContents removes values only, so cell formatting and
                        ' validation lists in that area remain until overwritten.
                        For Each MyName In mExcelWorkbook.Names
                            If MyName.Name = "ParameterValueList" Then
                                MyWorksheetIndex = MyName.RefersToRange.Worksheet.Index
                                MyValuesRange = mExcelWorkbook.Worksheets(MyWorksheetIndex).Range(MyName.RefersTo)
                                Exit For
                            End If
                        Next
                        If Not MyValuesRange Is Nothing Then
                            MyValuesRange.ClearContents()
                        End If
                        Dim MyElement As Autodesk.Revit.DB.Element
                        ' ArrCount is the next data row to fill, counted from 0, so element n
                        ' lands in sheet row n + 7.
                        For Each MyElement In ElementsToModify

                            ProgressBar1.Value += 1
                            Me.Refresh()
                            System.Windows.Forms.Application.DoEvents()

                            Try
                                Dim Value1 As String
                                Dim Value2 As String
                                Dim TypeSym As Autodesk.Revit.DB.ElementType

                                ' Both key values are read through the calling form even when a
                                ' key is ElementId. For that case the cell below is filled with
                                ' the integer id instead.
                                Value1 = CallingForm.GetParameterValuebyName(MyElement, ParameterNameToMatch1, MyDoc, "Either", False)
                                If ParameterNameToMatch2 <> "" Then
                                    Value2 = CallingForm.GetParameterValuebyName(MyElement, ParameterNameToMatch2, MyDoc, "Either", False)
                                Else
                                    Value2 = ""
                                End If
                                ' Column A gets the id text when A5 says ElementId, otherwise the
                                ' looked-up value. Column B follows the same rule with B5, and
                                ' gets "" when B5 is blank.
                                If UCase(ParameterNameToMatch1) = "ELEMENTID" Then
                                    mExcelWorksheet.Range("A" & CType(ArrCount + StartDataAtRow, String)).Value = MyElement.Id.IntegerValue.ToString
                                Else
                                    mExcelWorksheet.Range("A" & CType(ArrCount + StartDataAtRow, String)).Value = Value1
                                End If
                                If UCase(ParameterNameToMatch2) = "ELEMENTID" Then
                                    mExcelWorksheet.Range("B" & CType(ArrCount + StartDataAtRow, String)).Value = MyElement.Id.IntegerValue.ToString
                                Else
                                    mExcelWorksheet.Range("B" & CType(ArrCount + StartDataAtRow, String)).Value = Value2
                                End If

                                ' Column index counter maps to sheet column counter + 3, the same
                                ' mapping ReadXLToArray uses, so an export followed by an import
                                ' lines up column for column.
                                For counter = 0 To ParameterNamesToWrite.Length - 1
                                    Dim TheColumn As String = ColumnLetter(counter + 3)
                                    ' A type column writes the current type name and, for family
                                    ' instances, walls and floors, a dropdown of type names that
                                    ' the import can apply. The category search mirrors the one in
                                    ' the import.
                                    If ParameterNamesToWrite(counter).ToLower = "element.type" Or ParameterNamesToWrite(counter).ToLower = "type" Then
                                        strPreviousType = ""
                                        strFamily = ""
                                        Dim builtInCat As Autodesk.Revit.DB.BuiltInCategory
                                        For Each enuBuiltInCategory As Autodesk.Revit.DB.BuiltInCategory In System.Enum.GetValues(GetType(Autodesk.Revit.DB.BuiltInCategory))
                                            If (MyElement.Category.Id.IntegerValue = enuBuiltInCategory) Then
                                                builtInCat = enuBuiltInCategory
                                                Exit For
                                            End If
                                        Next
                                        Dim CatTypes As ICollection(Of Element)
                                        Dim oTypeCollector As Autodesk.Revit.DB.FilteredElementCollector
                                        Dim oCategoryFilter As Autodesk.Revit.DB.ElementCategoryFilter
                                        Dim oClassFilter As Autodesk.Revit.DB.ElementClassFilter
                                        Dim oAND As Autodesk.Revit.DB.LogicalAndFilter
                                        Try
                                            oTypeCollector = New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
                                            oCategoryFilter = New Autodesk.Revit.DB.ElementCategoryFilter(builtInCat)
                                            oClassFilter = New Autodesk.Revit.DB.ElementClassFilter(GetType(Autodesk.Revit.DB.ElementType))
                                            oAND = New Autodesk.Revit.DB.LogicalAndFilter(oCategoryFilter, oClassFilter)
                                            CatTypes = oTypeCollector.WherePasses(oAND).ToElements
                                        Catch ex As Exception
                                            Dim MESS As String = ex.Message
                                        End Try
                                        ' Any old validation is removed first, so an element
                                        ' without a type list does not keep an earlier row's
                                        ' dropdown.
                                        With mExcelWorksheet.Range(TheColumn & CType(ArrCount + StartDataAtRow, String)).Validation
                                            .Delete()
                                        End With
                                        If CatTypes.Count > 0 Then
                                            Dim MyFamilyInstance As Autodesk.Revit.DB.FamilyInstance
                                            Dim AllTypeNames As String

                                            MyFamilyInstance = TryCast(MyElement, Autodesk.Revit.DB.FamilyInstance)
                                            ' The type name starts as the name of the element's
                                            ' type from GetSymbolRef, or the element's own name
                                            ' when there is none. Family instances then take their
                                            ' symbol's name instead.
                                            TypeSym = CallingForm.GetSymbolRef(MyElement)
                                            If (Not TypeSym Is Nothing) Then
                                                strPreviousType = CType(TypeSym, Autodesk.Revit.DB.Element).Name
                                            Else
                                                strPreviousType = MyElement.Name
                                            End If

                                            If (MyFamilyInstance IsNot Nothing) Then
                                                strPreviousType = MyFamilyInstance.Symbol.Name
                                                strFamily = MyFamilyInstance.Symbol.Family.Name

                                                'Create Array of string type names here
                                                AllTypeNames = ""
                                                ' Lists the family's type names, comma-separated,
                                                ' capped at 250 characters because Excel limits a
                                                ' validation list formula. A name that would pass
                                                ' the cap is skipped, but the loop goes on, so a
                                                ' shorter later name can still fit. Example: at 240
                                                ' characters, a 20-character name is skipped and a
                                                ' 5-character one is added.
                                                For Each ThisITypeElement As Element In CatTypes
                                                    Dim typeCandidate As Autodesk.Revit.DB.FamilySymbol
                                                    typeCandidate = TryCast(ThisITypeElement, Autodesk.Revit.DB.FamilySymbol)
                                                    If typeCandidate Is Nothing Then
                                                    ElseIf (typeCandidate.Family.Name = strFamily) Then
                                                        If AllTypeNames = "" Then
                                                            AllTypeNames = typeCandidate.Name
                                                        Else
                                                            Dim TruncateValue As String = AllTypeNames
                                                            AllTypeNames = AllTypeNames & "," & typeCandidate.Name
                                                            If Len(AllTypeNames) > 250 Then
                                                                AllTypeNames = TruncateValue
                                                            End If
                                                        End If
                                                    End If
                                                Next
                                                ' The dropdown uses an information alert with
                                                ' ShowError off. Text outside the list is still
                                                ' accepted, and the import then finds no type of
                                                ' that name and leaves the element unchanged.
                                                With mExcelWorksheet.Range(TheColumn & CType(ArrCount + StartDataAtRow, String)).Validation
                                                    .Delete()
                                                    .Add(Type:=XlDVType.xlValidateList, AlertStyle:=XlDVAlertStyle.xlValidAlertInformation, Operator:=XlFormatConditionOperator.xlBetween, Formula1:=AllTypeNames)
                                                    .IgnoreBlank = True
                                                    .InCellDropdown = True
                                                    .InputTitle = ""
                                                    .ErrorTitle = ""
                                                    .InputMessage = ""
                                                    .ErrorMessage = ""
                                                    .ShowInput = True
                                                    .ShowError = False
                                                End With
                                            Else
                                                Dim MyWall As Autodesk.Revit.DB.Wall
                                                MyWall = TryCast(MyElement, Autodesk.Revit.DB.Wall)
                                                If (MyWall IsNot Nothing) Then
                                                    'Create Array of string type names here
                                                    AllTypeNames = ""
                                                    ' Walls and floors list every wall type or floor
                                                    ' type of the category, not only those related to
                                                    ' the current type, under the same 250-character
                                                    ' cap.
                                                    Dim myType As Autodesk.Revit.DB.WallType = Nothing
                                                    For Each ThisITypeElement As Element In CatTypes
                                                        Dim typeCandidate As Autodesk.Revit.DB.WallType
                                                        typeCandidate = TryCast(ThisITypeElement, Autodesk.Revit.DB.WallType)
                                                        If typeCandidate Is Nothing Then
                                                        Else
                                                            If AllTypeNames = "" Then
                                                                AllTypeNames = typeCandidate.Name
                                                            Else
                                                                Dim TruncateValue As String = AllTypeNames
                                                                AllTypeNames = AllTypeNames & "," & typeCandidate.Name
                                                                If Len(AllTypeNames) > 250 Then
                                                                    AllTypeNames = TruncateValue
                                                                End If
                                                            End If
                                                        End If
                                                    Next
                                                    With mExcelWorksheet.Range(TheColumn & CType(ArrCount + StartDataAtRow, String)).Validation
                                                        .Delete()
                                                        .Add(Type:=XlDVType.xlValidateList, AlertStyle:=XlDVAlertStyle.xlValidAlertInformation, Operator:=XlFormatConditionOperator.xlBetween, Formula1:=AllTypeNames)
                                                        .IgnoreBlank = True
                                                        .InCellDropdown = True
                                                        .InputTitle = ""
                                                        .ErrorTitle = ""
                                                        .InputMessage = ""
                                                        .ErrorMessage = ""
                                                        .ShowInput = True
                                                        .ShowError = False
                                                    End With
                                                Else
                                                    Dim MyFloor As Autodesk.Revit.DB.Floor
                                                    MyFloor = TryCast(MyElement, Autodesk.Revit.DB.Floor)
                                                    If (MyFloor IsNot Nothing) Then
                                                        AllTypeNames = ""
                                                        Dim myFloorType As Autodesk.Revit.DB.FloorType = Nothing
                                                        For Each ThisITypeElement As Element In CatTypes
                                                            Dim typeCandidate As Autodesk.Revit.DB.FloorType
                                                            typeCandidate = TryCast(ThisITypeElement, Autodesk.Revit.DB.FloorType)
                                                            If typeCandidate Is Nothing Then
                                                            Else
                                                                If AllTypeNames = "" Then
                                                                    AllTypeNames = typeCandidate.Name
                                                                Else
                                                                    Dim TruncateValue As String = AllTypeNames
                                                                    AllTypeNames = AllTypeNames & "," & typeCandidate.Name
                                                                    If Len(AllTypeNames) > 250 Then
                                                                        AllTypeNames = TruncateValue
                                                                    End If
                                                                End If
                                                            End If
                                                        Next
                                                        With mExcelWorksheet.Range(TheColumn & CType(ArrCount + StartDataAtRow, String)).Validation
                                                            .Delete()
                                                            .Add(Type:=XlDVType.xlValidateList, AlertStyle:=XlDVAlertStyle.xlValidAlertInformation, Operator:=XlFormatConditionOperator.xlBetween, Formula1:=AllTypeNames)
                                                            .IgnoreBlank = True
                                                            .InCellDropdown = True
                                                            .InputTitle = ""
                                                            .ErrorTitle = ""
                                                            .InputMessage = ""
                                                            .ErrorMessage = ""
                                                            .ShowInput = True
                                                            .ShowError = False
                                                        End With
                                                    End If
                                                End If
                                            End If
                                            ' Written only when the category has at least one
                                            ' type. Otherwise this cell keeps whatever it held
                                            ' before.
                                            mExcelWorksheet.Range(TheColumn & CType(ArrCount + StartDataAtRow, String)).Value = strPreviousType
                                        End If
                                    ElseIf ParameterNamesToWrite(counter).ToLower = "family" Then
                                        ' The family column writes the family name for family
                                        ' instances. Other elements get their category name in
                                        ' brackets, for example "[Walls]", or "[System]" when
                                        ' reading the category throws, for instance when it is
                                        ' Nothing.
                                        strPreviousType = ""
                                        strFamily = ""
                                        Dim MyFamilyInstance As Autodesk.Revit.DB.FamilyInstance
                                        MyFamilyInstance = TryCast(MyElement, Autodesk.Revit.DB.FamilyInstance)
                                        If (MyFamilyInstance IsNot Nothing) Then
                                            strPreviousType = MyFamilyInstance.Symbol.Name
                                            strFamily = MyFamilyInstance.Symbol.Family.Name
                                        End If
                                        If strFamily = "" Then
                                            Try
                                                strFamily = "[" & MyElement.Category.Name.ToString & "]"
                                            Catch ex As Exception
                                                strFamily = "[System]"
                                            End Try
                                        End If
                                        mExcelWorksheet.Range(TheColumn & CType(ArrCount + StartDataAtRow, String)).Value = strFamily
                                    ElseIf ParameterNamesToWrite(counter).ToLower = "family and type" Then
                                        ' Writes "family: type". Family instances use their symbol
                                        ' and family. Other elements use their type or element
                                        ' name with the bracketed category, such as "[Walls]: "
                                        ' followed by the type name. The cell is written only when
                                        ' the category has types.
                                        strPreviousType = ""
                                        strFamily = ""
                                        Dim builtInCat As Autodesk.Revit.DB.BuiltInCategory
                                        For Each enuBuiltInCategory As Autodesk.Revit.DB.BuiltInCategory In System.Enum.GetValues(GetType(Autodesk.Revit.DB.BuiltInCategory))
                                            If (MyElement.Category.Id.IntegerValue = enuBuiltInCategory) Then
                                                builtInCat = enuBuiltInCategory
                                                Exit For
                                            End If
                                        Next
                                        Dim CatTypes As ICollection(Of Element)
                                        Dim oTypeCollector As Autodesk.Revit.DB.FilteredElementCollector
                                        Dim oCategoryFilter As Autodesk.Revit.DB.ElementCategoryFilter
                                        Dim oClassFilter As Autodesk.Revit.DB.ElementClassFilter
                                        Dim oAND As Autodesk.Revit.DB.LogicalAndFilter
                                        Try
                                            oTypeCollector = New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
                                            oCategoryFilter = New Autodesk.Revit.DB.ElementCategoryFilter(builtInCat)
                                            oClassFilter = New Autodesk.Revit.DB.ElementClassFilter(GetType(Autodesk.Revit.DB.ElementType))
                                            oAND = New Autodesk.Revit.DB.LogicalAndFilter(oCategoryFilter, oClassFilter)
                                            CatTypes = oTypeCollector.WherePasses(oAND).ToElements
                                        Catch ex As Exception
                                            Dim MESS As String = ex.Message
                                        End Try

                                        If CatTypes.Count > 0 Then
                                            Dim MyFamilyInstance As Autodesk.Revit.DB.FamilyInstance
                                            Dim MyFamilyType As Autodesk.Revit.DB.FamilySymbol

                                            MyFamilyInstance = TryCast(MyElement, Autodesk.Revit.DB.FamilyInstance)
                                            TypeSym = CallingForm.GetSymbolRef(MyElement)

                                            If (Not TypeSym Is Nothing) Then
                                                strPreviousType = CType(TypeSym, Autodesk.Revit.DB.Element).Name
                                            Else
                                                strPreviousType = MyElement.Name
                                            End If
                                            If (MyFamilyInstance IsNot Nothing) Then
                                                strPreviousType = MyFamilyInstance.Symbol.Name
                                                strFamily = MyFamilyInstance.Symbol.Family.Name
                                                Dim MyFamilyInstanceTypeNames As String = ""
                                                For Each ThisITypeElement As Element In CatTypes
                                                    MyFamilyType = TryCast(ThisITypeElement, Autodesk.Revit.DB.FamilySymbol)
                                                    If MyFamilyType Is Nothing Then
                                                    ElseIf MyFamilyType.Family.Name = strFamily Then
                                                        If MyFamilyInstanceTypeNames = "" Then
                                                            MyFamilyInstanceTypeNames = MyFamilyType.Name
                                                        Else
                                                            Dim TruncateValue As String = MyFamilyInstanceTypeNames
                                                            MyFamilyInstanceTypeNames = MyFamilyInstanceTypeNames & "," & MyFamilyType.Name
                                                            If Len(MyFamilyInstanceTypeNames) > 250 Then
                                                                MyFamilyInstanceTypeNames = TruncateValue
                                                            End If
                                                        End If
                                                    End If
                                                Next
                                            End If
                                            If strPreviousType = "" Then
                                                strPreviousType = MyElement.Name
                                            End If
                                            If strFamily = "" Then
                                                Try
                                                    strFamily = "[" & MyElement.Category.Name.ToString & "]"
                                                Catch ex As Exception
                                                    strFamily = "[System]"
                                                End Try
                                            End If
                                            mExcelWorksheet.Range(TheColumn & CType(ArrCount + StartDataAtRow, String)).Value = strFamily & ": " & strPreviousType
                                        End If
                                    ElseIf ParameterNamesToWrite(counter).ToLower = "category" Then
                                        ' Only family instances get a category, read from their
                                        ' symbol. Other elements leave this cell unwritten.
                                        Dim iFamInst As Autodesk.Revit.DB.FamilyInstance
                                        iFamInst = TryCast(MyElement, Autodesk.Revit.DB.FamilyInstance)
                                        If (iFamInst IsNot Nothing) Then
                                            strPreviousType = iFamInst.Symbol.Category.Name.ToString
                                            mExcelWorksheet.Range(TheColumn & CType(ArrCount + StartDataAtRow, String)).Value = strPreviousType
                                        End If
                                    ElseIf ParameterNamesToWrite(counter).ToLower = "wall.width" Then
                                        ' Walls get Width in Revit internal units converted to
                                        ' text. Every other element gets an empty cell.
                                        Dim strWallWidth As String = ""
                                        Dim MyWall As Autodesk.Revit.DB.Wall
                                        MyWall = TryCast(MyElement, Autodesk.Revit.DB.Wall)
                                        If (MyWall IsNot Nothing) Then
                                            Dim dblWallWidth As Double = MyWall.Width
                                            Try
                                                strWallWidth = CType(dblWallWidth, String)
                                            Catch ex As Exception
                                                strWallWidth = MyWall.Width.ToString
                                            End Try
                                        End If
                                        mExcelWorksheet.Range(TheColumn & CType(ArrCount + StartDataAtRow, String)).Value = strWallWidth
                                    ElseIf ParameterNamesToWrite(counter).ToLower = "property.host" Then
                                        ' For a hosted family instance this writes the host's
                                        ' ToString text with the namespace prefix removed, then
                                        ' the host's name and id in brackets. Instances without a
                                        ' host get an empty cell.
                                        Dim strHost As String = ""
                                        Dim iFamInst As Autodesk.Revit.DB.FamilyInstance
                                        iFamInst = TryCast(MyElement, Autodesk.Revit.DB.FamilyInstance)
                                        If (iFamInst IsNot Nothing) Then
                                            If Not iFamInst.Host Is Nothing Then
                                                Dim strHostType As String = iFamInst.Host.ToString
                                                strHostType = strHostType.Replace("Autodesk.Revit.DB.", "")
                                                strHost = strHostType & ": " & iFamInst.Host.Name.ToString & " [" & iFamInst.Host.Id.ToString & "]"
                                            Else
                                                strHost = ""
                                            End If
                                        Else
                                            ' Tags give the id of the element they tag, in
                                            ' brackets. Elements that are neither family instances
                                            ' nor tags get an empty cell.
                                            Dim iTag As Autodesk.Revit.DB.IndependentTag
                                            iTag = TryCast(MyElement, Autodesk.Revit.DB.IndependentTag)
                                            If (iTag IsNot Nothing) Then
                                                If Not iTag.TaggedLocalElementId Is Nothing Then
                                                    strHost = "[" & iTag.TaggedLocalElementId.ToString & "]"
                                                Else
                                                    strHost = ""
                                                End If
                                            End If
                                        End If
                                        mExcelWorksheet.Range(TheColumn & CType(ArrCount + StartDataAtRow, String)).Value = strHost
                                    ElseIf ParameterNamesToWrite(counter).ToLower = "space.boundary" Then

                                        ' MEP spaces write their boundary as "x,y,z" points joined
                                        ' by ";": the first segment gives its start and end, and
                                        ' each later segment adds its end. Example: a 10 by 10
                                        ' square at z 0 gives "0,0,0;10,0,0;10,10,0;0,10,0;0,0,0".
                                        ' The import ignores this column.
                                        Dim myRoom As Autodesk.Revit.DB.Mechanical.Space
                                        myRoom = TryCast(MyElement, Autodesk.Revit.DB.Mechanical.Space)
                                        If Not myRoom Is Nothing Then
                                            Dim myBoundaryOptions As New Autodesk.Revit.DB.SpatialElementBoundaryOptions
                                            Dim BoundarySegs As IList(Of IList(Of BoundarySegment))
                                            BoundarySegs = myRoom.GetBoundarySegments(myBoundaryOptions)
                                            Dim FullBoundaryPath As String = ""

                                            Dim StartPoint, EndPoint As XYZ
                                            Dim segCounter As Integer = 0
                                            Dim singleBoundarySeg As IList(Of BoundarySegment)
                                            Dim myBoundarySeg As BoundarySegment
                                            For Each singleBoundarySeg In BoundarySegs
                                                For Each myBoundarySeg In singleBoundarySeg
                                                    StartPoint = New XYZ(myBoundarySeg.Curve.EndPoint(0).X, myBoundarySeg.Curve.EndPoint(0).Y, myBoundarySeg.Curve.EndPoint(0).Z)
                                                    EndPoint = New XYZ(myBoundarySeg.Curve.EndPoint(1).X, myBoundarySeg.Curve.EndPoint(1).Y, myBoundarySeg.Curve.EndPoint(1).Z)
                                                    ' segCounter is not reset between boundary loops, so
                                                    ' every loop's points chain into one string. The
                                                    ' cell is rewritten after each loop, and the last
                                                    ' write holds all of them.
                                                    If segCounter = 0 Then
                                                        FullBoundaryPath = StartPoint.X.ToString & "," & StartPoint.Y.ToString & "," & StartPoint.Z.ToString & ";" & EndPoint.X.ToString & "," & EndPoint.Y.ToString & "," & EndPoint.Z.ToString
                                                    Else
                                                        FullBoundaryPath = FullBoundaryPath & ";" & EndPoint.X.ToString & "," & EndPoint.Y.ToString & "," & EndPoint.Z.ToString
                                                    End If
                                                    segCounter = segCounter + 1
                                                Next
                                                mExcelWorksheet.Range(TheColumn & CType(ArrCount + StartDataAtRow, String)).Value = FullBoundaryPath
                                            Next
                                        End If
                                    ElseIf ParameterNamesToWrite(counter).ToLower = "location.endpointx" Then
                                        ' The end-point columns give the end of the location
                                        ' curve. Elements without a curve get 0. The import
                                        ' ignores these columns.
                                        Dim lc As Autodesk.Revit.DB.LocationCurve
                                        Dim xyzOldJunctionBoxPoint As Autodesk.Revit.DB.XYZ
                                        lc = TryCast(MyElement.Location, Autodesk.Revit.DB.LocationCurve)
                                        If (lc Is Nothing) Then
                                            xyzOldJunctionBoxPoint = New Autodesk.Revit.DB.XYZ(0, 0, 0)
                                        Else
                                            xyzOldJunctionBoxPoint = New Autodesk.Revit.DB.XYZ(lc.Curve.EndPoint(1).X, lc.Curve.EndPoint(1).Y, lc.Curve.EndPoint(1).Z)
                                        End If
                                        mExcelWorksheet.Range(TheColumn & CType(ArrCount + StartDataAtRow, String)).Value = xyzOldJunctionBoxPoint.X
                                    ElseIf ParameterNamesToWrite(counter).ToLower = "location.endpointy" Then
                                        Dim lc As Autodesk.Revit.DB.LocationCurve
                                        Dim xyzOldJunctionBoxPoint As Autodesk.Revit.DB.XYZ
                                        lc = TryCast(MyElement.Location, Autodesk.Revit.DB.LocationCurve)
                                        If (lc Is Nothing) Then
                                            xyzOldJunctionBoxPoint = New Autodesk.Revit.DB.XYZ(0, 0, 0)
                                        Else
                                            xyzOldJunctionBoxPoint = New Autodesk.Revit.DB.XYZ(lc.Curve.EndPoint(1).X, lc.Curve.EndPoint(1).Y, lc.Curve.EndPoint(1).Z)
                                        End If
                                        mExcelWorksheet.Range(TheColumn & CType(ArrCount + StartDataAtRow, String)).Value = xyzOldJunctionBoxPoint.Y
                                    ElseIf ParameterNamesToWrite(counter).ToLower = "location.endpointz" Then
                                        Dim lc As Autodesk.Revit.DB.LocationCurve
                                        Dim xyzOldJunctionBoxPoint As Autodesk.Revit.DB.XYZ
                                        lc = TryCast(MyElement.Location, Autodesk.Revit.DB.LocationCurve)
                                        If (lc Is Nothing) Then
                                            xyzOldJunctionBoxPoint = New Autodesk.Revit.DB.XYZ(0, 0, 0)
                                        Else
                                            xyzOldJunctionBoxPoint = New Autodesk.Revit.DB.XYZ(lc.Curve.EndPoint(1).X, lc.Curve.EndPoint(1).Y, lc.Curve.EndPoint(1).Z)
                                        End If
                                        mExcelWorksheet.Range(TheColumn & CType(ArrCount + StartDataAtRow, String)).Value = xyzOldJunctionBoxPoint.Z
                                    ElseIf ParameterNamesToWrite(counter).ToLower = "location.x" Then
                                        ' Derived exactly as the import derives its current point:
                                        ' the LocationPoint, else the curve start, else the
                                        ' origin. Writing the value back unchanged therefore moves
                                        ' nothing.
                                        Dim lp As Autodesk.Revit.DB.LocationPoint
                                        Dim lc As Autodesk.Revit.DB.LocationCurve
                                        Dim xyzOldJunctionBoxPoint As Autodesk.Revit.DB.XYZ
                                        lp = TryCast(MyElement.Location, Autodesk.Revit.DB.LocationPoint)
                                        If (lp Is Nothing) Then
                                            lc = TryCast(MyElement.Location, Autodesk.Revit.DB.LocationCurve)
                                            If (lc Is Nothing) Then
                                                xyzOldJunctionBoxPoint = New Autodesk.Revit.DB.XYZ(0, 0, 0)
                                            Else
                                                xyzOldJunctionBoxPoint = New Autodesk.Revit.DB.XYZ(lc.Curve.EndPoint(0).X, lc.Curve.EndPoint(0).Y, lc.Curve.EndPoint(0).Z)
                                            End If
                                        Else
                                            xyzOldJunctionBoxPoint = New Autodesk.Revit.DB.XYZ(lp.Point.X, lp.Point.Y, lp.Point.Z)
                                        End If
                                        mExcelWorksheet.Range(TheColumn & CType(ArrCount + StartDataAtRow, String)).Value = xyzOldJunctionBoxPoint.X
                                    ElseIf ParameterNamesToWrite(counter).ToLower = "location.y" Then
                                        Dim lp As Autodesk.Revit.DB.LocationPoint
                                        Dim lc As Autodesk.Revit.DB.LocationCurve
                                        Dim xyzOldJunctionBoxPoint As Autodesk.Revit.DB.XYZ
                                        lp = TryCast(MyElement.Location, Autodesk.Revit.DB.LocationPoint)
                                        If (lp Is Nothing) Then
                                            lc = TryCast(MyElement.Location, Autodesk.Revit.DB.LocationCurve)
                                            If (lc Is Nothing) Then
                                                xyzOldJunctionBoxPoint = New Autodesk.Revit.DB.XYZ(0, 0, 0)
                                            Else
                                                xyzOldJunctionBoxPoint = New Autodesk.Revit.DB.XYZ(lc.Curve.EndPoint(0).X, lc.Curve.EndPoint(0).Y, lc.Curve.EndPoint(0).Z)
                                            End If
                                        Else
                                            xyzOldJunctionBoxPoint = New Autodesk.Revit.DB.XYZ(lp.Point.X, lp.Point.Y, lp.Point.Z)
                                        End If
                                        mExcelWorksheet.Range(TheColumn & CType(ArrCount + StartDataAtRow, String)).Value = xyzOldJunctionBoxPoint.Y
                                    ElseIf ParameterNamesToWrite(counter).ToLower = "location.z" Then
                                        Dim lp As Autodesk.Revit.DB.LocationPoint
                                        Dim lc As Autodesk.Revit.DB.LocationCurve
                                        Dim xyzOldJunctionBoxPoint As Autodesk.Revit.DB.XYZ
                                        lp = TryCast(MyElement.Location, Autodesk.Revit.DB.LocationPoint)
                                        If (lp Is Nothing) Then
                                            lc = TryCast(MyElement.Location, Autodesk.Revit.DB.LocationCurve)
                                            If (lc Is Nothing) Then
                                                xyzOldJunctionBoxPoint = New Autodesk.Revit.DB.XYZ(0, 0, 0)
                                            Else
                                                xyzOldJunctionBoxPoint = New Autodesk.Revit.DB.XYZ(lc.Curve.EndPoint(0).X, lc.Curve.EndPoint(0).Y, lc.Curve.EndPoint(0).Z)
                                            End If
                                        Else
                                            xyzOldJunctionBoxPoint = New Autodesk.Revit.DB.XYZ(lp.Point.X, lp.Point.Y, lp.Point.Z)
                                        End If
                                        mExcelWorksheet.Range(TheColumn & CType(ArrCount + StartDataAtRow, String)).Value = xyzOldJunctionBoxPoint.Z
                                    ElseIf ParameterNamesToWrite(counter).ToLower = "property.isworkplaneflipped" Then
                                        ' Family instances write "1" when their work plane is
                                        ' flipped and "0" otherwise. Both forms convert back to
                                        ' Boolean on import.
                                        Dim iFamInst As Autodesk.Revit.DB.FamilyInstance
                                        iFamInst = TryCast(MyElement, Autodesk.Revit.DB.FamilyInstance)
                                        If (iFamInst IsNot Nothing) Then
                                            Dim FlippedValue As String
                                            If iFamInst.IsWorkPlaneFlipped = True Then
                                                FlippedValue = "1"
                                            Else
                                                FlippedValue = "0"
                                            End If
                                            mExcelWorksheet.Range(TheColumn & CType(ArrCount + StartDataAtRow, String)).Value = FlippedValue
                                        End If
                                    ElseIf ParameterNamesToWrite(counter).ToLower = "view.visualstyle" Then
                                        ' HLR is written as "HiddenLine", and the other styles as
                                        ' their enum names, matching the texts the import
                                        ' recognises. Elements that are not views get an empty
                                        ' value.
                                        Dim ThisView As Autodesk.Revit.DB.ViewPlan
                                        ThisView = TryCast(MyElement, Autodesk.Revit.DB.ViewPlan)
                                        Dim ViewDisplayStyle As String = ""
                                        If Not ThisView Is Nothing Then
                                            If ThisView.DisplayStyle.ToString = "HLR" Then
                                                ViewDisplayStyle = "HiddenLine"
                                            Else
                                                ViewDisplayStyle = ThisView.DisplayStyle.ToString
                                            End If
                                        Else
                                            Dim ThisView3D As Autodesk.Revit.DB.View3D
                                            ThisView3D = TryCast(MyElement, Autodesk.Revit.DB.View3D)
                                            If Not ThisView3D Is Nothing Then
                                                If ThisView3D.DisplayStyle.ToString = "HLR" Then
                                                    ViewDisplayStyle = "HiddenLine"
                                                Else
                                                    ViewDisplayStyle = ThisView3D.DisplayStyle.ToString
                                                End If
                                            Else
                                                Dim ThisViewSection As Autodesk.Revit.DB.ViewSection
                                                ThisViewSection = TryCast(MyElement, Autodesk.Revit.DB.ViewSection)
                                                If Not ThisViewSection Is Nothing Then
                                                    If ThisViewSection.DisplayStyle.ToString = "HLR" Then
                                                        ViewDisplayStyle = "HiddenLine"
                                                    Else
                                                        ViewDisplayStyle = ThisViewSection.DisplayStyle.ToString
                                                    End If
                                                Else
                                                    Dim ThisViewGeneral As Autodesk.Revit.DB.View
                                                    ThisViewGeneral = TryCast(MyElement, Autodesk.Revit.DB.View)
                                                    If Not ThisViewGeneral Is Nothing Then
                                                        If ThisViewGeneral.DisplayStyle.ToString = "HLR" Then
                                                            ViewDisplayStyle = "HiddenLine"
                                                        Else
                                                            ViewDisplayStyle = ThisViewGeneral.DisplayStyle.ToString
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If

                                        Try
                                            With mExcelWorksheet.Range(TheColumn & CType(ArrCount + StartDataAtRow, String)).Validation
                                                .Delete()
                                                ' The dropdown offers the five style names the
                                                ' import recognises. Failures while adding the
                                                ' validation are ignored, and the value is written
                                                ' either way.
                                                .Add(Type:=XlDVType.xlValidateList, AlertStyle:=XlDVAlertStyle.xlValidAlertInformation, Operator:=XlFormatConditionOperator.xlBetween, Formula1:="HiddenLine, Wireframe, ShadingWithEdges, FlatColors, RealisticWithEdges")
                                                .IgnoreBlank = True
                                                .InCellDropdown = True
                                                .InputTitle = ""
                                                .ErrorTitle = ""
                                                .InputMessage = ""
                                                .ErrorMessage = ""
                                                .ShowInput = True
                                                .ShowError = False
                                            End With
                                        Catch ex As Exception

                                        End Try

                                        mExcelWorksheet.Range(TheColumn & CType(ArrCount + StartDataAtRow, String)).Value = ViewDisplayStyle
                                    ElseIf ParameterNamesToWrite(counter).ToLower = "rotation.degrees" Then
                                        ' Writes the hand-orientation angle in degrees, rounded to
                                        ' 3 places, using the same vertical-facing adjustment as
                                        ' the import. Example: hand (0, -1, 0) gives Atan2(-1, 0)
                                        ' = -pi/2, written as -90. Walls use their Orientation
                                        ' vector.
                                        Dim iFamInst As Autodesk.Revit.DB.FamilyInstance
                                        iFamInst = TryCast(MyElement, Autodesk.Revit.DB.FamilyInstance)

                                        Dim xyzNewRotated As Autodesk.Revit.DB.XYZ
                                        Dim xyzNewOriented As Autodesk.Revit.DB.XYZ
                                        If (iFamInst IsNot Nothing) Then
                                            xyzNewRotated = New Autodesk.Revit.DB.XYZ()
                                            xyzNewRotated = iFamInst.FacingOrientation
                                            xyzNewOriented = New Autodesk.Revit.DB.XYZ()
                                            xyzNewOriented = iFamInst.HandOrientation
                                            If Math.Abs(xyzNewRotated.X) < 0.0001 And Math.Abs(xyzNewRotated.Y) < 0.0001 Then
                                                'This temporary fix is required for handling vertical families.  It is still in-accurate, but better.
                                                xyzNewOriented = New Autodesk.Revit.DB.XYZ(xyzNewOriented.Y, -xyzNewOriented.X, xyzNewOriented.Z)
                                                xyzNewRotated = New Autodesk.Revit.DB.XYZ(xyzNewOriented.Y, -xyzNewOriented.X, xyzNewOriented.Z)
                                            End If
                                            Dim OldOrientationRadians As Double = Math.Atan2(xyzNewOriented.Y, xyzNewOriented.X)

                                            mExcelWorksheet.Range(TheColumn & CType(ArrCount + StartDataAtRow, String)).Value = Math.Round(OldOrientationRadians * 180 / Math.PI, 3)
                                        Else
                                            Dim MyWall As Autodesk.Revit.DB.Wall
                                            MyWall = TryCast(MyElement, Autodesk.Revit.DB.Wall)
                                            If MyWall IsNot Nothing Then
                                                xyzNewRotated = New Autodesk.Revit.DB.XYZ()
                                                xyzNewRotated = MyWall.Orientation

                                                Dim OldOrientationRadians As Double = Math.Atan2(xyzNewRotated.Y, xyzNewRotated.X)

                                                mExcelWorksheet.Range(TheColumn & CType(ArrCount + StartDataAtRow, String)).Value = Math.Round(OldOrientationRadians * 180 / Math.PI, 3)
                                            End If
                                        End If
                                    Else
                                        ' Every other column takes the calling form's lookup
                                        ' result as the cell value.
                                        mExcelWorksheet.Range(TheColumn & CType(ArrCount + StartDataAtRow, String)).Value = CallingForm.GetParameterValuebyName(MyElement, ParameterNamesToWrite(counter), MyDoc, "Either", False)
                                    End If
                                Next
                                ' Advanced only after every column succeeded. An element that
                                ' throws part-way leaves its row index unused; the catch clears
                                ' that partly written row, and the next element writes there.
                                ArrCount += 1
                            Catch ex As Exception
                                Try
                                    ' Failures are noted with the element id and the family and
                                    ' type names last set, and are shown after the export. The
                                    ' empty catch keeps a failure while recording from ending the
                                    ' loop.
                                    strValue = "ElementID: " & MyElement.Id.IntegerValue.ToString & " Family: " & strFamily & " Type: " & strPreviousType
                                    strElementsWithExcessiveParamValueLength(j) = strValue
                                    j += 1
                                    mExcelWorksheet.Range("A" & CType(ArrCount + StartDataAtRow, String) & ":" & ColumnLetter(ParameterNamesToWrite.Length + 2) & CType(ArrCount + StartDataAtRow, String)).ClearContents()
                                Catch

                                End Try
                            End Try
                        Next

                        Try
                            ' The range name is deleted and added again, because the row count
                            ' changes with the size of the set between exports.
                            Dim PVL As Microsoft.Office.Interop.Excel.Name
                            For Each PVL In mExcelWorkbook.Names
                                If PVL.Name = "ParameterValueList" Then
                                    PVL.Delete()
                                    Exit For
                                End If
                            Next
                            ' With n columns the last column is number n + 2. Example: 3 names and
                            ' 50 elements give "A7:E56" for ParameterValueList and "A6:E56" for
                            ' Table1. The size comes from the element count, not ArrCount, so rows
                            ' of failed elements stay blank at the bottom.
                            Dim ColumnLetterString As String = ColumnLetter(ParameterNamesToWrite.Length + 2)
                            mExcelWorkbook.Names.Add("ParameterValueList", mExcelWorksheet.Range("A7:" & ColumnLetterString & CType(ElementsToModify.Size + 6, String)), True)
                            Dim ListObj As Microsoft.Office.Interop.Excel.ListObject
                            For Each ListObj In mExcelWorksheet.ListObjects
                                If ListObj.Name = "Table1" Then
                                    ListObj.Resize(mExcelWorksheet.Range("A6:" & ColumnLetterString & CType(ElementsToModify.Size + 6, String)))
                                    Exit For
                                End If
                            Next
                        Catch ex As Exception
                            MsgBox(ex.Message)
                        End Try
                        ' The workbook window is shown again before saving, so an export started
                        ' in hidden mode leaves the workbook visible.
                        mExcelWorkbook.Windows.Item(1).Visible = True 'Sets workbook visibility. (Shows Excel in background.)
                        mExcelWorkbook.Save()

                        ProgressBar1.Value = 0
                        Me.Refresh()
                        Try
                            ' Failed elements are listed in the same dialog the import uses. A
                            ' failure to display the list is reported, and the export still
                            ' finishes.
                            If (j > 0) Then
                                Dim SelectElementsToAdjust As New SelectedCircuits(RevitData)
                                For counter = 0 To j - 1
                                    SelectElementsToAdjust.CircuitsListBox.Items.Add(strElementsWithExcessiveParamValueLength(counter))
                                Next
                                SelectElementsToAdjust.ShowDialog()
                            End If
                        Catch ex As Exception
                            MsgBox("Unable to display list of errors.")
                        End Try
                        MsgBox("Finished writing parameters.", , "XL Parameter Writer")
                    End If
                Catch ex As Exception
                    ' Any failure outside the per-element handler is reported with its full text.
                    ' The workbook is still saved, keeping the rows written so far.
                    MsgBox("Failed to write to Excel file: " & MyFilePath & vbCrLf & "Error: " & ex.ToString)
                    mExcelWorkbook.Save()
                End Try
            End If
        End If
    End Sub

    Private Sub XLParamWriterForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' An empty filtered set closes the form during Load, because both import and export would
        ' have nothing to work on.
        If ElementsToModify.IsEmpty = True Then
            MsgBox("Filtered set is empty.  Please select a category or family names to be edited.", , "Empty Filter Set")
            Me.Close()
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Sets which controls are visible for the checked option. The existing-template option shows
    ''' only the Edit button. The schedule option fills and shows the schedule list. The
    ''' selected-parameters option refills the available-parameter list from the calling form and
    ''' shows both lists with their buttons.
    ''' </summary>
    Private Sub RunRadioRefresh()

        If RadioButtonExistingTemplate.Checked Then
            ListBoxParams.Visible = False
            ListBoxParamsToExport.Visible = False
            RemoveFromListButton.Visible = False
            AddToListButton.Visible = False
            MoveDownButton.Visible = False
            MoveUpButton.Visible = False
            EditExistingButton.Visible = True
            ListBoxSchedules.Visible = False
        ElseIf RadioButtonScheduledParams.Checked Then
            ListBoxParams.Visible = False
            ListBoxParamsToExport.Visible = False
            RemoveFromListButton.Visible = False
            AddToListButton.Visible = False
            MoveDownButton.Visible = False
            MoveUpButton.Visible = False
            EditExistingButton.Visible = False
            Dim c As Integer = 0
            Dim fec As FilteredElementCollector = New FilteredElementCollector(MyDoc)
            Dim vsiFilter As ElementClassFilter = New ElementClassFilter(GetType(ViewSchedule))
            Dim eleList As ICollection(Of Autodesk.Revit.DB.Element) = fec.WherePasses(vsiFilter).ToElements
            Dim ParameterNames() As String
            For Each MyElement As Autodesk.Revit.DB.Element In eleList
                Dim MyViewSchedule As ViewSchedule = TryCast(MyElement, ViewSchedule)
                ' Schedules whose name contains "<revision", in any letter case, are left out of
                ' the list. The list is cleared before it is refilled, so switching options
                ' repeatedly does not duplicate entries.
                If MyViewSchedule.Name.ToLower.Contains("<revision") Then

                Else
                    ReDim Preserve ParameterNames(c)
                    ParameterNames(c) = MyViewSchedule.Name
                    c = c + 1
                End If
            Next
            ListBoxSchedules.Items.Clear()
            If Not ParameterNames Is Nothing Then
                ListBoxSchedules.Items.AddRange(ParameterNames)
            Else
                MsgBox("No Schedules found in project")
            End If
            ListBoxSchedules.Visible = True
        Else
            ' The available list is replaced each time this option is checked. Already chosen
            ' names in the right-hand list are kept.
            Dim ParameterNames() As String = CallingForm.GetListOfPropertiesAndParametersFromSet()
            ListBoxParams.Items.Clear()
            ListBoxParams.Items.AddRange(ParameterNames)
            ListBoxParams.Visible = True
            ListBoxParamsToExport.Visible = True
            RemoveFromListButton.Visible = True
            AddToListButton.Visible = True
            MoveDownButton.Visible = True
            MoveUpButton.Visible = True
            EditExistingButton.Visible = False
            ListBoxSchedules.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Runs only when this option becomes checked. The CheckedChanged raised for the option being
    ''' unchecked is ignored, so each switch refreshes once.
    ''' </summary>
    Private Sub RadioButtonScheduledParams_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonScheduledParams.CheckedChanged
        If RadioButtonScheduledParams.Checked Then
            RunRadioRefresh()
        End If
    End Sub

    ''' <summary>
    ''' Same guard as the other options, so the refresh runs once per switch to the
    ''' selected-parameters view.
    ''' </summary>
    Private Sub RadioButtonSelectedParams_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonSelectedParams.CheckedChanged
        If RadioButtonSelectedParams.Checked Then
            RunRadioRefresh()
        End If
    End Sub

    ''' <summary>
    ''' A double-click adds the focused item to the export list once. A name already present is left
    ''' where it is, so the column order does not change.
    ''' </summary>
    Private Sub ListBoxParams_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBoxParams.DoubleClick
        'Add to right hand list if not already there.
        If Not ListBoxParams.SelectedItem Is Nothing Then
            If ListBoxParamsToExport.Items.Contains(ListBoxParams.SelectedItem) Then
                Exit Sub
            Else
                ListBoxParamsToExport.Items.Add(ListBoxParams.SelectedItem)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds every highlighted name from the multi-select list, in list order, skipping names
    ''' already chosen so no column appears twice.
    ''' </summary>
    Private Sub AddToListButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddToListButton.Click
        'Add all to right hand list if not already there.
        Dim SelItem As String
        If Not ListBoxParams.SelectedItem Is Nothing Then
            For Each SelItem In ListBoxParams.SelectedItems
                If ListBoxParamsToExport.Items.Contains(SelItem) Then

                Else
                    ListBoxParamsToExport.Items.Add(SelItem)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' After removing the item, the item now at the same index is selected. Example: removing item
    ''' 2 of 5 selects the item that was 3. When the last item is removed nothing is selected.
    ''' </summary>
    Private Sub RemoveFromListButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveFromListButton.Click
        'Remove the selected item from right hand list.
        If Not ListBoxParamsToExport.SelectedItem Is Nothing Then
            Dim StartingIndex As Integer = ListBoxParamsToExport.SelectedIndex
            ListBoxParamsToExport.Items.Remove(ListBoxParamsToExport.SelectedItem)
            'Select the next element down in the list
            If StartingIndex < ListBoxParamsToExport.Items.Count Then
                ListBoxParamsToExport.SetSelected(StartingIndex, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' An index below 1 covers both no selection (-1) and the top item. Otherwise the item is
    ''' removed and reinserted one place higher and stays selected, which moves its column one place
    ''' left in the next template.
    ''' </summary>
    Private Sub MoveUpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveUpButton.Click
        Dim OriginalSelectedItemIndex As Integer = ListBoxParamsToExport.SelectedIndex
        Dim OrigineSelectedItemString As String = ListBoxParamsToExport.SelectedItem
        If OriginalSelectedItemIndex < 1 Then
            Exit Sub
        End If
        ListBoxParamsToExport.Items.RemoveAt(OriginalSelectedItemIndex)
        ListBoxParamsToExport.Items.Insert(OriginalSelectedItemIndex - 1, OrigineSelectedItemString)
        ListBoxParamsToExport.SetSelected(OriginalSelectedItemIndex - 1, True)

    End Sub

    ''' <summary>
    ''' No selection (-1) or the last item is left as it is. Otherwise the item moves one place down
    ''' and stays selected, so its column moves one place right.
    ''' </summary>
    Private Sub MoveDownButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveDownButton.Click
        Dim OriginalSelectedItemIndex As Integer = ListBoxParamsToExport.SelectedIndex
        Dim OrigineSelectedItemString As String = ListBoxParamsToExport.SelectedItem
        If OriginalSelectedItemIndex = -1 Or OriginalSelectedItemIndex = ListBoxParamsToExport.Items.Count - 1 Then
            Exit Sub
        End If
        ListBoxParamsToExport.Items.RemoveAt(OriginalSelectedItemIndex)
        ListBoxParamsToExport.Items.Insert(OriginalSelectedItemIndex + 1, OrigineSelectedItemString)
        ListBoxParamsToExport.SetSelected(OriginalSelectedItemIndex + 1, True)
    End Sub

    ''' <summary>
    ''' Opens an existing workbook for editing through the same picker the hidden setup button uses
    ''' for that option.
    ''' </summary>
    Private Sub EditExistingButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditExistingButton.Click
        SetupTemplateExisting()
    End Sub

    ''' <summary>
    ''' Same guard as the other option handlers. Only the option becoming checked runs the refresh.
    ''' </summary>
    Private Sub RadioButtonExistingTemplate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonExistingTemplate.CheckedChanged
        If RadioButtonExistingTemplate.Checked Then
            RunRadioRefresh()
        End If
    End Sub
End Class
