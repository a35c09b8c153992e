Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

''' <summary>
''' Tags picked elements at offsets worked out from each element's size, rotation and the view
''' scale. Family loading and every tag it places share one transaction, which is committed even
''' when picking ends by cancel or error. The only exit that discards changes is the disabled-mode
''' exit.
''' </summary>
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)> _
Public Class MultiTag
    Implements IExternalCommand

    <DllImport("user32", EntryPoint:="SetForegroundWindow", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> Public Shared Function SetForegroundWindow(ByVal hWnd As Long) As Long
    End Function

    ' MAIN EXTERNAL COMMAND FUNCTION
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        ' ==================================================== Script Specific =============================================================

        Dim uiApp As Autodesk.Revit.UI.UIApplication = revit.Application
        Dim uidoc As Autodesk.Revit.UI.UIDocument = revit.Application.ActiveUIDocument
        Dim doc As Document = uiApp.ActiveUIDocument.Document
        ' A single transaction covers the tag family loading and all tags created in the pick
        ' loop, so one undo removes everything this run added.
        Dim myTrans As Autodesk.Revit.DB.Transaction = New Autodesk.Revit.DB.Transaction(doc, "Load Tag Family")
        Dim activeView As Autodesk.Revit.DB.View = uidoc.Document.ActiveView

        Try
            myTrans.Start()

            ' This class filter is reused by both tag-type collectors below, so they return only
            ' family types and not placed tags.
            Dim filter As New ElementClassFilter(GetType(FamilySymbol))
            Dim fi As Integer
            fi = activeView.Scale
            ' The view scale is divided by 96 to give the factor that picks the scale adjustment
            ' further down. For example, scale 96 gives 1.0, 48 gives 0.5 and 192 gives 2.0.
            Dim scaleFactor As Double = fi / 96.0

            Dim lightname, switchname As String

            ' These two family names are compared against loaded tag families and also name the
            ' files written when those families are missing.
            lightname = "Lighting Fixture Tag Circuit and Switch"
            switchname = "Lighting Fixture Tag Type Mark"

            ' When the user's domain name contains this text, the variant family names are used
            ' instead, both for the check and for the written file names.
            If Environment.UserDomainName.ToUpper.Contains("GARNETRA") Then
                lightname = "Lighting Fixture Tag Circuit and Switch (G)"
                switchname = "Lighting Fixture Tag Type Mark (G)"
            End If

            ' The caller's message text selects the mode. These two modes roll back and jump past
            ' the commit before anything is changed.
            If message = "MechHex" Or message = "MechKey" Then
                MsgBox("This button has been disabled")
                myTrans.RollBack()
                GoTo exitNext
            End If

            ' Only modes whose text contains "Light" make sure the two lighting tag families are
            ' loaded before picking starts.
            If InStr(message, "Light") <> 0 Then

                '------------------------------------------------------- Light tag check

                Dim collector1 As FilteredElementCollector = New FilteredElementCollector(doc)
                Dim elements1 As ICollection(Of Autodesk.Revit.DB.Element)
                collector1.OfCategory(CType(-2005008, BuiltInCategory))
                ' Every loaded type of that tag category is scanned. tag1 or tag2 becomes 1 once
                ' any type of the matching family is seen, however many types that family has.
                elements1 = collector1.WherePasses(filter).ToElements()
                Dim sum1 As Integer = 0
                Dim tagwrong As Integer = 0
                Dim tag1 As Integer = 0
                Dim tag2 As Integer = 0
                For Each e4 As Autodesk.Revit.DB.Element In elements1

                    Try
                        Dim symbol As FamilySymbol = TryCast(e4, FamilySymbol)
                        Dim tagNameA As String = symbol.Family.Name
                        If tagNameA = lightname Then
                            tag1 = 1
                        ElseIf tagNameA = switchname Then
                            tag2 = 1
                        End If
                    Catch exp As Exception
                        MsgBox("Error 2:  " & exp.Message.ToString())
                    End Try
                Next

                sum1 = tagwrong + tag1 + tag2
                ' sum1 reaches 2 only when both families were found, because tagwrong never
                ' changes. If either is missing, both files are written and loaded again.
                If sum1 <> 2 Then
                    'it will search based on whether two tags are included.
                    Dim mypath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                    ' The families are written from embedded resources into a folder under My
                    ' Documents. CreateDirectory does nothing if the folder already exists.
                    Dim myrevitfiledir As String = mypath & "\" & "RFTools Files\"
                    My.Computer.FileSystem.CreateDirectory(myrevitfiledir)
                    Dim tagfile As String = myrevitfiledir & lightname & ".rfa"
                    File.WriteAllBytes(tagfile, My.Resources.Lighting_Fixture_Tag_Circuit_and_Switch__G_)
                    ' Dir returns an empty string when the file is not there, so loading is
                    ' attempted only for a file that exists.
                    If Dir(tagfile) <> "" Then
                        doc.LoadFamily(tagfile)
                    End If
                    tagfile = myrevitfiledir & switchname & ".rfa"
                    File.WriteAllBytes(tagfile, My.Resources.Lighting_Fixture_Tag_Type_Mark__G_)
                    If Dir(tagfile) <> "" Then
                        doc.LoadFamily(tagfile)
                    Else
                        MsgBox("Cannot find tag at location: " & tagfile)
                    End If
                End If
            End If

            ' userInput records whether this command does the picking. A selection that exists at
            ' start is tagged once and the loop ends. Otherwise each pass clears the previous
            ' pick, asks for one element, tags it and repeats until picking is cancelled.
            Dim userInput As Boolean = False
            Dim pickedRef As Reference = Nothing
            While True
                If userInput = True Then uidoc.Selection.Elements.Clear()

                pickedRef = Nothing
                If uidoc.Selection.Elements.Size = 0 Then
                    userInput = True
                    Try
                        ' PickObject throws when the user cancels. The catch jumps straight to the
                        ' commit, so tags already placed are kept.
                        pickedRef = uidoc.Selection.PickObject(ObjectType.Element, "Select Element")
                        uidoc.Selection.Elements.Add(doc.GetElement(pickedRef.ElementId))
                    Catch ex As Exception
                        GoTo exitfromtag
                    End Try
                End If

                For Each e1 As Autodesk.Revit.DB.Element In uidoc.Selection.Elements

                    Dim locpoint As LocationPoint
                    Dim loccurve As LocationCurve
                    Dim selectloc As XYZ = Nothing
                    ' Point-based elements are tagged from their point. Curve-based elements are
                    ' tagged from the midpoint of their two endpoints, so (0,0,0) and (4,2,0) give
                    ' (2,1,0). Elements with neither kind of location are skipped.
                    locpoint = TryCast(e1.Location, LocationPoint)
                    If locpoint IsNot Nothing Then
                        selectloc = New XYZ(locpoint.Point.X, locpoint.Point.Y, locpoint.Point.Z)
                    End If
                    loccurve = TryCast(e1.Location, LocationCurve)
                    If loccurve IsNot Nothing Then
                        Dim curvestart As XYZ = New XYZ(loccurve.Curve.EndPoint(0).X, loccurve.Curve.EndPoint(0).Y, loccurve.Curve.EndPoint(0).Z)
                        Dim curveend As XYZ = New XYZ(loccurve.Curve.EndPoint(1).X, loccurve.Curve.EndPoint(1).Y, loccurve.Curve.EndPoint(1).Z)
                        selectloc = New XYZ((curvestart.X + curveend.X) / 2.0, (curvestart.Y + curveend.Y) / 2.0, (curvestart.Z + curveend.Z) / 2.0)
                    End If

                    If selectloc Is Nothing Then GoTo nextmember

                    Dim collector As FilteredElementCollector = Nothing
                    ' The picked element's category id decides which tag category supplies
                    ' candidate types. Elements outside these three categories leave collector as
                    ' Nothing and are skipped.
                    If e1.Category.Id.IntegerValue = -2001140 Then
                        collector = New FilteredElementCollector(doc)
                        collector.OfCategory(CType(-2005009, BuiltInCategory))
                    ElseIf e1.Category.Id.IntegerValue = -2001060 Then
                        collector = New FilteredElementCollector(doc)
                        collector.OfCategory(CType(-2005004, BuiltInCategory))
                    ElseIf e1.Category.Id.IntegerValue = -2001120 Then
                        collector = New FilteredElementCollector(doc)
                        collector.OfCategory(CType(-2005008, BuiltInCategory))
                    End If

                    If collector Is Nothing Then GoTo nextmember
                    Dim elements2 As ICollection(Of Autodesk.Revit.DB.Element) = collector.WherePasses(filter).ToElements()
                    For Each e3 As Autodesk.Revit.DB.Element In elements2

                        Try
                            Dim symbol As FamilySymbol = TryCast(e3, FamilySymbol)
                            Dim tagName As String = symbol.Family.Name

                            ' A candidate type is placed only when its family fits the mode.
                            ' "LightTypeSwitch" places both lighting tags, while "LightType"
                            ' places only the switchname tag.
                            If (message = "MechHex" And tagName = "MEP Scheduler Hex Tag (QUARARO)") Or
                               (message = "MechKey" And tagName = "MEP Scheduler Key Tag (QUARARO)") Or
                               (message = "MechKey" And tagName = "MEP Scheduler Hex & Key Tag (QUARARO)") Or
                               (message = "LightTypeSwitch" And tagName = switchname) Or
                               (message = "LightTypeSwitch" And tagName = lightname) Or
                               (message = "LightType" And tagName = switchname) Then

                                ' from here - if tag exist, move to next element
                                Dim returnedResult As Boolean = CheckForSpecificTag(doc, e1, tagName)

                                ' A tag is not added when the element already carries a tag of
                                ' this family in the active view. Running the command again
                                ' therefore does not duplicate tags.
                                If returnedResult = True Then GoTo nextloop

                                ' firstDirection becomes 0 when length and width are swapped, and
                                ' secondDirection becomes 1 when the facing vector is vertical.
                                ' nLampCont turns from -1 to 1 when Atan and Atan2 disagree, and
                                ' dnumLamps is 1 only for types with a radius parameter.
                                Dim nLampCont As Double
                                Dim dnumLamps, firstDirection As Integer
                                Dim RoundOffset As Double
                                Dim secondDirection As Integer
                                Dim dLength As Double = 0.0
                                Dim dRadius As Double
                                Dim dWidth As Double = 0.0
                                dRadius = 0.0
                                firstDirection = 1
                                dnumLamps = 0
                                secondDirection = 0
                                Dim dAngle As Double = 0.0
                                Dim nLampBase, nDistCont As Double
                                Dim rot1 As Double = 0.0
                                nLampCont = -1.0
                                Dim HandOrientX, HandOrientZ, dLampPos As Double
                                Dim originPoint As XYZ
                                Dim dBasePointX, dBasePointY As Double

                                If (InStr(message, "Light") <> 0) Then

                                    Dim FamInstance As FamilyInstance = TryCast(e1, FamilyInstance)
                                    Dim hasLenWid As Boolean
                                    Dim faceOrient, handOrient2 As XYZ
                                    ' Get length & width parameters from family type and from instance
                                    For Each p6 As Autodesk.Revit.DB.Parameter In FamInstance.Symbol.Parameters
                                        ' Type parameters must be named exactly Length or Width.
                                        ' Any name containing "radius" marks a round fixture.
                                        If p6.Definition.Name = "Length" Then
                                            dLength = p6.AsDouble()
                                        ElseIf p6.Definition.Name = "Width" Then
                                            dWidth = p6.AsDouble()
                                        ElseIf InStr(LCase(p6.Definition.Name), "radius") <> 0 Then
                                            dRadius = p6.AsDouble()
                                            dnumLamps = 1
                                        End If
                                    Next

                                    hasLenWid = False
                                    ' Instance parameters are read only when the type gave no size
                                    ' at all. hasLenWid is true only when the instance supplied a
                                    ' length or width.
                                    If dLength = 0 And dWidth = 0 And dRadius = 0 Then
                                        For Each p7 As Autodesk.Revit.DB.Parameter In e1.Parameters
                                            If UCase(p7.Definition.Name) = "LENGTH" Then
                                                dLength = p7.AsDouble()
                                                hasLenWid = True
                                            End If

                                            If UCase(p7.Definition.Name) = "WIDTH" Then
                                                dWidth = p7.AsDouble()
                                                hasLenWid = True
                                            End If

                                        Next
                                    End If

                                    If (dLength = 0 And dRadius <> 0) Then
                                        ' A round fixture uses its diameter less 0.1 for both
                                        ' sizes, so a radius of 1 gives 1.9.
                                        dLength = (dRadius * 2 - 0.1)
                                    End If

                                    If (dLength = 0) Then
                                        ' When no size was found anywhere, the length defaults to
                                        ' 2.
                                        dLength = 2
                                    End If

                                    If (dWidth = 0 And dRadius <> 0) Then
                                        dWidth = (dRadius * 2 - 0.1)
                                    End If
                                    ' The width defaults to 2 only when the instance supplied
                                    ' nothing. A zero width taken from the instance stays zero.
                                    If (dWidth = 0 And hasLenWid = False) Then
                                        dWidth = 2
                                    End If

                                    'Get facing and hand orientation vectors from instance
                                    faceOrient = New XYZ
                                    ' The facing and hand vectors give the fixture's rotation in
                                    ' plan, which turns the tag offsets below.
                                    faceOrient = FamInstance.FacingOrientation
                                    handOrient2 = New XYZ
                                    handOrient2 = FamInstance.HandOrientation

                                    'Adjust hand angle and length/width if nec.
                                    If (Math.Abs(faceOrient.X) < 0.0001 And Math.Abs(faceOrient.Y) < 0.0001) Then
                                        ' A facing vector with no plan component, such as one
                                        ' pointing straight up or down, gives no usable angle. The
                                        ' hand vector is then turned a quarter turn, (x,y,z) to
                                        ' (y,-x,z), and the facing vector is turned once more from
                                        ' it. For example, hand (1,0,0) becomes (0,-1,0) and
                                        ' facing becomes (-1,0,0).
                                        handOrient2 = New XYZ(handOrient2.Y, -1 * handOrient2.X, handOrient2.Z)
                                        faceOrient = New XYZ(handOrient2.Y, -1 * handOrient2.X, handOrient2.Z)
                                        secondDirection = 1
                                    End If

                                    'find the angle the handOrient2 is.
                                    rot1 = Math.Atan2(handOrient2.Y, handOrient2.X)
                                    ' Atan only covers -90° to 90°, while Atan2 covers the full
                                    ' circle, so the two differ when the hand vector points toward
                                    ' negative X. For example, hand (-1,0) gives rot1 = π and
                                    ' dAngle = 0, which sets nLampCont to 1.
                                    dAngle = Math.Atan(handOrient2.Y / handOrient2.X)

                                    If Math.Abs(rot1 - dAngle) > 0.01 Then
                                        nLampCont = 1
                                    End If

                                    ' The angle is folded by quarter turns into -45° to 45°, so
                                    ' 60° becomes -30°. Offsets are then applied relative to the
                                    ' nearest axis, and the length and width swaps below cover the
                                    ' lost quarter turn.
                                    If dAngle > 0.25 * Math.PI Then
                                        dAngle = dAngle - 0.5 * Math.PI
                                    ElseIf dAngle < -0.25 * Math.PI Then
                                        dAngle = dAngle + 0.5 * Math.PI
                                    End If

                                    ' Type sizes are swapped when the facing vector lies mostly
                                    ' along X (|X| > √2/2 ≈ 0.707). Instance sizes are swapped in
                                    ' the opposite case.
                                    If hasLenWid = False And Math.Abs(faceOrient.X) > Math.Sqrt(2) / 2.0 Then
                                        Dim tempD As Double = dWidth
                                        dWidth = dLength
                                        dLength = tempD
                                        firstDirection = 0
                                    End If

                                    If hasLenWid = True And Math.Abs(faceOrient.X) < Math.Sqrt(2) / 2.0 Then
                                        Dim tempD2 As Double = dWidth
                                        dWidth = dLength
                                        dLength = tempD2
                                        firstDirection = 0
                                    End If
                                End If

                                originPoint = New XYZ
                                ' originPoint keeps the element's own location, so every tag type
                                ' placed for this element starts from the same point; it is
                                ' restored after each tag.
                                originPoint = selectloc

                                dLampPos = 0.666
                                If (firstDirection = 1) Then
                                    RoundOffset = 0
                                Else
                                    ' RoundOffset is 1 only when the sizes were swapped, which
                                    ' lets the rotation correction act on the Y offset.
                                    RoundOffset = 1
                                End If

                                nDistCont = 0.0
                                nLampBase = 1.0
                                ' Round, unswapped or square fixtures use the distance constants
                                ' (nDistCont 1). Other fixtures use the small base adjustment
                                ' instead (nLampBase 0.1 weight).
                                If (dnumLamps = 1 Or firstDirection = 1 Or dWidth = dLength) Then
                                    nDistCont = 1
                                    nLampBase = 0.0
                                End If

                                ' The scale adjustment is zero at scale 96 and at scales strictly
                                ' between 48 and 144. At scale 48 or finer it is 0.5 on X and
                                ' -0.25 on Z. At 144 or coarser it grows with the scale, so scale
                                ' 192 gives -2 on X and 1 on Z.
                                If (scaleFactor = 1.0) Then
                                    HandOrientX = 0
                                    HandOrientZ = 0
                                ElseIf (scaleFactor <= 0.5) Then
                                    HandOrientX = 1.0 / 2.0
                                    HandOrientZ = -1.0 / 2.0 / 2.0
                                ElseIf (scaleFactor >= 1.5) Then
                                    HandOrientX = -scaleFactor
                                    HandOrientZ = 1.0 / 2.0 * scaleFactor
                                Else
                                    HandOrientX = 0.0
                                    HandOrientZ = 0.0
                                End If

                                If (tagName = "MEP Scheduler Hex & Key Tag (QUARARO)") Then
                                    selectloc = New XYZ(selectloc.X - 3.0, selectloc.Y + 3.0, selectloc.Z)

                                ElseIf (tagName = switchname) Then

                                    ' Worked example: a 4 × 2 type facing (0,-1,0), hand (1,0,0),
                                    ' at scale 96 gives dBasePointX = 0.4 - 1.75 - 1 = -2.35 and
                                    ' dBasePointY = 0.05 - 1.15 + 2 + 0.9 × 0.666 ≈ 1.50.
                                    dBasePointX = 0.4 + (-nDistCont * 1.75 + dnumLamps * 1.0 / 4.0) - dWidth / 2.0 - (firstDirection * secondDirection) * nLampCont * (5.0 / 12.0 + dWidth / 2.0) + 0.1 * nLampBase + nDistCont * HandOrientX
                                    ' The switch tag is held at least 0.5 to the left of and 0.5
                                    ' above the point, measured in the fixture's rotated frame.
                                    If (dBasePointX > -0.5) Then
                                        dBasePointX = -0.5
                                    End If

                                    dBasePointY = 1.0 / 20.0 - nDistCont * 1.15 + dLength / 2.0 + (0.9 + dnumLamps) * dLampPos - RoundOffset * secondDirection * nLampCont * (5.0 / 12.0 + dLength / 2.0) + HandOrientZ * nLampBase

                                    If (dBasePointY < 1.0 / 2.0) Then
                                        dBasePointY = 1.0 / 2.0
                                    End If

                                    ' The offset is rotated by dAngle with the standard 2D
                                    ' rotation, so with dAngle = 0 the tag lands at X - 2.35, Y +
                                    ' 1.50.
                                    selectloc = New XYZ(selectloc.X + (dBasePointX * Math.Cos(dAngle) - dBasePointY * Math.Sin(dAngle)), selectloc.Y + (dBasePointY * Math.Cos(dAngle) + dBasePointX * Math.Sin(dAngle)), selectloc.Z)

                                ElseIf (tagName = lightname) Then

                                    ' For the same 4 × 2 fixture, the light tag gets X = -0.2 +
                                    ' 1.5 + 1 = 2.3 and Y = 1.1 - 2 - 0.666 ≈ -1.57, placing it
                                    ' below and to the right.
                                    dBasePointX = -0.2 - (-nDistCont * 1.5) + dWidth / 2.0 - (firstDirection * secondDirection) * nLampCont * (5.0 / 12.0 + dWidth / 2.0) - 0.1 * nLampBase
                                    ' The light tag is held at least 0.5 to the right of and 0.5
                                    ' below the point, mirroring the switch tag's limits.
                                    If (dBasePointX < 1.0 / 2.0) Then
                                        dBasePointX = 1.0 / 2.0
                                    End If
                                    dBasePointY = nDistCont * 1.1 - dLength / 2.0 - (1 + dnumLamps) * dLampPos - RoundOffset * secondDirection * nLampCont * (5.0 / 12.0 + dLength / 2.0)
                                    If (dBasePointY > -1.0 / 2.0) Then
                                        dBasePointY = -1.0 / 2.0
                                    End If

                                    selectloc = New XYZ(selectloc.X + (dBasePointX * Math.Cos(dAngle) - dBasePointY * Math.Sin(dAngle)), selectloc.Y + (dBasePointY * Math.Cos(dAngle) + dBasePointX * Math.Sin(dAngle)), selectloc.Z)

                                End If

                                Dim ActiveTag As Autodesk.Revit.DB.IndependentTag

                                ' The tag is created by category without a leader and kept
                                ' horizontal. ChangeTypeId then switches it to the matched tag
                                ' type.
                                Dim tagLoc As XYZ = selectloc
                                selectloc = originPoint
                                ActiveTag = uidoc.Document.Create.NewTag(activeView, e1, False, TagMode.TM_ADDBY_CATEGORY, TagOrientation.Horizontal, tagLoc)
                                ActiveTag.ChangeTypeId(e3.Id)
                                ' The position is reset so the next matching tag type for this
                                ' element is offset from the element again and not from this tag.
                                selectloc = originPoint
                            End If

' This label sits inside the Try, so the skip above moves on to the next candidate type.
nextloop:
                        Catch exp As Exception
                            ' A failure on one candidate type is reported, and the loop carries on
                            ' with the rest.
                            MsgBox("Error 4:  " & exp.Message.ToString())
                        End Try
                    Next
nextmember:
                Next e1

                ' A selection that existed before the command ran is processed once, and then the
                ' loop ends.
                If userInput = False Then
                    Exit While
                End If

            End While
        Catch ex As Exception
            ' An error outside the inner loops still falls through to the commit, so tags placed
            ' before it are kept.
            MsgBox("Error 5:  " & ex.Message.ToString())
        End Try
exitfromtag:
        myTrans.Commit()
' Only the disabled modes reach here directly, after their rollback, so they skip the commit.
exitNext:
        Return Result.Succeeded
    End Function

    ''' <summary>
    ''' Scans only tags in the active view, in the two tag categories listed. It returns True when
    ''' one of them is attached to the element and its type belongs to the named family, so a tag in
    ''' another view does not prevent tagging in this one.
    ''' </summary>
    Private Function CheckForSpecificTag(MyDoc As Document, e As Element, TagName As String) As Boolean

        'e is the element being checked for a particular tag type.
        Dim ActiveView As Autodesk.Revit.DB.View = MyDoc.ActiveView
        Dim collector7 As FilteredElementCollector = New FilteredElementCollector(MyDoc, ActiveView.Id)

        Dim categoryfilterB As New ElementCategoryFilter(CType(-2005008, BuiltInCategory))
        Dim categoryfilterD As New ElementCategoryFilter(CType(-2005004, BuiltInCategory))
        Dim filterlistC = New LogicalOrFilter(categoryfilterB, categoryfilterD)

        Dim elements03 As ICollection(Of Autodesk.Revit.DB.Element)
        elements03 = collector7.WherePasses(filterlistC).ToElements()

        For Each e1 As Autodesk.Revit.DB.Element In elements03

            Dim tagObj As IndependentTag = TryCast(e1, IndependentTag)
            If tagObj Is Nothing Then
                ' Not what I'm looking for
            Else
                ' Only tags on elements of this document are matched, through the local element
                ' id.
                If tagObj.TaggedLocalElementId = e.Id Then

                    Dim symbol03 As FamilySymbol = TryCast(MyDoc.GetElement(tagObj.GetTypeId()), FamilySymbol)
                    Dim tagName4 As String = symbol03.Family.Name
                    If tagName4 = TagName Then
                        Return True
                    End If
                End If
            End If
        Next
        Return False
    End Function
End Class

''' <summary>
''' Sets circuit ratings and normalises spare and space load names for every circuit in the
''' document, all in one transaction.
''' </summary>
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)> _
Public Class CktNameAndRating
    Implements IExternalCommand

    <DllImport("user32", EntryPoint:="SetForegroundWindow", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> Public Shared Function SetForegroundWindow(ByVal hWnd As Long) As Long
    End Function

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim uiApp As Autodesk.Revit.UI.UIApplication = revit.Application
        Dim doc As Document = uiApp.ActiveUIDocument.Document

        Dim fec1 As New FilteredElementCollector(doc)
        ' All elements of this category are collected without a class filter, and each one is then
        ' cast to an electrical system.
        Dim elementList As ICollection(Of Element) = fec1.OfCategory(CType(-2008152, BuiltInCategory)).ToElements()
        Dim tempElementId As Element

        Dim myTrans As Autodesk.Revit.DB.Transaction = New Autodesk.Revit.DB.Transaction(doc, "Set Spare Name and Rating")
        myTrans.Start()

        ' Yes sets every spare power circuit's rating to 20, No changes only circuits whose
        ' rating rounds to 0 (on Yes these too), and Cancel rolls back.
        Dim answer As DialogResult = MessageBox.Show("Update ALL Spare ratings?" & vbCrLf & vbCrLf & " Press 'No' to update only unassigned breaker ratings", _
                                             "Assign Spare Ratings", _
                                             MessageBoxButtons.YesNoCancel, _
                                             MessageBoxIcon.Question, _
                                             MessageBoxDefaultButton.Button1)

        If answer = DialogResult.Cancel Then
            myTrans.RollBack()
            Return Result.Succeeded
        End If

        For Each tempElementId In elementList
            Dim ElecEquip As Autodesk.Revit.DB.Electrical.ElectricalSystem
            ElecEquip = TryCast(tempElementId, Autodesk.Revit.DB.Electrical.ElectricalSystem)

            ' The system type is compared by its enum name, so only power circuits are changed.
            If ElecEquip.SystemType.ToString = "PowerCircuit" Then
                Dim rating As Double = 0
                rating = ElecEquip.Rating
                Dim ElecName As String = ElecEquip.LoadName
                If answer = DialogResult.Yes AndAlso UCase(ElecName).TrimEnd("_"c) = "SPARE" Then
                    ElecEquip.Rating = 20
                ElseIf Math.Round(rating, 0) = 0 Then
                    ElecEquip.Rating = 20
                End If
                ' The rename runs in two steps, through "SPARE_" or "SPACE_", to the uppercase
                ' name. A load name of exactly "Spare" ends as "SPARE", while names that are
                ' neither of these values are left as they are.
                If ElecName = "Spare" Then
                    ElecEquip.LoadName = UCase("SPARE_")
                ElseIf ElecName = "Space" Then
                    ElecEquip.LoadName = "SPACE_"
                End If

                ' A circuit already named "SPARE_" or "SPACE_" is also brought to the final
                ' uppercase name.
                If ElecEquip.LoadName = "SPARE_" Then
                    ElecEquip.LoadName = UCase("SPARE")
                ElseIf ElecEquip.LoadName = "SPACE_" Then
                    ElecEquip.LoadName = "SPACE"
                End If
            End If 'end of circuit system check

        Next

        ' All circuit changes are committed together, and the completion message appears only
        ' after the commit.
        myTrans.Commit()

        MsgBox("Done setting circuit names and ratings.")

        Return Result.Succeeded
    End Function

End Class
