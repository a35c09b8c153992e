Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports System.IO

''' <summary>
''' Dialog that lists open documents and, depending on the mode string given to the constructor,
''' runs one ray-casting routine against the document the user picks. Each routine writes into the
''' active document inside its own transaction and closes the form when it finishes.
''' </summary>
Public Class SelectOpenDocument
    ''' <summary>
    ''' Command data from the host application; the constructor reads the UI application and the
    ''' list of open documents from it.
    ''' </summary>
    Dim RevitData As Autodesk.Revit.UI.ExternalCommandData
    Dim MyApp As Autodesk.Revit.UI.UIApplication
    Dim MyUIDoc As Autodesk.Revit.UI.UIDocument
    Dim MyDoc As Autodesk.Revit.DB.Document
    ''' <summary>
    ''' Every document loaded in the session, read once in the constructor. The handlers find the
    ''' user's choice in it by file name only, so the first open document with that file name is the
    ''' one used.
    ''' </summary>
    Dim docs As Autodesk.Revit.DB.DocumentSet
    ''' <summary>
    ''' The user's selection when the dialog was created. The move routines walk this set, so a
    ''' selection changed while the dialog is open is not seen.
    ''' </summary>
    Dim SelectedElements As ElementSet
    ''' <summary>
    ''' Mode string that picks both the dialog layout and the routine the OK button runs:
    ''' RaytraceCopyWindows, MoveClosestWall, RoomTag, Up, or anything else, which is run as Down.
    ''' </summary>
    Dim MoveOptions As String

    ''' <summary>
    ''' Sets up the form for the mode, builds the window type list in copy mode and fills the
    ''' document list. Every handler relies on docs and SelectedElements as captured here.
    ''' </summary>
    Public Sub New(ByVal ReceivedRevitData As Autodesk.Revit.UI.ExternalCommandData, ByVal ReceivedMoveOptions As String)
        RevitData = ReceivedRevitData
        MoveOptions = ReceivedMoveOptions  'Options:  "Up", "Down", "RaytraceCopyWindows"
        InitializeComponent()
        MyApp = RevitData.Application
        MyUIDoc = MyApp.ActiveUIDocument
        MyDoc = MyApp.ActiveUIDocument.Document
        Dim MyView = MyDoc.ActiveView
        ' Read before any mode check, so the empty-selection test below and the move routines see
        ' the same set.
        SelectedElements = MyUIDoc.Selection.Elements

        ' Only the window copy mode shows the extra controls. Room tagging works on a linked
        ' file's rooms and needs no selection, while the move modes refuse an empty selection.
        If MoveOptions <> "RaytraceCopyWindows" Then
            If MoveOptions = "RoomTag" Then
                Me.Text = "Room Tagger"
                Label1.Text = "Select link with Rooms to tag:"
            Else
                If SelectedElements.IsEmpty = True Then
                    MsgBox("Select elements first.")
                    ' Closing from inside the constructor returns before the document list below
                    ' is filled.
                    Me.Close()
                    Exit Sub
                End If
            End If
        Else
            Me.Text = "Window Copy"
            Label1.Text = "Select link with windows to copy:"
            WindowLabel.Visible = True
            WindowComboBox.Visible = True
            WindowCheckBox.Visible = True
            PanelCheckBox.Visible = True
            WindowComboBox.Items.Clear()

            'create list of window types for selected dropdown of selected window type
            Dim AllElements As New FilteredElementCollector(MyDoc)
            Dim CatFilter As New Autodesk.Revit.DB.ElementCategoryFilter(BuiltInCategory.OST_Windows)
            Dim ClassFilter As New Autodesk.Revit.DB.ElementClassFilter(GetType(Autodesk.Revit.DB.ElementType))
            ' Window category AND element type class, so only window types are collected, not
            ' placed windows.
            Dim MyFilter As New Autodesk.Revit.DB.LogicalAndFilter(CatFilter, ClassFilter)
            Dim NewElements As Collections.Generic.ICollection(Of Element) = AllElements.WherePasses(MyFilter).ToElements()
            Dim i As Integer = 0
            Dim SymList As String()
            For Each NewElement In NewElements
                ' Repeats the category test of the filter; elements that are not a FamilySymbol
                ' are skipped as well.
                If NewElement.Category.Id.IntegerValue = BuiltInCategory.OST_Windows Then
                    Dim TestFamSym = TryCast(NewElement, Autodesk.Revit.DB.FamilySymbol)
                    If TestFamSym Is Nothing = True Then Continue For
                    Dim FamPrefix As String = ""
                    ' If reading the family name throws, the entry is just the type name with no
                    ' prefix.
                    Try
                        FamPrefix = TestFamSym.Family.Name & ": "
                    Catch ex As Exception

                    End Try
                    ' The array grows by one slot per type and stays Nothing when no window type
                    ' is found, which is what the test below checks. Entries read 'Family: Type',
                    ' the same text HostWindowClosestWall rebuilds to find the chosen type, so
                    ' both places must change together.
                    ReDim Preserve SymList(i)
                    SymList(i) = FamPrefix & TestFamSym.Name
                    i = i + 1
                End If
            Next
            If SymList Is Nothing = True Then
                ' The combo box stays empty here, so a later copy run finds no matching type and
                ' stops.
                MsgBox("There are no Windows loaded in the project.  Please load a window into the project before running this tool.", , "Missing Windows")
            Else
                WindowComboBox.Items.AddRange(SymList)
                ' Preselects the first type so the combo box never starts blank when types exist.
                WindowComboBox.SelectedIndex = 0
            End If
        End If

        ' The database-level application's Documents collection holds every document loaded in the
        ' session, not just the active one.
        docs = RevitData.Application.Application.Documents
        DocumentListBox.Items.Clear()
        For Each d As Document In docs
            ' In copy mode the active document is left out, compared by full path, because it is
            ' the target the copies go into.
            If MoveOptions = "RaytraceCopyWindows" Then
                If d.PathName <> MyDoc.PathName Then
                    DocumentListBox.Items.Add(Path.GetFileName(d.PathName))
                End If
            Else
                DocumentListBox.Items.Add(Path.GetFileName(d.PathName))
            End If
        Next
        ' Selects the first entry so OK works without a click; the list holds file names, not full
        ' paths.
        If DocumentListBox.Items.Count > 0 Then DocumentListBox.SelectedIndex = 0
    End Sub

    Private Sub SelectDocButton_Click(sender As System.Object, e As System.EventArgs) Handles SelectDocButton.Click
        ' Text is the selected entry's text, so an empty list or a missing selection stops here.
        If DocumentListBox.Text = "" Then
            MsgBox("A Revit document must be selected before continuing.", , "Select document")
            Exit Sub
        End If

        ' Each routine closes the form when it succeeds; on some error exits the dialog stays open
        ' so the user can pick another file.
        If MoveOptions = "RaytraceCopyWindows" Then
            HostWindowClosestWall()
        ElseIf MoveOptions = "MoveClosestWall" Then
            MoveClosestWall()
        ElseIf MoveOptions = "RoomTag" Then
            RoomTagCreator()
        Else
            If MoveOptions = "Up" Then
                MoveDirection("Up")
            Else
                MoveDirection("Down")
            End If
        End If
    End Sub

    Private Sub RoomTagCreator()
        ' The transaction is on the active document, where the tags are created, even when the
        ' rooms come from a link.
        Dim MyTrans As New Transaction(MyDoc, "Room Tagger")
        MyTrans.Start()
        Dim iTrans As Integer = 0
        Try
            If DocumentListBox.SelectedItem Is Nothing = True Then
                MsgBox("Please select a document first.")
                MyTrans.RollBack()
                Exit Sub
            End If
            ' The room source is the first open document whose file name equals the list text.
            Dim DocName As String = DocumentListBox.SelectedItem
            Dim SelectedDoc As Document = Nothing
            For Each doc As Document In docs
                If Path.GetFileName(doc.PathName) = DocName Then
                    SelectedDoc = doc
                    Dim RoomElements As Collections.Generic.ICollection(Of Element)
                    Dim AllElements As New FilteredElementCollector(doc)
                    Dim CatFilter As New Autodesk.Revit.DB.ElementCategoryFilter(BuiltInCategory.OST_Rooms)
                    ' Category filter only, so every element in the rooms category is collected.
                    RoomElements = AllElements.WherePasses(CatFilter).ToElements()
                    Dim ActiveUIDoc As Autodesk.Revit.UI.UIDocument = MyApp.ActiveUIDocument
                    Dim myview As View = ActiveUIDoc.Document.ActiveView
                    Dim TagLink As RevitLinkInstance = Nothing
                    If doc.PathName <> MyDoc.PathName Then TagLink = GetRoomLinkInstance(doc)
                    For Each el As Element In RoomElements
                        Dim myroom As Architecture.Room = TryCast(el, Architecture.Room)
                        Dim point As LocationPoint = TryCast(myroom.Location, LocationPoint)
                        ' Elements without a point location are skipped.
                        If point Is Nothing Then Continue For
                        ' The room's X and Y, taken through the link instance's transform for a
                        ' linked room, are the tag point in the active document's active view;
                        ' the room's Z is dropped.
                        If TagLink Is Nothing Then
                            Dim uv As New UV(point.Point.X, point.Point.Y)
                            Dim mynewtag As Architecture.RoomTag = ActiveUIDoc.Document.Create.NewRoomTag(myroom, uv, myview)
                        Else
                            Dim HostPoint As XYZ = TagLink.GetTransform().OfPoint(point.Point)
                            Dim uv As New UV(HostPoint.X, HostPoint.Y)
                            Dim mynewtag As Architecture.RoomTag = ActiveUIDoc.Document.Create.NewRoomTag(New LinkElementId(TagLink.Id, myroom.Id), uv, myview.Id)
                        End If
                    Next
                    ' Stops after the first document with a matching name.
                    Exit For
                End If
            Next
        Catch ex As Exception
            ' An error stops tagging, but the commit below still runs, so tags created before the
            ' error are kept.
            MsgBox("Error: " & ex.Message)
        End Try
        MyTrans.Commit()
        Me.Close()
        MsgBox("Done tagging elements.", , "Room Tagger")
    End Sub

    Private Function GetRoomLinkInstance(ByVal MyLink As Document) As RevitLinkInstance
        Dim LinkCollector As New FilteredElementCollector(MyDoc)
        For Each el As Element In LinkCollector.OfClass(GetType(RevitLinkInstance)).ToElements()
            Dim thelink As RevitLinkInstance = TryCast(el, RevitLinkInstance)
            If thelink Is Nothing Then Continue For
            Dim LinkedDoc As Document = thelink.GetLinkDocument()
            If LinkedDoc IsNot Nothing AndAlso LinkedDoc.PathName = MyLink.PathName Then Return thelink
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Lifts or drops each selected point-located element straight along Z until it meets geometry
    ''' of the chosen document.
    ''' </summary>
    Private Sub MoveDirection(ByVal DirectionName As String)
        If DocumentListBox.SelectedItem Is Nothing = True Then
            MsgBox("Please select a document first.")
            Exit Sub
        End If
        'find link model
        Dim DocName As String = DocumentListBox.SelectedItem
        Dim SelectedDoc As Document = Nothing
        ' Rays are cast through a 3D view of the chosen document, so only that document's geometry
        ' can be hit.
        Dim my3Dview As View3D = Nothing
        For Each doc As Document In docs
            If Path.GetFileName(doc.PathName) = DocName Then
                SelectedDoc = doc
                Dim elements As Collections.Generic.ICollection(Of Element)
                Dim AllElements As New FilteredElementCollector(doc)
                Dim viewCatFilter As New Autodesk.Revit.DB.ElementCategoryFilter(BuiltInCategory.OST_Views)
                elements = AllElements.WherePasses(viewCatFilter).ToElements()
                ' Keeps the last non-template 3D view seen but stops at the first whose name
                ' contains '{3D'. For example, views 'North', 'South' give 'South', while 'North',
                ' '{3D}', 'South' give '{3D}'.
                For Each el As Element In elements
                    If TypeOf (el) Is View3D Then
                        Dim testview = TryCast(el, View3D)
                        If testview.IsTemplate = False Then
                            my3Dview = TryCast(el, View3D)
                            If InStr(my3Dview.Name, "{3D") <> 0 Then Exit For
                        End If
                    End If
                Next
                If my3Dview Is Nothing = True Then
                    MsgBox("Unable to find a 3D view in the file " & doc.PathName & ".  Create a default 3D view containing '{3D' in the name with all elements visible and try again.", , "Default 3D view missing")
                    ' Closing here means the transaction below never starts and nothing moves.
                    Me.Close()
                    Exit Sub
                End If
                ' The fallback view is still used after the warning; both branches leave the
                ' document loop.
                If InStr(my3Dview.Name, "{3D") < 1 Then
                    MsgBox("Unable to find default 3D view containing '{3D' in the name." & vbCrLf & vbCrLf & _
                           "Using view '" & my3Dview.Name & "'." & vbCrLf & vbCrLf & _
                           "If this tool doesn't work as expected, create a new default 3D view with all elements visible.", , "Default 3D view missing")
                Else
                    Exit For
                End If
                Exit For
            End If
        Next

        Dim MyTrans As New Transaction(MyDoc, "Gravity Element Placement")
        MyTrans.Start()
        Dim BasisUp As XYZ = XYZ.BasisZ
        Dim BasisDn As XYZ = -XYZ.BasisZ
        Dim BasisDirection As XYZ = Nothing
        ' Up casts along +Z; every other direction name casts along -Z.
        If DirectionName = "Up" Then
            BasisDirection = BasisUp
        Else
            BasisDirection = BasisDn
        End If
        For Each element As Element In SelectedElements
            Dim point As LocationPoint = TryCast(element.Location, LocationPoint)
            If point Is Nothing Then Continue For
            Dim StartLocation As New XYZ(point.Point.X, point.Point.Y, point.Point.Z)
            ' The link origin is subtracted to bring the host point into the chosen document's
            ' coordinates. For example, a point at (110,60,3) in a link placed at (100,50,0)
            ' becomes (10,10,3); only the origin is applied, not any rotation.
            Dim LinkTransform As XYZ = GetLinkTransformXYZ(SelectedDoc)
            StartLocation = New XYZ(StartLocation.X - LinkTransform.X, StartLocation.Y - LinkTransform.Y, StartLocation.Z - LinkTransform.Z)
            Try
                Dim AllCategories As Array
                Dim MyCatFilter As Autodesk.Revit.DB.ElementCategoryFilter
                Dim MyCatId As BuiltInCategory = BuiltInCategory.OST_ElectricalEquipment  'default
                AllCategories = System.Enum.GetValues(GetType(BuiltInCategory))
                ' Looks up the enum member whose value equals the element's category id; if none
                ' matches, the default category is kept.
                For Each CatType As BuiltInCategory In AllCategories  'find the built-in category of the element
                    If element.Category.Id.IntegerValue = CatType Then
                        MyCatId = CatType
                        Exit For  'found category with the same name current category
                    End If
                Next
                ' With the inverted filter the ray can hit everything except elements of the moved
                ' element's own category. The element and its neighbours of the same kind
                ' therefore cannot stop their own ray.
                MyCatFilter = New Autodesk.Revit.DB.ElementCategoryFilter(MyCatId, True)  'True inverts the filter to skip elements in the same category
                Dim EndLocationFinder As New ReferenceIntersector(MyCatFilter, FindReferenceTarget.All, my3Dview)
                ' FindNearest gives the closest hit along the direction. When nothing is hit, the
                ' next line throws and the catch rolls back every move made so far.
                Dim NearestReferenceListing As ReferenceWithContext = EndLocationFinder.FindNearest(StartLocation, BasisDirection)
                Dim NearestReference As Reference = NearestReferenceListing.GetReference()

                Dim EndLocation As XYZ = NearestReference.GlobalPoint
                ' Only the Z difference is applied, so X and Y never change; for example, start Z
                ' 10 and hit Z 3 give a move of (0,0,-7). Both Z values are in the chosen
                ' document's coordinates, so the link offset cancels out.
                Dim LocationMove As New XYZ(0, 0, EndLocation.Z - StartLocation.Z)
                element.Location.Move(LocationMove)
            Catch ex As Exception
                ' A failure on one element undoes the whole batch and leaves the dialog open.
                MsgBox("There was an error accessing a valid 3D view.  If you continue to receive this error, contact support@addins.example.", , "Raytrace Move Down")
                MyTrans.RollBack()
                Exit Sub
            End Try
        Next
        MyTrans.Commit()
        Me.Close()
        MsgBox("Done moving elements.  Verify new element locations in a 3D view." & vbCrLf & vbCrLf & _
               "Used 3D view named '" & my3Dview.Name & "' for raytracing.  Create a new default 3D view in the geometry model if experiencing unexpected results.", , "Raytrace Move")
    End Sub

    ''' <summary>
    ''' Slides each selected family instance sideways onto the closest wall of the chosen document.
    ''' Rays are cast both ways perpendicular to the instance's hand direction, and only the plan
    ''' position changes.
    ''' </summary>
    Private Sub MoveClosestWall()
        'find link model
        If DocumentListBox.SelectedItem Is Nothing = True Then
            MsgBox("Please select a document first.")
            Exit Sub
        End If
        Dim DocName As String = DocumentListBox.SelectedItem
        Dim SelectedDoc As Document = Nothing
        Dim my3Dview As View3D = Nothing
        For Each doc As Document In docs
            If Path.GetFileName(doc.PathName) = DocName Then
                SelectedDoc = doc
                Dim elements As Collections.Generic.ICollection(Of Element)
                Dim AllElements As New FilteredElementCollector(doc)
                Dim viewCatFilter As New Autodesk.Revit.DB.ElementCategoryFilter(BuiltInCategory.OST_Views)
                elements = AllElements.WherePasses(viewCatFilter).ToElements()
                For Each el As Element In elements
                    If TypeOf (el) Is View3D Then
                        Dim testview = TryCast(el, View3D)
                        If testview.IsTemplate = False Then
                            my3Dview = TryCast(el, View3D)
                            If InStr(my3Dview.Name, "{3D") <> 0 Then Exit For
                        End If
                    End If
                Next
                If my3Dview Is Nothing = True Then
                    MsgBox("Unable to find a 3D view in the file " & doc.PathName & ".  Create a default 3D view with '{3D' in the name with all elements visible and try again.", , "Default 3D view missing")
                    Me.Close()
                    Exit Sub
                End If
                If InStr(my3Dview.Name, "{3D") < 1 Then
                    MsgBox("Unable to find default 3D view with '{3D' in the name." & vbCrLf & vbCrLf & _
                           "Using view '" & my3Dview.Name & "'." & vbCrLf & vbCrLf & _
                           "If this tool doesn't work as expected, create a new default 3D view with all elements visible.", , "Default 3D view missing")
                Else
                    Exit For
                End If
                Exit For
            End If
        Next

        Dim MyTrans As New Transaction(MyDoc, "Host to Closest")
        MyTrans.Start()
        Dim BasisUp As XYZ = XYZ.BasisZ
        Dim BasisDn As XYZ = -XYZ.BasisZ
        Dim BasisDirection As XYZ = BasisDn
        For Each element As Element In SelectedElements
            Dim point As LocationPoint = TryCast(element.Location, LocationPoint)
            If point Is Nothing Then Continue For
            Dim StartLocation As New XYZ(point.Point.X, point.Point.Y, point.Point.Z)

            'update starting location by adding selected element's offset from Pin location and orientation of family
            Dim HandOrientation As New XYZ
            Dim TestFamily = TryCast(element, FamilyInstance)
            ' Elements that are not family instances are skipped because the ray direction comes
            ' from HandOrientation.
            If TestFamily Is Nothing = True Then Continue For 'only works on family instances
            HandOrientation = TestFamily.HandOrientation
            ' Turns the hand direction a quarter-turn counterclockwise in plan to get the facing
            ' side; for example, hand (1,0,0) gives (0,1,0).
            Dim Up As XYZ = (New XYZ(-HandOrientation.Y, HandOrientation.X, HandOrientation.Z))
            BasisDirection = Up

            Dim LinkTransform As XYZ = GetLinkTransformXYZ(SelectedDoc)
            ' Converted into the chosen document's coordinates, as in MoveDirection, since the
            ' rays run through its geometry.
            StartLocation = New XYZ(StartLocation.X - LinkTransform.X, StartLocation.Y - LinkTransform.Y, StartLocation.Z - LinkTransform.Z)

            Dim FoundReferenceWithContextList As IList
            Try
                ' The hits from the reverse ray are appended to this first list, and all entries
                ' are read later as ReferenceWithContext.
                FoundReferenceWithContextList = SelectedDoc.FindReferencesWithContextByDirection(StartLocation, BasisDirection, my3Dview) 'up direction
            Catch ex As Exception
                MsgBox("There was an error accessing a valid 3D view.  If you continue to receive this error, contact support@addins.example." & vbCrLf & "Error: " & ex.Message, , "Raytrace Move")
                MyTrans.RollBack()
                Exit Sub
            End Try
            ' Reverses only the plan components, so (0,1,0) becomes (0,-1,0); Z is kept.
            Dim Dn As XYZ = (New XYZ(-BasisDirection.X, -BasisDirection.Y, BasisDirection.Z))
            BasisDirection = Dn  'down direction
            Try
                Dim FoundReferenceWithContextList2 As IList = SelectedDoc.FindReferencesWithContextByDirection(StartLocation, BasisDirection, my3Dview)
                For Each FoundItem In FoundReferenceWithContextList2
                    FoundReferenceWithContextList.Add(FoundItem)
                Next
            Catch ex As Exception
                MsgBox("There was an error accessing a valid 3D view.  If you continue to receive this error, contact support@addins.example." & vbCrLf & "Error: " & ex.Message, , "Raytrace Move")
                MyTrans.RollBack()
                Exit Sub
            End Try
            If FoundReferenceWithContextList.Count > 0 Then 'group is hosted on the Closest Wall
                ' FoundReference starts as the first hit of any category, but a move happens only
                ' after a wall has set closestElement.
                Dim ReferenceWithContext As ReferenceWithContext = TryCast(FoundReferenceWithContextList(0), ReferenceWithContext)
                Dim FoundReference As Reference = ReferenceWithContext.GetReference
                Dim closestDistance As Double = 0
                Dim iClosest As Integer = 0
                Dim closestElement As Element = Nothing
                Dim FoundLocationXYZ As XYZ = Nothing
                For i = 0 To FoundReferenceWithContextList.Count - 1
                    Dim TestReferenceWithContext As ReferenceWithContext = TryCast(FoundReferenceWithContextList(i), ReferenceWithContext)
                    Dim testreference As Reference = TestReferenceWithContext.GetReference
                    Dim testelement As Element = SelectedDoc.GetElement(testreference.ElementId)
                    ' Only walls can be the target; hits on anything else are ignored.
                    If testelement.Category.Id.IntegerValue <> BuiltInCategory.OST_Walls Then Continue For
                    Dim TestLocationXYZ As XYZ = testreference.GlobalPoint
                    If TestLocationXYZ Is Nothing = True Then Continue For
                    ' Distance is measured in plan only, ignoring Z.
                    Dim Distance As Double = Math.Sqrt(((StartLocation.X - TestLocationXYZ.X) * (StartLocation.X - TestLocationXYZ.X)) + ((StartLocation.Y - TestLocationXYZ.Y) * (StartLocation.Y - TestLocationXYZ.Y)))
                    ' The first wall is always taken; a later wall replaces it when it is nearer
                    ' and more than 0.01 away. For example, walls at 2.5, 0.005 and 1.2 give 1.2.
                    ' A wall at exactly 0 leaves closestDistance at 0, so the next wall replaces
                    ' it unconditionally.
                    If closestDistance = 0 Or (Distance > 0.01 And Distance < closestDistance) Then
                        ReferenceWithContext = TryCast(FoundReferenceWithContextList(i), ReferenceWithContext)
                        FoundReference = ReferenceWithContext.GetReference
                        closestElement = SelectedDoc.GetElement(FoundReference.ElementId)
                        FoundLocationXYZ = FoundReference.GlobalPoint
                        closestDistance = Distance
                    End If
                Next
                If closestElement Is Nothing Then Continue For 'no wall found for this element
                Dim FoundFamilyInstance As Element = SelectedDoc.GetElement(FoundReference)
                ' Both points carry the same origin offset, so it cancels in the difference; Z is
                ' zeroed so the element keeps its height.
                Dim LocationMoveDistance As XYZ = New XYZ((FoundLocationXYZ.X - StartLocation.X) _
                                                      , (FoundLocationXYZ.Y - StartLocation.Y) _
                                                      , 0)
                element.Location.Move(LocationMoveDistance)
            End If
        Next
        ' All moves are committed together; elements whose rays hit no wall stay where they were.
        MyTrans.Commit()
        Me.Close()
        MsgBox("Done moving elements.  Verify new element locations in a Floor plan view.  Note that model elements in groups or with constraints will not be moved by this tool." & vbCrLf & vbCrLf & _
               "Used 3D view named '" & my3Dview.Name & "' for raytracing.  Create a new default 3D view in the geometry model if experiencing unexpected results.", , "Raytrace Move")
    End Sub

    ''' <summary>
    ''' For every window or curtain panel instance in the chosen linked file, finds the nearest host
    ''' wall through the instance's position. It then places a new instance of the combo box window
    ''' type in that wall, sized to the source's height and width.
    ''' </summary>
    Private Sub HostWindowClosestWall()
        'get selected element categories
        Dim HostPanel As Boolean = PanelCheckBox.Checked
        Dim HostWindow As Boolean = WindowCheckBox.Checked

        'find link model
        Dim DocName As String = DocumentListBox.SelectedItem
        Dim SelectedDoc As Document = Nothing
        Dim my3Dview As View3D = Nothing
        Dim SelectedGeneralTools As New GeneralTools
        ' This local set shadows the field, so the loop below walks the linked file's windows and
        ' panels, not the user's selection.
        Dim SelectedElements As ElementSet = Nothing
        For Each doc As Document In docs
            If Path.GetFileName(doc.PathName) = DocName Then
                SelectedDoc = doc
                Dim TheCollector As New FilteredElementCollector(SelectedDoc)
                Dim WinCatFilter As New Autodesk.Revit.DB.ElementCategoryFilter(BuiltInCategory.OST_Windows)
                Dim PanelCatFilter As New Autodesk.Revit.DB.ElementCategoryFilter(BuiltInCategory.OST_CurtainWallPanels)
                ' When only one box is checked, both sides of the OR become the same filter, so
                ' the OR reduces to that one category.
                If HostWindow = False And HostPanel = False Then
                    MsgBox("Select windows or panels to copy.", , "Missing Selection")
                    Exit Sub
                ElseIf HostWindow = False Then  'select just panels
                    WinCatFilter = PanelCatFilter
                ElseIf HostPanel = False Then   'select just windows
                    PanelCatFilter = WinCatFilter
                End If
                Dim AllCatFilter As New Autodesk.Revit.DB.LogicalOrFilter(WinCatFilter, PanelCatFilter)
                Dim TypeFilter As New Autodesk.Revit.DB.ElementClassFilter(GetType(Autodesk.Revit.DB.ElementType), True)  'true = inverted to find instances rather than element types
                Dim MyFilter As New LogicalAndFilter(AllCatFilter, TypeFilter)
                Dim theElements As Collections.Generic.ICollection(Of Autodesk.Revit.DB.Element) = TheCollector.WherePasses(MyFilter).ToElements()
                SelectedElements = New ElementSet
                SelectedElements.Clear()
                For Each e As Element In theElements
                    SelectedElements.Insert(e)
                Next
                Exit For
            End If
        Next
        ' Stops when the linked file has no instances of the chosen categories.
        If SelectedElements.IsEmpty = True Then
            MsgBox("No windows found in file.", , "Window Check")
            Exit Sub
        End If
        ' This time the 3D view comes from the active document, because the rays below run through
        ' host walls, where the copies are placed.
        Dim AllElements As New FilteredElementCollector(MyDoc)
        Dim viewCatFilter As New Autodesk.Revit.DB.ElementCategoryFilter(BuiltInCategory.OST_Views)
        Dim viewElements As Collections.Generic.ICollection(Of Element) = AllElements.WherePasses(viewCatFilter).ToElements()
        For Each el As Element In viewElements
            If TypeOf (el) Is View3D Then
                Dim testview = TryCast(el, View3D)
                If testview.IsTemplate = False Then
                    my3Dview = TryCast(el, View3D)
                    If InStr(my3Dview.Name, "{3D") <> 0 Then Exit For
                End If
            End If
        Next
        If my3Dview Is Nothing = True Then
            MsgBox("Unable to find a 3D view in the file " & MyDoc.PathName & ".  Create a default 3D view with '{3D' in the name with all elements visible and try again.", , "Default 3D view missing")
            Me.Close()
            Exit Sub
        End If
        ' The fallback view is still used after the warning.
        If InStr(my3Dview.Name, "{3D") < 1 Then
            MsgBox("Unable to find a default 3D view with '{3D' in the name in the file " & MyDoc.PathName & ".  Attempting to use view named '" & my3Dview.Name & "'.  If this tool doesn't work as expected, create a new default 3D view with all elements visible.", , "Default 3D view missing")
        End If

        ' The transaction starts before the type lookup, so a missing type can roll it back.
        Dim MyTrans As New Transaction(MyDoc, "Copy Windows")
        MyTrans.Start()
        Dim BasisUp As XYZ = XYZ.BasisZ
        Dim BasisDn As XYZ = -XYZ.BasisZ
        Dim BasisDirection As XYZ = BasisDn
        Dim SelectedElementTypes As New ElementSet
        SelectedElementTypes.Clear()
        ' Window types of the active document are collected again to resolve the combo box text to
        ' a FamilySymbol.
        Dim collector As New FilteredElementCollector(MyDoc)
        Dim WinCatFilter2 As New Autodesk.Revit.DB.ElementCategoryFilter(BuiltInCategory.OST_Windows)
        Dim TypeFilter2 As New Autodesk.Revit.DB.ElementClassFilter(GetType(Autodesk.Revit.DB.ElementType))
        Dim MyFilter2 As New LogicalAndFilter(WinCatFilter2, TypeFilter2)
        Dim theElements2 As Collections.Generic.ICollection(Of Autodesk.Revit.DB.Element) = collector.WherePasses(MyFilter2).ToElements()
        For Each e As Element In theElements2
            If e.Category.Id.IntegerValue = BuiltInCategory.OST_Windows Then
                SelectedElementTypes.Insert(e)
            End If
        Next
        Dim WinSym As FamilySymbol = Nothing
        Try
            For Each el As Element In SelectedElementTypes
                Dim TestFamSym As FamilySymbol = TryCast(el, FamilySymbol)
                If TestFamSym Is Nothing = True Then Continue For
                Dim FamPrefix As String = ""
                Try
                    FamPrefix = TestFamSym.Family.Name & ": "
                Catch ex As Exception
                End Try
                ' Rebuilds the 'Family: Type' text the constructor put in the combo box, so typed
                ' text must match it exactly.
                If FamPrefix & TestFamSym.Name = WindowComboBox.Text Then
                    WinSym = TestFamSym
                    Exit For
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        If WinSym Is Nothing Then
            MsgBox("Cannot find window type listed in the text box.  Please select the name of a window type in the project.", , "Window Type Missing")
            MyTrans.RollBack()
            Exit Sub
        End If

        ProgressBar1.Visible = True
        ProgressBar1.Maximum = SelectedElements.Size
        ProgressBar1.Value = 0
        ' Refresh repaints the form at once, because the whole loop runs inside this click
        ' handler.
        Me.Refresh()
        For Each element As Element In SelectedElements 'elements
            Dim ForceUpDn As Boolean = False
            Dim point As LocationPoint = TryCast(element.Location, LocationPoint)
            Dim StartLocation As XYZ = Nothing
            ' Windows have a location point; panels fall through to the bounding box.
            If point Is Nothing = False Then
                StartLocation = New XYZ(point.Point.X, point.Point.Y, point.Point.Z)
            Else  'check for a curtain wall panel
                Try
                    Dim panel As Autodesk.Revit.DB.Panel = TryCast(element, Autodesk.Revit.DB.Panel)
                    point = TryCast(panel.Location, LocationPoint)
                    Dim BoundingBox As BoundingBoxXYZ = panel.BoundingBox(my3Dview)
                    ' Bounding-box center in the chosen view; for example, min (0,0,3) and max
                    ' (4,0.5,11) give (2,0.25,7).
                    StartLocation = New XYZ((BoundingBox.Max.X + BoundingBox.Min.X) / 2, (BoundingBox.Max.Y + BoundingBox.Min.Y) / 2, (BoundingBox.Max.Z + BoundingBox.Min.Z) / 2)
                    ForceUpDn = True ' a panel so we don't know the dimensions.
                Catch ex As Exception
                End Try
            End If
            ' If the panel cast or its bounding box failed, the element is skipped.
            If StartLocation Is Nothing = True Then Continue For

            Dim LinkTransform As XYZ = GetLinkTransformXYZ(SelectedDoc)
            ' Added rather than subtracted, because the point moves from link coordinates into the
            ' host. For example, (10,10,3) in a link placed at (100,50,0) becomes (110,60,3).
            StartLocation = New XYZ(StartLocation.X + LinkTransform.X, StartLocation.Y + LinkTransform.Y, StartLocation.Z + LinkTransform.Z)
            'update starting location by adding selected element's offset from Pin location and orientation of family
            Dim HandOrientation As New XYZ
            Dim TestFamily = TryCast(element, FamilyInstance)
            If TestFamily Is Nothing = True Then Continue For 'only works on family instances
            HandOrientation = TestFamily.HandOrientation
            ' The same quarter-turn as in MoveClosestWall: hand (0,-1,0) gives (1,0,0).
            Dim Up As XYZ = (New XYZ(-HandOrientation.Y, HandOrientation.X, HandOrientation.Z))
            BasisDirection = Up

            Dim LocationMoveDistance As XYZ
            Dim FoundReferenceWithContextList As IList
            Try
                ' Rays run through the active document here, the opposite of the move routines.
                FoundReferenceWithContextList = MyDoc.FindReferencesWithContextByDirection(StartLocation, BasisDirection, my3Dview) 'up direction
            Catch ex As Exception
                MsgBox("There was an error accessing a valid 3D view.  If you continue to receive this error, contact support@addins.example." & vbCrLf & "Error: " & ex.Message, , "Raytrace Move")
                MyTrans.RollBack()
                Exit Sub
            End Try
            Dim Dn As XYZ = (New XYZ(-BasisDirection.X, -BasisDirection.Y, BasisDirection.Z))
            ' BasisDirection keeps this reversed direction, and the face search below compares
            ' against it.
            BasisDirection = Dn  'down direction
            Try
                Dim FoundReferenceWithContextList2 As IList = MyDoc.FindReferencesWithContextByDirection(StartLocation, BasisDirection, my3Dview)
                For Each FoundItem In FoundReferenceWithContextList2
                    FoundReferenceWithContextList.Add(FoundItem)
                Next
            Catch ex As Exception
                MsgBox("There was an error accessing a valid 3D view.  If you continue to receive this error, contact support@addins.example." & vbCrLf & "Error: " & ex.Message, , "Raytrace Move")
                MyTrans.RollBack()
                Exit Sub
            End Try
            If FoundReferenceWithContextList.Count > 0 Then 'group is hosted on the Closest Wall
                Dim ReferenceWithContext As ReferenceWithContext = TryCast(FoundReferenceWithContextList(0), ReferenceWithContext)
                Dim FoundReference As Reference = ReferenceWithContext.GetReference
                Dim closestDistance As Double = 0
                Dim iClosest As Integer = 0
                Dim closestElement As Element = Nothing
                Dim FoundLocationXYZ As XYZ = Nothing
                For i = 0 To FoundReferenceWithContextList.Count - 1
                    Dim TestReferenceWithContext As ReferenceWithContext = TryCast(FoundReferenceWithContextList(i), ReferenceWithContext)
                    Dim testreference As Reference = TestReferenceWithContext.GetReference
                    Dim testelement As Element = MyDoc.GetElement(testreference.ElementId)
                    ' Only host walls can receive a copy.
                    If testelement.Category.Id.IntegerValue <> BuiltInCategory.OST_Walls Then Continue For
                    Dim TestLocationXYZ As XYZ = testreference.GlobalPoint
                    Dim Distance As Double = Math.Sqrt(((StartLocation.X - TestLocationXYZ.X) * (StartLocation.X - TestLocationXYZ.X)) + ((StartLocation.Y - TestLocationXYZ.Y) * (StartLocation.Y - TestLocationXYZ.Y)))
                    ' The same nearest-wall rule as in MoveClosestWall, with plan distances from
                    ' the host-coordinate start point.
                    If closestDistance = 0 Or (Distance > 0.01 And Distance < closestDistance) Then
                        ReferenceWithContext = TryCast(FoundReferenceWithContextList(i), ReferenceWithContext)
                        FoundReference = ReferenceWithContext.GetReference
                        closestElement = MyDoc.GetElement(FoundReference.ElementId)
                        FoundLocationXYZ = FoundReference.GlobalPoint
                        closestDistance = Distance
                    End If
                Next
                If closestElement Is Nothing Then Continue For 'no wall found for this element
                Dim FoundFamilyInstance As FamilyInstance = TryCast(MyDoc.GetElement(FoundReference), FamilyInstance)
                LocationMoveDistance = New XYZ((FoundLocationXYZ.X - StartLocation.X) _
                                        , (FoundLocationXYZ.Y - StartLocation.Y) _
                                        , 0)
                ' Picks the wall's planar face whose plan normal points closest to BasisDirection.
                Dim NearestFace As PlanarFace = Nothing
                Dim MyGeometryOptions As New Options
                MyGeometryOptions = MyDoc.Application.Create.NewGeometryOptions
                MyGeometryOptions.ComputeReferences = True
                Dim MyGeometry As GeometryElement = closestElement.get_Geometry(MyGeometryOptions)
                For Each geomObject As GeometryObject In MyGeometry
                    Dim solid As Solid = TryCast(geomObject, Solid)
                    If solid Is Nothing Then Continue For
                    ' Starts above pi, so the first side face with a horizontal normal is
                    ' accepted. It is reset for each solid, so a later solid can replace the
                    ' choice.
                    Dim faceAngleMax As Double = 10
                    For Each face As Face In solid.Faces
                        If TypeOf (face) Is PlanarFace Then
                            Dim planarFace As PlanarFace = TryCast(face, PlanarFace)
                            ' Angle between the two plan directions via atan2, with differences
                            ' above pi wrapped. For example, 170 and -170 degrees differ by 340,
                            ' which is taken as 20.
                            Dim faceAngle As Double = Math.Abs(Math.Atan2(BasisDirection.Y, BasisDirection.X) - Math.Atan2(planarFace.Normal.Y, planarFace.Normal.X))
                            If faceAngle > Math.PI Then faceAngle = Math.Abs(faceAngle - (2 * Math.PI))
                            ' Faces whose normal has no X or Y part, such as tops and bottoms, are
                            ' excluded.
                            If faceAngle < faceAngleMax And (planarFace.Normal.X <> 0 Or planarFace.Normal.Y <> 0) And planarFace.Origin.Z <> -1 Then
                                NearestFace = planarFace
                                faceAngleMax = faceAngle
                            End If
                        End If
                    Next
                Next
                ' Face normal turned a quarter-turn clockwise in plan; for example, normal (0,1,0)
                ' gives (1,0,0).
                Dim BasisHand As XYZ = New XYZ(NearestFace.Normal.Y, -NearestFace.Normal.X, NearestFace.Normal.Z)

                Try 'copy the elements and force the height parameter so that the elements fit in the opening
                    ' Height and Width are read from the linked source instance through
                    ' GeneralTools. A value below 0.25 in Revit's internal length unit, feet,
                    ' skips the copy via Exit Try.
                    Dim NewWindowHeight = SelectedGeneralTools.GetParameterValuebyName(element, "Height", MyDoc, "Either")
                    If NewWindowHeight < 1 / 4 Then Exit Try
                    Dim NewWindowWidth = SelectedGeneralTools.GetParameterValuebyName(element, "Width", MyDoc, "Either")
                    If NewWindowWidth < 1 / 4 Then Exit Try
                    If ForceUpDn = True Then
                        ' Panel start points are bounding-box centers, so the insertion point is
                        ' lowered by half the height; for example, a hit at Z 12 with height 6
                        ' inserts at Z 9.
                        FoundLocationXYZ = New XYZ(FoundLocationXYZ.X, FoundLocationXYZ.Y, (FoundLocationXYZ.Z - (NewWindowHeight / 2)))
                    End If
                    ' Hosted on the nearest wall at the ray hit point, using the type chosen in
                    ' the combo box.
                    Dim copiedElement As FamilyInstance = MyDoc.Create.NewFamilyInstance(FoundLocationXYZ, WinSym, closestElement, Autodesk.Revit.DB.Structure.StructuralType.NonStructural)
                    Dim newWindow As Element = MyDoc.GetElement(copiedElement.Id)
                    'set new window height and width parameters
                    SelectedGeneralTools.WriteElementParameters(newWindow, "Instance", True, "Height", NewWindowHeight, MyTrans, MyDoc)
                    SelectedGeneralTools.WriteElementParameters(newWindow, "Instance", True, "Width", NewWindowWidth, MyTrans, MyDoc)
                    'set Z location
                    Try
                        Dim InterationCount As Integer = 0
                        Dim ZMove As Double
                        ' Moves the copy toward the target Z up to five times and stops once it is
                        ' within 0.0001. For example, target 9 with the copy at 8.5 moves it by
                        ' 0.5; a second pass runs only if the position still differs.
                        Do
                            Dim WinPoint As LocationPoint = TryCast(copiedElement.Location, LocationPoint)
                            ZMove = FoundLocationXYZ.Z - WinPoint.Point.Z
                            Dim NewMove As New XYZ(0, 0, ZMove)
                            ElementTransformUtils.MoveElement(MyDoc, copiedElement.Id, NewMove)
                            InterationCount = InterationCount + 1
                            WinPoint = TryCast(copiedElement.Location, LocationPoint)
                            ZMove = FoundLocationXYZ.Z - WinPoint.Point.Z
                        Loop While InterationCount < 5 And Math.Abs(ZMove) > 0.0001
                    Catch ex As Exception
                        'no new height parameter
                    End Try
                Catch ex As Exception
                    ' A failure on one element is reported and the loop continues with the next.
                    MsgBox(ex.Message)
                End Try
            End If
            ProgressBar1.Value = ProgressBar1.Value + 1
            Me.Refresh()
        Next
        ' Every copy placed in the loop is committed in one transaction.
        MyTrans.Commit()
        Me.Close()
        MsgBox("Done copying elements.  Verify new element locations in a Floor plan View." & vbCrLf & vbCrLf & _
               "Used 3D view named '" & my3Dview.Name & "' for raytracing.", , "Window copy")
    End Sub

    ''' <summary>
    ''' Returns the centroid of the first triangle of the face mesh, not the face center; for
    ''' example, vertices (0,0,0), (3,0,0) and (0,3,0) give (1,1,0).
    ''' </summary>
    Private Function GetPointOnFace(ByVal face As PlanarFace) As XYZ
        ' For simplicity, we assume the element is a face, but triangulation 
        ' could be obtained for other elements as well.
        ' Get the mesh of the given face
        Dim myPoint As New XYZ(0, 0, 0)
        Dim aMesh As Mesh = face.Triangulate()
        ' Exit For ends after one triangle; a mesh with no triangles leaves the result at the
        ' origin.
        For t As Integer = 0 To aMesh.NumTriangles - 1
            ' Get one triangle of the mesh
            Dim aTriangle As MeshTriangle = aMesh.Triangle(t)

            ' Get all the vertices from the triangle (Anti-Clockwise); find the center if exists
            myPoint = myPoint + aTriangle.Vertex(0)
            myPoint = myPoint + aTriangle.Vertex(1)
            myPoint = myPoint + aTriangle.Vertex(2)
            myPoint = myPoint * (1 / 3)
            Exit For
        Next
        Return myPoint
    End Function

    ''' <summary>
    ''' Closes without starting a transaction, so the model is not changed.
    ''' </summary>
    Private Sub CancelButton_Click(sender As System.Object, e As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    Private Sub exampeFaceHost()
    End Sub

    ''' <summary>
    ''' Places a new instance of each selected family instance's own type on the face of the closest
    ''' wall in the chosen document. The wall face hosts it directly when the chosen document is the
    ''' active one, and a temporary reference plane hosts it otherwise.
    ''' </summary>
    Private Sub HostClosestWall()
        'find link model
        If DocumentListBox.SelectedItem Is Nothing = True Then
            MsgBox("Please select a document first.")
            Exit Sub
        End If
        Dim DocName As String = DocumentListBox.SelectedItem
        Dim SelectedDoc As Document = Nothing
        Dim my3Dview As View3D = Nothing
        For Each doc As Document In docs
            If Path.GetFileName(doc.PathName) = DocName Then
                SelectedDoc = doc
                Dim elements As Collections.Generic.ICollection(Of Element)
                Dim AllElements As New FilteredElementCollector(doc)
                Dim viewCatFilter As New Autodesk.Revit.DB.ElementCategoryFilter(BuiltInCategory.OST_Views)
                elements = AllElements.WherePasses(viewCatFilter).ToElements()
                For Each el As Element In elements
                    If TypeOf (el) Is View3D Then
                        Dim testview = TryCast(el, View3D)
                        If testview.IsTemplate = False Then
                            my3Dview = TryCast(el, View3D)
                            If InStr(my3Dview.Name, "{3D") <> 0 Then Exit For
                        End If
                    End If
                Next
                If my3Dview Is Nothing = True Then
                    MsgBox("Unable to find a 3D view in the file " & doc.PathName & ".  Create a default 3D view with '{3D' in the name with all elements visible and try again.", , "Default 3D view missing")
                    Me.Close()
                    Exit Sub
                End If
                If InStr(my3Dview.Name, "{3D") < 1 Then
                    MsgBox("Unable to find a default 3D view with '{3D' in the name in the file " & doc.PathName & ".  Attempting to use view named '" & my3Dview.Name & "'.  If this tool doesn't work as expected, create a new default 3D view with all elements visible.", , "Default 3D view missing")
                Else
                    Exit For
                End If
                Exit For
            End If
        Next

        Dim MyTrans As New Transaction(MyDoc, "Host to Closest")
        MyTrans.Start()
        Dim BasisUp As XYZ = XYZ.BasisZ
        Dim BasisDn As XYZ = -XYZ.BasisZ
        Dim BasisDirection As XYZ = BasisDn
        For Each element As Element In SelectedElements
            Dim point As LocationPoint = TryCast(element.Location, LocationPoint)
            If point Is Nothing Then Continue For
            Dim StartLocation As New XYZ(point.Point.X, point.Point.Y, point.Point.Z)

            'update starting location by adding selected element's offset from Pin location and orientation of family
            Dim HandOrientation As New XYZ
            Dim TestFamily = TryCast(element, FamilyInstance)
            If TestFamily Is Nothing = True Then Continue For 'only works on family instances
            HandOrientation = TestFamily.HandOrientation
            Dim Up As XYZ = (New XYZ(-HandOrientation.Y, HandOrientation.X, HandOrientation.Z))
            BasisDirection = Up

            Dim LinkTransform As XYZ = GetLinkTransformXYZ(SelectedDoc)
            ' Host point into the chosen document's coordinates, as in MoveDirection.
            StartLocation = New XYZ(StartLocation.X - LinkTransform.X, StartLocation.Y - LinkTransform.Y, StartLocation.Z - LinkTransform.Z)
            Dim FoundReferenceWithContextList As IList
            Try
                FoundReferenceWithContextList = SelectedDoc.FindReferencesWithContextByDirection(StartLocation, BasisDirection, my3Dview) 'up direction
            Catch ex As Exception
                MsgBox("There was an error accessing a valid 3D view.  If you continue to receive this error, contact support@addins.example." & vbCrLf & "Error: " & ex.Message, , "Raytrace Move")
                MyTrans.RollBack()
                Exit Sub
            End Try
            Dim Dn As XYZ = (New XYZ(-BasisDirection.X, -BasisDirection.Y, BasisDirection.Z))
            BasisDirection = Dn  'down direction
            Try
                Dim FoundReferenceWithContextList2 As IList = SelectedDoc.FindReferencesWithContextByDirection(StartLocation, BasisDirection, my3Dview)
                For Each FoundItem In FoundReferenceWithContextList2
                    FoundReferenceWithContextList.Add(FoundItem)
                Next
            Catch ex As Exception
                MsgBox("There was an error accessing a valid 3D view.  If you continue to receive this error, contact support@addins.example." & vbCrLf & "Error: " & ex.Message, , "Raytrace Move")
                MyTrans.RollBack()
                Exit Sub
            End Try
            If FoundReferenceWithContextList.Count > 0 Then 'group is hosted on the Closest Wall
                Dim ReferenceWithContext As ReferenceWithContext = TryCast(FoundReferenceWithContextList(0), ReferenceWithContext)
                Dim FoundReference As Reference = ReferenceWithContext.GetReference
                Dim closestDistance As Double = 0
                Dim iClosest As Integer = 0
                Dim closestElement As Element = Nothing
                Dim FoundLocationXYZ As XYZ = Nothing
                For i = 0 To FoundReferenceWithContextList.Count - 1
                    Dim TestReferenceWithContext As ReferenceWithContext = TryCast(FoundReferenceWithContextList(i), ReferenceWithContext)
                    Dim testreference As Reference = TestReferenceWithContext.GetReference
                    Dim testelement As Element = SelectedDoc.GetElement(testreference.ElementId)
                    If testelement.Category.Id.IntegerValue <> BuiltInCategory.OST_Walls Then Continue For
                    Dim TestLocationXYZ As XYZ = testreference.GlobalPoint
                    Dim Distance As Double = Math.Sqrt(((StartLocation.X - TestLocationXYZ.X) * (StartLocation.X - TestLocationXYZ.X)) + ((StartLocation.Y - TestLocationXYZ.Y) * (StartLocation.Y - TestLocationXYZ.Y)))
                    ' The same nearest-wall rule as in MoveClosestWall.
                    If closestDistance = 0 Or (Distance > 0.01 And Distance < closestDistance) Then
                        ReferenceWithContext = TryCast(FoundReferenceWithContextList(i), ReferenceWithContext)
                        FoundReference = ReferenceWithContext.GetReference
                        closestElement = SelectedDoc.GetElement(FoundReference.ElementId)
                        FoundLocationXYZ = FoundReference.GlobalPoint
                        closestDistance = Distance
                    End If
                Next
                If closestElement Is Nothing Then Continue For 'no wall found for this element
                Dim FoundFamilyInstance As FamilyInstance = TryCast(SelectedDoc.GetElement(FoundReference), FamilyInstance)
                Dim LocationMoveDistance As XYZ = New XYZ((FoundLocationXYZ.X - StartLocation.X) _
                                        , (FoundLocationXYZ.Y - StartLocation.Y) _
                                        , 0)
                Dim NearestFace As PlanarFace = Nothing 'wall side face pointing toward the direction
                Dim MyGeometryOptions As New Options
                MyGeometryOptions = SelectedDoc.Application.Create.NewGeometryOptions
                MyGeometryOptions.ComputeReferences = True
                Dim MyGeometry As GeometryElement = closestElement.get_Geometry(MyGeometryOptions)
                ' A wall without geometry is reported, and nothing is placed for this element.
                If MyGeometry Is Nothing = True Then
                    MsgBox("Unable to find geometry to analyze for current element:" & element.Name, , "Geometry Missing")
                Else
                    For Each geomObject As GeometryObject In MyGeometry
                        Dim solid As Solid = TryCast(geomObject, Solid)
                        If solid Is Nothing Then Continue For
                        Dim faceAngleMax As Double = 10
                        For Each face As Face In solid.Faces
                            If TypeOf (face) Is PlanarFace Then
                                Dim planarFace As PlanarFace = TryCast(face, PlanarFace)
                                Dim faceAngle As Double = Math.Abs(Math.Atan2(BasisDirection.Y, BasisDirection.X) - Math.Atan2(planarFace.Normal.Y, planarFace.Normal.X))
                                If faceAngle > Math.PI Then faceAngle = Math.Abs(faceAngle - (2 * Math.PI))
                                If faceAngle < faceAngleMax And (planarFace.Normal.X <> 0 Or planarFace.Normal.Y <> 0) And planarFace.Origin.Z <> -1 Then
                                    NearestFace = planarFace
                                    faceAngleMax = faceAngle
                                End If
                            End If
                        Next
                    Next
                    ' Face normal turned a quarter-turn counterclockwise in plan, the opposite
                    ' turn from HostWindowClosestWall; for example, normal (0,1,0) gives (-1,0,0).
                    Dim BasisHand As XYZ = New XYZ(-NearestFace.Normal.Y, NearestFace.Normal.X, NearestFace.Normal.Z)

                    Try
                        ' The same path means the wall lives in the active document, so its face
                        ' reference can host the instance directly.
                        If MyDoc.PathName = SelectedDoc.PathName Then
                            'normal mode
                            Dim copiedElement As Element = MyDoc.Create.NewFamilyInstance(FoundReference, FoundLocationXYZ, BasisHand, TestFamily.Symbol)
                        Else
                            'external link mode, need reference to non-local element
                            Dim ReferencePlanePt1 As XYZ = FoundLocationXYZ + BasisHand
                            ' Passed as the cut vector, so the temporary plane holds the line
                            ' along BasisHand through the hit point and stands vertical.
                            Dim ReferencePlanePt2 As XYZ = BasisUp
                            Dim MyRefPlane As ReferencePlane = MyDoc.Create.NewReferencePlane(FoundLocationXYZ, ReferencePlanePt1, ReferencePlanePt2, MyDoc.ActiveView)
                            Dim copiedElement As Element = MyDoc.Create.NewFamilyInstance(MyRefPlane.Reference, FoundLocationXYZ, BasisHand, TestFamily.Symbol)
                            ' The plane serves only as the host reference during creation and is
                            ' deleted right after.
                            MyDoc.Delete(MyRefPlane.Id)
                        End If
                    Catch ex As Exception
                        ' Errors are reported per element, and the loop moves on.
                        MsgBox(ex.Message)
                    End Try
                End If
            End If
        Next
        MyTrans.Commit()
        Me.Close()
        MsgBox("Done creating elements.  Verify new element locations in a Floor plan View." & vbCrLf & vbCrLf & _
               "Used 3D view named '" & my3Dview.Name & "' for raytracing.", , "Raytrace Move")
    End Sub

    ''' <summary>
    ''' Finds the placed link instance in the active document whose link file path is part of the
    ''' given document's path and returns that instance's origin. It returns (0,0,0) when no
    ''' instance matches, which leaves the callers' points unchanged.
    ''' </summary>
    Private Function GetLinkTransformXYZ(ByVal MyLink As Document) As XYZ
        'Get the link's origin offset based on placement location.  Assumes that URS and ISO locations are the same.
        Dim LinkTransform As New XYZ(0, 0, 0)
        Dim AllElements As New FilteredElementCollector(MyDoc)
        Dim CatFilter As New Autodesk.Revit.DB.ElementCategoryFilter(BuiltInCategory.OST_RvtLinks)
        Dim elements As Collections.Generic.ICollection(Of Element) = AllElements.WherePasses(CatFilter).ToElements()
        For Each link In elements
            Dim thelink As Instance = TryCast(link, Instance)
            If thelink Is Nothing = False Then
                Dim LinkType As Element = MyDoc.GetElement(thelink.GetTypeId())
                Dim LinkPath As String = ""
                ' All external file references of the active document are scanned to find this
                ' instance's type, whose absolute path identifies the linked file.
                Dim allLinkRefs As Collections.Generic.ICollection(Of ElementId) = ExternalFileUtils.GetAllExternalFileReferences(MyDoc)
                For Each elId As ElementId In allLinkRefs
                    If elId = LinkType.Id Then
                        Dim el As Element = MyDoc.GetElement(elId)
                        Dim erf As ExternalFileReference = ExternalFileUtils.GetExternalFileReference(MyDoc, elId)
                        Dim rvtRefType As ExternalFileReferenceType = erf.ExternalFileReferenceType
                        Dim mp As ModelPath = erf.GetAbsolutePath()
                        Dim sPath As String = ModelPathUtils.ConvertModelPathToUserVisiblePath(mp)
                        LinkPath = sPath
                    End If
                Next
                ' A substring test on the path; the first matching instance wins, so a file linked
                ' more than once uses its first instance's placement.
                If MyLink.PathName.Contains(LinkPath) = True Then
                    Dim LinkPoint As Transform = thelink.GetTransform
                    ' Only the origin is kept; any rotation in the transform is dropped.
                    LinkTransform = New XYZ(LinkPoint.Origin.X, LinkPoint.Origin.Y, LinkPoint.Origin.Z)
                    Exit For
                End If
            End If
        Next
        Return LinkTransform
    End Function
End Class
