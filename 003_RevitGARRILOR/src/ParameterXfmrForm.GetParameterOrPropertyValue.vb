Imports System.ComponentModel
Imports System.IO

Imports Autodesk.Revit
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Analysis
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.ExternalService


Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resolves one requested field of a model element to text. The field name is lower-cased and
    ''' compared against a fixed set of special names and prefixes, and any other name goes to
    ''' GetParameterValuebyName with the same instance/type and apostrophe options. Prefixed names
    ''' ("room: ", "to room: ", "from room: ", "space: ") find a related Room or Space, strip the
    ''' prefix and call this method again on that element, so any special name also works one level
    ''' out. Some branches write class-level state as a side effect: TypeName and FamilyName for
    ''' type and family lookups, and ExportGeometryFile with GeometryExportList for edge export.
    ''' Branches that find nothing fall through to the empty string at the end rather than throwing.
    ''' </summary>
    Function GetParameterOrPropertyValue(ByVal currentElement As Autodesk.Revit.DB.Element, _
                                       ByVal ParameterName As String, _
                                       ByVal MyDoc As Document, _
                                       ByVal InstanceTypeEither As String, _
                                       ByVal AddApostropheToNumberStringStartingWithZero As Boolean) As String


        'This function returns the parameter value for an element for a given parameter name

        'First test to see if this is a reference to a named property such as "Type"
        Dim FamilyString As String = LabelUtils.GetLabelFor(CType(-1001336, BuiltInParameter))
        ' The localized display labels of these built-in parameters are read so that a user can
        ' type either the fixed English keyword or the label shown in the Revit interface. Both
        ' sides are lower-cased below, so "TYPE" and "Type" match alike.
        Dim TypeString As String = LabelUtils.GetLabelFor(BuiltInParameter.ELEM_TYPE_PARAM)
        Dim FamilyAndTypeString As String = LabelUtils.GetLabelFor(BuiltInParameter.ELEM_FAMILY_AND_TYPE_PARAM)
        Dim CategoryString As String = LabelUtils.GetLabelFor(BuiltInParameter.ELEM_CATEGORY_PARAM)

        ' This test runs before ordinary parameter lookup, so "type" never reaches
        ' GetParameterValuebyName, even when the element has a parameter of that name.
        If ParameterName.ToLower = "element.type" Or ParameterName.ToLower = "type" Or ParameterName.ToLower = TypeString.ToLower Then
            Dim TypeStringResult As String = GetTypeStringFromElement(currentElement, MyDoc)
            ' TypeName is class-level state updated as a side effect, so other members of the form
            ' can read the last type name resolved here.
            TypeName = TypeStringResult
            Return TypeStringResult  'we don't care if it isn't actually a Type, just use it to name it in any case

        ElseIf ParameterName.ToLower = "ownerview" Then

            ' Any failure leaves this branch without returning, and the method then ends at the
            ' final empty string.
            Try
                Dim bIsAView As Boolean = False
                Try
                    ' Only a category name exactly equal to "View Reference" qualifies. The inner
                    ' Try absorbs the error for an element whose Category is Nothing, which leaves
                    ' bIsAView False.
                    If currentElement.Category.Name.ToString = "View Reference" Then bIsAView = True

                Catch ex As Exception

                End Try

                If bIsAView = True Then
                    ' OwnerViewId identifies the view the element is drawn in. If GetElement finds
                    ' nothing for that id, the branch returns "".
                    Dim CurrentElementOwnerViewId As Autodesk.Revit.DB.ElementId = currentElement.OwnerViewId
                    Dim RetrievedView As Autodesk.Revit.DB.Element = MyDoc.GetElement(CurrentElementOwnerViewId)
                    If RetrievedView Is Nothing Then
                        Return ""
                    Else
                        Return RetrievedView.Name
                    End If
                End If
            Catch ex As Exception

            End Try

        ElseIf ParameterName.ToLower = "family" Or ParameterName.ToLower = FamilyString.ToLower Then
            Dim FamilyStringResult As String = GetFamilyStringFromElement(currentElement, MyDoc)
            ' Like TypeName, FamilyName keeps the last family resolved so other members of the
            ' form can use it.
            FamilyName = FamilyStringResult
            Return FamilyStringResult

        ElseIf ParameterName.ToLower = "family and type" Or ParameterName.ToLower = FamilyAndTypeString.ToLower Then
            Dim TypeStringResult As String = GetTypeStringFromElement(currentElement, MyDoc)
            TypeName = TypeStringResult
            Dim FamilyStringResult As String = GetFamilyStringFromElement(currentElement, MyDoc)
            FamilyName = FamilyStringResult
            ' Type is resolved before family, and both shared fields are updated. The result joins
            ' them as "Family: Type", for example "Basic Wall: Generic - 200mm".
            Return FamilyStringResult & ": " & TypeStringResult

        ElseIf ParameterName.ToLower = "category" Or ParameterName.ToLower = CategoryString.ToLower Then
            Return GetCategoryString(currentElement, MyDoc)

        ElseIf ParameterName.ToLower = "wall.width" Then
            'Special handling of Width parameter to return it according to the project units as opposed to ft
            Dim mywidth As String = ""

            ' Elements that are not walls skip the conversion and return "".
            Dim myWall As Wall = TryCast(currentElement, Wall)
            If myWall Is Nothing Then
            Else
                Dim width As Double = myWall.Width
                Try
                    ' Wall.Width is in the API's internal feet. If conversion to project units
                    ' throws, the raw feet value is returned instead, so the unit of the result
                    ' depends on whether the conversion succeeded. The Double is converted to
                    ' String on assignment.
                    Dim widthprjunits As Double = ConvertFeetToProjectUnits(width)
                    mywidth = widthprjunits
                Catch ex As Exception
                    mywidth = myWall.Width.ToString
                End Try

            End If

            Return mywidth

        ElseIf ParameterName.ToLower = "property.host" Then
            'Special handling of the host for those elements that can have a host
            Dim mystring As String = ""

            'Test for FamilyInstance
            Dim myFamInst As FamilyInstance = TryCast(currentElement, FamilyInstance)
            ' The element's class decides the branch. Family instances use Host, tags use the
            ' tagged element id, wall sweeps list their host ids, openings use their host id, and
            ' any other class gives "".
            If Not myFamInst Is Nothing Then
                If Not myFamInst.Host Is Nothing Then
                    Dim s As String = myFamInst.Host.ToString
                    ' The namespace prefix is stripped from the host's ToString text. If that text
                    ' is the class's full name, a wall host with id 12345 named "Generic" reads
                    ' "Wall: Generic [12345]".
                    s = s.Replace("Autodesk.Revit.DB.", "")
                    mystring = s & ": " & myFamInst.Host.Name.ToString & " [" & myFamInst.Host.Id.ToString & "]"
                Else
                    mystring = ""
                End If
            Else
                ' A tag is not a family instance, so it also runs the wall-sweep and opening casts
                ' below. Both casts fail for a tag and leave its bracketed id untouched.
                Dim myTag As IndependentTag = TryCast(currentElement, IndependentTag)
                If Not myTag Is Nothing Then
                    If Not myTag.TaggedLocalElementId Is Nothing Then
                        mystring = "[" & myTag.TaggedLocalElementId.ToString & "]"
                    Else
                        mystring = ""
                    End If
                End If

                Dim myWallSweep As WallSweep = TryCast(currentElement, WallSweep)
                If Not myWallSweep Is Nothing Then
                    If Not myWallSweep.GetHostIds Is Nothing Then
                        Dim iCounter As Integer = 0
                        ' Ids are joined with ", ", so a sweep on walls 101 and 102 gives "101,
                        ' 102". iCounter only marks the first id, which keeps a separator from
                        ' being written at the start.
                        For Each elid As ElementId In myWallSweep.GetHostIds()
                            If iCounter = 0 Then
                                mystring = elid.ToString
                            Else
                                mystring = mystring & ", " & elid.ToString
                            End If
                            iCounter += 1
                        Next
                    Else
                        mystring = ""
                    End If
                Else
                    Dim myOpening As Opening = TryCast(currentElement, Opening)
                    If Not myOpening Is Nothing Then
                        If Not myOpening.Host Is Nothing Then
                            ' Only the bare id is returned here, without the type-and-name prefix
                            ' used for family-instance hosts.
                            mystring = myOpening.Host.Id.ToString
                        Else
                            mystring = ""
                        End If
                    End If
                End If
            End If

            Return mystring

        ElseIf ParameterName.ToLower = "space.boundary" Then 'Special handling for MEP Spaces
            Dim mySpace As Autodesk.Revit.DB.Mechanical.Space = TryCast(currentElement, Autodesk.Revit.DB.Mechanical.Space)
            If Not mySpace Is Nothing Then
                Dim bef As New SpatialElementBoundaryOptions
                ' GetBoundarySegments, called with default options, returns one list of segments
                ' per boundary loop. Coordinates below are written in internal feet, not project
                ' units.
                Dim BoundarySegmentsList As IList(Of IList(Of BoundarySegment)) = mySpace.GetBoundarySegments(bef)
                Dim bstring As String = ""
                Dim CurveCount As Integer = 0
                For Each bll As IList(Of BoundarySegment) In BoundarySegmentsList
                    For Each bsg As BoundarySegment In bll
                        Dim normstart As New XYZ(bsg.Curve.GetEndPoint(0).X, bsg.Curve.GetEndPoint(0).Y, bsg.Curve.GetEndPoint(0).Z)
                        Dim normend As New XYZ(bsg.Curve.GetEndPoint(1).X, bsg.Curve.GetEndPoint(1).Y, bsg.Curve.GetEndPoint(1).Z)

                        ' The first segment writes both of its endpoints, and every later segment
                        ' writes only its end point. For example, segments (0,0,0)-(10,0,0) and
                        ' (10,0,0)-(10,5,0) give "0,0,0;10,0,0;10,5,0".
                        If CurveCount = 0 Then
                            bstring = normstart.X.ToString & _
                            "," & normstart.Y.ToString & _
                            "," & normstart.Z.ToString & _
                            ";" & normend.X.ToString & _
                            "," & normend.Y.ToString & _
                            "," & normend.Z.ToString
                        Else
                            bstring = bstring & _
                            ";" & normend.X.ToString & _
                            "," & normend.Y.ToString & _
                            "," & normend.Z.ToString
                        End If

                        CurveCount += 1
                    Next
                    ' The Return sits inside the outer loop, so only the first boundary loop is
                    ' written. A Space with no loops, or an element that is not a Space, reaches
                    ' the final "".
                    Return bstring
                Next


            End If

        ElseIf ParameterName.ToLower = "location.endpointx" Then
            'Special handling of the Location.EndPointX parameter to not require a curve reference
            Dim location As LocationCurve = TryCast(currentElement.Location, LocationCurve)
            ' An element without a curve location reports the origin, so its endpoint coordinates
            ' read as zero after conversion rather than as empty.
            Dim myvect As XYZ = Nothing
            If location Is Nothing Then
                myvect = New XYZ(0, 0, 0)
            Else
                ' GetEndPoint(1) is the curve's end. The location.x/y/z branches below use
                ' GetEndPoint(0), the start, for curves.
                myvect = New XYZ(location.Curve.GetEndPoint(1).X, location.Curve.GetEndPoint(1).Y, location.Curve.GetEndPoint(1).Z)
            End If
            ' The converted Double is returned through implicit conversion to String, as in the
            ' other coordinate branches.
            Return ConvertFeetToProjectUnits(myvect.X)

        ElseIf ParameterName.ToLower = "location.endpointy" Then
            'Special handling of the Location.EndPointY parameter to not require a curve reference
            Dim location As LocationCurve = TryCast(currentElement.Location, LocationCurve)
            Dim myvect As XYZ = Nothing
            If location Is Nothing Then
                myvect = New XYZ(0, 0, 0)
            Else
                myvect = New XYZ(location.Curve.GetEndPoint(1).X, location.Curve.GetEndPoint(1).Y, location.Curve.GetEndPoint(1).Z)
            End If
            Return ConvertFeetToProjectUnits(myvect.Y)

        ElseIf ParameterName.ToLower = "location.endpointz" Then
            'Special handling of the Location.EndPointZ parameter to not require a curve reference
            Dim location As LocationCurve = TryCast(currentElement.Location, LocationCurve)
            Dim myvect As XYZ = Nothing
            If location Is Nothing Then
                myvect = New XYZ(0, 0, 0)
            Else
                myvect = New XYZ(location.Curve.GetEndPoint(1).X, location.Curve.GetEndPoint(1).Y, location.Curve.GetEndPoint(1).Z)
            End If
            Return ConvertFeetToProjectUnits(myvect.Z)

        ElseIf ParameterName.ToLower.StartsWith("to room: ") Then
            Dim doc As Document = MyDoc
            ' myRoom starts as Nothing. An element that is not a family instance, or whose ToRoom
            ' is Nothing, therefore falls through to the final "".
            Dim myRoom As Autodesk.Revit.DB.Architecture.Room

            'For Elements
            Dim famInst As Autodesk.Revit.DB.FamilyInstance = TryCast(currentElement, Autodesk.Revit.DB.FamilyInstance)
            If Not famInst Is Nothing Then
                Try
                    ' An exception from ToRoom returns "" at once; no other source of a room is
                    ' tried.
                    myRoom = famInst.ToRoom
                Catch ex As Exception
                    Return ""
                End Try
            End If

            Try
                If Not myRoom Is Nothing Then
                    ' The whole name is lower-cased before the prefix is removed, so "To Room:
                    ' Name" recurses with "name". Special names still match, and
                    ' GetParameterValuebyName receives the lower-case form.
                    Dim myParameterName As String = ParameterName.ToLower.Replace("to room: ", "")
                    ' The recursion passes the same document and options, so chained requests such
                    ' as "to room: location.x" also resolve.
                    Return GetParameterOrPropertyValue(myRoom, myParameterName, doc, InstanceTypeEither, AddApostropheToNumberStringStartingWithZero)
                End If
            Catch ex As Exception
                Return ""
            End Try

        ElseIf ParameterName.ToLower.StartsWith("from room: ") Then
            Dim doc As Document = MyDoc
            Dim myRoom As Autodesk.Revit.DB.Architecture.Room

            'For Elements
            Dim famInst As Autodesk.Revit.DB.FamilyInstance = TryCast(currentElement, Autodesk.Revit.DB.FamilyInstance)
            If Not famInst Is Nothing Then
                Try
                    ' This mirrors the to-room branch, using FromRoom and returning "" on any
                    ' exception.
                    myRoom = famInst.FromRoom
                Catch ex As Exception
                    Return ""
                End Try
            End If

            Try
                If Not myRoom Is Nothing Then
                    Dim myParameterName As String = ParameterName.ToLower.Replace("from room: ", "")
                    Return GetParameterOrPropertyValue(myRoom, myParameterName, doc, InstanceTypeEither, AddApostropheToNumberStringStartingWithZero)
                End If
            Catch ex As Exception
                Return ""
            End Try

        ElseIf ParameterName.ToLower.StartsWith("room: ") Then
            Dim doc As Document = MyDoc
            Dim myRoom As Autodesk.Revit.DB.Architecture.Room

            'For Elements
            Dim famInst As Autodesk.Revit.DB.FamilyInstance = TryCast(currentElement, Autodesk.Revit.DB.FamilyInstance)
            If Not famInst Is Nothing Then
                Try
                    ' Unlike the to/from branches, errors reading Room are absorbed here, so the
                    ' linked-document search below still runs.
                    myRoom = famInst.Room
                Catch ex As Exception
                End Try
            Else
                Dim Space As Autodesk.Revit.DB.Mechanical.Space = TryCast(currentElement, Autodesk.Revit.DB.Mechanical.Space)
                If Not Space Is Nothing Then
                    Try
                        ' A Space reports the host-model room that contains it, if there is one.
                        myRoom = Space.Room
                    Catch ex As Exception
                    End Try
                End If
            End If

            Try
                If myRoom Is Nothing Then
                    ' When no room was found in the host model, each linked document is searched
                    ' in turn.
                    Dim mydocs As DocumentSet = GetLinkedDocuments(MyDoc)
                    For Each mydoc2 As Document In mydocs
                        ' The collector runs on the host document, because the link instances are
                        ' elements of the host model.
                        Dim coll As New FilteredElementCollector(MyDoc)
                        Dim linkInstsLst As IList(Of Element) = coll.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkInstance)).ToElements
                        Dim linkinstancetrans As Transform
                        For Each elt As Element In linkInstsLst
                            Try
                                Dim link As RevitLinkInstance = TryCast(elt, RevitLinkInstance)
                                ' A link instance matches when its Name starts with the linked
                                ' document's Title. The first match wins, and its total transform
                                ' is kept.
                                If Not link Is Nothing AndAlso link.Name.StartsWith(mydoc2.Title) Then
                                    linkinstancetrans = link.GetTotalTransform
                                    Exit For
                                End If
                            Catch ex As Exception
                            End Try
                        Next

                        'Next, set up a location variable containing the current element's location
                        Dim locpointXYZ As XYZ
                        Dim loc As LocationPoint = TryCast(currentElement.Location, LocationPoint)
                        If loc Is Nothing Then
                            Dim loccurve As LocationCurve = TryCast(currentElement.Location, LocationCurve)
                            If loccurve Is Nothing Then
                            Else
                                ' A curve-based element is located by its curve's start point.
                                locpointXYZ = New XYZ(loccurve.Curve.GetEndPoint(0).X, loccurve.Curve.GetEndPoint(0).Y, loccurve.Curve.GetEndPoint(0).Z) 'curve start point has a different location from end point
                            End If
                        Else
                            locpointXYZ = New XYZ(loc.Point.X, loc.Point.Y, loc.Point.Z)

                        End If

                        ' The element's point is passed through the inverse of the matched link's total
                        ' transform before the linked document is queried. Without a matched transform,
                        ' the point is used unchanged.
                        If Not linkinstancetrans Is Nothing And Not locpointXYZ Is Nothing Then
                            locpointXYZ = linkinstancetrans.Inverse.OfPoint(locpointXYZ)
                        End If

                        'Try to get the Room using location values
                        If Not locpointXYZ Is Nothing Then
                            myRoom = mydoc2.GetRoomAtPoint(locpointXYZ)
                            ' doc is switched to the linked document, so the recursive lookup
                            ' below reads the room's parameters from the document that owns the
                            ' room.
                            doc = mydoc2
                            If Not myRoom Is Nothing Then
                                Exit For
                            Else  'This section added to bind to CVT Rooms rather than native Rooms, for testing only
                                ' A Space gets a second chance. Any room in the linked document
                                ' whose location point almost equals the space's point is taken,
                                ' and the last such match wins.
                                Dim MySpace As Autodesk.Revit.DB.Mechanical.Space = TryCast(currentElement, Autodesk.Revit.DB.Mechanical.Space)
                                If Not MySpace Is Nothing Then
                                    Dim roomsCollector As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Rooms, mydoc2)
                                    For Each elx As Element In roomsCollector
                                        ' A room without a LocationPoint throws when lpoint.Point
                                        ' is read, and this Catch skips it.
                                        Try
                                            Dim shaftRoom As Autodesk.Revit.DB.Architecture.Room = TryCast(elx, Autodesk.Revit.DB.Architecture.Room)
                                            Dim lpoint As LocationPoint = TryCast(elx.Location, LocationPoint)
                                            Dim lpointXYZ As New XYZ(lpoint.Point.X, lpoint.Point.Y, lpoint.Point.Z)
                                            If locpointXYZ.IsAlmostEqualTo(lpointXYZ) Then
                                                myRoom = shaftRoom
                                            End If
                                        Catch ex As Exception
                                        End Try
                                    Next
                                End If
                                ' This Exit For ends the search after the first linked document
                                ' where a point lookup ran, even if no room was found there.
                                Exit For
                            End If
                        End If

                    Next
                End If
                If Not myRoom Is Nothing Then
                    ' Replace removes every "room: " in the lower-cased name, so "room: number"
                    ' becomes "number" for the recursive call.
                    Dim myParameterName As String = ParameterName.ToLower.Replace("room: ", "")
                    Return GetParameterOrPropertyValue(myRoom, myParameterName, doc, InstanceTypeEither, AddApostropheToNumberStringStartingWithZero)
                End If
            Catch ex As Exception
            End Try

        ElseIf ParameterName.ToLower.StartsWith("space: ") Then
            ' Only family instances are handled; every other element returns "".
            Dim famInst As Autodesk.Revit.DB.FamilyInstance = TryCast(currentElement, Autodesk.Revit.DB.FamilyInstance)
            If Not famInst Is Nothing Then
                Try
                    Dim mySpace As Autodesk.Revit.DB.Mechanical.Space
                    mySpace = famInst.Space
                    If Not mySpace Is Nothing Then
                        Dim myParameterName As String = ParameterName.ToLower.Replace("space: ", "")
                        ' The space is fetched again by its id from MyDoc before the recursion,
                        ' and the "space: " prefix is removed as it is for rooms.
                        Return GetParameterOrPropertyValue(MyDoc.GetElement(mySpace.Id), myParameterName, MyDoc, InstanceTypeEither, AddApostropheToNumberStringStartingWithZero)
                    End If
                Catch ex As Exception
                End Try
            End If

        ElseIf ParameterName.ToLower = "element.pinned" Then
            'Special handling of Pinned property to give it an answer if it exists for that element
            Dim str As String = ""
            Try
                ' An element whose Pinned value cannot be read returns "" rather than "0".
                If currentElement.Pinned = True Then
                    str = "1"
                Else
                    str = "0"
                End If
            Catch ex As Exception
            End Try
            Return str


        ElseIf ParameterName.ToLower = "location.x" Then
            ' The position comes from the LocationPoint, else the curve's start point, else the
            ' origin. Viewports and tags then override it.
            Dim MyLocPoint As LocationPoint = TryCast(currentElement.Location, LocationPoint)
            Dim myvect As XYZ = Nothing
            If MyLocPoint Is Nothing Then
                Dim currentelementlocationcurve As LocationCurve = TryCast(currentElement.Location, LocationCurve)
                If currentelementlocationcurve Is Nothing Then
                    myvect = New XYZ(0, 0, 0)
                Else
                    myvect = New XYZ(currentelementlocationcurve.Curve.GetEndPoint(0).X, currentelementlocationcurve.Curve.GetEndPoint(0).Y, currentelementlocationcurve.Curve.GetEndPoint(0).Z)
                End If
            Else
                myvect = New XYZ(MyLocPoint.Point.X, MyLocPoint.Point.Y, MyLocPoint.Point.Z)
            End If

            Dim viewport As Autodesk.Revit.DB.Viewport = TryCast(currentElement, Autodesk.Revit.DB.Viewport)  'Special handling for view location on a sheet
            If viewport Is Nothing Then
                'Do Nothing
            Else
                ' For a viewport, GetViewPositionOnSheet replaces the location with the view's
                ' position on its sheet. If no sheet is found, the earlier value stays.
                Dim ViewSheet As Autodesk.Revit.DB.ViewSheet = GetViewSheetFromViewport(viewport)
                If ViewSheet Is Nothing Then
                Else
                    myvect = GetViewPositionOnSheet(currentElement, ViewSheet, False)
                End If
            End If

            Dim tag As Autodesk.Revit.DB.IndependentTag = TryCast(currentElement, Autodesk.Revit.DB.IndependentTag)
            If tag Is Nothing Then
            Else
                ' A tag reports its head position instead of its Location. This override runs
                ' last, so it wins over the viewport one.
                myvect = tag.TagHeadPosition
            End If

            ' All coordinates are converted from internal feet to project units. An element at the
            ' origin therefore reports 0, whatever the units are.
            Return ConvertFeetToProjectUnits(myvect.X)

        ElseIf ParameterName.ToLower = "location.y" Then
            Dim myLocPoint As LocationPoint = TryCast(currentElement.Location, LocationPoint)
            Dim myvect As XYZ = Nothing
            If myLocPoint Is Nothing Then
                Dim currentelementlocationcurve As LocationCurve = TryCast(currentElement.Location, LocationCurve)
                If currentelementlocationcurve Is Nothing Then
                    myvect = New XYZ(0, 0, 0)
                Else
                    myvect = New XYZ(currentelementlocationcurve.Curve.GetEndPoint(0).X, currentelementlocationcurve.Curve.GetEndPoint(0).Y, currentelementlocationcurve.Curve.GetEndPoint(0).Z)
                End If
            Else
                myvect = New XYZ(myLocPoint.Point.X, myLocPoint.Point.Y, myLocPoint.Point.Z)
            End If

            Dim viewport As Autodesk.Revit.DB.Viewport = TryCast(currentElement, Autodesk.Revit.DB.Viewport)  'Special handling for view location on a sheet
            If viewport Is Nothing Then
                'Do Nothing
            Else
                Dim ViewSheet As ViewSheet = GetViewSheetFromViewport(viewport)
                If ViewSheet Is Nothing Then
                Else
                    myvect = GetViewPositionOnSheet(currentElement, ViewSheet, False)
                End If
            End If

            Dim tag As Autodesk.Revit.DB.IndependentTag = TryCast(currentElement, Autodesk.Revit.DB.IndependentTag)
            If tag Is Nothing Then
            Else
                myvect = tag.TagHeadPosition
            End If

            Return ConvertFeetToProjectUnits(myvect.Y)

        ElseIf ParameterName.ToLower = "location.z" Then
            ' This branch works like location.x and location.y, except that tags get no
            ' head-position override, so a tag's Z comes from its Location or the origin.
            Dim myLocPoint As LocationPoint = TryCast(currentElement.Location, LocationPoint)
            Dim myvect As XYZ = Nothing
            If myLocPoint Is Nothing Then
                Dim currentelementlocationcurve As LocationCurve = TryCast(currentElement.Location, LocationCurve)
                If currentelementlocationcurve Is Nothing Then
                    myvect = New XYZ(0, 0, 0)
                Else
                    myvect = New XYZ(currentelementlocationcurve.Curve.GetEndPoint(0).X, currentelementlocationcurve.Curve.GetEndPoint(0).Y, currentelementlocationcurve.Curve.GetEndPoint(0).Z)
                End If
            Else
                myvect = New XYZ(myLocPoint.Point.X, myLocPoint.Point.Y, myLocPoint.Point.Z)
            End If

            Dim viewport As Autodesk.Revit.DB.Viewport = TryCast(currentElement, Autodesk.Revit.DB.Viewport)  'Special handling for view location on a sheet
            If viewport Is Nothing Then
                'Do Nothing
            Else
                Dim ViewSheet As Autodesk.Revit.DB.ViewSheet = GetViewSheetFromViewport(viewport)
                If ViewSheet Is Nothing Then
                Else
                    myvect = GetViewPositionOnSheet(currentElement, ViewSheet, False)
                End If
            End If

            Return ConvertFeetToProjectUnits(myvect.Z)

        ElseIf ParameterName.ToLower = "geometry.edges" Then
            ' Edge strings are not put in the cell. They accumulate in GeometryExportList, and
            ' ExportGeometryFile is raised so the geometry can be written to a file later.
            ' Repeated calls keep adding to the same list.
            ExportGeometryFile = True
            GeometryExportList.AddRange(GetEdgeStringListOfObject(currentElement, MyDoc))
            Dim geometryfilelocation As String = ""  'Create a name for the edges export file
            If MyFilePath <> "" Then
                ' The last five characters of MyFilePath are replaced, so "Report.xlsx" becomes
                ' "ReportGeometry.txt". With an empty MyFilePath, the message names no file.
                geometryfilelocation = MyFilePath.Substring(0, MyFilePath.Length - 5) & "Geometry.txt"
            End If

            Return "<See file: " & geometryfilelocation & " for geometry export.>"

        ElseIf ParameterName.ToLower = "geometry.center.x" Then
            Dim ctr As New XYZ
            ' The new XYZ is replaced at once by GetCenterOfObjectGeometry's result, and the
            ' center is reported in project units like the location fields.
            ctr = GetCenterOfObjectGeometry(currentElement, MyDoc)
            Return ConvertFeetToProjectUnits(ctr.X)
        ElseIf ParameterName.ToLower = "geometry.center.y" Then
            Dim ctr As New XYZ
            ctr = GetCenterOfObjectGeometry(currentElement, MyDoc)
            Return ConvertFeetToProjectUnits(ctr.Y)
        ElseIf ParameterName.ToLower = "geometry.center.z" Then
            Dim ctr As New XYZ
            ctr = GetCenterOfObjectGeometry(currentElement, MyDoc)
            Return ConvertFeetToProjectUnits(ctr.Z)

        ElseIf ParameterName.ToLower = "project.filepath" Then
            Dim filepath As String = Nothing

            ' A workshared model reports its central model path in user-visible form; other
            ' documents report their own PathName.
            If Not currentElement.Document.GetWorksharingCentralModelPath Is Nothing Then
                filepath = ModelPathUtils.ConvertModelPathToUserVisiblePath(currentElement.Document.GetWorksharingCentralModelPath)
            End If

            ' In Visual Basic, a String compared with = Nothing is also true for "". An empty
            ' central path therefore also falls back to PathName.
            If filepath = Nothing Then
                filepath = currentElement.Document.PathName
            End If
            Return filepath

        ElseIf ParameterName.ToLower = "property.isworkplaneflipped" Then
            Dim myStr As String = ""


            'Test for FamilyInstance
            Dim tempFamInst As FamilyInstance = TryCast(currentElement, FamilyInstance)
            If Not tempFamInst Is Nothing Then
                ' The result is "1" or "0" only when the instance can flip its work plane, and ""
                ' otherwise. Elements that are not family instances reach the final "".
                If tempFamInst.CanFlipWorkPlane Then
                    If tempFamInst.IsWorkPlaneFlipped Then
                        myStr = "1"
                    Else
                        myStr = "0"
                    End If
                Else
                    myStr = ""
                End If
                Return myStr
            End If


        ElseIf ParameterName.ToLower = "view.visualstyle" Then
            ' View classes are tried as plan, 3D, section, then any View. Each branch maps a
            ' DisplayStyle enum name to the label shown in the interface.
            Dim currentview As Autodesk.Revit.DB.ViewPlan = TryCast(currentElement, Autodesk.Revit.DB.ViewPlan)
            Dim strDisplayStyle As String = ""


            If Not currentview Is Nothing Then
                If currentview.DisplayStyle.ToString = "HLR" Then
                    strDisplayStyle = "Hidden Line"
                ElseIf currentview.DisplayStyle.ToString = "RealisticWithEdges" Then
                    strDisplayStyle = "Realistic"
                ElseIf currentview.DisplayStyle.ToString = "ShadingWithEdges" Then
                    strDisplayStyle = "Shaded"
                ElseIf currentview.DisplayStyle.ToString = "FlatColors" Then
                    strDisplayStyle = "Consistent Colors"
                Else
                    ' Styles that are not listed, such as Wireframe, are returned as the raw enum
                    ' name.
                    strDisplayStyle = currentview.DisplayStyle.ToString
                End If
            Else
                Dim currentView3D As Autodesk.Revit.DB.View3D = TryCast(currentElement, Autodesk.Revit.DB.View3D)
                If Not currentView3D Is Nothing Then
                    If currentView3D.DisplayStyle.ToString = "HLR" Then
                        strDisplayStyle = "Hidden Line"
                    ElseIf currentView3D.DisplayStyle.ToString = "RealisticWithEdges" Then
                        strDisplayStyle = "Realistic"
                    ElseIf currentView3D.DisplayStyle.ToString = "ShadingWithEdges" Then
                        strDisplayStyle = "Shaded"
                    ElseIf currentView3D.DisplayStyle.ToString = "FlatColors" Then
                        strDisplayStyle = "Consistent Colors"
                    Else
                        strDisplayStyle = currentView3D.DisplayStyle.ToString
                    End If
                Else
                    Dim currentViewSection As Autodesk.Revit.DB.ViewSection = TryCast(currentElement, Autodesk.Revit.DB.ViewSection)
                    If Not currentViewSection Is Nothing Then
                        If currentViewSection.DisplayStyle.ToString = "HLR" Then
                            strDisplayStyle = "Hidden Line"
                        ElseIf currentViewSection.DisplayStyle.ToString = "RealisticWithEdges" Then
                            strDisplayStyle = "Realistic"
                        ElseIf currentViewSection.DisplayStyle.ToString = "ShadingWithEdges" Then
                            strDisplayStyle = "Shaded"
                        ElseIf currentViewSection.DisplayStyle.ToString = "FlatColors" Then
                            strDisplayStyle = "Consistent Colors"
                        Else
                            strDisplayStyle = currentViewSection.DisplayStyle.ToString
                        End If
                    Else
                        ' Any other View subclass lands here, and elements that are not views
                        ' return "".
                        Dim currentViewElevation As Autodesk.Revit.DB.View = TryCast(currentElement, Autodesk.Revit.DB.View)
                        If Not currentViewElevation Is Nothing Then
                            If currentViewElevation.DisplayStyle.ToString = "HLR" Then
                                strDisplayStyle = "Hidden Line"
                            ElseIf currentViewElevation.DisplayStyle.ToString = "RealisticWithEdges" Then
                                strDisplayStyle = "Realistic"
                            ElseIf currentViewElevation.DisplayStyle.ToString = "ShadingWithEdges" Then
                                strDisplayStyle = "Shaded"
                            ElseIf currentViewElevation.DisplayStyle.ToString = "FlatColors" Then
                                strDisplayStyle = "Consistent Colors"
                            Else
                                strDisplayStyle = currentViewElevation.DisplayStyle.ToString
                            End If
                        End If
                    End If
                End If
            End If

            Try

            Catch ex As Exception
            End Try

            Return strDisplayStyle

        ElseIf ParameterName.ToLower = "worksharing.createdby" Then
            'Special handling for worksharing parameters

            Try
                ' The tooltip info supplies the creator, current owner and last editor names. Any
                ' failure in reading it returns "".
                Dim mytooltipinfo As WorksharingTooltipInfo = WorksharingUtils.GetWorksharingTooltipInfo(MyDoc, currentElement.Id)
                Return mytooltipinfo.Creator

            Catch ex As Exception
                Return ""
            End Try

        ElseIf ParameterName.ToLower = "worksharing.currentowner" Then
            'Special handling for worksharing parameters

            Try
                Dim mytooltipinfo As WorksharingTooltipInfo = WorksharingUtils.GetWorksharingTooltipInfo(MyDoc, currentElement.Id)
                Return mytooltipinfo.Owner

            Catch ex As Exception
                Return ""
            End Try

        ElseIf ParameterName.ToLower = "worksharing.lastupdateincentralby" Then
            'Special handling for worksharing parameters

            Try
                Dim mytooltipinfo As WorksharingTooltipInfo = WorksharingUtils.GetWorksharingTooltipInfo(MyDoc, currentElement.Id)
                Return mytooltipinfo.LastChangedBy

            Catch ex As Exception
                Return ""
            End Try

        ElseIf ParameterName.ToLower = "guid" Then
            Try
                ' The element's UniqueId string is returned as-is, and any failure gives "".
                Return currentElement.UniqueId.ToString
            Catch ex As Exception
                Return ""
            End Try

        ElseIf ParameterName.ToLower = "elementid" Then
            ' The id is returned in integer form, for example "12345".
            Return currentElement.Id.IntegerValue.ToString

        ElseIf ParameterName.ToLower = "rotation.degrees" Then
            Dim tagFamInst As Autodesk.Revit.DB.FamilyInstance = TryCast(currentElement, Autodesk.Revit.DB.FamilyInstance)
            If Not tagFamInst Is Nothing Then
                Dim Facing As New XYZ
                Facing = tagFamInst.FacingOrientation
                Dim Hand As New XYZ
                Hand = tagFamInst.HandOrientation
                If Math.Abs(Facing.X) < 0.0001 And Math.Abs(Facing.Y) < 0.0001 Then     'workaround for a Revit bug
                    ' When the facing vector is almost vertical, the hand vector is turned a
                    ' quarter turn clockwise in plan, mapping (x,y) to (y,-x). A hand of (1,0,0)
                    ' becomes (0,-1,0) and reports -90.
                    Hand = New XYZ(Hand.Y, -Hand.X, Hand.Z)
                    Facing = New XYZ(Hand.Y, -Hand.X, Hand.Z)
                End If
                ' The angle comes from the hand direction alone: Atan2 measures it from the +X
                ' axis, within (-180, 180]. A hand of (0,1,0) gives 90 and (-1,0,0) gives 180,
                ' rounded to three decimals and returned as text.
                Dim angleradians As Double = Math.Atan2(Hand.Y, Hand.X)
                Return Math.Round((angleradians * 180 / Math.PI), 3)
            Else
                Dim wall As Wall = TryCast(currentElement, Wall)
                If Not wall Is Nothing Then
                    Dim wallorientation As New XYZ
                    wallorientation = wall.Orientation
                    ' Walls use their Orientation vector the same way, so an orientation of
                    ' (0,-1,0) gives -90. Any other element class reaches the final "".
                    Dim wallangleradians As Double = Math.Atan2(wallorientation.Y, wallorientation.X)
                    Return Math.Round((wallangleradians * 180 / Math.PI), 3)
                End If
            End If

        Else  '---get the parameter or property value from the name passed in

            ' Every other name goes to ordinary parameter lookup, with the instance/type choice
            ' and the apostrophe option passed through unchanged.
            Return GetParameterValuebyName(currentElement, ParameterName, MyDoc, _
                                           InstanceTypeEither, AddApostropheToNumberStringStartingWithZero)

        End If

        ' Special branches that matched but found nothing to report end here, for example when a
        ' non-wall is asked for its width through an element that has no host, room or rotation
        ' source.
        Return ""

    End Function
End Class
