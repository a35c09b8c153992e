Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection
Imports System.IO

''' <summary>
''' Places one device type in the model's spaces, working in two phases. First, for each space it
''' builds a list of point–ray pairs. Directional mode casts from the space's location point in each
''' checked direction. Perimeter mode walks the space's boundary and adds a point every set
''' distance. Then each ray is cast in a 3D view of the chosen geometry document, and an instance is
''' placed on the nearest wall, floor or ceiling face it hits. The constructor fills the document
''' and category lists, the category controls refill the family type list through
''' FilterFamilyTypeList, and the OK button runs HostClosestWall inside one transaction on the
''' active document. GetLinkTransformXYZ gives the offset used to move points between the active
''' document's coordinates and the geometry document's coordinates.
''' </summary>
Public Class RayTraceElementCreator

    ''' <summary>
    ''' Command data kept so the constructor can reach the application, the active document and the
    ''' set of open documents.
    ''' </summary>
    Private RevitData As Autodesk.Revit.UI.ExternalCommandData
    Private MyApp As UIApplication
    Private MyUIDoc As UIDocument
    Private MyDoc As Document
    ''' <summary>
    ''' Open documents captured at construction; the document list shows their file names and
    ''' HostClosestWall finds the chosen one again by matching that same file name.
    ''' </summary>
    Private docs As Autodesk.Revit.DB.DocumentSet

    ''' <summary>
    ''' Selection captured once when the form is built, so selecting elements while the dialog is
    ''' open has no effect; an empty set makes HostClosestWall use every space in the model.
    ''' </summary>
    Private SelectedElements As ElementSet

    ''' <summary>
    ''' Tolerance shared by IsParallel (in radians) and IsEqual.
    ''' </summary>
    Private Const _eps As Double = 0.000000001

    Public Sub New(ByVal ReceivedRevitData As Autodesk.Revit.UI.ExternalCommandData)

        ' Stored before InitializeComponent, but MyDoc is only set afterwards, which is why
        ' FilterFamilyTypeList returns early if it is called before then.
        RevitData = ReceivedRevitData

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

        'Get application and document objects
        MyApp = RevitData.Application
        ' MyDoc is the document that receives the new instances, supplies the family types and the
        ' spaces, and holds any link instances; the geometry for ray casting may come from a
        ' different open document.
        MyUIDoc = MyApp.ActiveUIDocument
        MyDoc = MyApp.ActiveUIDocument.Document

        Dim CategoryList() As String

        Dim CategoryName As Autodesk.Revit.DB.BuiltInCategory
        Dim counter As Integer

        Dim MyView As Autodesk.Revit.DB.View = MyDoc.ActiveView

        'Get selected elements in model
        SelectedElements = MyUIDoc.Selection.Elements
        ' This message only informs the user; the fallback to all spaces happens later, in
        ' HostClosestWall.
        If SelectedElements.IsEmpty Then
            MsgBox("No spaces are selected.  This tool will run on all spaces in the model.", , "Space Selection")
        End If

        'get a list of all open Revit documents
        docs = RevitData.Application.Application.Documents
        'add all open document names to the Document Selection list
        DocumentListBox.Items.Clear()

        Dim adoc As Document
        ' Only the file name is listed, so two open documents with the same file name look alike,
        ' and HostClosestWall will use the first one it finds.
        For Each adoc In docs
            DocumentListBox.Items.Add(Path.GetFileName(adoc.PathName))
        Next

        'select the first document if something is available
        If DocumentListBox.Items.Count > 0 Then
            ' The list box is sorted, so the preselected entry is the first alphabetically, not
            ' the active document.
            DocumentListBox.SelectedIndex = 0
        End If

        ' Builds the category names shown in the combo by cutting the first four characters from
        ' each enum name, so "OST_Walls" becomes "Walls"; the INVALID member is left out.
        counter = 0
        'Put names of all built-in categories in the combo box
        For Each CategoryName In System.Enum.GetValues(GetType(BuiltInCategory))
            ' Names are compared as strings, so any enum member spelled INVALID is skipped; every
            ' other member is added, including ones that have no family types.
            If CategoryName.ToString <> "INVALID" Then
                'increase category array size by 1
                ReDim Preserve CategoryList(counter)
                'extract name and add to category array
                CategoryList(counter) = Mid(CategoryName.ToString, 5)
                'increase counter by 1
                counter = counter + 1
            End If
        Next

        'clear the values out of the combo box
        CategoriesComboBox.Items.Clear()
        ' The combo is sorted, so its order differs from enum order; HostClosestWall and
        ' FilterFamilyTypeList map the text back to an enum value by applying the same Mid(...,5)
        ' cut to each member.
        CategoriesComboBox.Items.AddRange(CategoryList)
        If CategoriesComboBox.Items.Count > 0 Then
            ' Setting SelectedIndex raises SelectedIndexChanged, so FilterFamilyTypeList runs here
            ' and fills the family type combo for the first time; the default category radio is
            ' checked, so it lists the default device categories, and an empty result shows the
            ' missing-families message as the dialog opens.
            CategoriesComboBox.SelectedIndex = 0
        End If


    End Sub

    ''' <summary>
    ''' Empty text means no document is selected, so HostClosestWall is never started without one.
    ''' </summary>
    Private Sub SelectDocButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectDocButton.Click
        If DocumentListBox.Text = "" Then
            MsgBox("A Revit document must be selected before continuing.", , "Select document")
            Exit Sub
        End If

        ' All the work runs synchronously on the UI thread; the progress bar only updates because
        ' the loops call Refresh.
        Me.HostClosestWall()
    End Sub

    ''' <summary>
    ''' Nothing has been started at this point, so closing needs no transaction cleanup.
    ''' </summary>
    Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs the whole placement: it picks the spaces, finds the geometry document and a 3D view,
    ''' opens the transaction, collects the checked directions, resolves the family type from the
    ''' combo text, builds rays with GetDirectionRays or GetPerimeterRays, and places one instance
    ''' per ray through CreateElementAtRayTrace before committing.
    ''' </summary>
    Private Sub HostClosestWall()
        If DocumentListBox.SelectedItem Is Nothing Then
            MsgBox("Please select a document first.")
            Return
        End If

        ' The progress label and bar stay hidden until a run starts; both ray builders and the
        ' placement loop reset the bar's Maximum for their own phase.
        LabelProgress.Visible = True
        ProgressBar1.Visible = True
        ProgressBar1.Value = 0

        ' The file name shown in the list, matched below against each open document's path.
        Dim myName As String = DocumentListBox.SelectedItem
        Dim MyLinkedDoc As Document = Nothing
        Dim My3Dview As View3D = Nothing
        Dim GenTool As New Revit.GARRILOR.GeneralTools
        Dim MyArray As Array
        Dim MyCategory As Autodesk.Revit.DB.BuiltInCategory
        Dim SelectedCategory As Autodesk.Revit.DB.BuiltInCategory
        Dim MyCategoryFilter As Autodesk.Revit.DB.ElementCategoryFilter
        Dim ViewFilteredElementList As ICollection(Of Element)
        Dim ViewFilteredElement As Element
        Dim WasViewAdded As Boolean
        Dim UpVector, DownVector, LeftVector, RightVector As XYZ
        Dim DirectionVectorArray() As XYZ
        Dim ArrayCounter As Integer
        Dim ValidSpaceArray As ElementSet
        Dim ElementsToCreate As ElementSet

        Dim MyClassFilter As Autodesk.Revit.DB.ElementClassFilter
        Dim MyFamilySymbol As Autodesk.Revit.DB.FamilySymbol
        Dim CateoryCollector As Autodesk.Revit.DB.FilteredElementCollector
        Dim filter1a, filter1b As Autodesk.Revit.DB.ElementCategoryFilter
        Dim filter1c As Autodesk.Revit.DB.LogicalOrFilter
        Dim filter2 As Autodesk.Revit.DB.ElementClassFilter
        Dim filter3 As Autodesk.Revit.DB.LogicalAndFilter
        Dim FamilyTypeList As ICollection(Of Element)
        Dim FamilyElement As Element

        Dim CurrentElement As Autodesk.Revit.DB.FamilySymbol
        Dim InstanceReplacementResult As Boolean
        Dim MyTransaction As Autodesk.Revit.DB.Transaction
        Dim PointRaySet() As PointRayPair

        'use the selected spaces, or all spaces in the model if nothing is selected
        If SelectedElements.IsEmpty Then
            ' Spaces always come from the active document, even when the geometry document is a
            ' different file.
            ValidSpaceArray = GenTool.GetElementSetFromCategory(MyDoc, BuiltInCategory.OST_MEPSpaces)
            If ValidSpaceArray.IsEmpty Then
                MsgBox("No spaces found in model.  Consider using the space creation tools from this same toolbar.  This program will exit.", , "Space Check")
                Exit Sub
            End If
        Else
            ' A user selection may contain elements that are not spaces; the ray builders warn
            ' about each one and skip it.
            ValidSpaceArray = SelectedElements
        End If

        WasViewAdded = False

        'Get reference to the selected document
        For Each sdoc As Document In docs
            ' The first open document whose file name matches is used, both for ray casting and
            ' for coordinate conversion.
            If Path.GetFileName(sdoc.PathName) = myName Then
                MyLinkedDoc = sdoc

                ' Collects every element in the Views category so a usable 3D view can be picked
                ' for FindReferencesWithContextByDirection.
                CateoryCollector = New FilteredElementCollector(sdoc)
                MyCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_Views)
                ViewFilteredElementList = CateoryCollector.WherePasses(MyCategoryFilter).ToElements
                For Each ViewFilteredElement In ViewFilteredElementList
                    ' Templates are skipped because they cannot be used to cast rays; each other
                    ' 3D view overwrites My3Dview, so if none contains "{3D" the last one examined
                    ' is kept.
                    If TypeOf (ViewFilteredElement) Is View3D Then
                        If Not DirectCast(ViewFilteredElement, View3D).IsTemplate Then
                            My3Dview = TryCast(ViewFilteredElement, View3D)
                            ' InStr returns the 1-based position, so any nonzero position counts
                            ' as a match and stops the search on a view whose name contains "{3D".
                            If InStr(My3Dview.Name, "{3D") Then
                                Exit For
                            End If
                        End If
                    End If
                Next

                ' Nothing has changed yet and no transaction is open, so closing the form here
                ' leaves the model untouched.
                If My3Dview Is Nothing Then
                    MsgBox("Unable to find a 3D view in the file " + sdoc.PathName + ".  Create a default 3D view containing '{3D' in its name with all elements visible and try again.", , "Default 3D view missing")
                    Me.Close()
                    Exit Sub
                End If

                ' Set when the fallback view (one without "{3D" in its name) is used; it only
                ' changes the wording of the final message.
                If InStr(My3Dview.Name, "{3D") < 1 Then
                    WasViewAdded = True
                End If

                ' Stops after the first matching document; if no document matches, MyLinkedDoc and
                ' My3Dview stay Nothing.
                Exit For
            End If
        Next

        '**************INITIALIZE TRANSACTION    
        MyTransaction = New Autodesk.Revit.DB.Transaction(MyDoc, "Raytrace Element Creator")
        ' Everything after this runs inside one transaction on the active document, so every exit
        ' from here on has to roll back or commit it.
        MyTransaction.Start()
        Try

        'Set the direction vectors
        UpVector = XYZ.BasisY
        ' Plan directions: Up and Down run along the Y axis and Left and Right along the X axis;
        ' the floor and ceiling boxes add the negative and positive Z axis.
        DownVector = -XYZ.BasisY
        LeftVector = -XYZ.BasisX
        RightVector = XYZ.BasisX

        ' The array always keeps one spare slot at the end. For example, with Up and Left checked
        ' it holds [Up, Left, empty] after the checks, and the final ReDim trims it to [Up, Left].
        ' With nothing checked the counter stays 0, and ReDim to -1 leaves an empty array.
        ReDim DirectionVectorArray(0)

        ArrayCounter = 0
        If UpCheckBox.Checked Then
            DirectionVectorArray(ArrayCounter) = UpVector
            ArrayCounter = ArrayCounter + 1
            ReDim Preserve DirectionVectorArray(ArrayCounter)
        End If
        If DownCheckBox.Checked Then
            DirectionVectorArray(ArrayCounter) = DownVector
            ArrayCounter = ArrayCounter + 1
            ReDim Preserve DirectionVectorArray(ArrayCounter)
        End If
        If LeftCheckBox.Checked Then
            DirectionVectorArray(ArrayCounter) = LeftVector
            ArrayCounter = ArrayCounter + 1
            ReDim Preserve DirectionVectorArray(ArrayCounter)
        End If
        If RightCheckBox.Checked Then
            DirectionVectorArray(ArrayCounter) = RightVector
            ArrayCounter = ArrayCounter + 1
            ReDim Preserve DirectionVectorArray(ArrayCounter)

        End If
        If Z_DnCheckBox.Checked Then
            ' The floor ray points down and the ceiling ray points up; CreateElementAtRayTrace
            ' treats either Z direction as vertical and then accepts only floor and ceiling hits.
            DirectionVectorArray(ArrayCounter) = -(XYZ.BasisZ)
            ArrayCounter = ArrayCounter + 1
            ReDim Preserve DirectionVectorArray(ArrayCounter)
        End If
        If Z_UpCheckBox.Checked Then
            DirectionVectorArray(ArrayCounter) = XYZ.BasisZ
            ArrayCounter = ArrayCounter + 1
            ReDim Preserve DirectionVectorArray(ArrayCounter)
        End If

        'Set the redim to remove the last iteration
        ReDim Preserve DirectionVectorArray(ArrayCounter - 1)

        ' Collects the candidate element types with the same filters FilterFamilyTypeList used to
        ' fill the combo, so the combo text can be matched back to one of them.
        ElementsToCreate = New ElementSet
        ElementsToCreate.Clear()
        If Me.SelectCategoryRadioButton.Checked = True Then
            'find the category chosen in the category list
            MyArray = System.Enum.GetValues(GetType(Autodesk.Revit.DB.BuiltInCategory))
            For Each MyCategory In MyArray
                If Mid(MyCategory.ToString, 5) = CategoriesComboBox.Text Then
                    SelectedCategory = MyCategory
                End If
            Next
            'get all element types in the selected CATEGORY
            Try
                ' Category filter AND ElementType class filter, so only types are returned, not
                ' placed instances.
                CateoryCollector = New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
                MyCategoryFilter = New ElementCategoryFilter(SelectedCategory)
                MyClassFilter = New Autodesk.Revit.DB.ElementClassFilter(GetType(Autodesk.Revit.DB.ElementType))
                filter3 = New LogicalAndFilter(MyCategoryFilter, MyClassFilter)
                FamilyTypeList = CateoryCollector.WherePasses(filter3).ToElements
                For Each FamilyElement In FamilyTypeList
                    ElementsToCreate.Insert(FamilyElement)
                Next
            Catch exception As Exception
                ' When filtering fails, ElementsToCreate stays empty and the family type lookup
                ' below finds nothing.
                MsgBox("Unable to filter selected category.")
            End Try
        Else
            'get all element types in the default electrical device categories
            CateoryCollector = New FilteredElementCollector(MyDoc)
            ' Builds (ElectricalFixtures OR CommunicationDevices OR TelephoneDevices) AND
            ' ElementType. filter1b is reused for the third category because the first
            ' LogicalOrFilter already holds the earlier instance.
            filter1a = New ElementCategoryFilter(BuiltInCategory.OST_ElectricalFixtures)
            filter1b = New ElementCategoryFilter(BuiltInCategory.OST_CommunicationDevices)
            filter1c = New LogicalOrFilter(filter1a, filter1b)
            filter1b = New ElementCategoryFilter(BuiltInCategory.OST_TelephoneDevices)
            filter1c = New LogicalOrFilter(filter1c, filter1b)
            filter2 = New Autodesk.Revit.DB.ElementClassFilter(GetType(Autodesk.Revit.DB.ElementType))
            filter3 = New LogicalAndFilter(filter1c, filter2) 'Filter categories
            FamilyTypeList = CateoryCollector.WherePasses(filter3).ToElements
            For Each FamilyElement In FamilyTypeList
                ElementsToCreate.Insert(FamilyElement)
            Next
        End If

        'get the family symbol with the selected name
        MyFamilySymbol = Nothing
        Try
            ' Only FamilySymbol types are matched, using the same "[Family]Type" string the combo
            ' displays; the first match wins.
            For Each ChosenSymbol As Autodesk.Revit.DB.Element In ElementsToCreate
                CurrentElement = TryCast(ChosenSymbol, Autodesk.Revit.DB.FamilySymbol)
                If CurrentElement Is Nothing Then
                ElseIf "[" + CurrentElement.Family.Name + "]" + CurrentElement.Name = FamilyTypeComboBox.Text Then
                    'the full name of the element matches the selection
                    MyFamilySymbol = CurrentElement
                    Exit For
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        ' Nothing has been created yet, so rolling back simply ends the transaction that was
        ' opened above.
        If MyFamilySymbol Is Nothing Then
            MsgBox("Cannot find the element type listed in the selection box.  Please select the name of an element type in the project.", , "Element Type Missing")
            LabelProgress.Visible = False
            ProgressBar1.Visible = False
            MyTransaction.RollBack()
            Exit Sub
        End If

        ' The flag is combined with each placement result; ErrorString is shown in the error
        ' message.
        Dim boolPlacementError As Boolean
        boolPlacementError = False
        Dim ErrorString As String = ""

        'get the list of elements to place based on all options
        LabelProgress.Text = "Step 1 of 2: Calculating Rays in " & ValidSpaceArray.Size & " Spaces"
        ' Directional mode needs only the spaces, the directions and the geometry document;
        ' perimeter mode also needs the 3D view to find the nearest wall.
        If RadioButtonDirection.Checked Then
            PointRaySet = GetDirectionRays(ValidSpaceArray, DirectionVectorArray, MyLinkedDoc)
        Else
            ' CDbl needs numeric text in the spacing and corner boxes. The two 2 arguments fill
            ' the MinWallLength and MinDevicesPerWall parameters; the form's own boxes for those
            ' values are hidden and not read.
            PointRaySet = GetPerimeterRays(ValidSpaceArray, MyLinkedDoc, MyTransaction, My3Dview, MyFamilySymbol, CDbl(TextBoxDeviceSpacing.Text), 2, 2, CDbl(TextBoxMinDistanceFromCorners.Text))
        End If
        If PointRaySet Is Nothing Then  'GetPerimeterRays failed and said why
            MyTransaction.RollBack()
            Exit Sub
        End If

        'engage progressbar1
        ProgressBar1.Value = 0
        ' The second phase takes one progress step per point–ray pair.
        ProgressBar1.Maximum = PointRaySet.Length
        LabelProgress.Text = "Step 2 of 2: Placing elements based on " & PointRaySet.Length & " Rays"

        Dim CreateSingleElement As PointRayPair
        For Each CreateSingleElement In PointRaySet
            ' Refresh repaints the dialog between placements, because the loop blocks the message
            ' pump.
            ProgressBar1.Value = ProgressBar1.Value + 1
            Me.Refresh()
            'CreateElementAtRayTrace returns True if the placement failed
            InstanceReplacementResult = CreateElementAtRayTrace(CreateSingleElement, MyLinkedDoc, My3Dview, MyFamilySymbol)

            ' True means the placement threw an exception; OR keeps the flag set once any single
            ' placement fails.
            boolPlacementError = InstanceReplacementResult Or boolPlacementError

        Next

        ' All instances, along with the temporary walls that were created and deleted for linked
        ' placements, are committed together.
        MyTransaction.Commit()
        ' The form closes before the summary message is shown, so the message appears without the
        ' dialog behind it.
        Me.Close()

        If boolPlacementError = True Then
            MsgBox("Finished with errors.  Could not create all elements.  Verify that the selected element type is face-based." + ControlChars.CrLf + ControlChars.CrLf + "Error Message: " + ErrorString, , "Finished with Errors")
        Else
            ' The note asks for a proper default 3D view because the view used did not have "{3D"
            ' in its name.
            If WasViewAdded Then
                MsgBox("Done creating elements.  Verify new element locations in a Floor plan View." + ControlChars.CrLf + ControlChars.CrLf + _
                    UCase("NOTE: Unable to find default 3D view with '{3D' in the name.") + ControlChars.CrLf + UCase("USED 3D VIEW '") + My3Dview.Name + "'." + ControlChars.CrLf + ControlChars.CrLf + _
                    UCase("If this tool doesn't work as expected, create a new default 3D view with all elements visible."), , "Raytrace Element Creator")
            Else
                MsgBox("Done creating elements.  Verify new element locations in a Floor plan View." + ControlChars.CrLf + ControlChars.CrLf + _
                    "Used 3D view named '" + My3Dview.Name + "' for raytracing.", , "Raytrace Element Creator")
            End If
        End If
        Catch runEx As Exception
            If MyTransaction.GetStatus() = TransactionStatus.Started Then
                MyTransaction.RollBack()
            End If
            Throw
        Finally
            MyTransaction.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Casts one ray in the geometry document's 3D view and keeps the nearest qualifying hit: walls
    ''' for horizontal rays, floors or ceilings for vertical ones. It then points the face normal
    ''' back toward the ray origin, works out the placement direction along the face, applies the
    ''' horizontal offset, and creates the instance on that face, or on a temporary wall when the
    ''' geometry comes from another document. It returns True only when creating the instance
    ''' throws; skipped rays return False.
    ''' </summary>
    Private Function CreateElementAtRayTrace(ByVal RayToSend As PointRayPair, ByVal MyLinkedDoc As Document, ByVal My3Dview As Autodesk.Revit.DB.View3D, ByVal MyFamilySymbol As FamilySymbol) As Boolean
        Dim boolPlacementError As Boolean
        Dim newFamilyInstance As FamilyInstance

        Dim RayVector, RayPoint As XYZ
        RayVector = RayToSend.RayDirection
        RayPoint = RayToSend.SourcePoint
        ' The one-element default array from the ray builders has Nothing fields, and this check
        ' turns such an entry into a silent no-op.
        If RayVector Is Nothing Or RayPoint Is Nothing Then
            Return False
        End If

        Dim AllReferences As IList
        Try
            ' FindReferencesWithContextByDirection returns every face the ray hits in the given
            ' view, not just the first one, so the loop below has to find the nearest.
            AllReferences = MyLinkedDoc.FindReferencesWithContextByDirection(RayPoint, RayVector, My3Dview)

        Catch ex As Exception
            MsgBox("There was an error accessing a valid 3D view.  If you continue to receive this error, contact support@devicetools.example." + ControlChars.CrLf + "Error: " + ex.Message, , "Raytrace Element Creator")
            Exit Function
        End Try

        Dim FinalReference As Reference
        Dim FinalPoint As XYZ

        Dim ElementReferenceCount As Integer
        Dim MyReferenceWithContext As ReferenceWithContext
        Dim MyReference As Reference
        Dim MyPoint As XYZ
        Dim DistanceToPoint As Double
        Dim RayCount As Integer
        Dim MyElement As Element
        Dim ElementToFilter As Element
        Dim MyGeometryObj As GeometryObject
        Dim FaceNormal As XYZ
        Dim MyFace As Face
        Dim FaceUV As UV

        ' With no hits, nothing is placed and False is returned.
        If AllReferences.Count > 0 Then
            MyReferenceWithContext = TryCast(AllReferences(0), ReferenceWithContext)
            FinalReference = MyReferenceWithContext.GetReference          'reference of final element which is found

            ' 2000 ft is the starting best distance, so hits 2000 ft or more from the source are
            ' never chosen.
            DistanceToPoint = 2000
            ElementReferenceCount = 0
            MyElement = Nothing

            ' Each pass either rejects a hit or keeps it as the new nearest; FinalReference and
            ' FinalPoint end up describing the closest acceptable face point.
            For RayCount = 0 To AllReferences.Count - 1
                'loop through all references to identify the point closest to the X,Y,Z where the raycast started and find the appropriate nearby face.
                MyReferenceWithContext = TryCast(AllReferences(RayCount), ReferenceWithContext)
                MyReference = MyReferenceWithContext.GetReference
                ElementToFilter = MyLinkedDoc.GetElement(MyReference.ElementId)

                'ignore elements with inappropriate categories
                If (RayVector.IsAlmostEqualTo(XYZ.BasisZ) Or RayVector.IsAlmostEqualTo(-XYZ.BasisZ)) Then
                    If (ElementToFilter.Category.Id.IntegerValue <> BuiltInCategory.OST_Floors) And (ElementToFilter.Category.Id.IntegerValue <> BuiltInCategory.OST_Ceilings) Then
                        Continue For
                    End If
                Else
                    If (ElementToFilter.Category.Id.IntegerValue <> BuiltInCategory.OST_Walls) Then
                        Continue For
                    End If
                End If

                Dim CurrentDistanceToPoint As Double
                CurrentDistanceToPoint = 2000
                MyPoint = MyReference.GlobalPoint
                If MyPoint Is Nothing Then
                    Continue For
                Else
                    If (RayVector.IsAlmostEqualTo(XYZ.BasisZ) Or RayVector.IsAlmostEqualTo(-XYZ.BasisZ)) Then
                        ' Vertical rays measure only the Z gap. Horizontal rays measure plan
                        ' distance and ignore Z; for example, a source at (0,0,1.5) and a hit at
                        ' (3,4,1.5) give 5.
                        CurrentDistanceToPoint = Math.Abs(RayPoint.Z - MyPoint.Z)
                    Else
                        CurrentDistanceToPoint = Math.Sqrt((RayPoint.X - MyPoint.X) * (RayPoint.X - MyPoint.X) + (RayPoint.Y - MyPoint.Y) * (RayPoint.Y - MyPoint.Y))
                    End If

                    FaceUV = MyReference.UVPoint
                    ' Hits with no UV point are skipped because the face normal below is computed
                    ' from that UV.
                    If FaceUV Is Nothing Then
                        Continue For
                    End If
                    ' and if it's the closest point

                    If CurrentDistanceToPoint < DistanceToPoint Then
                        'Set point to Final Point for output
                        FinalReference = MyReference
                        MyElement = MyLinkedDoc.GetElement(FinalReference.ElementId)
                        FinalPoint = FinalReference.GlobalPoint
                        DistanceToPoint = CurrentDistanceToPoint
                    End If
                End If
            Next

            ' If no hit qualified, FinalReference is still the first reference but FinalPoint is
            ' Nothing, so the function exits and returns False.
            Dim ElementWithFace As Element = MyLinkedDoc.GetElement(FinalReference)
            If FinalPoint Is Nothing Then Exit Function
            MyGeometryObj = ElementWithFace.GetGeometryObjectFromReference(FinalReference)

            If MyGeometryObj Is Nothing Then
                MsgBox("Unable to find geometry to analyze for current element:" + ElementWithFace.Name, , "Geometry Missing")
                Exit Function
            Else
                FaceUV = FinalReference.UVPoint
                MyFace = TryCast(MyGeometryObj, Face)

                If MyFace Is Nothing Then Exit Function
                ' BasisZ of the derivatives at the hit's UV is the face normal there; its sign
                ' depends on the face, so horizontal rays correct it next.
                FaceNormal = MyFace.ComputeDerivatives(FaceUV).BasisZ
                If (RayVector.IsAlmostEqualTo(XYZ.BasisZ) Or RayVector.IsAlmostEqualTo(-XYZ.BasisZ)) Then

                Else
                    Dim FaceAngle As Double
                    ' Compares the plan angle of the reversed ray with the angle of the normal,
                    ' wrapped into 0..π. For example, a Right ray (+X) reversed has angle π; a
                    ' normal (1,0) has angle 0, the difference π is over π/2, so the normal flips
                    ' to (-1,0) and points back toward the source.
                    FaceAngle = Math.Abs(Math.Atan2(-RayVector.Y, -RayVector.X) - Math.Atan2(FaceNormal.Y, FaceNormal.X))
                    If FaceAngle > Math.PI Then
                        FaceAngle = Math.Abs(FaceAngle - 2 * Math.PI)
                    End If
                    If FaceAngle > Math.PI / 2 Then
                        FaceNormal = -FaceNormal
                    End If
                End If

                'Next, add rotation to the placement direction
                Dim YXtransform, YXtransformFlipped As XYZ

                ' Rotates the normal 90° counterclockwise in plan to get the instance's reference
                ' direction along the face; for example, a normal (-1,0,0) gives (0,-1,0). The
                ' same vector is also used as the horizontal offset direction and as the axis of
                ' the temporary wall.
                YXtransform = New XYZ(-FaceNormal.Y, FaceNormal.X, FaceNormal.Z)
                YXtransformFlipped = New XYZ(FaceNormal.Y, -FaceNormal.X, FaceNormal.Z)
                'flip the placement direction if this element is being placed on a Floor, Ceiling or other similarly abnormal element with an upward normal.
                If (RayVector.IsAlmostEqualTo(XYZ.BasisZ) Or RayVector.IsAlmostEqualTo(-XYZ.BasisZ)) Then
                    Dim NewZ As Double
                    Try
                        NewZ = ((FaceNormal.X * FinalPoint.X + FaceNormal.Y * FinalPoint.Y + FaceNormal.Z * FinalPoint.Z _
                            - FaceNormal.X * (FinalPoint.X + FaceNormal.Z) - FaceNormal.Y * (FinalPoint.Y + FaceNormal.Y)) / FaceNormal.Z) - FinalPoint.Z
                    Catch ex As Exception
                        NewZ = FaceNormal.X
                    End Try

                    'create a basis vector perpendicular to the XY X Faceorientation by solving for the dot product.
                    YXtransform = New XYZ(FaceNormal.Z, FaceNormal.Y, NewZ)
                End If

                'make horizontal offset
                Try
                    Dim TranslateVectorY As XYZ
                    ' Moves the point HorizOffsetBox feet along the reference direction in plan
                    ' only; with an offset of 2 and direction (0,-1,0) the point moves 2 ft toward
                    ' -Y. Non-numeric text is caught, and the point stays where it was.
                    TranslateVectorY = (CDbl(HorizOffsetBox.Text)) * YXtransform
                    FinalPoint = New XYZ(FinalPoint.X + TranslateVectorY.X, FinalPoint.Y + TranslateVectorY.Y, FinalPoint.Z)
                Catch ex As Exception
                    'do nothing
                End Try

                'skip perimeter placements that ended more than half a foot away from the boundary
                If RayToSend.IsPerimeterTrace Then
                    ' The offset is removed again so the raw hit can be compared with the
                    ' perimeter point that produced the ray; a hit more than 0.5 ft away means the
                    ' ray struck a different surface, and nothing is placed.
                    Dim TranslateVectorY As XYZ = XYZ.Zero
                    Try
                        TranslateVectorY = (CDbl(HorizOffsetBox.Text)) * YXtransform
                    Catch ex As Exception
                    End Try
                    If RayToSend.BoundaryPoint.DistanceTo(New XYZ(FinalPoint.X - TranslateVectorY.X, FinalPoint.Y - TranslateVectorY.Y, FinalPoint.Z)) > 0.5 Then
                        Exit Function
                    End If
                End If

                'Insert object into the project
                Try
                    ' When the geometry document is the active one, the hit face's reference can
                    ' host the instance directly through the face-based NewFamilyInstance
                    ' overload.
                    If MyDoc.PathName = MyLinkedDoc.PathName Then
                        newFamilyInstance = MyDoc.Create.NewFamilyInstance(FinalReference, FinalPoint, YXtransform, MyFamilySymbol)
                        Exit Try
                    Else
                        Dim MyVector, MyNewPoint, MyCrossProduct As XYZ
                        ' Converts the hit from the geometry document's coordinates back to the
                        ' active document's by adding the link instance origin; only translation
                        ' is applied, not rotation.
                        MyVector = GetLinkTransformXYZ(MyLinkedDoc)
                        FinalPoint = New XYZ(FinalPoint.X + MyVector.X, FinalPoint.Y + MyVector.Y, FinalPoint.Z + MyVector.Z)


                        MyNewPoint = FinalPoint - YXtransform
                        If (RayVector.IsAlmostEqualTo(XYZ.BasisZ) Or RayVector.IsAlmostEqualTo(-XYZ.BasisZ)) Then
                            Dim CrossX, CrossY, CrossZ As Double

                            CrossX = YXtransform.Y * FaceNormal.Z - YXtransform.Z * FaceNormal.Y
                            CrossY = YXtransform.Z * FaceNormal.X - YXtransform.X * FaceNormal.Z
                            CrossZ = YXtransform.X * FaceNormal.Y - YXtransform.Y * FaceNormal.X
                            MyCrossProduct = New XYZ(-CrossX, -CrossY, -CrossZ)
                        Else
                            MyCrossProduct = XYZ.BasisZ
                        End If

                        Dim MyCreationApplication2 As Autodesk.Revit.Creation.Application
                        Dim TempWall As Wall
                        Dim TestFace As Face
                        Dim MyLine As Line
                        Dim myPt1, myPt2 As XYZ
                        Dim newOrigin As XYZ
                        Dim MyOption As Options

                        ' The temporary wall's line runs along the reference direction, one unit
                        ' on each side of the hit point, so its long faces are parallel to the
                        ' face that was hit.
                        myPt1 = FinalPoint - YXtransform
                        myPt2 = FinalPoint + YXtransform

                        'create a temporary wall in the host document to host the element
                        MyCreationApplication2 = MyDoc.Application.Create
                        MyLine = MyCreationApplication2.NewLineBound(myPt1, myPt2)
                        Dim MyBoundedCurve As Curve
                        MyBoundedCurve = MyLine
                        ' SpaceUsed has to be set on every pair, because its level hosts the
                        ' temporary wall; the false argument creates a non-structural wall.
                        TempWall = Wall.Create(MyDoc, MyBoundedCurve, RayToSend.SpaceUsed.Level.Id, False)
                        ' Shifts the wall half its width against the face normal, so that, with
                        ' the wall's location line on its centerline, one long face ends up
                        ' passing through the hit point.
                        newOrigin = -FaceNormal * TempWall.Width / 2
                        TempWall.Location.Move(newOrigin)
                        MyOption = MyApp.Application.Create.NewGeometryOptions
                        ' ComputeReferences is required so the faces returned by GetClosestFace
                        ' carry a Reference that NewFamilyInstance can host on.
                        MyOption.ComputeReferences = True
                        ' If no face is parallel to the normal, TestFace is Nothing, the call
                        ' below throws, and the placement is flagged as failed.
                        TestFace = GetClosestFace(TempWall, FinalPoint, FaceNormal, MyOption)
                        Try
                            newFamilyInstance = MyDoc.Create.NewFamilyInstance(TestFace.Reference, FinalPoint, YXtransform, MyFamilySymbol)
                        Catch ex As Exception
                            boolPlacementError = True
                        End Try
                        ' The temporary wall is deleted in the same transaction, whether or not
                        ' the instance was created.
                        MyDoc.Delete(TempWall.Id)
                    End If
                Catch ex As Exception
                    boolPlacementError = True
                End Try

            End If
        End If

        Return boolPlacementError
    End Function
    ''' <summary>
    ''' AngleTo returns a value between 0 and π, so vectors count as parallel when that angle is
    ''' within _eps of 0 or of π; opposite directions therefore count too.
    ''' </summary>
    Public Shared Function IsParallel(ByVal a As XYZ, ByVal b As XYZ) As Boolean
        Dim angle As Double = a.AngleTo(b)
        Return _eps > angle OrElse IsEqual(angle, Math.PI)
    End Function

    Public Shared Function IsEqual(ByVal a As Double, ByVal b As Double) As Boolean
        Return Math.Abs(a - b) < _eps
    End Function
    ''' <summary>
    ''' Among the planar faces of every solid in the element's geometry, keeps the one whose normal
    ''' is parallel or opposite to the given normal and whose signed distance (p -
    ''' origin)·(-faceNormal) is smallest. The value is signed, not absolute, so a negative result
    ''' beats any positive one. Returns Nothing when no face qualifies.
    ''' </summary>
    Private Shared Function GetClosestFace(ByVal e As Element, ByVal p As XYZ, ByVal normal As XYZ, ByVal opt As Options) As Face

        Dim closestFace As Face = Nothing
        Dim distance As Double = Double.MaxValue


        ' examine all solid faces in element geometry
        Dim geom As GeometryElement = e.get_Geometry(opt)
        ' Non-solid geometry objects such as curves are skipped, and so are non-planar faces,
        ' because only a planar face has a single normal to compare.
        For Each obj As GeometryObject In geom
            Dim solid As Solid = TryCast(obj, Solid)

            If solid IsNot Nothing Then
                Dim faces As FaceArray = solid.Faces

                For Each face As Face In faces
                    Dim planarFace As PlanarFace = TryCast(face, PlanarFace)

                    If planarFace IsNot Nothing Then

                        If IsParallel(normal, planarFace.Normal) Then
                            Dim v As XYZ = p - planarFace.Origin
                            Dim d As Double = v.DotProduct(-planarFace.Normal)

                            If d < distance Then
                                closestFace = face
                                distance = d
                            End If
                        End If
                    End If

                Next
            End If
        Next
        'end loop for faces

        Return closestFace
    End Function
    ''' <summary>
    ''' Builds one pair per direction and space, looping directions on the outside; for example, 2
    ''' directions and 3 spaces give 6 pairs: all spaces for the first direction, then all for the
    ''' second. The array starts with one empty slot, so when no pair is built the caller still gets
    ''' one entry, whose Nothing fields CreateElementAtRayTrace ignores.
    ''' </summary>
    Private Function GetDirectionRays(ByVal SpaceResult As ElementSet, ByVal DirectionsToCreate() As XYZ, ByVal MyLinkedDoc As Document) As PointRayPair()
        'Define return then add a new pointraypair to it
        Dim MyCounter As Integer
        Dim MyDirection As XYZ
        Dim PointRaySetArray() As PointRayPair
        ReDim Preserve PointRaySetArray(0)
        MyCounter = 0

        ' This phase takes one progress step per direction and space, including the ones that are
        ' skipped.
        ProgressBar1.Maximum = DirectionsToCreate.Length * SpaceResult.Size
        ProgressBar1.Value = 0


        Dim singleDirectionVector As XYZ
        Dim Space1 As Element

        'Set vectors for each possible ray
        For Each singleDirectionVector In DirectionsToCreate
            MyDirection = singleDirectionVector

            For Each Space1 In SpaceResult

                ProgressBar1.Value = ProgressBar1.Value + 1
                'force refresh
                Me.Refresh()
                ' Non-space elements are reported with a message box for every direction and are
                ' never turned into rays.
                If Space1.Category.Id.IntegerValue <> BuiltInCategory.OST_MEPSpaces Then
                    MsgBox("current element: " + Space1.Name + " is not a space")
                Else
                    Dim Location As Autodesk.Revit.DB.LocationPoint = TryCast(Space1.Location, Autodesk.Revit.DB.LocationPoint)
                    ' Spaces without a location point, such as unplaced spaces, produce no rays.
                    If Location Is Nothing Then Continue For

                    Dim myPoint As XYZ
                    'initialize at mounting height in feet
                    If MyDirection.IsAlmostEqualTo(XYZ.BasisZ) Or MyDirection.IsAlmostEqualTo(-XYZ.BasisZ) Then
                        ' Floor and ceiling rays start 1 ft above the space's location point;
                        ' horizontal rays start at the mounting height read from the form.
                        myPoint = New XYZ(Location.Point.X, Location.Point.Y, Location.Point.Z + 1)
                    Else
                        myPoint = New XYZ(Location.Point.X, Location.Point.Y, Location.Point.Z + CDbl(MountingHeightBox.Text))
                    End If

                    'account for link transform
                    Dim MyVect = GetLinkTransformXYZ(MyLinkedDoc)
                    ' Subtracting the link origin moves the point into the geometry document's
                    ' coordinates; CreateElementAtRayTrace adds the same offset back. When no link
                    ' instance matches, the offset is zero.
                    myPoint = New XYZ(myPoint.X - MyVect.X, myPoint.Y - MyVect.Y, myPoint.Z - MyVect.Z)

                    ' Stored on the pair so a linked placement can put its temporary wall on this
                    ' space's level.
                    Dim MechSpace As Autodesk.Revit.DB.Mechanical.Space = TryCast(Space1, Autodesk.Revit.DB.Mechanical.Space)

                    'add to list of rays [MyDirection, myPoint]
                    ReDim Preserve PointRaySetArray(MyCounter)
                    PointRaySetArray(MyCounter).SourcePoint = myPoint
                    PointRaySetArray(MyCounter).RayDirection = MyDirection
                    PointRaySetArray(MyCounter).IsPerimeterTrace = False
                    PointRaySetArray(MyCounter).SpaceUsed = MechSpace
                    MyCounter = MyCounter + 1

                End If

            Next
        Next
        Return PointRaySetArray
    End Function

    ''' <summary>
    ''' For each space it casts a -Y probe ray from the location point at mounting height and keeps
    ''' the nearest wall hit. It then picks the boundary segment closest to that hit and walks the
    ''' boundary loop from it, segment by segment, placing a point every Spacing feet and carrying
    ''' the leftover distance around corners. Each point becomes a pair whose ray starts 1 ft off
    ''' the boundary and points back toward it. The walk stops when it returns to the start of the
    ''' first segment.
    ''' </summary>
    Private Function GetPerimeterRays(ByVal SpaceResult As ElementSet, ByVal MyLinkedDoc As Document, ByVal MyTransaction As Autodesk.Revit.DB.Transaction, ByVal My3Dview As Autodesk.Revit.DB.View3D, ByVal MyFamilySymbol As FamilySymbol, ByVal Spacing As Double, ByVal MinWallLength As Double, ByVal MinDevicesPerWall As Double, ByVal MinDistanceFromCorners As Double) As PointRayPair()

        ' Zero spacing is replaced by 1 ft, so the stepping loop always moves forward.
        If Spacing = 0 Then Spacing = 1
        Dim PointRaySetArray() As PointRayPair
        ' Starts with one empty slot, so a run that produces no points still returns one entry
        ' with Nothing fields.
        ReDim Preserve PointRaySetArray(0)

        Dim SpaceElement As Element
        Dim myRayCounter As Integer
        Dim DownVector, UpVector, LeftVector, RightVector, myDirection As XYZ

        myRayCounter = 0

        'set direction vectors to save time
        UpVector = XYZ.BasisY
        DownVector = -XYZ.BasisY
        LeftVector = -XYZ.BasisX
        RightVector = XYZ.BasisX
        ' The probe always points toward -Y, so the wall chosen first is the one reached by going
        ' in that direction from the space's location point.
        myDirection = -XYZ.BasisY

        ProgressBar1.Maximum = SpaceResult.Size
        ProgressBar1.Value = 0

        For Each SpaceElement In SpaceResult
            ' This phase takes one progress step per space, not per placement point.
            ProgressBar1.Value = ProgressBar1.Value + 1
            'force refresh
            Me.Refresh()
            If SpaceElement.Category.Id.IntegerValue <> BuiltInCategory.OST_MEPSpaces Then
                MsgBox("current element: " + SpaceElement.Name + " is not a space")
            Else
                Dim Location As Autodesk.Revit.DB.LocationPoint = TryCast(SpaceElement.Location, Autodesk.Revit.DB.LocationPoint)
                If Location Is Nothing Then Continue For

                Dim MyInst As FamilyInstance
                MyInst = TryCast(SpaceElement, FamilyInstance)

                Dim AllReferences As IList
                Dim linkTransformX As Double = 0
                Dim linkTransformY As Double = 0
                Dim linkTransformZ As Double = 0
                Dim myPoint As XYZ
                'initialize at mounting height in feet, covert to link coordinates

                If myDirection.IsAlmostEqualTo(XYZ.BasisZ) Or myDirection.IsAlmostEqualTo(-XYZ.BasisZ) Then
                    myPoint = New XYZ(Location.Point.X, Location.Point.Y, Location.Point.Z + 1)
                Else
                    ' The link offset is kept in the three variables because it is used again
                    ' below, on the boundary endpoints and on every placement point.
                    Dim MyVect = GetLinkTransformXYZ(MyLinkedDoc)
                    linkTransformX = MyVect.X
                    linkTransformY = MyVect.Y
                    linkTransformZ = MyVect.Z
                    myPoint = New XYZ(Location.Point.X - linkTransformX, Location.Point.Y - linkTransformY, Location.Point.Z + CDbl(MountingHeightBox.Text) - linkTransformZ)
                End If
                Dim RayPoint As XYZ = myPoint

                'Create a ray in the specified direction to find a wall or floor
                Try
                    ' A failure here returns Nothing, which ends the work for every remaining
                    ' space.
                    AllReferences = MyLinkedDoc.FindReferencesWithContextByDirection(RayPoint, myDirection, My3Dview)

                Catch ex As Exception
                    MsgBox("There was an error accessing a valid 3D view for Ray Casting.  If you continue to receive this error, contact support@devicetools.example." + ControlChars.CrLf + "Error: " + ex.Message, , "Raytrace Element Creator")
                    Return Nothing
                End Try


                Dim FinalReference As Reference
                Dim FinalPoint As XYZ

                Dim ElementReferenceCount As Integer
                Dim MyReferenceWithContext As ReferenceWithContext
                Dim MyReference As Reference
                Dim HitPoint, OrigPoint As XYZ
                Dim DistanceToPoint As Double
                Dim RayCount As Integer
                Dim MyGeometryObj As GeometryObject

                Dim FaceUV As UV

                Dim MyElement2 As Element

                If AllReferences.Count > 0 Then
                    MyReferenceWithContext = TryCast(AllReferences(0), ReferenceWithContext)
                    FinalReference = MyReferenceWithContext.GetReference          'reference of final element which is found

                    ' The nearest-hit search works the same way as in CreateElementAtRayTrace,
                    ' with the same 2000 ft starting value and the same wall-only filter for
                    ' horizontal rays.
                    DistanceToPoint = 2000
                    ElementReferenceCount = 0
                    FinalPoint = Nothing
                    OrigPoint = Nothing
                    MyElement2 = Nothing
                    'loop through all references to identify the point closest to the X,Y,Z where the raycast started and find the appropriate nearby face.
                    For RayCount = 0 To AllReferences.Count - 1
                        MyReferenceWithContext = TryCast(AllReferences(RayCount), ReferenceWithContext)
                        MyReference = MyReferenceWithContext.GetReference
                        Dim ElementToFilter As Element = MyLinkedDoc.GetElement(MyReference.ElementId)

                        'ignore elements with inappropriate categories
                        If (myDirection.IsAlmostEqualTo(XYZ.BasisZ) Or myDirection.IsAlmostEqualTo(-XYZ.BasisZ)) Then
                            If (ElementToFilter.Category.Id.IntegerValue <> BuiltInCategory.OST_Floors) And (ElementToFilter.Category.Id.IntegerValue <> BuiltInCategory.OST_Ceilings) Then
                                Continue For
                            End If
                        Else
                            If (ElementToFilter.Category.Id.IntegerValue <> BuiltInCategory.OST_Walls) Then
                                Continue For
                            End If
                        End If
                        ' This check runs after the category test, which has already used
                        ' MyReference.ElementId.
                        If MyReference Is Nothing Then Continue For
                        Dim CurrentDistanceToPoint As Double
                        CurrentDistanceToPoint = 2000

                        HitPoint = MyReference.GlobalPoint
                        If HitPoint Is Nothing Then Continue For
                        'set originpoint to original location for Non Floor /Ceiling
                        OrigPoint = HitPoint

                        If (myDirection.IsAlmostEqualTo(XYZ.BasisZ) Or myDirection.IsAlmostEqualTo(-XYZ.BasisZ)) Then
                            CurrentDistanceToPoint = Math.Abs(myPoint.Z - HitPoint.Z)
                        Else
                            ' Plan distance from the probe origin, ignoring Z.
                            CurrentDistanceToPoint = Math.Sqrt((myPoint.X - HitPoint.X) * (myPoint.X - HitPoint.X) + (myPoint.Y - HitPoint.Y) * (myPoint.Y - HitPoint.Y))
                        End If

                        FaceUV = MyReference.UVPoint
                        If FaceUV Is Nothing Then Continue For

                        If CurrentDistanceToPoint < DistanceToPoint Then
                            'Get the geometry point in case orig point is Nothing
                            'Don't worry about setting this to nothing first - if the end point is on a face, the last measured distance is still the closest.
                            FinalReference = MyReference
                            FinalPoint = FinalReference.GlobalPoint
                            MyElement2 = MyLinkedDoc.GetElement(FinalReference)

                            DistanceToPoint = CurrentDistanceToPoint
                        End If

                    Next

                    ' Falls back to the last wall hit when no hit won the distance comparison.
                    If FinalPoint Is Nothing Then
                        FinalPoint = OrigPoint
                    End If
                    If FinalPoint Is Nothing Then Continue For

                    Dim ElementWithFace As Element = MyLinkedDoc.GetElement(FinalReference)
                    MyGeometryObj = ElementWithFace.GetGeometryObjectFromReference(FinalReference)

                    If MyGeometryObj Is Nothing Then
                        MsgBox("Unable to find geometry to analyze for current element:" + SpaceElement.Name, , "Geometry Missing")
                    Else
                        FaceUV = FinalReference.UVPoint
                        Dim MySpace As Autodesk.Revit.DB.Mechanical.Space = TryCast(SpaceElement, Autodesk.Revit.DB.Mechanical.Space)
                        Dim MyOptions As Autodesk.Revit.DB.SpatialElementBoundaryOptions = New Autodesk.Revit.DB.SpatialElementBoundaryOptions
                        Dim MyIlist As IList(Of IList(Of BoundarySegment))

                        ' Boundary segments come from the active document's space, as a list of
                        ' loops; each loop is a list of segments.
                        MyIlist = MySpace.GetBoundarySegments(MyOptions)
                        Dim closestCurveDistance As Double = 2000
                        Dim closestCurve As BoundarySegment = Nothing
                        Dim distanceToCurve As Double

                        'find the closest curve
                        For Each MyBoundaryList In MyIlist
                            For Each MyBoundary In MyBoundaryList
                                Dim MyPoint1, MyPoint2 As XYZ
                                MyPoint1 = New XYZ(MyBoundary.Curve.EndPoint(0).X - linkTransformX, MyBoundary.Curve.EndPoint(0).Y - linkTransformY, MyBoundary.Curve.EndPoint(0).Z - linkTransformZ)
                                MyPoint2 = New XYZ(MyBoundary.Curve.EndPoint(1).X - linkTransformX, MyBoundary.Curve.EndPoint(1).Y - linkTransformY, MyBoundary.Curve.EndPoint(1).Z - linkTransformZ)
                                distanceToCurve = DistanceFromPointToLineSegment(FinalPoint, MyPoint1, MyPoint2)
                                If (distanceToCurve < closestCurveDistance) Or (closestCurveDistance = 2000) Then
                                    closestCurveDistance = distanceToCurve
                                    closestCurve = MyBoundary
                                End If
                            Next
                        Next

                        'define the vector of closet wall curve
                        Dim MyWallVector As XYZ                                              'main line closestCurve vector
                        ' Only the X and Y parts matter, because the vector is used only through
                        ' Atan2 below.
                        MyWallVector = New XYZ(closestCurve.Curve.EndPoint(1).X - closestCurve.Curve.EndPoint(0).X, closestCurve.Curve.EndPoint(1).Y - closestCurve.Curve.EndPoint(0).Y, closestCurve.Curve.EndPoint(0).Z)

                        Dim MyAngle As Double

                        'make sure start and end points of curve always proceed from the correct direction if the wall direction is facing 180 degrees off

                        'Select correct  end and start point for computing ray trace.
                        'If angle is negative then the start point is the closest curve end point and the end point is the closest curve start point
                        MyAngle = Math.Atan2(-myDirection.Y, -myDirection.X) - Math.Atan2(MyWallVector.Y, MyWallVector.X)
                        If MyAngle > Math.PI Then
                            MyAngle = Math.Abs(MyAngle - 2 * Math.PI)
                        End If
                        If MyAngle < -Math.PI Then
                            MyAngle = Math.Abs(MyAngle + 2 * Math.PI)
                        End If

                        'Set the first point to the second point if the wall is rotated 180 degrees
                        Dim startPoint, endPoint As XYZ
                        ' A negative angle swaps the ends, so the walk starts at the segment's
                        ' second endpoint.
                        If MyAngle < 0 Then
                            startPoint = closestCurve.Curve.EndPoint(1)
                            endPoint = closestCurve.Curve.EndPoint(0)
                        Else

                            startPoint = closestCurve.Curve.EndPoint(0)
                            endPoint = closestCurve.Curve.EndPoint(1)
                        End If

                        'define starting and ending points for first raytrace (the closest curve that was found in the link)
                        Dim FirstCurvePoint As XYZ = startPoint   'cache starting point to restart while loop in case it is modified
                        Dim myCurve As BoundarySegment = closestCurve

                        ' The distance already covered toward the next device when a segment
                        ' starts; the first step on a segment is Spacing minus this value.
                        Dim distanceToGeneratePoint As Double = 0                            'starting point for placing items (distanceToGeneratePoint + SnippetLength)

                        Dim SnippetLength As Double
                        Dim PlacementPoint As XYZ
                        Dim ModelSoFar As Boolean

                        Dim TravelingVector As XYZ

                        'Set the tag point and next starting point
                        Dim nextstartPoint As XYZ
                        Dim nextendPoint As XYZ

                        ' Each pass places points along one segment and then moves on to the
                        ' segment that connects to its end point.
                        Do
                            SnippetLength = 0
                            ModelSoFar = False
                            'myDirection of placed objects
                            TravelingVector = New XYZ(endPoint.X - startPoint.X, endPoint.Y - startPoint.Y, 0).Normalize

                            PlacementPoint = startPoint
                            ModelSoFar = False

                            'do placements as long as linear space remains on the same side of the space as the first rayTracing
                            Do While (SnippetLength + (Spacing - distanceToGeneratePoint) < myCurve.Curve.ApproximateLength)
                                Dim FirstPlacementVector, FirstPlacementPoint As XYZ
                                ' After a corner skip, the point has already been moved forward,
                                ' so this pass does not take another step.
                                If ModelSoFar = False Then
                                    'always move the distanceToGeneratePoint before placing the element
                                    PlacementPoint = PlacementPoint + (Spacing - distanceToGeneratePoint) * TravelingVector
                                Else
                                    ModelSoFar = False
                                End If
                                SnippetLength = SnippetLength + Spacing - distanceToGeneratePoint
                                ' Rotates the travel direction 90° clockwise in plan; travelling
                                ' +X gives (0,-1,0). The ray source sits 1 ft against this vector
                                ' from the boundary point and points toward the boundary, which
                                ' puts the source on the space side when the walk runs
                                ' counterclockwise.
                                FirstPlacementVector = New XYZ(TravelingVector.Y, -TravelingVector.X, TravelingVector.Z)
                                FirstPlacementPoint = PlacementPoint - FirstPlacementVector

                                'apply the link transform and the mounting height
                                FirstPlacementPoint = New XYZ(FirstPlacementPoint.X - linkTransformX, FirstPlacementPoint.Y - linkTransformY, FirstPlacementPoint.Z + CDbl(MountingHeightBox.Text) - linkTransformZ)
                                'only use the point if it's far enough away from the ends of the wall
                                If PlacementPoint.DistanceTo(startPoint) > MinDistanceFromCorners And PlacementPoint.DistanceTo(endPoint) > MinDistanceFromCorners Then
                                    ' A placed point resets the carry, so the next step on this
                                    ' segment is a full Spacing.
                                    distanceToGeneratePoint = 0
                                    'set the structure MyArray to hold the placement location and direction for device creation
                                    ReDim Preserve PointRaySetArray(myRayCounter)
                                    PointRaySetArray(myRayCounter).SourcePoint = FirstPlacementPoint
                                    PointRaySetArray(myRayCounter).RayDirection = FirstPlacementVector
                                    PointRaySetArray(myRayCounter).IsPerimeterTrace = True
                                    ' BoundaryPoint is the source moved 1 ft back along the ray,
                                    ' that is, the boundary point itself in link coordinates at
                                    ' mounting height; CreateElementAtRayTrace skips hits more
                                    ' than 0.5 ft from it.
                                    PointRaySetArray(myRayCounter).BoundaryPoint = FirstPlacementPoint + FirstPlacementVector
                                    PointRaySetArray(myRayCounter).SpaceUsed = MySpace

                                    myRayCounter = myRayCounter + 1
                                Else
                                    'Move PlacementPoint towards End point by MinFromCorners before placing the element
                                    PlacementPoint = PlacementPoint + MinDistanceFromCorners * TravelingVector
                                    SnippetLength = SnippetLength + MinDistanceFromCorners
                                    ModelSoFar = True
                                End If
                            Loop

                            'Set the value of distanceToGenerate point to divide into two sections
                            distanceToGeneratePoint = (distanceToGeneratePoint + PlacementPoint.DistanceTo(endPoint)) Mod Spacing
                            'This is code for finding the next wall section to analyze within the space being analyzed.
                            Try
                                ' Looks for a segment that shares the current end point but is not
                                ' the current segment reversed, and orients it so the walk
                                ' continues from that shared point; Exit Try leaves both loops at
                                ' the first match.
                                For Each MyBoundaryList In MyIlist
                                    For Each MyBoundary In MyBoundaryList

                                        nextstartPoint = New XYZ(MyBoundary.Curve.EndPoint(0).X, MyBoundary.Curve.EndPoint(0).Y, MyBoundary.Curve.EndPoint(0).Z)
                                        nextendPoint = New XYZ(MyBoundary.Curve.EndPoint(1).X, MyBoundary.Curve.EndPoint(1).Y, MyBoundary.Curve.EndPoint(1).Z)
                                        ' The tolerance is 0.000001 ft. Endpoints are compared in
                                        ' the active document's coordinates, the same space as
                                        ' startPoint and endPoint.
                                        If nextstartPoint.IsAlmostEqualTo(endPoint, 0.000001) And Not nextendPoint.IsAlmostEqualTo(startPoint, 0.000001) Then
                                            myCurve = MyBoundary
                                            startPoint = nextstartPoint
                                            endPoint = nextendPoint
                                            Exit Try                                        ' found the connecting segment
                                        End If
                                        ' A segment stored in the opposite direction is walked
                                        ' from its second endpoint, so the travel direction stays
                                        ' continuous around the loop.
                                        If nextendPoint.IsAlmostEqualTo(endPoint, 0.000001) And Not nextstartPoint.IsAlmostEqualTo(startPoint, 0.000001) Then
                                            myCurve = MyBoundary
                                            startPoint = nextendPoint
                                            endPoint = nextstartPoint
                                            Exit Try                                        ' found the connecting segment
                                        End If
                                    Next
                                Next
                                MsgBox("No connecting boundary segment found for space " + SpaceElement.Name + ".", , "Raytrace Element Creator")
                                Return Nothing  'a bad boundary ends here instead of walking forever
                            Catch ex As Exception
                            End Try


                        Loop Until startPoint.IsAlmostEqualTo(FirstCurvePoint, 0.000001)

                    End If
                Else
                    ' Reported when the probe hits nothing at all, usually because the space lies
                    ' outside the chosen 3D view's extents.
                    MsgBox("No bounding objects found at this space location (" + CStr(Math.Round(myPoint.X, 2)) + "," + CStr(Math.Round(myPoint.Y, 2)) + "," + CStr(Math.Round(myPoint.Z, 2)) + ") in the 3D View of the selected model. Check the extents of the analyzed 3D view.")
                End If
            End If


        Next

        ' Pairs from all spaces are returned together, in the order the spaces and their
        ' boundaries were walked.
        Return PointRaySetArray

    End Function

    ''' <summary>
    ''' Scans the link instances in the active document and returns the origin of the first one
    ''' whose type name is contained in the given document's path. Only the translation is returned,
    ''' and it is zero when nothing matches.
    ''' </summary>
    Private Function GetLinkTransformXYZ(ByVal MyLink As Document) As XYZ

        'Look through linked Revit files for the one matching the document
        Dim MyTransformXYZ As XYZ
        MyTransformXYZ = New XYZ(0, 0, 0)

        Dim RevitLinksList As ICollection(Of Element)
        Dim RevitLinkInstanceCollector As FilteredElementCollector
        Dim linksFilter As ElementCategoryFilter

        RevitLinkInstanceCollector = New FilteredElementCollector(MyDoc)
        linksFilter = New ElementCategoryFilter(BuiltInCategory.OST_RvtLinks)
        RevitLinksList = RevitLinkInstanceCollector.WherePasses(linksFilter).ToElements()

        For Each MyLinkInstance As Autodesk.Revit.DB.Element In RevitLinksList

            Dim MyLinkSymbol As Autodesk.Revit.DB.Element
            Dim ReferenceLinkName As String
            Dim MyInstance As Instance

            ' Link elements that are not Instance objects have no transform and are skipped.
            MyInstance = TryCast(MyLinkInstance, Instance)

            If MyInstance Is Nothing Then Continue For

            MyLinkSymbol = MyDoc.GetElement(MyInstance.GetTypeId)
            ReferenceLinkName = MyLinkSymbol.Name

            ' This is a substring test on the full path, so a link type name that happens to
            ' appear elsewhere in the path also counts as a match.
            If MyLink.PathName.Contains(ReferenceLinkName) Then
                Dim myTransform As Autodesk.Revit.DB.Transform = MyInstance.GetTransform
                MyTransformXYZ = New XYZ(myTransform.Origin.X, myTransform.Origin.Y, myTransform.Origin.Z)
                Exit For
            End If

        Next

        Return MyTransformXYZ

    End Function
    ''' <summary>
    ''' Plan (XY only) distance from a point to a segment. param is the point's projection along AB;
    ''' between 0 and 1 the perpendicular distance is used, otherwise the nearer endpoint. For
    ''' example, A(0,0), B(10,0), P(5,3) gives param 0.5 and distance 3, while P(12,1) gives param
    ''' 1.2 and distance √5 ≈ 2.24 to B.
    ''' </summary>
    Private Function DistanceFromPointToLineSegment(ByVal myPoint As XYZ, ByVal LineStart As XYZ, ByVal LineEnd As XYZ) As Double

        Dim Ax, Ay, Bx, By, Px, Py, myDistance As Double

        Ax = LineStart.X
        Ay = LineStart.Y
        Bx = LineEnd.X
        By = LineEnd.Y
        Px = myPoint.X
        Py = myPoint.Y
        Dim distanceLength, distX, distY As Double
        Dim dotProduct As Double = (Px - Ax) * (Bx - Ax) + (Py - Ay) * (By - Ay)
        Dim lengthSquared = (Bx - Ax) * (Bx - Ax) + (By - Ay) * (By - Ay)
        ' param is the projection as a fraction of AB's length: 0 at A, 1 at B.
        Dim param As Double = dotProduct / lengthSquared
        distX = Ax + param * (Bx - Ax)
        distY = Ay + param * (By - Ay)
        'This is the ommitted constant
        Dim theConstant As Double = ((Ay - Py) * (Bx - Ax) - (Ax - Px) * (By - Ay)) / lengthSquared
        'distance to the closest point  
        distanceLength = Math.Abs(theConstant) * Math.Sqrt(lengthSquared)

        'closest point on the line
        Dim closestXPoint As Double = distX
        Dim closestYPoint As Double = distY


        ' The perpendicular distance only holds when the foot of the perpendicular falls on the
        ' segment itself.
        If (param >= 0 AndAlso param <= 1) Then
            myDistance = distanceLength
        Else
            ' find the closest end point and distance to that end point
            Dim myLength1 As Double = (Px - Ax) * (Px - Ax) + (Py - Ay) * (Py - Ay)
            Dim myLength2 As Double = (Px - Bx) * (Px - Bx) + (Py - By) * (Py - By)

            If myLength1 < myLength2 Then
                closestXPoint = Ax
                closestYPoint = Ay
                myDistance = Math.Sqrt(myLength1)
            Else
                closestXPoint = Bx
                closestYPoint = By
                myDistance = Math.Sqrt(myLength2)
            End If
        End If

        Return myDistance
    End Function

    ''' <summary>
    ''' Rebuilds the family type combo from the FamilySymbol types in the selected category, or in
    ''' the three default device categories, formatting each as "[Family]Type"; HostClosestWall
    ''' later matches the chosen text against the same format.
    ''' </summary>
    Private Sub FilterFamilyTypeList()
        ' Guards calls that arrive before the constructor has set MyDoc.
        If MyDoc Is Nothing Then
            Exit Sub
        End If

        Dim MyArray() As String
        Dim MyFamilySymbol As Autodesk.Revit.DB.FamilySymbol

        If Me.SelectCategoryRadioButton.Checked = True Then
            FamilyTypeComboBox.Items.Clear()
            'find the category chosen in the category list
            Dim MyCategory As Autodesk.Revit.DB.BuiltInCategory
            Dim MyCategoryName As Autodesk.Revit.DB.BuiltInCategory
            Dim MyArray1 As Array = System.Enum.GetValues(GetType(Autodesk.Revit.DB.BuiltInCategory))
            ' Maps the combo text back to an enum member with the same Mid(...,5) cut the
            ' constructor used.
            For Each MyCategory In MyArray1
                If Mid(MyCategory.ToString, 5) = CategoriesComboBox.Text Then
                    MyCategoryName = MyCategory
                End If
            Next

            Dim FamilyElementList As ICollection(Of Element)
            Dim MyClassFilter As Autodesk.Revit.DB.ElementClassFilter

            Dim newCategoryFilter As ElementCategoryFilter
            Dim multicat_filter As LogicalAndFilter
            Dim CategoryElementList As FilteredElementCollector

            'Create a filter on specific categories using MyCategoryName and MyClassFilter
            Try
                CategoryElementList = New FilteredElementCollector(MyDoc)
                newCategoryFilter = New ElementCategoryFilter(MyCategoryName)
                MyClassFilter = New ElementClassFilter(GetType(ElementType))
                multicat_filter = New LogicalAndFilter(newCategoryFilter, MyClassFilter)

                FamilyElementList = CategoryElementList.WherePasses(multicat_filter).ToElements
            Catch ex As Exception
                MsgBox("Unable to filter selected category.")
            End Try

            Dim CategoryCounter As Integer
            CategoryCounter = 0

            Dim FamilyElement As Element
            For Each FamilyElement In FamilyElementList
                MyFamilySymbol = TryCast(FamilyElement, Autodesk.Revit.DB.FamilySymbol)

                If MyFamilySymbol Is Nothing Then
                Else
                    ' The array grows one slot per FamilySymbol; types that are not FamilySymbols
                    ' are skipped, and none are added.
                    ReDim Preserve MyArray(CategoryCounter)
                    MyArray(CategoryCounter) = "[" + MyFamilySymbol.Family.Name + "]" + MyFamilySymbol.Name
                    CategoryCounter = CategoryCounter + 1
                End If
            Next

            ' MyArray stays Nothing when no FamilySymbol is found, which leaves the combo empty;
            ' HostClosestWall then reports the element type as missing.
            If MyArray Is Nothing Then
                FamilyTypeComboBox.Text = ""
            Else
                FamilyTypeComboBox.Items.AddRange(MyArray)
                ' The combo is sorted, so the preselected type is the first alphabetically.
                FamilyTypeComboBox.SelectedIndex = 0
            End If
        Else
            FamilyTypeComboBox.Items.Clear()
            'get all element types in the default electrical device categories
            Dim CateoryCollector As FilteredElementCollector
            Dim MycategoryCollector As ICollection(Of Element)
            Dim filter1a, filter1b As ElementCategoryFilter
            Dim filter1c As LogicalOrFilter
            Dim filter2 As ElementClassFilter
            Dim filter3 As LogicalAndFilter
            ' This is the same three-category filter HostClosestWall builds, so every listed name
            ' can be found again there.
            CateoryCollector = New FilteredElementCollector(MyDoc)
            filter1a = New ElementCategoryFilter(BuiltInCategory.OST_ElectricalFixtures)
            filter1b = New ElementCategoryFilter(BuiltInCategory.OST_CommunicationDevices)
            filter1c = New LogicalOrFilter(filter1a, filter1b)
            filter1b = New ElementCategoryFilter(BuiltInCategory.OST_TelephoneDevices)
            filter1c = New LogicalOrFilter(filter1c, filter1b)
            filter2 = New Autodesk.Revit.DB.ElementClassFilter(GetType(Autodesk.Revit.DB.ElementType))
            filter3 = New LogicalAndFilter(filter1c, filter2) 'Filter categories
            MycategoryCollector = CateoryCollector.WherePasses(filter3).ToElements

            Dim CategoryCounter As Integer
            CategoryCounter = 0

            Dim FamilyElement As Element
            For Each FamilyElement In MycategoryCollector
                MyFamilySymbol = TryCast(FamilyElement, Autodesk.Revit.DB.FamilySymbol)


                If MyFamilySymbol Is Nothing Then
                Else
                    ReDim Preserve MyArray(CategoryCounter)
                    MyArray(CategoryCounter) = "[" + MyFamilySymbol.Family.Name + "]" + MyFamilySymbol.Name
                    CategoryCounter = CategoryCounter + 1
                End If
            Next

            If MyArray Is Nothing Then
                ' Only the default-category branch shows this message; an empty selected category
                ' just clears the text.
                MsgBox("There are no families of the selected type loaded in the project.  Please load families of this type into the project before running this tool.", , "Missing Family Types")
                FamilyTypeComboBox.Text = ""
            Else
                FamilyTypeComboBox.Items.AddRange(MyArray)
                FamilyTypeComboBox.SelectedIndex = 0
            End If
        End If

    End Sub

    Private Sub DefaultCategoryRadioButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DefaultCategoryRadioButton.Click
        ' The combo is usable only while the Select option is checked; both radio handlers refresh
        ' the type list so it always matches the current choice.
        CategoriesComboBox.Enabled = SelectCategoryRadioButton.Checked
        Call FilterFamilyTypeList()

    End Sub

    Private Sub SelectCategoryRadioButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectCategoryRadioButton.Click
        CategoriesComboBox.Enabled = SelectCategoryRadioButton.Checked
        Call FilterFamilyTypeList()

    End Sub

    Private Sub CategoriesComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CategoriesComboBox.SelectedIndexChanged
        ' Also runs when the constructor sets the first index, which is how the type list first
        ' gets filled.
        Call FilterFamilyTypeList()
    End Sub

    ''' <summary>
    ''' Also fires inside InitializeComponent, when the designer checks the perimeter option, so the
    ''' directions group starts disabled.
    ''' </summary>
    Private Sub RadioButtonPerimeter_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonPerimeter.CheckedChanged
        If RadioButtonPerimeter.Checked Then
            GroupBoxDirections.Enabled = False
            GroupBoxPerimeter.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' The two placement modes enable opposite groups, so only the options for the active mode can
    ''' be edited.
    ''' </summary>
    Private Sub RadioButtonDirection_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonDirection.CheckedChanged
        If RadioButtonDirection.Checked Then
            GroupBoxDirections.Enabled = True
            GroupBoxPerimeter.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' One planned placement. SourcePoint and RayDirection are in the geometry document's
    ''' coordinates. BoundaryPoint is set only for perimeter traces, where it is checked against the
    ''' hit. SpaceUsed supplies the level for the temporary wall used in linked placements.
    ''' </summary>
    Public Structure PointRayPair
        Public SourcePoint As XYZ
        Public RayDirection As XYZ
        Public IsPerimeterTrace As Boolean
        Public BoundaryPoint As XYZ
        Public SpaceUsed As Autodesk.Revit.DB.Mechanical.Space
    End Structure
End Class
