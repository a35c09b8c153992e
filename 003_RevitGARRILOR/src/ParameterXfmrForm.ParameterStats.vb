Imports System.Management
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Events
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB.Electrical
Imports Forms = System.Windows.Forms

Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Gathers one numeric value per matching parameter into ValueArray, then derives count, sum,
    ''' average, non-zero average, high and low and shows them in a message box, optionally followed
    ''' by the project's user worksets or levels.
    ''' </summary>
    Private Sub ParamStatsButton_Click(sender As System.Object, e As System.EventArgs) Handles ParamStatsButton.Click
        MyApp = RevitData.Application
        MyDoc = MyApp.ActiveUIDocument.Document
        Dim curValue, TotalSum, TotalCount As Double
        Dim uidoc As UIDocument = MyApp.ActiveUIDocument
        Dim selectionSet As ICollection(Of ElementId) = New List(Of ElementId)()
        Dim Counter As Integer = 0
        ' ValueArray grows by one slot after every stored value, so its length is always Counter +
        ' 1 and the last slot is a spare that the statistics loop never reads.
        Dim ValueArray() As Double
        ReDim Preserve ValueArray(Counter)
        Dim selectSet As ElementSet = New ElementSet()
        Dim MyString As String
        selectSet.Clear()

        Dim TestString As String
        ' First pass: keeps only elements whose family/type string is among the selected
        ' ItemListBox entries, so the parameter search below never sees the rest of
        ' ElementsToModify.
        For Each currentElement In ElementsToModify
            TestString = GetFamilyNameAndTypeString(currentElement, MyDoc)

            If ItemListBox.SelectedItems.Contains(TestString) Then
                selectSet.Insert(currentElement)
            End If

        Next

        For Each currentElement In selectSet
            ' Type pass, taken for "type only" and "type or instance"; when
            ' GetTypeParameterSetIterator returns Nothing the element contributes no type values.
            If RadioButton_TypeOnly.Checked Or RadioButton_TypeOrInstance.Checked Then
                Dim parameters As ParameterSetIterator
                parameters = GetTypeParameterSetIterator(currentElement, MyDoc)

                If Not parameters Is Nothing Then
                    While parameters.MoveNext()
                        Dim parameter As Parameter
                        ' Any exception while reading one parameter is swallowed here, so the loop
                        ' moves on to the next parameter instead of aborting the whole statistics
                        ' run.
                        Try

                            parameter = parameters.Current
                            If RadioButton_byname.Checked Then
                                ' Case-insensitive exact match: "apparent load" typed matches a
                                ' parameter named "Apparent Load", but "Load" alone does not.
                                If UCase(parameter.Definition.Name) = UCase(textbox_byname.Text) Then
                                    Try
                                        Select Case parameter.StorageType
                                            Case StorageType.Double
                                                Try
                                                    ' Doubles are stored in Revit internal units and
                                                    ' converted to the parameter's display units, e.g.
                                                    ' an internal length of 1.0 foot becomes 304.8 when
                                                    ' the display unit is millimetres; a failed
                                                    ' conversion stores 0.
                                                    ValueArray(Counter) = UnitUtils.ConvertFromInternalUnits(parameter.AsDouble(), parameter.DisplayUnitType)
                                                Catch ex As Exception
                                                    ValueArray(Counter) = 0
                                                End Try
                                                ' Counter advances even when the fallback 0 was
                                                ' stored, so a parameter that could not be read
                                                ' still counts as one found value of zero.
                                                Counter += 1
                                                ReDim Preserve ValueArray(Counter)
                                            Case StorageType.Integer
                                                Try
                                                    ValueArray(Counter) = parameter.AsInteger
                                                Catch ex As Exception
                                                    ValueArray(Counter) = 0
                                                End Try
                                                Counter += 1
                                                ReDim Preserve ValueArray(Counter)
                                            Case StorageType.ElementId
                                                Try
                                                    ' Element references contribute their numeric id
                                                    ' value, so sums and averages over such parameters
                                                    ' are sums of ids.
                                                    ValueArray(Counter) = parameter.AsElementId.IntegerValue
                                                Catch ex As Exception
                                                    ValueArray(Counter) = 0
                                                End Try
                                                Counter += 1
                                                ReDim Preserve ValueArray(Counter)
                                            Case StorageType.String
                                                Try
                                                    ' The string is converted implicitly to Double; text
                                                    ' such as "12.5" yields 12.5, while non-numeric text
                                                    ' throws, is caught and stores 0.
                                                    ValueArray(Counter) = parameter.AsString()
                                                Catch ex As Exception
                                                    ValueArray(Counter) = 0
                                                End Try
                                                Counter += 1
                                                ReDim Preserve ValueArray(Counter)
                                            Case Else
                                                Try
                                                    ValueArray(Counter) = parameter.AsString()
                                                Catch ex As Exception
                                                    ValueArray(Counter) = 0
                                                End Try
                                                Counter += 1
                                                ReDim Preserve ValueArray(Counter)
                                        End Select
                                    Catch
                                        ' Reached only if the storage-type dispatch itself throws;
                                        ' it records the element id with FamilyName and TypeName
                                        ' in CheckString and stores no value.
                                        Try
                                            CheckString = "ElementID: " + currentElement.Id.IntegerValue.ToString + " Family: " + FamilyName + " Type: " + TypeName
                                        Catch
                                        End Try
                                    End Try
                                End If
                            Else
                                ' Partial match: InStr returns the 1-based position of the typed
                                ' text or 0, and any non-zero position counts as a match, so
                                ' "load" matches "Apparent Load"; empty text matches every
                                ' parameter.
                                If InStr(UCase(parameter.Definition.Name), UCase(textbox_byname.Text)) Then
                                    Try
                                        Select Case parameter.StorageType
                                            Case StorageType.Double
                                                Try
                                                    ValueArray(Counter) = UnitUtils.ConvertFromInternalUnits(parameter.AsDouble(), parameter.DisplayUnitType)
                                                Catch ex As Exception
                                                    ValueArray(Counter) = 0
                                                End Try
                                                Counter += 1
                                                ReDim Preserve ValueArray(Counter)
                                            Case StorageType.Integer
                                                Try
                                                    ValueArray(Counter) = parameter.AsInteger
                                                Catch ex As Exception
                                                    ValueArray(Counter) = 0
                                                End Try
                                                Counter += 1
                                                ReDim Preserve ValueArray(Counter)
                                            Case StorageType.ElementId
                                                Try
                                                    ValueArray(Counter) = parameter.AsElementId.IntegerValue
                                                Catch ex As Exception
                                                    ValueArray(Counter) = 0
                                                End Try
                                                Counter += 1
                                                ReDim Preserve ValueArray(Counter)
                                            Case StorageType.String
                                                Try
                                                    ValueArray(Counter) = parameter.AsString()
                                                Catch ex As Exception
                                                    ValueArray(Counter) = 0
                                                End Try
                                                Counter += 1
                                                ReDim Preserve ValueArray(Counter)
                                            Case Else
                                                Try
                                                    ValueArray(Counter) = parameter.AsString()
                                                Catch ex As Exception
                                                    ValueArray(Counter) = 0
                                                End Try
                                                Counter += 1
                                                ReDim Preserve ValueArray(Counter)
                                        End Select
                                    Catch
                                        Try
                                            CheckString = "ElementID: " + currentElement.Id.IntegerValue.ToString + " Family: " + FamilyName + " Type: " + TypeName
                                        Catch
                                        End Try
                                    End Try
                                End If
                            End If
                        Catch ex As Exception

                        End Try
                    End While
                End If
            End If
            ' Instance pass, using the same matching and conversion rules as the type pass but
            ' reading the element's own parameters.
            If RadioButton_InstanceOnly.Checked Or RadioButton_TypeOrInstance.Checked Then
                Dim parameters As ParameterSetIterator
                parameters = currentElement.Parameters.GetEnumerator
                While parameters.MoveNext()
                    Dim parameter As Parameter
                    Try

                        ' Failures reading this parameter fall to the outer Catch below and skip
                        ' only this parameter.
                        parameter = parameters.Current

                        If RadioButton_byname.Checked Then
                            If UCase(parameter.Definition.Name) = UCase(textbox_byname.Text) Then
                                Try
                                    Select Case parameter.StorageType
                                        Case StorageType.Double
                                            Try
                                                ValueArray(Counter) = UnitUtils.ConvertFromInternalUnits(parameter.AsDouble(), parameter.DisplayUnitType)
                                            Catch ex As Exception
                                                ValueArray(Counter) = 0
                                            End Try
                                            Counter += 1
                                            ReDim Preserve ValueArray(Counter)
                                        Case StorageType.Integer
                                            Try
                                                ValueArray(Counter) = parameter.AsInteger
                                            Catch ex As Exception
                                                ValueArray(Counter) = 0
                                            End Try
                                            Counter += 1
                                            ReDim Preserve ValueArray(Counter)
                                        Case StorageType.ElementId
                                            Try
                                                ValueArray(Counter) = parameter.AsElementId.IntegerValue
                                            Catch ex As Exception
                                                ValueArray(Counter) = 0
                                            End Try
                                            Counter += 1
                                            ReDim Preserve ValueArray(Counter)
                                        Case StorageType.String
                                            Try
                                                ValueArray(Counter) = parameter.AsString()
                                            Catch ex As Exception
                                                ValueArray(Counter) = 0
                                            End Try
                                            Counter += 1
                                            ReDim Preserve ValueArray(Counter)
                                        Case Else
                                            Try
                                                ValueArray(Counter) = parameter.AsString()
                                            Catch ex As Exception
                                                ValueArray(Counter) = 0
                                            End Try
                                            Counter += 1
                                            ReDim Preserve ValueArray(Counter)
                                    End Select
                                Catch
                                    Try
                                        CheckString = "ElementID: " + currentElement.Id.IntegerValue.ToString + " Family: " + FamilyName + " Type: " + TypeName
                                    Catch
                                    End Try
                                End Try
                            End If
                        Else
                            If InStr(UCase(parameter.Definition.Name), UCase(textbox_byname.Text)) Then
                                Try
                                    Select Case parameter.StorageType
                                        Case StorageType.Double
                                            Try
                                                ValueArray(Counter) = UnitUtils.ConvertFromInternalUnits(parameter.AsDouble(), parameter.DisplayUnitType)
                                            Catch ex As Exception
                                                ValueArray(Counter) = 0
                                            End Try
                                            Counter += 1
                                            ReDim Preserve ValueArray(Counter)
                                        Case StorageType.Integer
                                            Try
                                                ValueArray(Counter) = parameter.AsInteger
                                            Catch ex As Exception
                                                ValueArray(Counter) = 0
                                            End Try
                                            Counter += 1
                                            ReDim Preserve ValueArray(Counter)
                                        Case StorageType.ElementId
                                            Try
                                                ValueArray(Counter) = parameter.AsElementId.IntegerValue
                                            Catch ex As Exception
                                                ValueArray(Counter) = 0
                                            End Try
                                            Counter += 1
                                            ReDim Preserve ValueArray(Counter)
                                        Case StorageType.String
                                            Try
                                                ValueArray(Counter) = parameter.AsString()
                                            Catch ex As Exception
                                                ValueArray(Counter) = 0
                                            End Try
                                            Counter += 1
                                            ReDim Preserve ValueArray(Counter)
                                        Case Else
                                            Try
                                                ValueArray(Counter) = parameter.AsString()
                                            Catch ex As Exception
                                                ValueArray(Counter) = 0
                                            End Try
                                            Counter += 1
                                            ReDim Preserve ValueArray(Counter)
                                    End Select
                                Catch
                                    Try
                                        CheckString = "ElementID: " + currentElement.Id.IntegerValue.ToString + " Family: " + FamilyName + " Type: " + TypeName
                                    Catch
                                    End Try
                                End Try
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                End While
            End If
        Next

        ' Statistics stage: only ValueArray entries 0 to Counter - 1 are used, and each entry is
        ' treated the same whatever storage type it came from.
        curValue = 0
        TotalSum = 0
        TotalCount = 0
        Dim mycounter As Integer = 0
        Dim Average, Average2 As Double
        ' Despite its name, Average tracks the running maximum and Average2 the running minimum;
        ' both start at the flag value until the first entry replaces them.
        Average = -0.12345  'flag for not having assigned a maximum value yet
        Average2 = -0.12345 'flag for not having assigned a minimum value yet
        For Index As Integer = 0 To (Counter - 1)
            curValue = ValueArray(Index)
            TotalSum = TotalSum + curValue
            ' TotalCount accumulates the sum of non-zero values, not a count, and mycounter counts
            ' them, giving the non-zero average below.
            If Not curValue = 0 Then
                TotalCount = TotalCount + curValue
                mycounter = mycounter + 1
            End If
            ' The first value seeds the high so that a set of all-negative values still reports a
            ' correct maximum rather than the flag value.
            If Average = -0.12345 Then
                Average = curValue
            End If
            If curValue > Average Then
                Average = curValue
            End If
            If Average2 = -0.12345 Then
                Average2 = curValue
            End If
            If curValue < Average2 Then
                Average2 = curValue
            End If
        Next
        Dim myaverage, myaverage2 As Double

        ' Guards against division by zero when nothing matched; then every statistic in the report
        ' is 0.
        If Not (Counter = 0) Then
            myaverage = (TotalSum / (Counter))
        Else
            myaverage = 0
        End If

        ' Example: values 4, 0 and 8 give TotalSum 12 and an average of 12 / 3 = 4, while the
        ' non-zero sum 12 over mycounter 2 gives 6; the high is 8 and the low is 0.
        If Not (mycounter = 0) Then
            myaverage2 = (TotalCount / mycounter)
        Else
            myaverage2 = 0
        End If

        ' If no value was seen, the flags are replaced by 0 so the report never shows the flag
        ' number.
        If Average = -0.12345 Then
            Average = 0
        End If
        If Average2 = -0.12345 Then
            Average2 = 0
        End If
        ' Report lines use vbCrLf; the count of devices is the filtered selection size, not the
        ' size of ElementsToModify.
        MyString = "Number of devices in selection: " & selectSet.Size & vbCrLf & "Number of matching parameters: " & Counter & vbCrLf & "Sum of all found parameter values: " & TotalSum & vbCrLf & vbCrLf & "Average of all found parameter values: " & myaverage & vbCrLf & "Average of (" & mycounter & ") non-zero parameter values: " & myaverage2 & vbCrLf & "High of all found parameter values: " & Average & vbCrLf & "Low of all found parameter values: " & Average2

        ' The workset listing is appended after the statistics, so typing "workset" also runs the
        ' parameter search for that name.
        If textbox_byname.Text.ToLower = "workset" Then
            MyString = MyString & vbCrLf
            MyString = MyString & vbCrLf
            MyString = MyString & "Project Worksets (IDs: Names)"
            Dim collector As FilteredWorksetCollector = New FilteredWorksetCollector(MyDoc)
            ' Restricts the collector to user-created worksets; the loop's Kind check applies the
            ' same condition again per workset.
            collector.OfKind(WorksetKind.UserWorkset)
            For Each ws As Workset In collector
                If ws.Kind = WorksetKind.UserWorkset Then

                    ' Each workset is written as "id: name" on its own indented line.
                    MyString = MyString & vbCrLf & "    " & ws.Id.ToString & ": " & ws.Name

                End If
            Next
        ElseIf textbox_byname.Text.ToLower = "level" Then
            MyString = MyString & vbCrLf
            MyString = MyString & vbCrLf
            MyString = MyString & "Project Levels (IDs: Names)"
            Dim fec As FilteredElementCollector = New FilteredElementCollector(MyDoc)
            ' The category filter can pass elements that are not Level objects, so the loop below
            ' keeps only those that cast to Level before reading their names.
            Dim filter As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_Levels)
            Dim levels As ICollection(Of Element) = fec.WherePasses(filter).ToElements
            For Each elem As Element In levels
                If TypeOf elem Is Autodesk.Revit.DB.Level Then
                    Dim ld As Level = TryCast(elem, Autodesk.Revit.DB.Level)
                    MyString = MyString & vbCrLf & "    " & ld.Id.ToString & ": " & ld.Name
                End If
            Next
        End If

        ' Shown as a modal message box, so the form waits until it is closed.
        MsgBox(MyString, , "Parameter Statistics")
    End Sub
    ''' <summary>
    ''' Toggling the checkbox shows or hides the replace box and its label together and, in either
    ''' direction, forces the value radio button on.
    ''' </summary>
    Private Sub CheckBox_FindReplace_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox_FindReplace.CheckedChanged
        TextBox_replace.Visible = CheckBox_FindReplace.Checked
        ContainsLabel.Visible = CheckBox_FindReplace.Checked
        RadioButton_value.Checked = True
    End Sub
    Private Sub textbox_byname_KeyDown(sender As Object, e As Forms.KeyEventArgs)
    End Sub
    ''' <summary>
    ''' Copies every selected category into CategoriesToUseListBox, skipping ones already there,
    ''' then calls RefreshItemList once after all additions; nothing happens when no category is
    ''' selected.
    ''' </summary>
    Private Sub CategoryListBox_DoubleClick(sender As System.Object, e As System.EventArgs) Handles CategoryListBox.DoubleClick
        If Not CategoryListBox.SelectedItem Is Nothing Then
            For Each S As String In CategoryListBox.SelectedItems
                If CategoriesToUseListBox.Items.Contains(S) Then
                Else
                    CategoriesToUseListBox.Items.Add(S)
                End If
            Next
            RefreshItemList()
        End If
    End Sub

    Private Sub CategoryListBox_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles CategoryListBox.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Moves one element by the vector from myPoint1 to myPoint2; tags and conduits are never
    ''' moved, and both move calls change the model, so the caller must have an open transaction on
    ''' myDoc.
    ''' </summary>
    Function MoveAtoB(ByVal myDoc As Document, ByVal currentElement As Element, ByVal myPoint1 As XYZ, ByVal myPoint2 As XYZ) As Boolean


        ' Points within Revit's tolerance of each other mean a zero move, so nothing is done.
        If myPoint1.IsAlmostEqualTo(myPoint2) Then

        Else
            Dim myMovementVector As XYZ

            Dim curobjType As ObjectSnapTypes = ObjectSnapTypes.Intersections + ObjectSnapTypes.Endpoints + ObjectSnapTypes.Nearest + ObjectSnapTypes.WorkPlaneGrid + ObjectSnapTypes.Centers + ObjectSnapTypes.Midpoints
            Dim myTag As IndependentTag = TryCast(currentElement, IndependentTag)
            Dim myWire As Wire = TryCast(currentElement, Wire)
            Dim myConduit As Conduit = TryCast(currentElement, Conduit)

            ' IndependentTag and Conduit elements fall through untouched; every other element type
            ' continues to the move step.
            If myTag Is Nothing And myConduit Is Nothing Then 'only move new point if not Tag or Conduit

                ' Example: moving from (1, 2, 0) to (4, 6, 0) gives the vector (3, 4, 0).
                myMovementVector = New XYZ(CDbl(myPoint2.X - myPoint1.X), CDbl(myPoint2.Y - myPoint1.Y), CDbl(myPoint2.Z - myPoint1.Z))
                If myWire Is Nothing Then
                    ' Pinned non-wire elements are left where they are instead of being moved.
                    If Not currentElement.Pinned Then
                        ElementTransformUtils.MoveElement(myDoc, currentElement.Id, myMovementVector)
                    End If
                Else
                    ' Wires are moved through their LocationCurve rather than through
                    ' ElementTransformUtils, so this branch relies on the wire's Location being a
                    ' LocationCurve.
                    Dim mylocation As LocationCurve = TryCast(currentElement.Location, LocationCurve)

                    mylocation.Move(myMovementVector)

                End If

            End If

        End If
    End Function


    ''' <summary>
    ''' The category list is rebuilt on every change to the filter text, including each keystroke.
    ''' </summary>
    Private Sub TextBoxCategoryFilter_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBoxCategoryFilter.TextChanged
        RefreshCategoryList()
    End Sub
End Class
