Imports System.Windows.Forms
Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

''' <summary>
''' Windows form that drives the ray-cast tools; the MoveOptions text given to the constructor
''' chooses which action the OK button runs and which controls are shown.
''' </summary>
Public Class RaytraceElementCopy
    'Declare form variables
    Dim RevitData As ExternalCommandData
    ''' <summary>
    ''' Revit application, active UI document and active document, captured once in the constructor;
    ''' every action writes into MyDoc, the active document, even when the geometry comes from
    ''' another open document.
    ''' </summary>
    Dim MyApp As Autodesk.Revit.UI.UIApplication
    Dim MyUIDoc As Autodesk.Revit.UI.UIDocument
    Dim MyDoc As Autodesk.Revit.DB.Document
    ''' <summary>
    ''' All documents open in the session; the list box shows their file names, and each action
    ''' finds the chosen document again by comparing file names.
    ''' </summary>
    Dim docs As Autodesk.Revit.DB.DocumentSet
    ''' <summary>
    ''' Starts as the user's selection at form creation; MoveDown and MoveClosestWall move these
    ''' elements, while HostWindowClosestWall replaces the set with the window and panel instances
    ''' it collects from the chosen document.
    ''' </summary>
    Dim SelectedElements As Autodesk.Revit.DB.ElementSet
    ''' <summary>
    ''' Mode key: "RaytraceCopyWindows", "MoveClosestWall" and "RoomTag" pick their own actions, and
    ''' any other value falls through to MoveDown.
    ''' </summary>
    Dim MoveOptions As String
    ''' <summary>
    ''' ProcessStarted is true only while HostWindowClosestWall has its transaction open;
    ''' CancelButton_Click reads it to choose between closing the form and setting ProcessCancelled,
    ''' which the copy loop checks after each element.
    ''' </summary>
    Dim ProcessStarted As Boolean
    Dim ProcessCancelled As Boolean

    Public Sub New(ByVal ReceivedRevitData As Autodesk.Revit.UI.ExternalCommandData, ByVal ReceivedMoveOptions As String)
        RevitData = ReceivedRevitData
        MoveOptions = ReceivedMoveOptions
        'Init adds all components referenced in the form design view
        InitializeComponent()

        MyApp = RevitData.Application
        MyUIDoc = MyApp.ActiveUIDocument
        MyDoc = MyApp.ActiveUIDocument.Document
        Dim CurrentView As Autodesk.Revit.DB.View = MyDoc.ActiveView
        ' The selection is read here, before the form is shown, so later changes to the selection
        ' in the model are not seen by the move actions.
        SelectedElements = MyUIDoc.Selection.Elements

        ' Window-copy mode shows the extra controls and fills the target window type combo box
        ' from the window types in the active document.
        If MoveOptions = "RaytraceCopyWindows" Then
            Me.Text = "Raytrace Window Copy"
            Label1.Text = "Select link with Elements to copy:"
            WindowLabel.Visible = True
            WindowComboBox.Visible = True
            WindowCheckBox.Visible = True
            PanelCheckBox.Visible = True


            WindowComboBox.Items.Clear()
            Dim Collector As New FilteredElementCollector(MyDoc)
            Dim CategoryFilter As New ElementCategoryFilter(BuiltInCategory.OST_Windows)
            Dim ClassFilter As New ElementClassFilter(GetType(ElementType))
            Dim LogicalFilter As LogicalAndFilter = New LogicalAndFilter(CategoryFilter, ClassFilter)
            Dim ElementCollection As System.Collections.Generic.ICollection(Of Element) 'Make a System.Collections.Generic.ICollection List
            ElementCollection = Collector.WherePasses(LogicalFilter).ToElements
            ' strList stays Nothing until the first window type is found, because each match grows
            ' it by one slot with ReDim Preserve; for example, three types give indexes 0, 1 and 2
            ' and count ends at 3.
            Dim strList() As String
            Dim count As Integer = 0
            For Each e As Element In ElementCollection
                If e.Category.Id.IntegerValue = CInt(BuiltInCategory.OST_Windows) Then
                    Dim CurrentFamInstance As Autodesk.Revit.DB.FamilySymbol = TryCast(e, Autodesk.Revit.DB.FamilySymbol)
                    If CurrentFamInstance Is Nothing Then
                        Continue For
                    End If
                    Dim FamName As String = ""
                    Try
                        ' Names are built as "Family: Type" so they match the text compared later
                        ' in HostWindowClosestWall; if reading the family fails, only the type
                        ' name is used.
                        FamName = CurrentFamInstance.Family.Name & ": "
                    Catch ex As Exception
                    End Try
                    ReDim Preserve strList(count)
                    strList(count) = FamName & CurrentFamInstance.Name
                    count = count + 1
                End If
            Next
            ' Nothing means no window type passed the filters, so the combo box stays empty and
            ' the later type lookup will not find a match.
            If strList Is Nothing Then
                MsgBox("There are no Windows loaded in the project.  Please load a window into the project before running this tool.", , "Missing Windows")
            Else
                WindowComboBox.Items.AddRange(strList)
                ' A particular window type is preferred as the default when its exact "Family:
                ' Type" text is present; otherwise the first item is selected.
                Dim index As Integer = WindowComboBox.Items.IndexOf("Window Energy Modeling - Instance: Exterior - Vision")
                If -1 <> index Then
                    WindowComboBox.SelectedIndex = index
                Else
                    WindowComboBox.SelectedIndex = 0
                End If
            End If
        End If


        docs = RevitData.Application.Application.Documents
        DocumentListBox.Items.Clear()

        ' In window-copy mode the active document is left out, because windows are copied from
        ' another document into it; the other modes list every open document.
        For Each d As Autodesk.Revit.DB.Document In docs
            If MoveOptions = "RaytraceCopyWindows" Then
                If d.PathName <> MyDoc.PathName Then DocumentListBox.Items.Add(System.IO.Path.GetFileName(d.PathName))
            Else
                DocumentListBox.Items.Add(System.IO.Path.GetFileName(d.PathName))
            End If
        Next

        ' Setting the index raises SelectedIndexChanged, so RefreshListBoxes fills the type lists
        ' for the first document as soon as the form is built, in every mode.
        If DocumentListBox.Items.Count > 0 Then DocumentListBox.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Fills the window type and curtain panel type lists from the document picked in
    ''' DocumentListBox and selects every item, so by default all types are copied until the user
    ''' deselects some.
    ''' </summary>
    Private Sub RefreshListBoxes()

        If DocumentListBox.SelectedItem Is Nothing Then
            MsgBox("Please select a document first.")
            Exit Sub
        End If
        Dim filename As String = DocumentListBox.SelectedItem

        Dim MyLink As Autodesk.Revit.DB.Document = Nothing

        ' Documents are matched by file name alone, so with two open documents of the same file
        ' name, the later match in the loop refills the lists again.
        For Each d As Autodesk.Revit.DB.Document In docs
            If System.IO.Path.GetFileName(d.PathName) = filename Then
                MyLink = d
                Dim stringList() As String
                WindowTypeListBox.Items.Clear()
                Dim Collector As New FilteredElementCollector(MyLink)
                Dim CategoryFilter As New ElementCategoryFilter(BuiltInCategory.OST_Windows)
                Dim ClassFilter As New ElementClassFilter(GetType(ElementType))
                Dim LogicalFilter As LogicalAndFilter = New LogicalAndFilter(CategoryFilter, ClassFilter)
                Dim ElementCollection As System.Collections.Generic.ICollection(Of Element) 'Make a System.Collections.Generic.ICollection List
                ElementCollection = Collector.WherePasses(LogicalFilter).ToElements
                Dim count As Integer = 0
                For Each e As Element In ElementCollection
                    If e.Category.Id.IntegerValue = CInt(BuiltInCategory.OST_Windows) Then
                        Dim CurrentFamInstance As Autodesk.Revit.DB.FamilySymbol = TryCast(e, Autodesk.Revit.DB.FamilySymbol)
                        If CurrentFamInstance Is Nothing Then
                            Continue For
                        End If
                        Dim FamName As String = ""
                        Try
                            FamName = CurrentFamInstance.Family.Name & ": "
                        Catch ex As Exception
                        End Try
                        ' Same growth pattern as in the constructor: stringList stays Nothing when
                        ' the document holds no window types, and the list box is then left empty.
                        ReDim Preserve stringList(count)
                        stringList(count) = FamName & CurrentFamInstance.Name
                        count = count + 1
                    End If
                Next
                If stringList IsNot Nothing Then
                    WindowTypeListBox.Items.AddRange(stringList)
                    WindowTypeListBox.SelectedIndex = 0
                    ' Each item is selected in turn, which works because the list box allows
                    ' multiple selection; HostWindowClosestWall copies only instances whose
                    ' "Family: Type" is among the selected items.
                    For i As Integer = 0 To WindowTypeListBox.Items.Count - 1
                        WindowTypeListBox.SetSelected(i, True)
                    Next
                End If

                Dim strList() As String
                CurtainPanelListBox.Items.Clear()
                Dim CCollector As New FilteredElementCollector(MyLink)
                Dim CCategoryFilter As New ElementCategoryFilter(BuiltInCategory.OST_CurtainWallPanels)
                Dim CClassFilter As New ElementClassFilter(GetType(PanelType))
                Dim CLogicalFilter As LogicalAndFilter = New LogicalAndFilter(CCategoryFilter, CClassFilter)
                Dim CElementCollection As System.Collections.Generic.ICollection(Of Element) 'Make a System.Collections.Generic.ICollection List
                CElementCollection = CCollector.WherePasses(CClassFilter).ToElements
                count = 0
                For Each e As Element In CElementCollection
                    If e.Category.Id.IntegerValue = CInt(BuiltInCategory.OST_CurtainWallPanels) Then
                        Dim CurrentFamInstance As Autodesk.Revit.DB.FamilySymbol = TryCast(e, Autodesk.Revit.DB.FamilySymbol)
                        If CurrentFamInstance Is Nothing Then
                            Continue For
                        End If
                        Dim FamName As String = ""
                        Try
                            FamName = CurrentFamInstance.Family.Name & ": "
                        Catch ex As Exception
                        End Try
                        ReDim Preserve strList(count)
                        strList(count) = FamName & CurrentFamInstance.Name
                        count = count + 1
                    End If
                Next
                ' With no panel types found, the loop moves on to the next document, leaving the
                ' panel list empty.
                If strList Is Nothing Then
                    Continue For
                End If
                CurtainPanelListBox.Items.AddRange(strList)
                CurtainPanelListBox.SelectedIndex = 0
                For i As Integer = 0 To CurtainPanelListBox.Items.Count - 1
                    CurtainPanelListBox.SetSelected(i, True)
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' The check on DocumentListBox.Text stops any action from running when no document is chosen;
    ''' the action then follows MoveOptions.
    ''' </summary>
    Private Sub SelectDocButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SelectDocButton.Click
        If DocumentListBox.Text = "" Then
            MsgBox("A Revit document must be selected before continuing.", , "Select document")
        Else
            If MoveOptions = "RaytraceCopyWindows" Then
                HostWindowClosestWall()
            ElseIf MoveOptions = "MoveClosestWall" Then
                MoveClosestWall()
            ElseIf MoveOptions = "RoomTag" Then
                RoomTagCreator()
            Else
                MoveDown()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Tags every room of the chosen document with a tag placed in the active view of the active
    ''' document, at the room's location point.
    ''' </summary>
    Private Sub RoomTagCreator()
        Dim MyTransaction As New Transaction(MyDoc, "Room Tagger")
        MyTransaction.Start()
        Dim count As Integer = 0
        Try
            ' The transaction is already started, so it is rolled back before leaving; otherwise
            ' it would stay open.
            If DocumentListBox.SelectedItem Is Nothing Then
                MsgBox("Please select a document first.")
                MyTransaction.RollBack()
                Exit Sub
            End If
            Dim filename As String = DocumentListBox.SelectedItem

            Dim MyLink As Autodesk.Revit.DB.Document = Nothing

            For Each d As Autodesk.Revit.DB.Document In docs
                If System.IO.Path.GetFileName(d.PathName) = filename Then
                    MyLink = d
                    Dim Rooms As System.Collections.Generic.ICollection(Of Element) 'Make a System.Collections.Generic.ICollection List
                    Dim collector As New FilteredElementCollector(d)
                    Dim filter As New Autodesk.Revit.DB.ElementCategoryFilter(BuiltInCategory.OST_Rooms)
                    Rooms = collector.WherePasses(filter).ToElements()
                    Dim uidoc As UIDocument = MyApp.ActiveUIDocument
                    Dim doc As Document = uidoc.Document
                    Dim acview As Autodesk.Revit.DB.View = doc.ActiveView
                    ' A linked document's rooms are tagged through the link instance that shows it.
                    Dim TagLink As RevitLinkInstance = Nothing
                    For Each li As RevitLinkInstance In New FilteredElementCollector(doc).OfClass(GetType(RevitLinkInstance))
                        If d.PathName <> doc.PathName AndAlso li.GetLinkDocument() IsNot Nothing AndAlso li.GetLinkDocument().PathName = d.PathName Then TagLink = li
                    Next
                    ' Rooms without a point location, such as rooms that were never placed, are
                    ' skipped by the Continue For.
                    For Each e As Element In Rooms
                        Dim r As Architecture.Room = TryCast(e, Architecture.Room)
                        Dim roomLoc As LocationPoint = TryCast(r.Location, LocationPoint)
                        If roomLoc Is Nothing Then Continue For
                        ' Only X and Y of the room point (in host coordinates for a linked room)
                        ' are used, since the tag is placed in the plane of the view.
                        If TagLink Is Nothing Then
                            Dim UV As New UV(roomLoc.Point.X, roomLoc.Point.Y)
                            Dim tag As RoomTag = doc.Create.NewRoomTag(r, UV, acview)
                        Else
                            Dim HostPoint As XYZ = TagLink.GetTransform().OfPoint(roomLoc.Point)
                            doc.Create.NewRoomTag(New LinkElementId(TagLink.Id, r.Id), New UV(HostPoint.X, HostPoint.Y), acview.Id)
                        End If

                    Next

                    ' Stops after the first document with a matching file name, so only one
                    ' document's rooms are tagged.
                    Exit For 'We found a file with the correct name, so exit the loop
                End If
            Next
        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        End Try
        ' The commit runs even when an exception was caught above, so tags created before the
        ' error are kept.
        MyTransaction.Commit()
        Me.Close()
        MsgBox("Done tagging elements.", , "Room Tagger")
    End Sub

    ''' <summary>
    ''' Drops each selected element straight down onto the first surface found below it in a 3D view
    ''' of the chosen document, moving it only along Z.
    ''' </summary>
    Private Sub MoveDown()
        If DocumentListBox.SelectedItem Is Nothing Then
            MsgBox("Please select a document first.")
            Exit Sub
        End If
        Dim filename As String = DocumentListBox.SelectedItem

        Dim MyLink As Autodesk.Revit.DB.Document = Nothing

        Dim NewView As View3D = Nothing

        ' The chosen document is found by file name, and the 3D view used for ray casting is taken
        ' from that same document.
        For Each d As Autodesk.Revit.DB.Document In docs
            If System.IO.Path.GetFileName(d.PathName) = filename Then
                MyLink = d
                Dim collector As New FilteredElementCollector(d)
                Dim filter As New Autodesk.Revit.DB.ElementCategoryFilter(BuiltInCategory.OST_Views)
                Dim view3ds As System.Collections.Generic.ICollection(Of Element) = collector.WherePasses(filter).ToElements()
                ' Walks every view: each non-template 3D view is kept as the candidate, and the
                ' first one whose name contains "{3D" ends the search through the GoTo; if none
                ' matches, the last non-template 3D view seen is used.
                For Each v As Element In view3ds
                    If TypeOf v Is View3D Then
                        Dim thisView As View3D = TryCast(v, View3D)
                        If thisView.IsTemplate = False Then
                            NewView = TryCast(v, View3D)
                            ' InStr returns the 1-based position of the text, or 0 when it is
                            ' absent, and any non-zero result counts as True here.
                            If InStr(NewView.Name, "{3D") Then GoTo MovePC
                        End If
                    End If
                Next
MovePC:
                If NewView Is Nothing Then
                    MsgBox("Unable to find a 3D view in the file " & d.PathName & ".  Create a default 3D view containing '{3D' in the name with all elements visible and try again.", , "Default 3D view missing")
                    Me.Close()
                    Exit Sub
                Else
                    ' A position below 1 means the fallback view was taken, so the user is warned
                    ' which view will be used.
                    If InStr(NewView.Name, "{3D") < 1 Then
                        MsgBox("Unable to find default 3D view containing '{3D' in the name." & vbCrLf & vbCrLf & "Using view '" & NewView.Name & "'." & vbCrLf & vbCrLf & "If this tool doesn't work as expected, create a new default 3D view with all elements visible.", , "Default 3D view missing")
                    End If
                End If
                Exit For
            End If
        Next

        Dim MyTransaction As New Transaction(MyDoc, "Gravity Element Placement")
        MyTransaction.Start()

        ' The ray points straight down (negative Z) for every element.
        Dim MyNormal As XYZ = XYZ.BasisZ
        Dim MyPoint As XYZ = -XYZ.BasisZ
        Dim MyDirection As XYZ = MyPoint
        For Each MyElement As Element In SelectedElements

            'get position of element
            Dim MyLocationPoint As LocationPoint = TryCast(MyElement.Location, LocationPoint)
            If MyLocationPoint Is Nothing Then Continue For
            ' Elements without a point location are skipped, and the point is copied into a new
            ' XYZ.
            Dim ElementLocation As XYZ = New XYZ(MyLocationPoint.Point.X, MyLocationPoint.Point.Y, MyLocationPoint.Point.Z)

            'Check for link transform
            Dim LinkTransform As XYZ = GetLinkTransformXYZ(MyLink)

            'apply link transform to document and point
            ElementLocation = New XYZ((ElementLocation.X - LinkTransform.X), (ElementLocation.Y - LinkTransform.Y), (ElementLocation.Z - LinkTransform.Z))

            'Find all references down
            Dim LinkReferences As System.Collections.IList
            Try
                ' The ray is cast in the chosen document's own coordinates from the shifted point,
                ' and the call returns references with context for the faces hit along the
                ' direction.
                LinkReferences = MyLink.FindReferencesWithContextByDirection(ElementLocation, MyDirection, NewView)
            Catch ex As Exception
                MsgBox("There was an error accessing a valid 3D view.  If you continue to receive this error, contact support@addinvendor.example.", , "Raytrace Move Down")
                MyTransaction.RollBack()
                Exit Sub
            End Try

            'Find lowest reference and then its associated element
            If LinkReferences.Count > 0 Then
                ' A lowestReference of 0.0 marks that no hit has been taken yet, so the first
                ' reference always seeds the choice; after that, a hit replaces it only if it lies
                ' more than 0.01 below the element and is closer.
                Dim lowestReference As Double = 0.0
                Dim lowestReferenceNum As Integer = 0
                Dim SelectedRefWithContext As ReferenceWithContext = TryCast(LinkReferences(0), ReferenceWithContext)
                Dim SelectedReference As Reference = SelectedRefWithContext.GetReference
                Dim lowestPoint As XYZ
                For i As Integer = 0 To LinkReferences.Count - 1
                    Dim currentRefWithContext As ReferenceWithContext = TryCast(LinkReferences(i), ReferenceWithContext)
                    Dim currentReference As Reference = currentRefWithContext.GetReference
                    Dim ThisPoint As XYZ = currentReference.GlobalPoint
                    ' Distance is measured straight down: for example, an element at Z 10 with a
                    ' hit at Z 8 gives 2, and a later hit at Z 0 gives 10, so the hit at Z 8 is
                    ' kept.
                    Dim newDistance As Double = (ElementLocation.Z - ThisPoint.Z)
                    If lowestReference = 0.0 Or (newDistance > 0.01 And newDistance < lowestReference) Then
                        SelectedRefWithContext = TryCast(LinkReferences(i), ReferenceWithContext)
                        SelectedReference = SelectedRefWithContext.GetReference
                        lowestPoint = SelectedReference.GlobalPoint
                        lowestReference = newDistance
                    End If
                Next

                Dim ReferenceElement As Element = MyLink.GetElement(SelectedReference)
                ' Both points are in the chosen document's coordinates, so their difference is the
                ' same in the active document; in the example above the element moves by -2 along
                ' Z.
                Dim delta As XYZ = New XYZ(0, 0, (lowestPoint.Z - ElementLocation.Z))
                MyElement.Location.Move(delta)
            End If
        Next

        MyTransaction.Commit()
        Me.Close()
        MsgBox("Done moving elements.  Verify new element locations in a 3D View.", , "Raytrace Move")
    End Sub

    ''' <summary>
    ''' Moves each selected element horizontally onto the nearest wall hit by rays cast forward and
    ''' backward along the direction it faces.
    ''' </summary>
    Private Sub MoveClosestWall()
        If DocumentListBox.SelectedItem Is Nothing Then
            MsgBox("Please select a document first.")
            Exit Sub
        End If
        Dim filename As String = DocumentListBox.SelectedItem

        Dim MyLink As Autodesk.Revit.DB.Document = Nothing
        Dim NewView As View3D = Nothing

        For Each d As Autodesk.Revit.DB.Document In docs
            If System.IO.Path.GetFileName(d.PathName) = filename Then
                MyLink = d
                Dim collector As New FilteredElementCollector(d)
                Dim filter As New Autodesk.Revit.DB.ElementCategoryFilter(BuiltInCategory.OST_Views)
                Dim view3ds As System.Collections.Generic.ICollection(Of Element) = collector.WherePasses(filter).ToElements()
                For Each v As Element In view3ds
                    If TypeOf v Is View3D Then
                        Dim thisView As View3D = TryCast(v, View3D)
                        If thisView.IsTemplate = False Then
                            NewView = TryCast(v, View3D)
                            If InStr(NewView.Name, "{3D") Then GoTo MovePC
                        End If
                    End If
                Next
MovePC:
                If NewView Is Nothing Then
                    MsgBox("Unable to find a 3D view in the file " & d.PathName & ".  Create a default 3D view with '{3D' in the name with all elements visible and try again.", , "Default 3D view missing")
                    Me.Close()
                    Exit Sub
                Else
                    If InStr(NewView.Name, "{3D") < 1 Then
                        MsgBox("Unable to find default 3D view with '{3D' in the name." & vbCrLf & vbCrLf & "Using view '" & NewView.Name & "'." & vbCrLf & vbCrLf & "If this tool doesn't work as expected, create a new default 3D view with all elements visible.", , "Default 3D view missing")
                    End If
                End If
                Exit For
            End If
        Next
        ' The transaction opens only after the view search, so an early exit there leaves no
        ' transaction open.
        Dim MyTransaction As New Transaction(MyDoc, "Host to Closest")
        MyTransaction.Start()

        Dim MyNormal As XYZ = XYZ.BasisZ
        Dim MyPoint As XYZ = -XYZ.BasisZ
        Dim MyDirection As XYZ = MyPoint
        For Each MyElement As Element In SelectedElements
            'get position of element
            Dim MyLocationPoint As LocationPoint = TryCast(MyElement.Location, LocationPoint)
            If MyLocationPoint Is Nothing Then Continue For
            Dim ElementLocation As XYZ = New XYZ(MyLocationPoint.Point.X, MyLocationPoint.Point.Y, MyLocationPoint.Point.Z)

            'make a vector in the direction the furniture is facing
            Dim myOrient As XYZ = New XYZ()
            Dim myFamilyInstance As FamilyInstance = TryCast(MyElement, FamilyInstance)
            If myFamilyInstance Is Nothing Then Continue For
            myOrient = myFamilyInstance.HandOrientation
            ' Turning the hand orientation 90 degrees about Z gives the facing direction: a hand
            ' of (1, 0, 0) becomes (0, 1, 0), with Z kept.
            Dim myOrient2 As XYZ = New XYZ(-myOrient.Y, myOrient.X, myOrient.Z)
            MyDirection = myOrient2

            'Check for link transform
            Dim LinkTransform As XYZ = GetLinkTransformXYZ(MyLink)

            'apply link transform to document and point
            ElementLocation = New XYZ((ElementLocation.X - LinkTransform.X), (ElementLocation.Y - LinkTransform.Y), (ElementLocation.Z - LinkTransform.Z))

            'Find all references in the direction of the element
            Dim LinkReferences As System.Collections.IList
            Try

                LinkReferences = MyLink.FindReferencesWithContextByDirection(ElementLocation, MyDirection, NewView)
            Catch ex As Exception
                MsgBox("There was an error accessing a valid 3D view.  If you continue to receive this error, contact support@addinvendor.example." & vbCrLf & "Error: " & ex.Message, , "Raytrace Move")
                MyTransaction.RollBack()
                Exit Sub
            End Try

            'Find all references in the opposite direction of the element
            Dim oppDirection As XYZ = New XYZ(-MyDirection.X, -MyDirection.Y, MyDirection.Z)
            ' Negating only X and Y reverses the horizontal direction, so the second ray looks
            ' behind the element and its hits are appended to the first list.
            MyDirection = oppDirection
            Dim LinkReferences2 As System.Collections.IList
            Try

                LinkReferences2 = MyLink.FindReferencesWithContextByDirection(ElementLocation, MyDirection, NewView)
                For Each i As Object In LinkReferences2
                    LinkReferences.Add(i)
                Next
            Catch ex As Exception
                MsgBox("There was an error accessing a valid 3D view.  If you continue to receive this error, contact support@addinvendor.example." & vbCrLf & "Error: " & ex.Message, , "Raytrace Move")
                MyTransaction.RollBack()
                Exit Sub
            End Try

            'find reference with the ShortestReference Distance
            If LinkReferences.Count > 0 Then
                ' Only hits on walls are candidates; the first wall hit seeds the choice while the
                ' distance is still 0.0, and later ones replace it only if they are more than 0.01
                ' away and closer.
                Dim ShortestReferenceDist As Double = 0.0
                Dim ShortestReferenceNum As Integer = 0
                Dim ShortestPoint As XYZ
                Dim SelectedRefWithContext As ReferenceWithContext = TryCast(LinkReferences(0), ReferenceWithContext)
                Dim SelectedReference As Reference = SelectedRefWithContext.GetReference
                Dim ReferenceElement As Element = Nothing
                For i As Integer = 0 To LinkReferences.Count - 1
                    Dim currentRefWithContext As ReferenceWithContext = TryCast(LinkReferences(i), ReferenceWithContext)
                    Dim currentReference As Reference = currentRefWithContext.GetReference
                    Dim CheckElement As Element = MyLink.GetElement(currentReference.ElementId)
                    If CheckElement.Category.Id.IntegerValue = BuiltInCategory.OST_Walls Then
                        Dim ThisPoint As XYZ = currentReference.GlobalPoint
                        If ThisPoint Is Nothing Then Continue For
                        ' Horizontal distance only, Z ignored: an element at (0, 0) with a wall
                        ' hit at (3, 4) gives 5.
                        Dim newDistance As Double = Math.Sqrt((ElementLocation.X - ThisPoint.X) * (ElementLocation.X - ThisPoint.X) + (ElementLocation.Y - ThisPoint.Y) * (ElementLocation.Y - ThisPoint.Y))
                        If ShortestReferenceDist = 0.0 Or (newDistance > 0.01 And newDistance < ShortestReferenceDist) Then
                            SelectedRefWithContext = TryCast(LinkReferences(i), ReferenceWithContext)
                            SelectedReference = SelectedRefWithContext.GetReference
                            ReferenceElement = MyLink.GetElement(SelectedReference.ElementId)
                            ShortestPoint = SelectedReference.GlobalPoint
                            ShortestReferenceDist = newDistance
                        End If
                    End If
                Next
                If ReferenceElement Is Nothing Then Continue For 'no wall found for this element

                Dim mySourceWall As Element = MyLink.GetElement(SelectedReference)
                ' The move has no Z part, so the element keeps its height and slides in plan to
                ' the chosen wall point.
                Dim delta As XYZ = New XYZ(ShortestPoint.X - ElementLocation.X, ShortestPoint.Y - ElementLocation.Y, 0)
                MyElement.Location.Move(delta)
            End If
        Next

        MyTransaction.Commit()
        Me.Close()
        ' The name of the view used for ray casting is reported so the user can check which 3D
        ' view supplied the geometry.
        MsgBox("Done moving elements.  Verify new element locations in a Floor plan View.  " & vbCrLf & vbCrLf & "Used 3D view named '" & NewView.Name & "' for raytracing.", , "Raytrace Move")
    End Sub

    'Copies windows to the closest host wall
    Private Sub HostWindowClosestWall()
        ' Copies window and curtain panel instances from the chosen document into the active
        ' document as the window type chosen in the combo box, hosted by the nearest wall of the
        ' active document within the tolerance.
        ProcessCancelled = False  'process is not cancelled
        If ToleranceTextBox.Text <> "" AndAlso Not IsNumeric(ToleranceTextBox.Text) Then
            MsgBox("The tolerance must be a number.", , "Tolerance")
            Exit Sub
        End If

        Dim MyFamilyCollector As FilteredElementCollector
        Dim CatF1 As New ElementCategoryFilter(BuiltInCategory.OST_Windows)
        Dim MyElementCollection As Autodesk.Revit.DB.ElementSet
        Dim MyElement As Autodesk.Revit.DB.Element
        Dim MyPoint As XYZ
        ' The check box states are read once, so the collection below uses the values at the time
        ' OK is pressed.
        Dim PanelChecked As Boolean = PanelCheckBox.Checked
        Dim WindowChecked As Boolean = WindowCheckBox.Checked
        Dim CurrentView As Autodesk.Revit.DB.View3D = Nothing

        Dim filename As String = DocumentListBox.SelectedItem

        Dim MyLink As Autodesk.Revit.DB.Document = Nothing
        Dim GT As New GeneralTools

        Dim MyPointBottom As XYZ = -XYZ.BasisZ
        Dim MyDirectionDown As XYZ = MyPointBottom

        'Collect windows and panels in the selected model or link.
        Dim CrossLinkElements As System.Collections.Generic.ICollection(Of Element) 'Make an empty System.Collections.Generic.ICollection List
        For Each d As Autodesk.Revit.DB.Document In docs
            If System.IO.Path.GetFileName(d.PathName) = filename Then
                MyLink = d
                Dim collector As New FilteredElementCollector(MyLink)
                Dim filter1 As New Autodesk.Revit.DB.ElementCategoryFilter(BuiltInCategory.OST_Windows)
                Dim filter2 As New Autodesk.Revit.DB.ElementCategoryFilter(BuiltInCategory.OST_CurtainWallPanels)
                ' With neither box checked there is nothing to collect, so the method stops before
                ' any transaction starts.
                If WindowChecked = False And PanelChecked = False Then
                    MsgBox("Select windows or panels to copy.", , "Missing Selection")
                    Exit Sub
                End If
                ' When one box is unchecked, both filters become the other category, so the Or
                ' filter selects that single category.
                If WindowChecked = False Then filter1 = filter2
                If PanelChecked = False Then filter2 = filter1
                Dim orFilter As Autodesk.Revit.DB.LogicalOrFilter = New LogicalOrFilter(filter1, filter2)
                ' The True argument inverts the class filter, so element types are excluded and
                ' only placed instances remain.
                Dim instanceFilter As ElementClassFilter = New ElementClassFilter(GetType(Autodesk.Revit.DB.ElementType), True)
                Dim andFilter As LogicalAndFilter = New LogicalAndFilter(orFilter, instanceFilter)
                CrossLinkElements = collector.WherePasses(andFilter).ToElements()
                ' The user's selection is replaced with the collected instances, so from here on
                ' SelectedElements holds elements of the chosen document.
                SelectedElements = New Autodesk.Revit.DB.ElementSet
                SelectedElements.Clear()
                For Each e As Element In CrossLinkElements
                    SelectedElements.Insert(e)
                Next
                Exit For 'We found a file with the correct name, so exit the loop
            End If
        Next

        If SelectedElements.IsEmpty = True Then
            MsgBox("No windows found in file.", , "Window Check")
            Exit Sub
        End If

        Dim myCollector As New FilteredElementCollector(MyDoc)
        Dim myFilter As New Autodesk.Revit.DB.ElementCategoryFilter(BuiltInCategory.OST_Views)
        Dim myDocCollection As System.Collections.Generic.ICollection(Of Element) = myCollector.WherePasses(myFilter).ToElements()

        ' Unlike the move actions, the 3D view is taken from the active document, because the rays
        ' look for walls of the active document.
        For Each v As Element In myDocCollection
            If TypeOf v Is View3D Then
                Dim thisView As View3D = TryCast(v, View3D)
                If thisView.IsTemplate = False Then
                    CurrentView = TryCast(v, View3D)
                    If InStr(CurrentView.Name, "{3D") Then GoTo MovePC
                End If
            End If
        Next
MovePC:
        If CurrentView Is Nothing Then
            MsgBox("Unable to find a 3D view in the file " & MyDoc.PathName & ".  Create a default 3D view with '{3D' in the name with all elements visible and try again.", , "Default 3D view missing")
            Me.Close()
            Exit Sub
        End If

        If InStr(CurrentView.Name, "{3D") < 1 Then
            MsgBox("Unable to find a default 3D view with '{3D' in the name in the file " & MyDoc.PathName & ".  Attempting to use view named '" & CurrentView.Name & "'.  If this tool doesn't work as expected, create a new default 3D view with all elements visible.", , "Default 3D view missing")
        End If

        ' Start the transaction and loop
        Dim myTrans As Autodesk.Revit.DB.Transaction = New Transaction(MyDoc, "Copy Windows")
        myTrans.Start()
        ' Set right after the transaction starts so a Cancel click during the loop asks for a
        ' rollback instead of closing the form.
        ProcessStarted = True

        MyPointBottom = XYZ.BasisZ
        MyPoint = -XYZ.BasisZ
        MyDirectionDown = MyPoint

        MyElementCollection = New Autodesk.Revit.DB.ElementSet
        MyElementCollection.Clear()


        ' Collect the window types in the project
        MyFamilyCollector = New FilteredElementCollector(MyDoc)
        CatF1 = New ElementCategoryFilter(BuiltInCategory.OST_Windows)
        Dim ClassFilter As New ElementClassFilter(GetType(ElementType))
        Dim LogicalFilter As LogicalAndFilter = New LogicalAndFilter(CatF1, ClassFilter)
        Dim ElementCollection As System.Collections.Generic.ICollection(Of Element) 'Make a System.Collections.Generic.ICollection List
        ElementCollection = MyFamilyCollector.WherePasses(LogicalFilter).ToElements()
        For Each MyElement In ElementCollection
            If MyElement.Category.Id.IntegerValue = BuiltInCategory.OST_Windows Then
                MyElementCollection.Insert(MyElement)
            End If
        Next

        ' Finds the target type by comparing the same "Family: Type" text built in the constructor
        ' with the combo box text; the first match wins.
        Dim ThisFamInstance As Autodesk.Revit.DB.FamilySymbol = Nothing
        Try
            For Each MyElement In MyElementCollection
                Dim CurrentFamInstance As Autodesk.Revit.DB.FamilySymbol = TryCast(MyElement, Autodesk.Revit.DB.FamilySymbol)
                If CurrentFamInstance Is Nothing Then Continue For
                Dim FamName As String = ""
                Try
                    FamName = CurrentFamInstance.Family.Name & ": "
                Catch ex As Exception
                End Try
                If FamName & CurrentFamInstance.Name = WindowComboBox.Text Then
                    ThisFamInstance = CurrentFamInstance
                    Exit For
                End If
            Next

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ' Without a matching type nothing can be placed, so the empty transaction is rolled back
        ' and the flag is cleared.
        If ThisFamInstance Is Nothing Then
            MsgBox("Cannot find window type listed in the text box.  Please select the name of a window type in the project.", , "Window Type Missing")
            ProcessStarted = False
            myTrans.RollBack()
            Exit Sub
        End If
        'Now process the selected elements
        ProgressBar1.Visible = True
        ' Every element path below advances the bar exactly once, whether it is skipped or copied,
        ' so the value ends equal to the number of collected elements.
        ProgressBar1.Maximum = SelectedElements.Size
        ProgressBar1.Value = 0
        Me.Refresh()

        For Each MyElement In SelectedElements
            Dim CheckTypes As Boolean = False


            Dim myFamilyInstance As FamilyInstance = TryCast(MyElement, FamilyInstance)
            Dim ObjectLocation As LocationPoint
            If myFamilyInstance IsNot Nothing Then
                Dim FamilyName As String = myFamilyInstance.Symbol.Name
                Dim filtername As String = myFamilyInstance.Symbol.Family.Name ' Collect filter element name
                ' An instance is copied only if its "Family: Type" text is selected in the list
                ' for its kind and the matching box is checked; anything else is skipped.
                If PanelCheckBox.Checked = True And CurtainPanelListBox.SelectedItems.Contains(filtername & ": " & FamilyName) Then
                    CheckTypes = True
                End If
                If WindowCheckBox.Checked = True And WindowTypeListBox.SelectedItems.Contains(filtername & ": " & FamilyName) Then
                    CheckTypes = True
                End If
            End If
            If CheckTypes = False Then
                ProgressBar1.Value = ProgressBar1.Value + 1
                Me.Refresh()
                Continue For
            Else
                Dim CurtainPanel As Boolean = False
                ' Windows have a point location; curtain panels do not, so their position comes
                ' from the bounding box in the ray casting view instead.
                ObjectLocation = TryCast(MyElement.Location, LocationPoint)
                Dim ElementLocation As XYZ = Nothing
                If ObjectLocation IsNot Nothing Then
                    ElementLocation = New XYZ(ObjectLocation.Point.X, ObjectLocation.Point.Y, ObjectLocation.Point.Z)
                Else
                    Try
                        Dim CurtainPanelElement As Autodesk.Revit.DB.Panel = TryCast(MyElement, Autodesk.Revit.DB.Panel)
                        ObjectLocation = TryCast(CurtainPanelElement.Location, LocationPoint)
                        Dim BBox As BoundingBoxXYZ = CurtainPanelElement.BoundingBox(CurrentView)
                        ' The midpoint of the box is its centre: a box from (0, 0, 0) to (4, 2,
                        ' 10) gives (2, 1, 5).
                        ElementLocation = New XYZ((BBox.Max.X + BBox.Min.X) / 2, (BBox.Max.Y + BBox.Min.Y) / 2, (BBox.Max.Z + BBox.Min.Z) / 2)
                        CurtainPanel = True
                    Catch ex As Exception

                    End Try
                End If
                ' An element with neither a point location nor a readable bounding box cannot be
                ' placed, so it is counted and skipped.
                If ElementLocation Is Nothing Then
                    ProgressBar1.Value = ProgressBar1.Value + 1
                    Me.Refresh()
                    Continue For
                End If

                'Check for link transform
                Dim LinkTransform As XYZ = GetLinkTransformXYZ(MyLink)

                'apply link transform to document
                ElementLocation = New XYZ((ElementLocation.X + LinkTransform.X), (ElementLocation.Y + LinkTransform.Y), (ElementLocation.Z + LinkTransform.Z))

                'make a vector in the direction the furniture is facing
                Dim myOrient As XYZ = New XYZ()
                Dim myFamilyInstanceB As FamilyInstance = TryCast(MyElement, FamilyInstance)
                myOrient = myFamilyInstanceB.HandOrientation
                ' Same facing direction as in MoveClosestWall: the hand orientation turned 90
                ' degrees about Z.
                Dim myOrient2 As XYZ = New XYZ(-myOrient.Y, myOrient.X, myOrient.Z)
                MyDirectionDown = myOrient2

                'Find all references in the direction of the element
                Dim LinkReferences As System.Collections.IList
                Try
                    ' ReferenceIntersector casts in the active document's 3D view, so the hits are
                    ' elements of the active document, read below with MyDoc.GetElement.
                    Dim intersector As New ReferenceIntersector(CurrentView)
                    LinkReferences = intersector.Find(ElementLocation, MyDirectionDown)
                Catch ex As Exception
                    MsgBox("There was an error accessing a valid 3D view.  If you continue to receive this error, contact support@addinvendor.example." & vbCrLf & "Error: " & ex.Message, , "Raytrace Move")
                    ProcessStarted = False
                    ProgressBar1.Visible = False
                    myTrans.RollBack()
                    Exit Sub
                End Try

                'Find all references in the opposite direction of the element
                Dim oppDirection As XYZ = New XYZ(-MyDirectionDown.X, -MyDirectionDown.Y, MyDirectionDown.Z)
                ' After this line MyDirectionDown holds the reversed direction, and the second
                ' cast looks behind the source element.
                MyDirectionDown = oppDirection
                Dim LinkReferences2 As System.Collections.IList
                Try
                    Dim intersector As New ReferenceIntersector(CurrentView)
                    LinkReferences2 = intersector.Find(ElementLocation, MyDirectionDown)
                    For Each i As Object In LinkReferences2
                        LinkReferences.Add(i)
                    Next
                Catch ex As Exception
                    MsgBox("There was an error accessing a valid 3D view.  If you continue to receive this error, contact support@addinvendor.example." & vbCrLf & "Error: " & ex.Message, , "Raytrace Move")
                    ProcessStarted = False
                    ProgressBar1.Visible = False
                    myTrans.RollBack()
                    Exit Sub
                End Try

                'find closest wall reference
                If LinkReferences.Count > 0 Then
                    Dim SelectedRefWithContext As ReferenceWithContext = TryCast(LinkReferences(0), ReferenceWithContext)
                    Dim SelectedReference As Reference = SelectedRefWithContext.GetReference
                    ' ShortestReferenceDist of 0.0 means no wall has been taken yet, so the first
                    ' wall hit always seeds the choice.
                    Dim ShortestReferenceDist As Double = 0.0
                    Dim ShortestReferenceNum As Integer = 0
                    Dim ShortestPoint As XYZ
                    Dim ReferenceElement As Element = Nothing
                    Dim FillTheHoleNotice As Boolean = False
                    For i As Integer = 0 To LinkReferences.Count - 1
                        Dim currentRefWithContext As ReferenceWithContext = TryCast(LinkReferences(i), ReferenceWithContext)
                        Dim currentReference As Reference = currentRefWithContext.GetReference
                        Dim CheckElement As Element = MyDoc.GetElement(currentReference.ElementId)
                        If CheckElement.Category.Id.IntegerValue = BuiltInCategory.OST_Walls Then
                            Dim ThisPoint As XYZ = currentReference.GlobalPoint
                            ' Horizontal distance between the shifted source point and the wall
                            ' hit, with Z ignored.
                            Dim newDistance As Double = Math.Sqrt((ElementLocation.X - ThisPoint.X) * (ElementLocation.X - ThisPoint.X) + (ElementLocation.Y - ThisPoint.Y) * (ElementLocation.Y - ThisPoint.Y))
                            ' An empty tolerance becomes 0, and since no distance is below 0
                            ' nothing is copied in that case.
                            If ToleranceTextBox.Text = "" Then ToleranceTextBox.Text = 0

                            If ShortestReferenceDist = 0.0 Or (newDistance > 0.01 And newDistance < ShortestReferenceDist) Then
                                ' The tolerance text is converted to a number for the comparison;
                                ' the flag is set by any wall accepted along the way, so with
                                ' tolerance 1 and walls taken at 3 then 0.5, the hit at 0.5 sets
                                ' it.
                                If newDistance < ToleranceTextBox.Text Then FillTheHoleNotice = True
                                SelectedRefWithContext = TryCast(LinkReferences(i), ReferenceWithContext)
                                SelectedReference = SelectedRefWithContext.GetReference
                                ReferenceElement = MyDoc.GetElement(SelectedReference.ElementId)
                                ShortestPoint = SelectedReference.GlobalPoint
                                ShortestReferenceDist = newDistance
                            End If
                        End If
                    Next
                    ' Without a wall inside the tolerance the element is counted and skipped, and
                    ' nothing is created for it.
                    If FillTheHoleNotice = False Then
                        ProgressBar1.Value = ProgressBar1.Value + 1
                        Me.Refresh()
                        Continue For
                    Else
                        Dim myNewWindow As Autodesk.Revit.DB.FamilyInstance
                        Dim mySourceWall As Element = MyDoc.GetElement(SelectedReference)
                        Dim delta As XYZ = New XYZ(ShortestPoint.X - ElementLocation.X, ShortestPoint.Y - ElementLocation.Y, 0)
                        Dim myFace As PlanarFace = Nothing
                        Dim opt As Options = MyDoc.Application.Create.NewGeometryOptions()
                        opt.ComputeReferences = True
                        Dim geomElem As GeometryElement = ReferenceElement.Geometry(opt)
                        For Each geomObj As Autodesk.Revit.DB.GeometryObject In geomElem
                            Dim geomSolid As Autodesk.Revit.DB.Solid = TryCast(geomObj, Autodesk.Revit.DB.Solid)
                            If geomSolid Is Nothing Then Continue For
                            Dim Abs As Double = 10
                            For Each geomFace As Autodesk.Revit.DB.Face In geomSolid.Faces

                                If TypeOf geomFace Is PlanarFace Then
                                    Dim possibleFace As PlanarFace = TryCast(geomFace, PlanarFace)
                                    Dim Abs2 As Double = Math.Abs(Math.Atan2(MyDirectionDown.Y, MyDirectionDown.X) - Math.Atan2(possibleFace.Normal.Y, possibleFace.Normal.X))
                                    If Abs2 > Math.PI Then Abs2 = Math.Abs(Abs2 - 2 * Math.PI)
                                    If Abs2 < Abs And (possibleFace.Normal.X <> 0 Or possibleFace.Normal.Y <> 0) And possibleFace.Origin.Z <> -1 Then
                                        myFace = possibleFace
                                        Abs = Abs2
                                    End If
                                End If
                            Next
                        Next

                        Try
                            ' Height and Width are read from the source element as text; empty
                            ' text counts as 0, and a value below 0.25 skips the element without
                            ' creating a window.
                            Dim wallElevation As String = GT.GetParameterValuebyName(MyElement, "Height", MyDoc, "Either")
                            If wallElevation = "" Then wallElevation = "0"
                            If CDbl(wallElevation) < 0.25 Then GoTo ContinueLoop
                            Dim wallWidth As String = GT.GetParameterValuebyName(MyElement, "Width", MyDoc, "Either")
                            If wallWidth = "" Then wallWidth = "0"
                            If CDbl(wallWidth) < 0.25 Then GoTo ContinueLoop
                            ' For a panel the ray started at its bounding box centre, so lowering
                            ' the point by half the height places the new window at the panel's
                            ' bottom.
                            If CurtainPanel = True Then
                                ShortestPoint = New XYZ(ShortestPoint.X, ShortestPoint.Y, ShortestPoint.Z - CDbl(wallElevation) / 2)
                            End If
                            ' The new instance of the chosen type is hosted by the wall element
                            ' found by the ray, at the wall hit point.
                            myNewWindow = MyDoc.Create.NewFamilyInstance(ShortestPoint, ThisFamInstance, ReferenceElement, Autodesk.Revit.DB.Structure.StructuralType.NonStructural)
                            Dim NewWindow As Element = MyDoc.GetElement(myNewWindow.Id)
                            ' The source element's height and width are written to the new
                            ' window's instance parameters so it matches the source opening.
                            GT.WriteElementParameters(NewWindow, "Instance", True, "Height", wallElevation, myTrans, MyDoc)
                            GT.WriteElementParameters(NewWindow, "Instance", True, "Width", wallWidth, myTrans, MyDoc)
                            Try
                                ' Moves the new window by the gap between the target Z and its
                                ' actual location Z, then measures again, trying at most 5 times
                                ' until the gap is within 0.0001; for example, a target of 10 with
                                ' the window at 7 moves it by 3.
                                Dim zCounter As Integer = 0
Recalc:
                                Dim vectorz As XYZ
                                Dim zamt As Double
                                Dim loc = TryCast(myNewWindow.Location, LocationPoint)
                                zamt = ShortestPoint.Z - loc.Point.Z
                                vectorz = New XYZ(0, 0, zamt)
                                Autodesk.Revit.DB.ElementTransformUtils.MoveElement(MyDoc, myNewWindow.Id, vectorz)
                                zCounter += 1
                                loc = TryCast(myNewWindow.Location, LocationPoint)
                                zamt = ShortestPoint.Z - loc.Point.Z
                                If zCounter < 5 And Math.Abs(zamt) > 0.0001 Then GoTo Recalc
                            Catch ex As Exception

                            End Try

                        Catch ex As Exception
                            MsgBox(ex.Message)

                        End Try
                    End If
ContinueLoop:
                End If
                ProgressBar1.Value = ProgressBar1.Value + 1
                Me.Refresh()
                ' DoEvents lets the form handle pending clicks, so a Cancel press during the loop
                ' reaches CancelButton_Click and sets ProcessCancelled.
                System.Windows.Forms.Application.DoEvents()
                ' On cancel the transaction is rolled back, so every window created in this run is
                ' discarded.
                If ProcessCancelled Then
                    ProcessStarted = False
                    ProgressBar1.Visible = False
                    ProgressBar1.Value = 0
                    myTrans.RollBack()
                    Exit Sub
                End If
            End If
        Next

        ProcessStarted = False
        ' All windows are committed in one transaction, so the whole copy is one change in the
        ' model.
        myTrans.Commit()
        Me.Close()
        MsgBox("Done copying elements.  Verify new element locations in a Floor plan View.  " & vbCrLf & vbCrLf & "Used 3D view named '" & CurrentView.Name & "' for raytracing.", , "Window copy")
    End Sub

    Private Function GetPointOnFace(ByVal face As PlanarFace) As XYZ

        ' First Triangulate my Face
        Dim myMesh As Mesh
        Dim myPoint As XYZ = New XYZ(0, 0, 0)
        myMesh = face.Triangulate

        ' For each Triangle, take the center (avg) of its three points
        ' This helps ensure our point is on the face (PointOnFace theoretically could be
        ' positioned slightly outside face and yield incorrect results.
        For i As Integer = 0 To myMesh.NumTriangles - 1
            Dim myTriangle As MeshTriangle = myMesh.Triangle(i)
            myPoint += myTriangle.Vertex(0)
            myPoint += myTriangle.Vertex(1)
            myPoint += myTriangle.Vertex(2)
            myPoint *= 1 / 3.0
            Exit For
        Next
        Return myPoint
    End Function

    ''' <summary>
    ''' While a copy is running, Cancel only sets the flag that the loop checks after each element;
    ''' otherwise it closes the form.
    ''' </summary>
    Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CancelButton.Click
        If ProcessStarted Then
            ProcessCancelled = True
        Else
            Me.Close()
        End If
    End Sub

    Private Sub exampeFaceHost()
    End Sub

    Private Sub HostClosestWall()
        If DocumentListBox.SelectedItem Is Nothing Then
            MsgBox("Please select a document first.")
            Exit Sub
        End If
        Dim filename As String = DocumentListBox.SelectedItem

        Dim MyLink As Autodesk.Revit.DB.Document = Nothing
        Dim NewView As View3D = Nothing

        For Each d As Autodesk.Revit.DB.Document In docs
            If System.IO.Path.GetFileName(d.PathName) = filename Then
                MyLink = d
                Dim collector As New FilteredElementCollector(d)
                Dim filter As New Autodesk.Revit.DB.ElementCategoryFilter(BuiltInCategory.OST_Views)
                Dim view3ds As System.Collections.Generic.ICollection(Of Element) = collector.WherePasses(filter).ToElements()
                For Each v As Element In view3ds
                    If TypeOf v Is View3D Then
                        Dim thisView As View3D = TryCast(v, View3D)
                        If thisView.IsTemplate = False Then
                            NewView = TryCast(v, View3D)
                            If InStr(NewView.Name, "{3D") Then GoTo MovePC
                        End If
                    End If
                Next
MovePC:
                If NewView Is Nothing Then
                    MsgBox("Unable to find a 3D view in the file " & d.PathName & ".  Create a default 3D view with '{3D' in the name with all elements visible and try again.", , "Default 3D view missing")
                    Me.Close()
                    Exit Sub
                Else
                    If InStr(NewView.Name, "{3D") < 1 Then
                        MsgBox("Unable to find a default 3D view with '{3D' in the name in the file " & d.PathName & ".  Attempting to use view named '" & NewView.Name & "'.  If this tool doesn't work as expected, create a new default 3D view with all elements visible.", , "Default 3D view missing")
                    End If
                End If
                Exit For
            End If
        Next

        Dim MyTransaction As New Transaction(MyDoc, "Host to Closest")
        MyTransaction.Start()

        Dim MyNormal As XYZ = XYZ.BasisZ
        Dim MyPoint As XYZ = -XYZ.BasisZ
        Dim MyDirection As XYZ = MyPoint
        For Each MyElement As Element In SelectedElements

            'get position of element
            Dim MyLocationPoint As LocationPoint = TryCast(MyElement.Location, LocationPoint)
            Dim ElementLocation As XYZ = New XYZ(MyLocationPoint.Point.X, MyLocationPoint.Point.Y, MyLocationPoint.Point.Z)

            'make a vector in the direction the furniture is facing
            Dim myOrient As XYZ = New XYZ()
            Dim myFamilyInstance As FamilyInstance = TryCast(MyElement, FamilyInstance)
            myOrient = myFamilyInstance.HandOrientation
            Dim myOrient2 As XYZ = New XYZ(-myOrient.Y, myOrient.X, myOrient.Z)
            MyDirection = myOrient2

            'Find all references in the direction of the element
            Dim LinkReferences As System.Collections.IList
            Try
                LinkReferences = MyLink.FindReferencesWithContextByDirection(ElementLocation, MyDirection, NewView)
            Catch ex As Exception
                MsgBox("There was an error accessing a valid 3D view.  If you continue to receive this error, contact support@addinvendor.example." & vbCrLf & "Error: " & ex.Message, , "Raytrace Move")
                MyTransaction.RollBack()
                Exit Sub
            End Try

            'Find all references in the opposite direction of the element
            Dim oppDirection As XYZ = New XYZ(-MyDirection.X, -MyDirection.Y, MyDirection.Z)
            MyDirection = oppDirection
            Dim LinkReferences2 As System.Collections.IList
            Try
                LinkReferences2 = MyLink.FindReferencesWithContextByDirection(ElementLocation, MyDirection, NewView)
                For Each i As Object In LinkReferences2
                    LinkReferences.Add(i)
                Next
            Catch ex As Exception
                MsgBox("There was an error accessing a valid 3D view.  If you continue to receive this error, contact support@addinvendor.example." & vbCrLf & "Error: " & ex.Message, , "Raytrace Move")
                MyTransaction.RollBack()
                Exit Sub
            End Try

            'find reference with the ShortestReference Distance
            If LinkReferences.Count > 0 Then
                Dim SelectedRefWithContext As ReferenceWithContext = TryCast(LinkReferences(0), ReferenceWithContext)
                Dim SelectedReference As Reference = SelectedRefWithContext.GetReference
                Dim ShortestReferenceDist As Double = 0.0
                Dim ShortestReferenceNum As Integer = 0
                Dim ShortestPoint As XYZ
                Dim ReferenceElement As Element = Nothing
                For i As Integer = 0 To LinkReferences.Count - 1
                    Dim currentRefWithContext As ReferenceWithContext = TryCast(LinkReferences(i), ReferenceWithContext)
                    Dim currentReference As Reference = currentRefWithContext.GetReference
                    Dim CheckElement As Element = MyLink.GetElement(currentReference.ElementId)
                    If CheckElement.Category.Id.IntegerValue = BuiltInCategory.OST_Walls Then
                        Dim ThisPoint As XYZ = currentReference.GlobalPoint
                        Dim newDistance As Double = Math.Sqrt((ElementLocation.X - ThisPoint.X) * (ElementLocation.X - ThisPoint.X) + (ElementLocation.Y - ThisPoint.Y) * (ElementLocation.Y - ThisPoint.Y))
                        If ShortestReferenceDist = 0.0 Or (newDistance > 0.01 And newDistance < ShortestReferenceDist) Then
                            SelectedRefWithContext = TryCast(LinkReferences(i), ReferenceWithContext)
                            SelectedReference = SelectedRefWithContext.GetReference
                            ReferenceElement = MyLink.GetElement(SelectedReference.ElementId)
                            ShortestPoint = SelectedReference.GlobalPoint
                            ShortestReferenceDist = newDistance
                        End If
                    End If
                Next
                If ReferenceElement Is Nothing Then Continue For 'no wall found for this element

                Dim mySourceWall As Element = MyLink.GetElement(SelectedReference)
                Dim delta As XYZ = New XYZ(ShortestPoint.X - ElementLocation.X, ShortestPoint.Y - ElementLocation.Y, 0)
                Dim myFace As PlanarFace = Nothing
                Dim opt As Options = MyDoc.Application.Create.NewGeometryOptions()
                opt.ComputeReferences = True
                Dim geomElem As GeometryElement = ReferenceElement.Geometry(opt)
                If geomElem Is Nothing Then
                    MsgBox("Unable to find geometry to analyze for current element:" & MyElement.Name, , "Geometry Missing")
                    GoTo cancelprocessor
                End If
                For Each geomObj As Autodesk.Revit.DB.GeometryObject In geomElem
                    Dim geomSolid As Autodesk.Revit.DB.Solid = TryCast(geomObj, Autodesk.Revit.DB.Solid)
                    If geomSolid Is Nothing Then Continue For
                    Dim Abs As Double = 10
                    For Each geomFace As Autodesk.Revit.DB.Face In geomSolid.Faces

                        If TypeOf geomFace Is PlanarFace Then
                            Dim possibleFace As PlanarFace = TryCast(geomFace, PlanarFace)
                            Dim Abs2 As Double = Math.Abs(Math.Atan2(MyDirection.Y, MyDirection.X) - Math.Atan2(possibleFace.Normal.Y, possibleFace.Normal.X))
                            If Abs2 > Math.PI Then Abs2 = Math.Abs(Abs2 - 2 * Math.PI)
                            If Abs2 < Abs And (possibleFace.Normal.X <> 0 Or possibleFace.Normal.Y <> 0) And possibleFace.Origin.Z <> -1 Then
                                myFace = possibleFace
                                Abs = Abs2
                            End If
                        End If
                    Next
                Next

                Dim NormalDirection As XYZ = New XYZ(-myFace.Normal.Y, myFace.Normal.X, myFace.Normal.Z)

                Dim myPlane As XYZ = NormalDirection
                Dim myNewWindow As Autodesk.Revit.DB.FamilyInstance
                Try

                    If MyDoc.PathName = MyLink.PathName Then
                        myNewWindow = MyDoc.Create.NewFamilyInstance(SelectedReference, ShortestPoint, myPlane, myFamilyInstance.Symbol)
                    Else
                        Dim RefB As XYZ = ShortestPoint + myPlane
                        Dim RefC As XYZ = XYZ.BasisZ
                        Dim ThisReferencePlane As ReferencePlane = MyDoc.Create.NewReferencePlane(ShortestPoint, RefB, RefC, MyDoc.ActiveView)
                        myNewWindow = MyDoc.Create.NewFamilyInstance(ThisReferencePlane.Reference, ShortestPoint, myPlane, myFamilyInstance.Symbol)
                        MyDoc.Delete(ThisReferencePlane.Id)
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            End If
cancelprocessor:
        Next

        MyTransaction.Commit()
        Me.Close()
        MsgBox("Done creating elements.  Verify new element locations in a Floor plan View.  " & vbCrLf & vbCrLf & "Used 3D view named '" & NewView.Name & "' for raytracing.", , "Raytrace Move")
    End Sub

    ''' <summary>
    ''' Returns the translation from the origin of the host's link instance for the given document,
    ''' or (0, 0, 0) when no link instance matches; only the origin is returned, without rotation.
    ''' </summary>
    Private Function GetLinkTransformXYZ(ByVal MyLink As Document) As XYZ

        Dim LinkTransform As XYZ = New XYZ(0, 0, 0)
        ' Get link transform, if any...
        ' Get link type that has been imported or linked
        Dim linkIds As System.Collections.Generic.ICollection(Of Element)
        Dim elemCategoryFilter As ElementCategoryFilter
        Dim collector As FilteredElementCollector
        ' Link instances are looked for in the active document, since the transform places the
        ' link within the host.
        collector = New FilteredElementCollector(MyDoc)
        elemCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_RvtLinks)
        linkIds = collector.WherePasses(elemCategoryFilter).ToElements()
        For Each Linkelement As Element In linkIds
            Dim revitLink As Autodesk.Revit.DB.Instance = TryCast(Linkelement, Autodesk.Revit.DB.Instance)
            If revitLink IsNot Nothing Then
                Dim rType As Element = MyDoc.GetElement(revitLink.GetTypeId())

                ' Get file names...
                Dim doclinkFilename As String = ""
                ' The link instance's type is matched against the external file references of the
                ' active document to get the linked file's path.
                For Each elId As ElementId In Autodesk.Revit.DB.ExternalFileUtils.GetAllExternalFileReferences(MyDoc)
                    If elId = rType.Id Then
                        Dim linkedElem As Element = MyDoc.GetElement(elId)
                        Dim rlType As ExternalFileReference = Autodesk.Revit.DB.ExternalFileUtils.GetExternalFileReference(MyDoc, elId)
                        Dim rlRefType As ExternalFileReferenceType = rlType.ExternalFileReferenceType
                        doclinkFilename = ModelPathUtils.ConvertModelPathToUserVisiblePath(rlType.GetAbsolutePath())
                    End If
                Next
                ' The link counts as matching when the document's path contains the referenced
                ' file path; the first match ends the search.
                If (MyLink.PathName.Contains(doclinkFilename)) Then
                    Dim linkTSF As Transform = revitLink.GetTransform()
                    ' MoveDown and MoveClosestWall subtract this origin to turn host points into
                    ' link coordinates, while HostWindowClosestWall adds it to turn link points
                    ' into host coordinates; for example, a link at (10, 0, 0) maps link point (1,
                    ' 2, 0) to (11, 2, 0) in the host.
                    LinkTransform = New XYZ(linkTSF.Origin.X, linkTSF.Origin.Y, linkTSF.Origin.Z)
                    Exit For
                End If
            End If
        Next
        Return LinkTransform
    End Function

    ''' <summary>
    ''' Each new document choice refills both type lists and selects all of their items again.
    ''' </summary>
    Private Sub DocumentListBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DocumentListBox.SelectedIndexChanged
        RefreshListBoxes()
    End Sub

    ''' <summary>
    ''' Disabling the list is only visual; HostWindowClosestWall reads the check box itself to
    ''' decide whether windows are copied.
    ''' </summary>
    Private Sub WindowCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WindowCheckBox.CheckedChanged
        WindowTypeListBox.Enabled = WindowCheckBox.Checked
    End Sub

    ''' <summary>
    ''' Same pattern for panels: the check box, not the enabled state of the list, decides whether
    ''' panels are copied.
    ''' </summary>
    Private Sub PanelCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PanelCheckBox.CheckedChanged
        CurtainPanelListBox.Enabled = PanelCheckBox.Checked
    End Sub
End Class
