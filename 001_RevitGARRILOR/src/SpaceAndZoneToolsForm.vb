Option Explicit On

Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

''' <summary>
''' Form whose button handlers each open one transaction on the active document, collect elements
''' with GetElementSetFromCategory, change them, commit, and report with a message box. The level
''' IDs put into DataGridView1 at load are read back by the level-ID button. Parameter writes go
''' through WriteElementParameters, which can roll back the transaction passed to it.
''' </summary>
Public Class SpaceAndZoneToolsForm

    ''' <summary>
    ''' Kept so the room-copy dialog can be built from the same command data.
    ''' </summary>
    Dim commandData As ExternalCommandData
    Dim MyApp As UIApplication
    Dim MyUIDoc As UIDocument
    ''' <summary>
    ''' Captured once in the constructor; every collector, transaction and parameter binding in this
    ''' form works on this document.
    ''' </summary>
    Dim MyDoc As Autodesk.Revit.DB.Document

    Public Sub New(ByVal RevitData As ExternalCommandData)
        commandData = RevitData
        ' InitializeComponent runs before anything else so the grid and other controls exist when
        ' the Load handler fills them.
        Me.InitializeComponent()
        MyApp = commandData.Application
        MyUIDoc = MyApp.ActiveUIDocument
        MyDoc = MyApp.ActiveUIDocument.Document
    End Sub

    ''' <summary>
    ''' Fills the level grid with one row per level: the read-only level name and an editable ID
    ''' derived from that name. GenerateLevelIDsButton_Click later finds a space's row by its level
    ''' name.
    ''' </summary>
    Private Sub SpaceAndZoneToolsForm_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        Dim MyElement As Autodesk.Revit.DB.Element
        Dim LevelIDstr As String
        Dim MyList As ElementSet
        Dim LevelMapping(0) As LevelMap
        Dim LevelIter As Integer

        MyList = GetElementSetFromCategory(BuiltInCategory.OST_Levels)

        LevelIter = 0
        For Each MyElement In MyList
            Try
                ' Upper-cases the name, strips the word LEVEL, keeps the digits and pads them to
                ' two places: 'Level 3' becomes ' 3', then 3, then '03', giving 'L03'; 'Level 12'
                ' gives 'L12'. A name with no digits gives 0, which pads to '000', so 'Roof' gives
                ' 'L000'.
                LevelIDstr = "L" & IntegerToStringWithZeros(StringToInteger(Trim(UCase(MyElement.Name).Replace("LEVEL", ""))), 2)
            Catch ex As Exception
                ' Any exception in that chain gives the fixed ID LXX for this level, the same
                ' value later written for spaces whose level has no grid row.
                LevelIDstr = "LXX"
            End Try

            ' ReDim Preserve grows the array by one entry per level while keeping the earlier
            ' entries.
            ReDim Preserve LevelMapping(LevelIter)
            LevelMapping(LevelIter).LevelName = MyElement.Name
            LevelMapping(LevelIter).LevelID = LevelIDstr

            ' Column 0 must hold the exact level name, because the level-ID button matches it by
            ' plain string equality.
            DataGridView1.Rows.Add(MyElement.Name, LevelIDstr)

            LevelIter = LevelIter + 1
        Next

        DataGridView1.Refresh()

    End Sub

    ''' <summary>
    ''' Builds one zone per space inside a single transaction, optionally deleting all existing
    ''' zones first, and names each new zone after its space's number.
    ''' </summary>
    Private Sub CreateZonePerSpaceButton_Click(sender As System.Object, e As System.EventArgs) Handles CreateZonePerSpaceButton.Click
        Dim MyList As ElementSet
        Dim MyElement As Autodesk.Revit.DB.Element
        Dim zone As Autodesk.Revit.DB.Mechanical.Zone
        Dim param As Autodesk.Revit.DB.Parameter
        Dim paramVal As String
        Dim space As Autodesk.Revit.DB.Mechanical.Space
        Dim spaceSet As Autodesk.Revit.DB.Mechanical.SpaceSet
        Dim MyTrans As Transaction
        Dim CreateDoc As Autodesk.Revit.Creation.Document
        Dim ActivePhse As Autodesk.Revit.DB.Phase
        Dim LevelPhaseParameter As Autodesk.Revit.DB.Parameter
        Dim ex As Exception

        ' Zones are collected before any are created, so the purge below deletes only zones that
        ' existed when the button was pressed.
        MyList = GetElementSetFromCategory(BuiltInCategory.OST_HVAC_Zones)

        ' All deletes, creations and renames share this transaction; WriteElementParameters
        ' receives it and rolls it back if a zone name cannot be set.
        MyTrans = New Transaction(MyDoc, "Zone Create")
        MyTrans.Start()

        'Remove all zones first
        If PurgeZonesCheckBox.Checked Then
            For Each MyElement In MyList
                MyDoc.Delete(MyElement.Id)
            Next
        End If

        'Now go create a zone for each space.
        CreateDoc = MyApp.ActiveUIDocument.Document.Create

        ' The phase for new zones is read from the active view's phase parameter.
        LevelPhaseParameter = MyDoc.ActiveView.Parameter(BuiltInParameter.VIEW_PHASE)

        Try
            ActivePhse = MyDoc.GetElement(LevelPhaseParameter.AsElementId)
            If ActivePhse Is Nothing Then Throw New InvalidOperationException("Phase not found.")
        Catch ex
            'In the event that were failes to find the current phase it is typically because we're in a plan where the phase ID might be -1 (error)
            'This then reverts back to getting the last phase the project was modified in.
            MyList = GetElementSetFromCategory(BuiltInCategory.OST_Phases)
            ' Walks the phases, keeping each one as the candidate; the loop stops at the first
            ' whose name contains 'new' in any case, otherwise the last phase enumerated is kept.
            ' With phases 'Existing' and 'New Construction', 'New Construction' is used.
            For Each MyElement In MyList
                ActivePhse = MyDoc.GetElement(MyElement.Id)
                If MyElement.Name.ToLower.Contains("new") Then
                    Exit For
                End If
            Next
        End Try

        MyList = GetElementSetFromCategory(BuiltInCategory.OST_MEPSpaces)

        For Each MyElement In MyList

            paramVal = "LXX"
            ' Each zone is created on the level of the space it will hold, in the chosen phase.
            zone = CreateDoc.NewZone(MyElement.Level, ActivePhse)

            ' The element from the space collector is converted to a Space by assignment.
            space = MyElement
            ' A fresh one-item set per space makes each zone receive exactly one space.
            spaceSet = New Autodesk.Revit.DB.Mechanical.SpaceSet
            spaceSet.Insert(space)
            zone.AddSpaces(spaceSet)

            paramVal = space.Number
            ' The zone is fetched again by id and its instance parameter named 'Name' (any case)
            ' is set, so a space numbered '101' gives a zone named '101'.
            WriteElementParameters(MyDoc.GetElement(zone.Id), "Instance", True, "Name", paramVal, MyTrans)
            If MyTrans.GetStatus() <> TransactionStatus.Started Then Exit Sub

        Next

        MyTrans.Commit()

        MsgBox("Done.", , "Space and Zone Tools")

    End Sub

    ''' <summary>
    ''' Returns a new set holding the non-type elements of one built-in category, such as placed
    ''' levels, spaces or zones; the set is empty when the document has none. Handlers call it again
    ''' after making changes, so each call reflects the document as it is at that moment.
    ''' </summary>
    Public Function GetElementSetFromCategory(ByVal CategoryToFilter As BuiltInCategory) As ElementSet

        Dim MyFamilyCategoryFilter As ElementCategoryFilter
        Dim MyFamilyClassFilter As ElementClassFilter
        Dim MyLogicalAndFilter As LogicalAndFilter
        Dim MyCollector As FilteredElementCollector
        Dim MyElementSet As ElementSet = New ElementSet
        Dim MyElementCollection As System.Collections.Generic.ICollection(Of Element)
        Dim MyElementIterator As Element

        MyElementSet.Clear()

        MyCollector = New FilteredElementCollector(MyDoc)
        MyFamilyCategoryFilter = New ElementCategoryFilter(CategoryToFilter)
        ' The True argument inverts the class filter, so it passes everything that is not an
        ' ElementType; combined with the category filter, only instances remain.
        MyFamilyClassFilter = New ElementClassFilter(GetType(Autodesk.Revit.DB.ElementType), True)
        MyLogicalAndFilter = New LogicalAndFilter(MyFamilyCategoryFilter, MyFamilyClassFilter)

        MyElementCollection = MyCollector.WherePasses(MyLogicalAndFilter).ToElements
        For Each MyElementIterator In MyElementCollection
            ' BuiltInCategory members are compared as integers with the category id, which for a
            ' built-in category equals the enum value.
            If MyElementIterator.Category.Id.IntegerValue = CategoryToFilter Then
                MyElementSet.Insert(MyElementIterator)
            End If
        Next

        Return MyElementSet

    End Function

    ''' <summary>
    ''' Keeps only the digit characters of the input, in order, and parses them: 'Level 2B' gives 2
    ''' and 'A1-B2' gives 12. Text with no digits, or with more digits than an Integer holds, fails
    ''' the conversion and yields 0. Signs and decimal points are dropped, so the result is never
    ''' negative.
    ''' </summary>
    Private Function StringToInteger(ByVal ValueToConvert As String) As Integer

        Dim i As Integer
        Dim ReturnValue As Integer = 0
        Dim ParsedString As String = ""

        ' Mid is 1-based, hence the loop from 1 to Len; an empty string skips the loop and parses
        ' as nothing.
        For i = 1 To Len(ValueToConvert)
            If Mid(ValueToConvert, i, 1) = "1" Or Mid(ValueToConvert, i, 1) = "2" Or
                Mid(ValueToConvert, i, 1) = "3" Or Mid(ValueToConvert, i, 1) = "4" Or
                Mid(ValueToConvert, i, 1) = "5" Or Mid(ValueToConvert, i, 1) = "6" Or
                Mid(ValueToConvert, i, 1) = "7" Or Mid(ValueToConvert, i, 1) = "8" Or
                Mid(ValueToConvert, i, 1) = "9" Or Mid(ValueToConvert, i, 1) = "0" Then
                ParsedString = ParsedString & Mid(ValueToConvert, i, 1)
            End If
        Next

        Try
            ReturnValue = CType(ParsedString, Integer)
        Catch ex As Exception
            'Do nothing just return 0.
        End Try

        Return ReturnValue

    End Function

    ''' <summary>
    ''' Left-pads a non-negative value with zeros and never truncates. For each position i from 1 to
    ''' Digits, a zero is added when the value is below 10^(i-1): with Digits 2, 3 gives '03', 12
    ''' gives '12' and 123 stays '123'. Zero is below both 1 and 10, so 0 gives '000'.
    ''' </summary>
    Private Function IntegerToStringWithZeros(ByVal ValueToUse As Integer, ByVal Digits As String) As String

        Dim i As Integer
        Dim returnvalue As String

        ' The integer is converted implicitly to its decimal text.
        returnvalue = ValueToUse

        ' Digits arrives as a string; Val turns it into a number, and zero or non-numeric text
        ' skips the padding entirely.
        If Val(Digits) > 0 Then
            For i = 1 To Digits
                If ValueToUse < (10 ^ (i - 1)) Then returnvalue = "0" & returnvalue
            Next
        End If

        Return returnvalue

    End Function

    ''' <summary>
    ''' Looks a parameter up by name, ignoring case. When several parameters share the name, the
    ''' last one enumerated wins. When none match, or the value read is empty, the result is an
    ''' empty string.
    ''' </summary>
    Private Function GetParameterValuebyName(ByVal currentElement As Autodesk.Revit.DB.Element, ByVal ParameterName As String) As String

        'This function is a special, specific use function for the purposes of harvesting data from an element.
        'It takes in an element and an exact parameter name.

        Dim param As Autodesk.Revit.DB.Parameter
        Dim ReturnValue As String
        Dim ets As ElementType
        Dim piter As ParameterSetIterator
        Dim ParamValue As String
        Dim ParamType As Autodesk.Revit.DB.StorageType
        Dim fi As FamilyInstance

        ReturnValue = ""

        piter = currentElement.Parameters.GetEnumerator()
        While (piter.MoveNext())
            param = piter.Current
            If UCase(param.Definition.Name) = UCase(ParameterName) Then
                ReturnValue = ReturnParameterValue(param)
            End If
        End While

        'This first checks the element itself, then checks the element's element type.
        'If the element cannot be cast to a family instance (as may be the case for a room or a space), an element type cannot be determined.
        'If it can be recast to a familyinstance, then the element type can be returned.
        If ReturnValue = "" Then
            fi = TryCast(currentElement, Autodesk.Revit.DB.FamilyInstance)
            If Not fi Is Nothing Then
                ets = fi.Symbol
                piter = ets.Parameters.GetEnumerator()
                While (piter.MoveNext())
                    param = piter.Current
                    If UCase(param.Definition.Name) = UCase(ParameterName) Then
                        ReturnValue = ReturnParameterValue(param)
                    End If
                End While
            End If
        End If

        Return ReturnValue

    End Function

    ''' <summary>
    ''' Turns a parameter's stored value into text according to its storage type; any exception
    ''' while reading leaves the empty string.
    ''' </summary>
    Private Function ReturnParameterValue(ByVal ParameterToReturn As Autodesk.Revit.DB.Parameter) As String

        Dim paramVal As String
        paramVal = ""

        Try
            Select Case ParameterToReturn.StorageType
                Case StorageType.Double
                    Dim d As Double = ParameterToReturn.AsDouble()

                    'Try to return a converted unit, otherwise, just throw the unconverted value out there.
                    Try
                        Dim convertedValue As Double = PowerSuite.ConvertFromAPI(ParameterToReturn.DisplayUnitType, d)
                        ' The converted Double is assigned to a String, so it is formatted with
                        ' the current culture's number format.
                        paramVal = convertedValue
                    Catch ex As Exception
                        paramVal = ParameterToReturn.AsDouble.ToString()
                    End Try

                Case StorageType.ElementId
                    ' Element ids come back as their integer value, not as the referenced
                    ' element's name.
                    paramVal = ParameterToReturn.AsElementId.IntegerValue.ToString()
                Case StorageType.Integer
                    paramVal = ParameterToReturn.AsInteger.ToString()
                Case StorageType.None
                    ' StorageType.None has no typed getter here, so the display string is used; it
                    ' may be Nothing.
                    paramVal = ParameterToReturn.AsValueString()
                Case StorageType.String
                    paramVal = ParameterToReturn.AsString()
            End Select
        Catch

        End Try

        Return paramVal

    End Function

    ''' <summary>
    ''' Sets every parameter whose name matches ParamNameToSet, converting the text to that
    ''' parameter's storage type. TypeInstanceOrBoth must be exactly 'Type', 'Instance' or 'Both';
    ''' any other value changes nothing. Type parameters are written before instance ones. On the
    ''' first failure it shows a message, rolls back MyTransaction, which undoes everything the
    ''' caller did in it, and returns; a Sub gives the caller no result to check.
    ''' </summary>
    Public Sub WriteElementParameters(ByVal currentElement As Autodesk.Revit.DB.Element, ByVal TypeInstanceOrBoth As String, ByVal ExactNameMatch As Boolean, _
                                      ByVal ParamNameToSet As String, ByVal ParamValueToSet As String, ByVal MyTransaction As Transaction)

        Dim piter As ParameterSetIterator
        Dim param As Autodesk.Revit.DB.Parameter


        'Start with the type parameters
        If TypeInstanceOrBoth = "Type" Or TypeInstanceOrBoth = "Both" Then

            ' Only family instances have a Symbol, so for spaces, zones and other elements the
            ' type branch does nothing.
            Dim fi As FamilyInstance = TryCast(currentElement, Autodesk.Revit.DB.FamilyInstance)
            If Not fi Is Nothing Then

                piter = fi.Symbol.Parameters.GetEnumerator()
                While (piter.MoveNext())

                    param = piter.Current
                    If ExactNameMatch Then
                        If UCase(param.Definition.Name) = UCase(ParamNameToSet) Then

                            Select Case param.StorageType

                                Case StorageType.Double

                                    Dim d As Double

                                    Try
                                        ' Val reads the leading number of the text ('12.5 m' gives
                                        ' 12.5, 'abc' gives 0); the number then goes through
                                        ' PowerSuite.ConvertToAPI with the parameter's display
                                        ' unit type before it is set.
                                        d = PowerSuite.ConvertToAPI(Val(ParamValueToSet), param.DisplayUnitType)
                                        param.Set(d)
                                    Catch ex As Exception
                                        MsgBox("Could not set selected parameter.  It may be protected (grayed out) or of a different input type.  " & "'" & param.Definition.Name & "' expected input" & _
                                                            " type is double.", vbOKOnly, "Parameter Setting Error")
                                        ' Rolling back here discards every change made so far in
                                        ' the caller's transaction, not just this parameter.
                                        MyTransaction.RollBack()
                                        Exit Sub
                                    End Try

                                Case StorageType.ElementId

                                    Try
                                        ' The text must convert to an Integer; text such as 'abc'
                                        ' throws and leads to the rollback below.
                                        param.Set(CType(ParamValueToSet, Integer))
                                    Catch ex As Exception
                                        MsgBox("Could not set selected parameter.  It may be protected (grayed out) or of a different input type.  " & "'" & param.Definition.Name & _
                                                            "' expected input type is an ElementId.", vbOKOnly, "Parameter Setting Error")
                                        MyTransaction.RollBack()
                                        Exit Sub
                                    End Try

                                Case StorageType.Integer

                                    Try
                                        param.Set(CType(ParamValueToSet, Integer))
                                    Catch ex As Exception
                                        MsgBox("Could not set selected parameter.  It may be protected (grayed out) or of a different input type.  " & "'" & param.Definition.Name & _
                                                            "' expected input type is an integer.", vbOKOnly, "Parameter Setting Error")
                                        MyTransaction.RollBack()
                                        Exit Sub
                                    End Try

                                Case StorageType.None

                                    Try
                                        param.Set(ParamValueToSet)
                                    Catch ex As Exception
                                        MsgBox("Could not set selected parameter.  It may be protected (grayed out) or of a different input type.  " & "'" & param.Definition.Name & _
                                                            "' expected input type is none.", vbOKOnly, "Parameter Setting Error")
                                        MyTransaction.RollBack()
                                        Exit Sub
                                    End Try

                                Case StorageType.String

                                    Try
                                        param.Set(ParamValueToSet)
                                    Catch ex As Exception
                                        MsgBox("Could not set selected parameter.  It may be protected (grayed out) or of a different input type.  " & "'" & param.Definition.Name & _
                                                            "' expected input type is string.", vbOKOnly, "Parameter Setting Error")
                                        MyTransaction.RollBack()
                                        Exit Sub
                                    End Try

                            End Select
                        End If
                    Else
                        ' InStr returns a 1-based position or 0, and a non-zero value counts as
                        ' True, so this is a case-insensitive contains test: 'Name' also matches
                        ' 'Zone Name'.
                        If InStr(UCase(param.Definition.Name), UCase(ParamNameToSet)) Then

                            Select Case param.StorageType

                                Case StorageType.Double

                                    Dim d As Double

                                    Try
                                        d = PowerSuite.ConvertToAPI(Val(ParamValueToSet), param.DisplayUnitType)
                                        param.Set(d)
                                    Catch ex As Exception
                                        MsgBox("Could not set selected parameter.  It may be protected (grayed out) or of a different input type.  " & "'" & param.Definition.Name & "' expected input" & _
                                                            " type is double.", vbOKOnly, "Parameter Setting Error")
                                        MyTransaction.RollBack()
                                        Exit Sub
                                    End Try

                                Case StorageType.ElementId

                                    Try
                                        param.Set(CType(ParamValueToSet, Integer))
                                    Catch ex As Exception
                                        MsgBox("Could not set selected parameter.  It may be protected (grayed out) or of a different input type.  " & "'" & param.Definition.Name & _
                                                            "' expected input type is ElementId.", vbOKOnly, "Parameter Setting Error")
                                        MyTransaction.RollBack()
                                        Exit Sub
                                    End Try

                                Case StorageType.Integer

                                    Try
                                        param.Set(CType(ParamValueToSet, Integer))
                                    Catch ex As Exception
                                        MsgBox("Could not set selected parameter.  It may be protected (grayed out) or of a different input type.  " & "'" & param.Definition.Name & _
                                                            "' expected input type is an integer.", vbOKOnly, "Parameter Setting Error")
                                        MyTransaction.RollBack()
                                        Exit Sub
                                    End Try

                                Case StorageType.None

                                    Try
                                        param.Set(ParamValueToSet)
                                    Catch ex As Exception
                                        MsgBox("Could not set selected parameter.  It may be protected (grayed out) or of a different input type.  " & "'" & param.Definition.Name & _
                                                            "' expected input type is none.", vbOKOnly, "Parameter Setting Error")
                                        MyTransaction.RollBack()
                                        Exit Sub
                                    End Try

                                Case StorageType.String

                                    Try
                                        param.Set(ParamValueToSet)
                                    Catch ex As Exception
                                        MsgBox("Could not set selected parameter.  It may be protected (grayed out) or of a different input type.  " & "'" & param.Definition.Name & _
                                                            "' expected input type is string.", vbOKOnly, "Parameter Setting Error")
                                        MyTransaction.RollBack()
                                        Exit Sub
                                    End Try

                            End Select
                        End If
                    End If

                End While

            End If

        End If

        ' With 'Both', this runs after the type branch, unless that branch has already rolled back
        ' and returned.
        If TypeInstanceOrBoth = "Instance" Or TypeInstanceOrBoth = "Both" Then

            ' Instance parameters are read from the element itself.
            piter = currentElement.Parameters.GetEnumerator()

            While (piter.MoveNext())
                param = piter.Current
                If ExactNameMatch Then
                    If UCase(param.Definition.Name) = UCase(ParamNameToSet) Then

                        Select Case param.StorageType

                            Case StorageType.Double

                                Dim d As Double

                                Try
                                    d = PowerSuite.ConvertToAPI(Val(ParamValueToSet), param.DisplayUnitType)
                                    param.Set(d)
                                Catch ex As Exception
                                    MsgBox("Could not set selected parameter.  It may be protected (grayed out) or of a different input type.  " & "'" & param.Definition.Name & "' expected input" & _
                                                        " type is double.", vbOKOnly, "Parameter Setting Error")
                                    MyTransaction.RollBack()
                                    Exit Sub
                                End Try

                            Case StorageType.ElementId

                                Try
                                    param.Set(CType(ParamValueToSet, Integer))
                                Catch ex As Exception
                                    MsgBox("Could not set selected parameter.  It may be protected (grayed out) or of a different input type.  " & "'" & param.Definition.Name & _
                                                        "' expected input type is ElementId.", vbOKOnly, "Parameter Setting Error")
                                    MyTransaction.RollBack()
                                    Exit Sub
                                End Try

                            Case StorageType.Integer

                                Try
                                    param.Set(CType(ParamValueToSet, Integer))
                                Catch ex As Exception
                                    MsgBox("Could not set selected parameter.  It may be protected (grayed out) or of a different input type.  " & "'" & param.Definition.Name & _
                                                        "' expected input type is an integer.", vbOKOnly, "Parameter Setting Error")
                                    MyTransaction.RollBack()
                                    Exit Sub
                                End Try

                            Case StorageType.None

                                Try
                                    param.Set(ParamValueToSet)
                                Catch ex As Exception
                                    MsgBox("Could not set selected parameter.  It may be protected (grayed out) or of a different input type.  " & "'" & param.Definition.Name & _
                                                        "' expected input type is none.", vbOKOnly, "Parameter Setting Error")
                                    MyTransaction.RollBack()
                                    Exit Sub
                                End Try

                            Case StorageType.String

                                Try
                                    param.Set(ParamValueToSet)
                                Catch ex As Exception
                                    MsgBox("Could not set selected parameter.  It may be protected (grayed out) or of a different input type.  " & "'" & param.Definition.Name & _
                                                        "' expected input type is string.", vbOKOnly, "Parameter Setting Error")
                                    MyTransaction.RollBack()
                                    Exit Sub
                                End Try

                        End Select
                    End If
                Else
                    If InStr(UCase(param.Definition.Name), UCase(ParamNameToSet)) Then

                        Select Case param.StorageType

                            Case StorageType.Double

                                Dim d As Double

                                Try
                                    d = PowerSuite.ConvertToAPI(Val(ParamValueToSet), param.DisplayUnitType)
                                    param.Set(d)
                                Catch ex As Exception
                                    MsgBox("Could not set selected parameter.  It may be protected (grayed out) or of a different input type.  " & "'" & param.Definition.Name & "' expected input" & _
                                                        " type is double.", vbOKOnly, "Parameter Setting Error")
                                    MyTransaction.RollBack()
                                    Exit Sub
                                End Try

                            Case StorageType.ElementId

                                Try
                                    param.Set(CType(ParamValueToSet, Integer))
                                Catch ex As Exception
                                    MsgBox("Could not set selected parameter.  It may be protected (grayed out) or of a different input type.  " & "'" & param.Definition.Name & _
                                                        "' expected input type is ElementId.", vbOKOnly, "Parameter Setting Error")
                                    MyTransaction.RollBack()
                                    Exit Sub
                                End Try

                            Case StorageType.Integer

                                Try
                                    param.Set(CType(ParamValueToSet, Integer))
                                Catch ex As Exception
                                    MsgBox("Could not set selected parameter.  It may be protected (grayed out) or of a different input type.  " & "'" & param.Definition.Name & _
                                                        "' expected input type is an integer.", vbOKOnly, "Parameter Setting Error")
                                    MyTransaction.RollBack()
                                    Exit Sub
                                End Try

                            Case StorageType.None

                                Try
                                    param.Set(ParamValueToSet)
                                Catch ex As Exception
                                    MsgBox("Could not set selected parameter.  It may be protected (grayed out) or of a different input type.  " & "'" & param.Definition.Name & _
                                                        "' expected input type is none.", vbOKOnly, "Parameter Setting Error")
                                    MyTransaction.RollBack()
                                    Exit Sub
                                End Try

                            Case StorageType.String

                                Try
                                    param.Set(ParamValueToSet)
                                Catch ex As Exception
                                    MsgBox("Could not set selected parameter.  It may be protected (grayed out) or of a different input type.  " & "'" & param.Definition.Name & _
                                                        "' expected input type is string.", vbOKOnly, "Parameter Setting Error")
                                    MyTransaction.RollBack()
                                    Exit Sub
                                End Try

                        End Select
                    End If
                End If
            End While

        End If

    End Sub

    ''' <summary>
    ''' Deletes existing spaces when asked, then either hands over to the room-copy dialog or
    ''' creates spaces on every level.
    ''' </summary>
    Private Sub CreateSpacesButton_Click(sender As System.Object, e As System.EventArgs) Handles CreateSpacesButton.Click

        Dim MyList As ElementSet
        Dim MyElement As Autodesk.Revit.DB.Element
        Dim CreateDoc As Autodesk.Revit.Creation.Document
        Dim MyTrans As Transaction
        Dim SelectDoc As SelectOpenDocumentForSpaces
        Dim ActivePhse As Autodesk.Revit.DB.Phase
        Dim LevelPhaseParameter As Autodesk.Revit.DB.Parameter
        Dim NewLevel As Autodesk.Revit.DB.Level
        Dim ResultSoFar As Integer
        Dim myview As Autodesk.Revit.DB.View
        Dim LevelMapping(0) As LevelMap

        ' Spaces are collected before anything is created, so the purge removes only the ones that
        ' already existed.
        MyList = GetElementSetFromCategory(BuiltInCategory.OST_MEPSpaces)
        MyTrans = New Transaction(MyDoc, "Space Create")
        MyTrans.Start()

        'Remove all spaces first
        If PurgeSpacesCheckBox.Checked Then
            For Each MyElement In MyList
                MyDoc.Delete(MyElement.Id)
            Next
        End If

        If CopyArchitectRoomsRadio.Checked Then
            ' The purge is committed before the dialog opens, so it stays in the document whatever
            ' the dialog does. The handler then exits without its own completion message.
            MyTrans.Commit()
            SelectDoc = New SelectOpenDocumentForSpaces(commandData)
            SelectDoc.ShowDialog()
            Exit Sub
        End If

        'Now go create a space for every room MEP space.
        CreateDoc = MyApp.ActiveUIDocument.Document.Create

        LevelPhaseParameter = MyDoc.ActiveView.Parameter(BuiltInParameter.VIEW_PHASE)
        ' The phase is read straight from the active view's phase parameter, without the
        ' phase-list search that zone creation uses.
        ActivePhse = MyDoc.GetElement(LevelPhaseParameter.AsElementId)

        If SpacesAutoCreateRadioButton.Checked Then
            MyList = GetElementSetFromCategory(BuiltInCategory.OST_Levels)
            Dim LevelIter As Integer
            Dim ex As Exception
            ReDim LevelMapping(0)
            LevelIter = 0

            ' The same active view is passed to NewSpaces2 for every level.
            myview = MyDoc.ActiveView

            For Each MyElement In MyList
                NewLevel = MyElement

                ' A failure on one level is swallowed so the remaining levels are still processed;
                ' spaces already created stay in the transaction.
                Try
                    CreateDoc.NewSpaces2(NewLevel, ActivePhse, myview)
                Catch ex
                End Try

            Next
        End If

        ' Commits the purge and all auto-created spaces together.
        MyTrans.Commit()

        MsgBox("Done creating spaces.  Verify spaces in a space schedule and run the Autodesk space renaming tool as needed.  If spaces were not created, verify the linked model is 'Room Bounding' and that a space tag exists in the project.", , "Space and Zone Tools")

    End Sub

    ''' <summary>
    ''' Deletes every zone whose lower-cased name is exactly 'default'. 'Default' and 'DEFAULT'
    ''' match; 'Default 2' does not.
    ''' </summary>
    Private Sub DeleteDefaultZoneButton_Click(sender As System.Object, e As System.EventArgs) Handles DeleteDefaultZoneButton.Click

        Dim MyList As ElementSet
        Dim MyElement As Autodesk.Revit.DB.Element
        Dim MyTrans As Transaction

        MyList = GetElementSetFromCategory(BuiltInCategory.OST_HVAC_Zones)
        MyTrans = New Transaction(MyDoc, "Delete Default Zone")
        MyTrans.Start()

        'This is only going to work if the word "Default" was used in the creation of the default zone
        For Each MyElement In MyList
            If MyElement.Name.ToLower = "default" Then MyDoc.Delete(MyElement.Id)
        Next
        MyTrans.Commit()

        MsgBox("Done", , "Delete Default Zone")

    End Sub

    ''' <summary>
    ''' Rebuilds each space's Number from three text parameters: level ID, zone type and order
    ''' number. 'L03', 'OFF' and '7' give 'L03OFF07'; an empty order number adds nothing, giving
    ''' 'L03OFF'. Any of the three parameters that is missing is first created and bound to the
    ''' space category.
    ''' </summary>
    Private Sub SetSpaceNumbers_Click(sender As System.Object, e As System.EventArgs) Handles SetSpaceNumbers.Click

        Dim MyList As ElementSet
        Dim MyElement As Autodesk.Revit.DB.Element
        Dim MySpace As Autodesk.Revit.DB.Mechanical.Space
        Dim MyTrans As Transaction
        Dim ex As Exception

        Dim ParamNameLevelID As String
        Dim ParamNameZoneType As String
        Dim ParamNameRoutingOrderNumber As String

        Dim LevelIDParameter As Autodesk.Revit.DB.Parameter
        Dim ZoneTypeParameter As Autodesk.Revit.DB.Parameter
        Dim RoutOrderNumberParameter As Autodesk.Revit.DB.Parameter

        Dim MyParamSet As ElementSet
        Dim RoutingNumberValue As String

        MyList = GetElementSetFromCategory(BuiltInCategory.OST_MEPSpaces)

        ParamNameLevelID = "Energy Level ID"
        ParamNameZoneType = "Energy Zone Type"
        ParamNameRoutingOrderNumber = "Energy Order Number"

        LevelIDParameter = Nothing
        ZoneTypeParameter = Nothing
        RoutOrderNumberParameter = Nothing

        ' Only the first space is probed (Exit For), since an instance binding covers the whole
        ' category. With no spaces, all three references stay Nothing and all three parameters are
        ' created.
        For Each MyElement In MyList
            ' Each lookup has its own Try, so a failure on one name does not stop the others.
            Try
                LevelIDParameter = MyElement.Parameter(ParamNameLevelID)
            Catch ex
            End Try
            Try
                ZoneTypeParameter = MyElement.Parameter(ParamNameZoneType)
            Catch ex
            End Try
            Try
                RoutOrderNumberParameter = MyElement.Parameter(ParamNameRoutingOrderNumber)
            Catch ex
            End Try
            Exit For
        Next

        ' The transaction opens before parameter creation because binding a parameter changes the
        ' document.
        MyTrans = New Transaction(MyDoc, "Set Space Numbers")
        MyTrans.Start()

        If LevelIDParameter Is Nothing Then CreateSpaceParameters(ParamNameLevelID)

        If ZoneTypeParameter Is Nothing Then CreateSpaceParameters(ParamNameZoneType)

        If RoutOrderNumberParameter Is Nothing Then CreateSpaceParameters(ParamNameRoutingOrderNumber)

        ' Spaces are collected again after the bindings, and each parameter is fetched per space
        ' because the values differ from space to space.
        MyParamSet = GetElementSetFromCategory(BuiltInCategory.OST_MEPSpaces)

        For Each MyElement In MyParamSet
            MySpace = MyElement

            LevelIDParameter = MyElement.Parameter(ParamNameLevelID)
            ZoneTypeParameter = MyElement.Parameter(ParamNameZoneType)
            RoutOrderNumberParameter = MyElement.Parameter(ParamNameRoutingOrderNumber)

            ' An empty order number stays empty instead of becoming '00'. A non-empty one is
            ' reduced to its digits and padded to two places, so 'R5' gives '05' and '123' stays
            ' '123'.
            If RoutOrderNumberParameter.AsString = "" Then
                RoutingNumberValue = ""
            Else
                RoutingNumberValue = IntegerToStringWithZeros(StringToInteger(RoutOrderNumberParameter.AsString), 2)
            End If

            ' Plain concatenation with no separator, set directly on the Space rather than through
            ' WriteElementParameters.
            MySpace.Number = LevelIDParameter.AsString & ZoneTypeParameter.AsString & RoutingNumberValue

        Next

        MyTrans.Commit()

        MsgBox("Finished setting each space 'Number' by concatenating parameters '" & ParamNameLevelID & "' + '" & ParamNameZoneType & _
               "' + '" & ParamNameRoutingOrderNumber & "'.", , "Finished")

    End Sub

    ''' <summary>
    ''' Creates a visible text instance parameter with the given name and binds it to the space
    ''' category. A throwaway shared parameter file is used so that the file the user had set is
    ''' left as it was.
    ''' </summary>
    Private Sub CreateSpaceParameters(ByVal NewParamName As String)

        Dim oCategory As Autodesk.Revit.DB.Category
        Dim revitApp As Autodesk.Revit.ApplicationServices.Application = MyDoc.Application
        Dim sourceFileName As String
        Dim clearedParams As Boolean
        Dim tempFileName As String
        Dim MyElementSet As ElementSet
        Dim newParameterType As Autodesk.Revit.DB.ParameterType

        MyElementSet = GetElementSetFromCategory(BuiltInCategory.OST_MEPSpaces)
        For Each spaceElement As Autodesk.Revit.DB.Element In MyElementSet
            ' The category comes from the first space found; with no spaces, oCategory stays
            ' Nothing.
            oCategory = spaceElement.Category
            Exit For
        Next

        ' The current shared parameter file name is saved so it can be restored after binding.
        sourceFileName = revitApp.SharedParametersFilename

        ' Creates an empty file at a temp path with '.txt' appended; Revit is pointed at it, so
        ' the new definition is written there.
        tempFileName = System.IO.Path.GetTempFileName
        System.IO.File.Delete(tempFileName)
        tempFileName = tempFileName & ".txt"
        Using tempFile As System.IO.FileStream = System.IO.File.Create(tempFileName)
        End Using

        revitApp.SharedParametersFilename = tempFileName

        newParameterType = Autodesk.Revit.DB.ParameterType.Text
        ' The group name and the parameter type are fixed; the last two arguments request a
        ' visible instance binding.
        clearedParams = BindSharedParam(MyDoc, oCategory, NewParamName, "GARRILOR Params Group", newParameterType, True, True)

        ' The original name is restored before the temp file is deleted, so Revit is not left
        ' pointing at a file that no longer exists.
        revitApp.SharedParametersFilename = sourceFileName
        System.IO.File.Delete(tempFileName)

    End Sub

    ''' <summary>
    ''' Makes sure a parameter named paramName is bound to cat and returns True on success. If a
    ''' binding by that name already covers cat, it returns True only when the parameter type and
    ''' binding kind match the request, and changes nothing. If it is bound only to other
    ''' categories, those categories are kept and cat is added. Any exception returns False.
    ''' </summary>
    Public Shared Function BindSharedParam(ByVal doc As Autodesk.Revit.DB.Document, ByVal cat As Autodesk.Revit.DB.Category, _
            ByVal paramName As String, ByVal grpName As String, ByVal paramType As Autodesk.Revit.DB.ParameterType, _
            ByVal visible As Boolean, ByVal instanceBinding As Boolean) As Boolean

        Try
            Dim rvtApp = doc.Application
            Dim I_Bind As Autodesk.Revit.DB.InstanceBinding
            Dim catSet = rvtApp.Create.NewCategorySet

            Dim paramDef As Autodesk.Revit.DB.Definition = Nothing
            ' Walks the document's existing bindings; the key is the definition and the current
            ' value is the binding holding its categories.
            Dim paramIter = doc.ParameterBindings.ForwardIterator

            While paramIter.MoveNext()
                Dim paramDef2 = paramIter.Key
                Dim elemBinding = CType(paramIter.Current, Autodesk.Revit.DB.ElementBinding)

                ' Names are compared ignoring case, under the current culture.
                If paramName.Equals(paramDef2.Name, _
                  StringComparison.CurrentCultureIgnoreCase) Then

                    ' The existing definition is reused so the rebinding keeps the same parameter
                    ' instead of adding a second one with the same name.
                    paramDef = paramDef2

                    If elemBinding.Categories.Contains(cat) Then

                        ' A type mismatch returns False and leaves the existing parameter
                        ' untouched.
                        If paramType <> paramDef2.ParameterType Then
                            Return False
                        End If

                        If instanceBinding AndAlso _
                          Not elemBinding.GetType() Is GetType(Autodesk.Revit.DB.InstanceBinding) Then
                            Return False
                        End If

                        If Not instanceBinding AndAlso _
                          Not elemBinding.GetType() Is GetType(Autodesk.Revit.DB.TypeBinding) Then
                            Return False
                        End If

                        Return True
                    End If

                    ' The existing binding's categories are copied so the widened binding does not
                    ' drop them.
                    For Each tmpCat As Autodesk.Revit.DB.Category In elemBinding.Categories
                        catSet.Insert(tmpCat)
                    Next
                End If
            End While

            ' When called from CreateSpaceParameters, this opens the temporary file set there.
            Dim UsersSharedParamsFile As DefinitionFile = GetOrCreateSharedParamsFile(rvtApp)
            Dim mySharedGroup As Autodesk.Revit.DB.DefinitionGroup = GetOrCreateSharedParamsGroup(UsersSharedParamsFile, grpName)

            ' A shared definition is fetched or created only when no binding of that name exists
            ' in the document.
            If paramDef Is Nothing Then
                paramDef = GetOrCreateSharedParamDefinition(mySharedGroup, paramType, paramName, visible)
            End If

            catSet.Insert(cat)
            I_Bind = Nothing
            If instanceBinding Then
                I_Bind = rvtApp.Create.NewInstanceBinding(catSet)
            Else
                ' Type bindings are not built; I_Bind stays Nothing on this path.
                MsgBox("This program was not written to handle 'type parameter' binding")
            End If

            ' Insert adds a new binding and returns False when the definition is already bound;
            ' ReInsert then replaces that binding with the widened category set.
            If doc.ParameterBindings.Insert(paramDef, I_Bind) = True Then
                Return True
            End If

            If doc.ParameterBindings.ReInsert(paramDef, I_Bind) = True Then
                Return True
            End If

            Return False
        Catch e As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Opens the shared parameter file Revit currently uses. When none is set, it creates
    ''' MyRevitSharedParams.txt in the user's Documents folder, replacing any file with that name,
    ''' and points Revit at it. Errors show a message and return Nothing.
    ''' </summary>
    Public Shared Function GetOrCreateSharedParamsFile(ByVal app As Autodesk.Revit.ApplicationServices.Application) As DefinitionFile
        Dim sharedParamsFileName As String = String.Empty
        Try
            sharedParamsFileName = app.SharedParametersFilename

            If String.Empty = sharedParamsFileName Then
                sharedParamsFileName = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\MyRevitSharedParams.txt"
                ' FileMode.Create truncates an existing file, so the file starts empty.
                Dim fStream As System.IO.FileStream = New System.IO.FileStream(sharedParamsFileName, System.IO.FileMode.Create, System.IO.FileAccess.Write)
                Dim writer As System.IO.StreamWriter = New System.IO.StreamWriter(fStream, System.Text.Encoding.Unicode)
                writer.Close()
                app.SharedParametersFilename = sharedParamsFileName
            End If

            Dim defFile As DefinitionFile = app.OpenSharedParameterFile

            Return defFile
        Catch ex As Exception
            MessageBox.Show("ERROR: Failed to get or create Shared Params File: " & ex.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the named group from the file, creating it when Groups.Item finds none. Errors,
    ''' including a Nothing file, show a message and return Nothing.
    ''' </summary>
    Public Shared Function GetOrCreateSharedParamsGroup( _
            ByVal defFile As DefinitionFile, _
            ByVal grpName As String) _
            As Autodesk.Revit.DB.DefinitionGroup
        Try
            Dim defs As Autodesk.Revit.DB.DefinitionGroup = defFile.Groups.Item(grpName)
            If (defs Is Nothing) Then
                defs = defFile.Groups.Create(grpName)
            End If
            Return defs
        Catch ex As Exception
            MessageBox.Show(String.Format("ERROR: Failed to get or create Shared Params Group: {0}", ex.Message))
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The same get-or-create pattern for a definition inside the group. An existing definition is
    ''' returned as it is, even when its type differs from parType.
    ''' </summary>
    Public Shared Function GetOrCreateSharedParamDefinition( _
            ByVal defGrp As Autodesk.Revit.DB.DefinitionGroup, _
            ByVal parType As Autodesk.Revit.DB.ParameterType, _
            ByVal parName As String, _
            ByVal visible As Boolean) As Autodesk.Revit.DB.Definition
        Try
            Dim defn As Autodesk.Revit.DB.Definition = defGrp.Definitions.Item(parName)
            If (defn Is Nothing) Then
                defn = defGrp.Definitions.Create(parName, parType, visible)
            End If
            Return defn
        Catch ex As Exception
            MessageBox.Show(String.Format("ERROR: Failed to get or create Shared Params Definition: {0}", ex.Message))
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The label, the grid and the button are shown or hidden together. All three start hidden, so
    ''' the level-ID tool can be reached only while the box is checked.
    ''' </summary>
    Private Sub GenerateLevelsCheckBox_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles GenerateLevelsCheckBox.CheckedChanged
        LevelMapLabel.Visible = GenerateLevelsCheckBox.Checked
        DataGridView1.Visible = GenerateLevelsCheckBox.Checked
        GenerateLevelIDsButton.Visible = GenerateLevelsCheckBox.Checked
    End Sub

    ''' <summary>
    ''' Writes each space's 'Energy Level ID' from the grid: the space's level name is found in
    ''' column 0, and the ID in column 1, which the user may have edited, is written. A level with
    ''' no row gives 'LXX'.
    ''' </summary>
    Private Sub GenerateLevelIDsButton_Click(sender As System.Object, e As System.EventArgs) Handles GenerateLevelIDsButton.Click

        Dim MyList As ElementSet
        Dim MyElement As Autodesk.Revit.DB.Element
        Dim MySpace As Autodesk.Revit.DB.Mechanical.Space
        Dim MyTrans As Transaction
        Dim ex As Exception

        Dim ParamNameLevelID As String
        Dim LevelIDParameter As Autodesk.Revit.DB.Parameter
        Dim MyParamSet As ElementSet
        Dim CreateDoc As Autodesk.Revit.Creation.Document
        Dim i As Integer
        Dim returnval As String

        ' The transaction opens first because creating the parameter changes the document.
        MyTrans = New Transaction(MyDoc, "Set Space Level ID")
        MyTrans.Start()

        ParamNameLevelID = "Energy Level ID"
        LevelIDParameter = Nothing

        CreateDoc = MyApp.ActiveUIDocument.Document.Create

        'Get the parameter if it exists or create it if not.
        MyList = GetElementSetFromCategory(BuiltInCategory.OST_MEPSpaces)
        ' As in SetSpaceNumbers_Click, only the first space is checked; with no spaces, the
        ' parameter is created.
        For Each MyElement In MyList
            Try
                LevelIDParameter = MyElement.Parameter(ParamNameLevelID)
            Catch ex
            End Try
            Exit For
        Next

        If LevelIDParameter Is Nothing Then CreateSpaceParameters(ParamNameLevelID)

        MyParamSet = GetElementSetFromCategory(BuiltInCategory.OST_MEPSpaces)

        For Each MyElement In MyParamSet
            returnval = "LXX"
            MySpace = MyElement

            For i = 0 To DataGridView1.Rows.Count - 1
                ' Exact, case-sensitive match against the level names captured when the form
                ' loaded; a level added or renamed since then falls back to 'LXX'.
                If MyElement.Level.Name = CType(DataGridView1.Rows(i).Cells(0).Value, String) Then
                    returnval = CType(DataGridView1.Rows(i).Cells(1).Value, String)
                    Exit For
                End If
            Next

            ' Written by exact name on the instance; a failed write rolls back this whole
            ' transaction.
            WriteElementParameters(MyDoc.GetElement(MyElement.Id), "Instance", True, ParamNameLevelID, returnval, MyTrans)
            If MyTrans.GetStatus() <> TransactionStatus.Started Then Exit Sub
        Next

        MyTrans.Commit()

        MsgBox("Done.", , "Space and Zone Tools")

    End Sub

    ''' <summary>
    ''' Renames every zone to the number of the first space in its Spaces set; a zone with no spaces
    ''' has an empty name written.
    ''' </summary>
    Private Sub UpdateZoneNamesButton_Click(sender As System.Object, e As System.EventArgs) Handles UpdateZoneNamesButton.Click

        Dim MyList As ElementSet
        Dim MyElement As Autodesk.Revit.DB.Element
        Dim MySpaceSet As New Autodesk.Revit.DB.Mechanical.SpaceSet()
        Dim MySpace As Autodesk.Revit.DB.Mechanical.Space
        Dim MyZone As Autodesk.Revit.DB.Mechanical.Zone
        Dim MyTrans As Transaction
        Dim SpaceNumber As String

        MyList = GetElementSetFromCategory(BuiltInCategory.OST_HVAC_Zones)
        MyTrans = New Transaction(MyDoc, "Zone Rename")
        MyTrans.Start()

        For Each MyElement In MyList
            MyZone = MyElement
            MySpaceSet = MyZone.Spaces

            SpaceNumber = ""
            ' Only the first enumerated space is used, so a zone holding several spaces takes
            ' whichever one the set yields first.
            For Each MySpace In MySpaceSet
                SpaceNumber = MySpace.Number
                Exit For
            Next

            WriteElementParameters(MyDoc.GetElement(MyZone.Id), "Instance", True, "Name", SpaceNumber, MyTrans)
            If MyTrans.GetStatus() <> TransactionStatus.Started Then Exit Sub
        Next

        MyTrans.Commit()

        MsgBox("Done renaming zones.", , "Space and Zone Tools")

    End Sub


    ''' <summary>
    ''' Pairs a level name with its derived ID; filled during Load alongside the grid rows.
    ''' </summary>
    Public Structure LevelMap
        Public Property LevelName As String
        Public Property LevelID As String
    End Structure

End Class
