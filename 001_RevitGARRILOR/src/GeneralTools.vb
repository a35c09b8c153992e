Option Explicit On
Option Strict On

Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports System.Globalization

Partial Public Class GeneralTools

    'looks for a property or parameter on the object
    Public Function GetParameterOrPropertyValue(ByVal currentElement As Autodesk.Revit.DB.Element, _
                                                ByVal ParameterName As String, _
                                                ByVal MyDoc As Autodesk.Revit.DB.Document, _
                                                ByVal InstanceTypeEither As String) As String

        Dim strReturnValue As String

        ' Both inputs are needed by every branch below, so a missing element or name gives an
        ' empty string at once rather than an exception further down.
        If currentElement Is Nothing Or ParameterName Is Nothing Then
            Return (String.Empty)
        Else

            'Family 
            Dim LabelUtilsFamily As String = Autodesk.Revit.DB.LabelUtils.GetLabelFor(CType(-1001336, BuiltInParameter))
            'Type
            Dim LabelUtilsTEXT As String = Autodesk.Revit.DB.LabelUtils.GetLabelFor(BuiltInParameter.ELEM_TYPE_PARAM)
            'Family and Type
            Dim LabelUtilsFAMILYANDTYPE As String = Autodesk.Revit.DB.LabelUtils.GetLabelFor(BuiltInParameter.ELEM_FAMILY_AND_TYPE_PARAM)
            'CATEGORY
            Dim LabelUtilsCATEGORY As String = Autodesk.Revit.DB.LabelUtils.GetLabelFor(CType(-1140362, BuiltInParameter))

            ' Each key is compared in lower case, so "Type", "TYPE" and "type" all match. The
            ' LabelUtils labels above let a caller also use the parameter names shown in the
            ' Revit user interface for its current language, besides the fixed English keys.
            If ParameterName.ToLower = "element.type" Or ParameterName.ToLower = "type" Or ParameterName.ToLower = LabelUtilsTEXT.ToLower Then
                ' Asks the type-name helper directly rather than reading the element's type
                ' parameter, so elements whose type is not a family symbol are handled in one
                ' place.
                Dim ElemType As String = GetTypeStringFromElement(currentElement, MyDoc)
                Return ElemType

            ElseIf ParameterName.ToLower = "[category]->family-type" Then
                ' The whole composed string comes from GetFamilyNameAndTypeString; this branch
                ' only routes the key to it.
                Dim valueString As String = GetFamilyNameAndTypeString(currentElement, MyDoc)
                Return valueString

                'get the owner-view name for annotations (for some elements)
            ElseIf ParameterName.ToLower = "ownerview" Then
                ' The outer Try makes any failure while reading the owner view fall through to
                ' the empty-string return at the end of the function.
                Try
                    Dim validambiguity As Boolean = False
                    Try
                        ' Only elements whose category is named "View Reference" qualify. An
                        ' element with no category throws here, and the inner Catch leaves the
                        ' flag False.
                        If currentElement.Category.Name.ToString = "View Reference" Then validambiguity = True
                    Catch ex As Exception
                    End Try
                    If validambiguity = True Then
                        ' OwnerViewId is looked up in the same document. An id that resolves
                        ' to nothing gives an empty string rather than an error.
                        Dim OwnerView As Autodesk.Revit.DB.Element = MyDoc.GetElement(currentElement.OwnerViewId)
                        If OwnerView Is Nothing Then
                            strReturnValue = ""
                        Else
                            strReturnValue = OwnerView.Name
                        End If
                        ' The jump is needed because this branch stores its answer instead of
                        ' returning. Elements that are not view references skip it and end at
                        ' the final Return "".
                        GoTo DoneHere
                    End If
                Catch ex As Exception
                End Try

                'GET the FAMILY (but not the type) name as a string value
            ElseIf ParameterName.ToLower = "family" Or ParameterName.ToLower = LabelUtilsFamily.ToLower Then
                ' Gives the family name alone. For the combined name, the "family and type"
                ' branch below calls this together with the type helper.
                Dim valueString As String = GetFamilyStringFromElement(currentElement, MyDoc)
                Return valueString

            ElseIf ParameterName.ToLower = "family and type" Or ParameterName.ToLower = LabelUtilsFAMILYANDTYPE.ToLower Then
                ' Builds the result from the two helpers rather than the built-in
                ' family-and-type parameter. For example, family "Desk" and type "1500x750"
                ' give "Desk: 1500x750".
                Dim TypeName As String = GetTypeStringFromElement(currentElement, MyDoc)
                Dim FamilyName As String = GetFamilyStringFromElement(currentElement, MyDoc)
                Return FamilyName & ": " & TypeName

            ElseIf ParameterName.ToLower = "category" Or ParameterName.ToLower = LabelUtilsCATEGORY.ToLower Then
                ' Family instances take their category from the Symbol (their type). Every
                ' other element uses its own Category.
                Dim revitFamInst As Autodesk.Revit.DB.FamilyInstance
                revitFamInst = TryCast(currentElement, FamilyInstance)
                If revitFamInst IsNot Nothing Then

                    ' Not wrapped in a Try, so an exception here propagates to the caller
                    ' instead of turning into "Other".
                    strReturnValue = revitFamInst.Symbol.Category.Name.ToString

                    Return strReturnValue
                Else
                    'MOST OBJECTS HAVE A CATEGORY
                    Try
                        ' Elements without a category, where Category is Nothing, throw here
                        ' and fall into the Catch.
                        strReturnValue = currentElement.Category.Name.ToString
                    Catch ex As Exception
                        ' "Other" is the fixed answer for any element whose category name
                        ' cannot be read.
                        strReturnValue = "Other"
                    End Try

                    Return strReturnValue
                End If

            ElseIf ParameterName.ToLower = "wall.width" Then
                ' Anything that is not a Wall returns this empty string.
                strReturnValue = ""
                'walls have width in FEET
                Dim RevWall As Autodesk.Revit.DB.Wall = TryCast(currentElement, Autodesk.Revit.DB.Wall)
                If RevWall Is Nothing Then
                    Return strReturnValue
                Else
                    ' Wall.Width is in Revit internal units (feet). It is converted below so
                    ' the number matches what the user sees in the project.
                    Dim valueFEET As Double = RevWall.Width
                    ' If the unit conversion throws, the raw width in feet is returned
                    ' instead, so the caller still gets a number, just in different units.
                    Try
                        'convert to project units
                        Dim value As Double = ConvertFeetToProjectUnits(valueFEET, MyDoc)
                        strReturnValue = CStr(value)
                    Catch ex As Exception
                        ' Reads Width again rather than reusing valueFEET. The value is the
                        ' same, formatted with Double.ToString.
                        strReturnValue = RevWall.Width.ToString
                    End Try
                    Return strReturnValue
                End If

                'the host ID
            ElseIf ParameterName.ToLower = "property.host" Then
                ' Elements that are neither family instances nor independent tags return this
                ' empty string.
                strReturnValue = ""

                ' Hosted family instances report the host element itself. Tags report only the
                ' id of the element they annotate.
                Dim RevFamInst As Autodesk.Revit.DB.FamilyInstance = TryCast(currentElement, Autodesk.Revit.DB.FamilyInstance)
                If RevFamInst IsNot Nothing Then
                    If RevFamInst.Host IsNot Nothing Then
                        ' The text ToString gives for the host has its namespace prefix
                        ' stripped. For example, "Autodesk.Revit.DB.Wall" becomes "Wall", so
                        ' the result reads like "Wall: Generic - 200mm [123456]".
                        Dim hostcategory As String = RevFamInst.Host.ToString
                        hostcategory = hostcategory.Replace("Autodesk.Revit.DB.", "")
                        strReturnValue = hostcategory & ": " & RevFamInst.Host.Name.ToString & " [" & RevFamInst.Host.Id.ToString & "]"
                    Else
                        strReturnValue = ""
                    End If
                Else
                    Dim revitINDEPENDENTTAG As Autodesk.Revit.DB.IndependentTag = TryCast(currentElement, Autodesk.Revit.DB.IndependentTag)
                    If revitINDEPENDENTTAG IsNot Nothing Then
                        ' Only the id is returned for tags, in square brackets, with no type
                        ' or name in front.
                        If revitINDEPENDENTTAG.TaggedLocalElementId IsNot Nothing Then
                            strReturnValue = "[" & revitINDEPENDENTTAG.TaggedLocalElementId.ToString & "]"
                        Else
                            strReturnValue = ""
                        End If
                    End If

                End If

                Return strReturnValue

                'get a space's boundary as PECB points
            ElseIf ParameterName.ToLower = "space.boundary" Then
                ' Only Mechanical.Space elements give boundary points. Anything else falls
                ' through to the final empty return.
                Dim revitSpace As Autodesk.Revit.DB.Mechanical.Space = TryCast(currentElement, Autodesk.Revit.DB.Mechanical.Space)
                If revitSpace IsNot Nothing Then

                    ' Default boundary options are used, so the boundary location is whatever
                    ' Revit's default for SpatialElementBoundaryOptions is.
                    Dim RsbOpt As New Autodesk.Revit.DB.SpatialElementBoundaryOptions
                    ' The result is a list of loops, each a list of segments. The outer loop
                    ' below jumps out after its first pass, so only the first loop's points
                    ' reach the result.
                    Dim ElemLoops As IList(Of IList(Of BoundarySegment)) = revitSpace.GetBoundarySegments(RsbOpt)
                    ' Points are written as "x,y,z" triples joined by ";". The raw coordinates
                    ' from the curves are used, with no conversion to project units.
                    Dim MySpacePoints As String = ""
                    Dim counter As Integer = 0
                    For Each SpaceList As IList(Of BoundarySegment) In ElemLoops
                        For Each ListSegment As BoundarySegment In SpaceList
                            ' Endspt holds the segment's start point (index 0) and Firstpt its
                            ' end point (index 1).
                            Dim Endspt As New XYZ(ListSegment.Curve.GetEndPoint(0).X, _
                                            ListSegment.Curve.GetEndPoint(0).Y, _
                                            ListSegment.Curve.GetEndPoint(0).Z)
                            Dim Firstpt As New XYZ(ListSegment.Curve.GetEndPoint(1).X, _
                                            ListSegment.Curve.GetEndPoint(1).Y, _
                                            ListSegment.Curve.GetEndPoint(1).Z)

                            ' The first segment writes both of its points. Each later segment
                            ' adds only its end point, because its start repeats the previous
                            ' end. A closed square of 4 segments therefore gives 5 points,
                            ' with the last equal to the first.
                            If counter = 0 Then
                                MySpacePoints = Endspt.X.ToString(CultureInfo.InvariantCulture) & "," & Endspt.Y.ToString(CultureInfo.InvariantCulture) & "," & Endspt.Z.ToString(CultureInfo.InvariantCulture) & ";" & Firstpt.X.ToString(CultureInfo.InvariantCulture) & "," & Firstpt.Y.ToString(CultureInfo.InvariantCulture) & "," & Firstpt.Z.ToString(CultureInfo.InvariantCulture)
                            Else
                                MySpacePoints = MySpacePoints & ";" & Firstpt.X.ToString(CultureInfo.InvariantCulture) & "," & Firstpt.Y.ToString(CultureInfo.InvariantCulture) & "," & Firstpt.Z.ToString(CultureInfo.InvariantCulture)
                            End If

                            counter = counter + 1
                        Next
                        ' The value is assigned inside the outer loop so that the jump below
                        ' returns it. A space whose boundary list is empty never reaches here
                        ' and returns "".
                        strReturnValue = MySpacePoints
                        GoTo DoneHere
                    Next
                End If

                'get the x of the pinpoint/locationline FT
            ElseIf ParameterName.ToLower = "location.endpointx" Then

                'get the point location, if it is a Locartionpoint
                Dim FirstP As XYZ
                ' Unlike "location.x" below, this family of keys reads only curve-based
                ' locations and uses the curve's end point (index 1), not its start.
                Dim rvtLocationSegment As Autodesk.Revit.DB.LocationCurve = TryCast(currentElement.Location, Autodesk.Revit.DB.LocationCurve)
                If rvtLocationSegment Is Nothing Then
                    ' Point-based and location-less elements report the origin, so they return
                    ' 0 converted to project units rather than an empty string.
                    FirstP = New XYZ(0, 0, 0)
                Else
                    FirstP = New XYZ( _
                      rvtLocationSegment.Curve.GetEndPoint(1).X, _
                      rvtLocationSegment.Curve.GetEndPoint(1).Y, _
                      rvtLocationSegment.Curve.GetEndPoint(1).Z)
                End If


                ' Converts from internal feet to project units, the same as the other
                ' coordinate keys.
                Return CStr(ConvertFeetToProjectUnits(FirstP.X, MyDoc))

                'get the y of the pinpoint/locationline FT
            ElseIf ParameterName.ToLower = "location.endpointy" Then

                'get the point location, if it is a Locartionpoint
                Dim FirstP As XYZ
                ' Same lookup as "location.endpointx", keeping the Y component of the curve's
                ' end point.
                Dim rvtLocationSegment As Autodesk.Revit.DB.LocationCurve = TryCast(currentElement.Location, Autodesk.Revit.DB.LocationCurve)
                If rvtLocationSegment Is Nothing Then
                    FirstP = New XYZ(0, 0, 0)
                Else
                    FirstP = New XYZ( _
                      rvtLocationSegment.Curve.GetEndPoint(1).X, _
                      rvtLocationSegment.Curve.GetEndPoint(1).Y, _
                      rvtLocationSegment.Curve.GetEndPoint(1).Z)
                End If

                ' Elements with no location curve return 0 here as well.
                Return CStr(ConvertFeetToProjectUnits(FirstP.Y, MyDoc))

                'get the z of the pinpoint/locationline FT
            ElseIf ParameterName.ToLower = "location.endpointz" Then

                'get the point location, if it is a Locartionpoint
                Dim FirstP As XYZ
                ' Same lookup as "location.endpointx", keeping the Z component of the curve's
                ' end point.
                Dim rvtLocationSegment As Autodesk.Revit.DB.LocationCurve = TryCast(currentElement.Location, Autodesk.Revit.DB.LocationCurve)
                If rvtLocationSegment Is Nothing Then
                    FirstP = New XYZ(0, 0, 0)
                Else
                    FirstP = New XYZ( _
                      rvtLocationSegment.Curve.GetEndPoint(1).X, _
                      rvtLocationSegment.Curve.GetEndPoint(1).Y, _
                      rvtLocationSegment.Curve.GetEndPoint(1).Z)
                End If

                ' Elements with no location curve return 0 here as well.
                Return CStr(ConvertFeetToProjectUnits(FirstP.Z, MyDoc))

            ElseIf ParameterName.ToLower.StartsWith("room: ") Then


                'EXTERNAL OBJECTS ARE ALWAYS REFERENCED IN THE DOCUMENT IN WHICH THEY ARE ENCODED
                Dim TheRoomDoc As Autodesk.Revit.DB.Document
                ' Starts as the element's own document. It is replaced only when the room is
                ' found in a linked document, so the recursive read below queries the document
                ' that owns the room.
                TheRoomDoc = MyDoc

                ' Stays Nothing when the element is neither a family instance nor a space,
                ' which sends the search into the linked documents.
                Dim RevitRoom As Autodesk.Revit.DB.Architecture.Room = Nothing

                ' A family instance gives its room through the Room property, and a space
                ' through its own Room property. Exceptions from either are swallowed so the
                ' linked-document search can still run.
                Dim RevFamInst As Autodesk.Revit.DB.FamilyInstance = TryCast(currentElement, Autodesk.Revit.DB.FamilyInstance)
                If RevFamInst IsNot Nothing Then
                    Try
                        RevitRoom = RevFamInst.Room

                    Catch ex As Exception

                    End Try
                Else
                    Dim RevitSpatial As Autodesk.Revit.DB.Mechanical.Space = TryCast(currentElement, Autodesk.Revit.DB.Mechanical.Space)
                    If RevitSpatial IsNot Nothing Then
                        Try
                            RevitRoom = RevitSpatial.Room
                        Catch ex As Exception
                        End Try
                    End If
                End If

                ' Any exception in the search or the recursive read ends the branch with the
                ' final empty return.
                Try
                    If RevitRoom Is Nothing Then
                        'DO THE LONG TASK OF LOOKING FOR THE ROOM VALUE IN linked documents
                        Dim ListofDocs As Autodesk.Revit.DB.DocumentSet = GetLinkedDocuments(MyDoc)
                        ' Each linked document is searched in the order GetLinkedDocuments
                        ' returns them.
                        For Each TheDoc As Autodesk.Revit.DB.Document In ListofDocs

                            ' Set only when a link instance whose name starts with the linked
                            ' document's title is found. Otherwise the element's point is used
                            ' untransformed.
                            Dim MyTransform As Autodesk.Revit.DB.Transform = Nothing

                            'get links
                            Dim fec As New FilteredElementCollector(MyDoc)
                            ' Collects the link instances placed in the host document, to find
                            ' the one that belongs to TheDoc.
                            Dim allLinks As IList(Of Element) = fec.OfCategory(BuiltInCategory.OST_RvtLinks) _
                                .OfClass(GetType(Autodesk.Revit.DB.RevitLinkInstance)) _
                                .ToElements

                            Dim linkInst As Autodesk.Revit.DB.Element
                            For Each linkInst In allLinks
                                Try
                                    Dim revitrvtownlink As Autodesk.Revit.DB.RevitLinkInstance
                                    revitrvtownlink = TryCast(linkInst, Autodesk.Revit.DB.RevitLinkInstance)
                                    ' Matches a link to a document by name prefix. With two
                                    ' links whose titles share a prefix, the first instance
                                    ' that matches is used.
                                    If revitrvtownlink IsNot Nothing AndAlso revitrvtownlink.Name.StartsWith(TheDoc.Title) Then
                                        'GET THE TRANSFORM FOR THIS LINK
                                        MyTransform = revitrvtownlink.GetTotalTransform
                                        ' Stops at the first matching instance, so only one
                                        ' placement of a link loaded more than once is
                                        ' considered.
                                        Exit For
                                    End If
                                Catch ex As Exception
                                End Try
                            Next


                            'look for a room in the doc that has this element's location in it
                            Dim TheOriginalPoint As XYZ
                            ' Point-located elements use their insertion point. Curve-located
                            ' elements use the curve's start point (index 0). Other elements
                            ' leave TheOriginalPoint empty.
                            Dim NewRevFamInst As Autodesk.Revit.DB.LocationPoint = TryCast(currentElement.Location, Autodesk.Revit.DB.LocationPoint)
                            If NewRevFamInst Is Nothing Then
                                Dim NewRevitLocRoom As Autodesk.Revit.DB.LocationCurve = TryCast(currentElement.Location, Autodesk.Revit.DB.LocationCurve)
                                If NewRevitLocRoom Is Nothing Then
                                Else
                                    TheOriginalPoint = New XYZ(NewRevitLocRoom.Curve.GetEndPoint(0).X, NewRevitLocRoom.Curve.GetEndPoint(0).Y, NewRevitLocRoom.Curve.GetEndPoint(0).Z)
                                End If
                            Else
                                TheOriginalPoint = New XYZ(NewRevFamInst.Point.X, NewRevFamInst.Point.Y, NewRevFamInst.Point.Z)
                            End If


                            ' Moves the element's point through the inverse of the link instance's
                            ' total transform before it is used to query the linked document.
                            If MyTransform IsNot Nothing And TheOriginalPoint IsNot Nothing Then
                                TheOriginalPoint = MyTransform.Inverse.OfPoint(TheOriginalPoint)
                            End If

                            ' The loop stops at the first linked document in which
                            ' GetRoomAtPoint finds a room. Otherwise later linked documents
                            ' are searched.
                            If TheOriginalPoint IsNot Nothing Then
                                RevitRoom = TheDoc.GetRoomAtPoint(TheOriginalPoint)
                                If RevitRoom IsNot Nothing Then
                                    TheRoomDoc = TheDoc
                                    Exit For
                                End If
                            End If
                        Next
                    End If

                    ' With a room found, the rest of the key is read from the room by a
                    ' recursive call, in whichever document holds that room.
                    If RevitRoom IsNot Nothing Then
                        ' The key is already lower case, so "Room: Name" becomes "name".
                        ' Nested keys such as "room: space: x" recurse again.
                        Dim RoomParamName As String = ParameterName.ToLower.Replace("room: ", "")
                        ' InstanceTypeEither is passed on unchanged, so the room's value is
                        ' read with the same instance-or-type choice as the original request.
                        strReturnValue = GetParameterOrPropertyValue(RevitRoom, RoomParamName, TheRoomDoc, InstanceTypeEither)
                        GoTo DoneHere
                    End If

                Catch ex As Exception
                End Try
            ElseIf ParameterName.ToLower.StartsWith("space: ") Then
                ' Only family instances are looked up for a space. Any other element, or an
                ' instance with no space, falls through to the final empty return.
                Dim RevFamInst As Autodesk.Revit.DB.FamilyInstance = TryCast(currentElement, Autodesk.Revit.DB.FamilyInstance)
                If RevFamInst IsNot Nothing Then
                    Try
                        ' Any exception from the Space lookup or the recursive read is
                        ' swallowed, giving the empty default.
                        Dim RevitSpace As Autodesk.Revit.DB.Mechanical.Space = RevFamInst.Space()
                        If RevitSpace IsNot Nothing Then
                            ' Strips the "space: " prefix the same way the room branch does,
                            ' for example "space: number" becomes "number".
                            Dim RoomParamName As String = ParameterName.ToLower.Replace("space: ", "")
                            ' The space is fetched again by its id from MyDoc before the
                            ' recursive read, and MyDoc stays the document for that read.
                            strReturnValue = GetParameterOrPropertyValue(MyDoc.GetElement(RevitSpace.Id), RoomParamName, MyDoc, InstanceTypeEither)
                            GoTo DoneHere
                        End If
                    Catch ex As Exception
                    End Try
                End If
            ElseIf ParameterName.ToLower = "element.pinned" Then
                ' Stays empty if reading Pinned throws. Otherwise the result is "1" for pinned
                ' and "0" for not pinned.
                strReturnValue = ""
                Try
                    If currentElement.Pinned = True Then strReturnValue = "1" Else strReturnValue = "0"
                Catch ex As Exception
                End Try
                Return strReturnValue

                'get the x of the pinpoint/locationline
            ElseIf ParameterName.ToLower = "location.x" Then
                'get the point location, if it is a Locartionpoint
                Dim FirstP As XYZ
                ' Location choice for "location.x", "location.y" and "location.z": an
                ' insertion point, else the start (index 0) of a location curve, else the
                ' origin. Viewports and tags may then override it.
                Dim rvtLocationPoint As Autodesk.Revit.DB.LocationPoint = TryCast(currentElement.Location, Autodesk.Revit.DB.LocationPoint)
                If rvtLocationPoint Is Nothing Then
                    Dim rvtLocationSegment As Autodesk.Revit.DB.LocationCurve = TryCast(currentElement.Location, Autodesk.Revit.DB.LocationCurve)
                    If rvtLocationSegment Is Nothing Then
                        FirstP = New XYZ(0, 0, 0)
                    Else
                        FirstP = New XYZ( _
                          rvtLocationSegment.Curve.GetEndPoint(0).X, _
                          rvtLocationSegment.Curve.GetEndPoint(0).Y, _
                          rvtLocationSegment.Curve.GetEndPoint(0).Z)
                    End If
                Else
                    FirstP = New XYZ( _
                      rvtLocationPoint.Point.X, _
                      rvtLocationPoint.Point.Y, _
                      rvtLocationPoint.Point.Z)
                End If

                'NOW CHECK FOR 2D LOCATIONS BASED ON VIEWS
                Dim rvtViewport As Autodesk.Revit.DB.Viewport = TryCast(currentElement, Autodesk.Revit.DB.Viewport)
                ' A viewport with no location gets the origin above. When its sheet can be
                ' resolved, the position on that sheet replaces it.
                If rvtViewport Is Nothing Then
                Else
                    'OK -- we have a VIEWPORT. FIRST see if it there is a viewtag
                    Dim SheetofView As Autodesk.Revit.DB.ViewSheet = GetViewSheetFromViewport(rvtViewport, MyDoc)
                    If SheetofView Is Nothing Then
                    Else
                        'SO it is a viewport -- where on the sheet?
                        FirstP = GetViewPositionOnSheet(currentElement, SheetofView, False, MyDoc)
                        ''SO - WE HAVE A VIEWPORT 
                    End If
                End If

                'NOW CHECK FOR 2D LOCATIONS BASED ON VIEWS
                Dim rvtText As Autodesk.Revit.DB.IndependentTag = TryCast(currentElement, Autodesk.Revit.DB.IndependentTag)
                ' For independent tags the tag head position replaces any model location. This
                ' check comes after the viewport check, so a tag always reports its head.
                If rvtText Is Nothing Then
                Else
                    FirstP = rvtText.TagHeadPosition
                End If

                ' Converted from internal feet to project units like every other coordinate
                ' key.
                Return CStr(ConvertFeetToProjectUnits(FirstP.X, MyDoc))

                'get the y of the pinpoint/locationline
            ElseIf ParameterName.ToLower = "location.y" Then

                'get the point location, if it is a Locartionpoint
                Dim FirstP As XYZ
                ' Same location choice as "location.x", keeping the Y component.
                Dim rvtLocationPoint As Autodesk.Revit.DB.LocationPoint = TryCast(currentElement.Location, Autodesk.Revit.DB.LocationPoint)
                If rvtLocationPoint Is Nothing Then
                    Dim rvtLocationSegment As Autodesk.Revit.DB.LocationCurve = TryCast(currentElement.Location, Autodesk.Revit.DB.LocationCurve)
                    If rvtLocationSegment Is Nothing Then
                        FirstP = New XYZ(0, 0, 0)
                    Else
                        FirstP = New XYZ( _
                          rvtLocationSegment.Curve.GetEndPoint(0).X, _
                          rvtLocationSegment.Curve.GetEndPoint(0).Y, _
                          rvtLocationSegment.Curve.GetEndPoint(0).Z)
                    End If
                Else
                    FirstP = New XYZ( _
                      rvtLocationPoint.Point.X, _
                      rvtLocationPoint.Point.Y, _
                      rvtLocationPoint.Point.Z)
                End If


                ' Viewports placed on a resolvable sheet report their sheet position instead.
                Dim rvtViewport As Autodesk.Revit.DB.Viewport = TryCast(currentElement, Autodesk.Revit.DB.Viewport)
                If rvtViewport Is Nothing Then
                Else
                    'OK -- we have a VIEWPORT. FIRST see if it there is a viewtag
                    Dim SheetofView As Autodesk.Revit.DB.ViewSheet = GetViewSheetFromViewport(rvtViewport, MyDoc)
                    If SheetofView Is Nothing Then
                    Else
                        'SO it is a viewport -- where on the sheet?
                        FirstP = GetViewPositionOnSheet(currentElement, SheetofView, False, MyDoc)
                        ''SO - WE HAVE A VIEWPORT 
                    End If
                End If

                ' Tags report the Y of their head position.
                Dim rvtText As Autodesk.Revit.DB.IndependentTag = TryCast(currentElement, Autodesk.Revit.DB.IndependentTag)
                If rvtText Is Nothing Then
                Else
                    FirstP = rvtText.TagHeadPosition
                End If


                ' The Y value is converted to project units before it is returned.
                Return CStr(ConvertFeetToProjectUnits(FirstP.Y, MyDoc))

                'get the z of the pinpoint/locationline
            ElseIf ParameterName.ToLower = "location.z" Then

                'get the point location, if it is a Locartionpoint
                Dim FirstP As XYZ
                ' Same location choice as "location.x", keeping the Z component.
                Dim rvtLocationPoint As Autodesk.Revit.DB.LocationPoint = TryCast(currentElement.Location, Autodesk.Revit.DB.LocationPoint)
                If rvtLocationPoint Is Nothing Then
                    Dim rvtLocationSegment As Autodesk.Revit.DB.LocationCurve = TryCast(currentElement.Location, Autodesk.Revit.DB.LocationCurve)
                    If rvtLocationSegment Is Nothing Then
                        FirstP = New XYZ(0, 0, 0)
                    Else
                        FirstP = New XYZ( _
                          rvtLocationSegment.Curve.GetEndPoint(0).X, _
                          rvtLocationSegment.Curve.GetEndPoint(0).Y, _
                          rvtLocationSegment.Curve.GetEndPoint(0).Z)
                    End If
                Else
                    FirstP = New XYZ( _
                      rvtLocationPoint.Point.X, _
                      rvtLocationPoint.Point.Y, _
                      rvtLocationPoint.Point.Z)
                End If

                'NOW CHECK FOR 2D LOCATIONS BASED ON VIEWS
                Dim rvtViewport As Autodesk.Revit.DB.Viewport = TryCast(currentElement, Autodesk.Revit.DB.Viewport)
                ' Only the viewport override is applied in this branch. Independent tags keep
                ' their location-based value here.
                If rvtViewport Is Nothing Then
                Else
                    'OK -- we have a VIEWPORT. FIRST see if it there is a viewtag
                    Dim SheetofView As Autodesk.Revit.DB.ViewSheet = GetViewSheetFromViewport(rvtViewport, MyDoc)
                    If SheetofView Is Nothing Then
                    Else
                        'SO it is a viewport -- where on the sheet?
                        FirstP = GetViewPositionOnSheet(currentElement, SheetofView, False, MyDoc)
                        ''SO - WE HAVE A VIEWPORT 
                    End If
                End If

                ' The Z value is converted to project units before it is returned.
                Return CStr(ConvertFeetToProjectUnits(FirstP.Z, MyDoc))

                'get the CENTER the geometry in the X direction (incorrect for text notes and dimensions -- which is for alignment)
            ElseIf ParameterName.ToLower = "geometry.center.x" Then
                ' The XYZ built here is replaced immediately by the helper's result. The
                ' centre comes entirely from GetCenterOfObjectGeometry.
                Dim ptCenter As New XYZ
                ptCenter = GetCenterOfObjectGeometry(currentElement, MyDoc)

                ' Each centre key recomputes the whole geometry centre and keeps one
                ' component, so reading X, Y and Z costs three geometry passes.
                Return CStr(ConvertFeetToProjectUnits(ptCenter.X, MyDoc))

            ElseIf ParameterName.ToLower = "geometry.center.y" Then
                Dim ptCenter As New XYZ
                ' Recomputes the centre, this time keeping Y.
                ptCenter = GetCenterOfObjectGeometry(currentElement, MyDoc)
                Return CStr(ConvertFeetToProjectUnits(ptCenter.Y, MyDoc))

            ElseIf ParameterName.ToLower = "geometry.center.z" Then
                Dim ptCenter As New XYZ
                ' Recomputes the centre, this time keeping Z.
                ptCenter = GetCenterOfObjectGeometry(currentElement, MyDoc)
                Return CStr(ConvertFeetToProjectUnits(ptCenter.Z, MyDoc))

            ElseIf ParameterName.ToLower = "project.filepath" Then
                ' The path of the element's own document is used, which may differ from MyDoc
                ' for linked elements. A workshared file reports its central model path in
                ' user-visible form.
                If Not currentElement.Document.GetWorksharingCentralModelPath Is Nothing Then
                    strReturnValue = ModelPathUtils.ConvertModelPathToUserVisiblePath(currentElement.Document.GetWorksharingCentralModelPath)
                End If
                ' When the document has no central path, strReturnValue is still Nothing,
                ' which VB treats as equal to vbNullString. The local PathName is then used,
                ' and it is empty for a file never saved.
                If strReturnValue = vbNullString Then strReturnValue = currentElement.Document.PathName
                Return strReturnValue

            ElseIf ParameterName.ToLower = "property.isworkplaneflipped" Then
                ' Elements that are not family instances fall through to the final empty
                ' return.
                Dim RevitFamilyInst As Autodesk.Revit.DB.FamilyInstance = TryCast(currentElement, FamilyInstance)
                If RevitFamilyInst Is Nothing Then
                Else
                    Dim valueString As String
                    ' An empty string means the instance cannot flip its work plane, which
                    ' keeps it apart from "0", meaning not flipped.
                    If RevitFamilyInst.CanFlipWorkPlane Then
                        If RevitFamilyInst.IsWorkPlaneFlipped Then
                            valueString = "1"
                        Else
                            valueString = "0"
                        End If
                    Else
                        valueString = ""
                    End If
                    Return valueString

                End If

            ElseIf ParameterName.ToLower = "view.visualstyle" Then

                ' Plans, 3D views, sections and then any other View are tried in that order.
                ' Elements that are not views return "".
                Dim RevitView As ViewPlan = TryCast(currentElement, ViewPlan)
                Dim DDL As String = ""
                If RevitView Is Nothing Then

                    Dim RevitView3d As View3D = TryCast(currentElement, View3D)
                    If RevitView3d IsNot Nothing Then

                        ' The DisplayStyle enum names are mapped to the names shown in the
                        ' interface: HLR becomes "Hidden Line", RealisticWithEdges becomes
                        ' "Realistic", ShadingWithEdges becomes "Shaded" and FlatColors
                        ' becomes "Consistent Colors". Any other style is returned under its
                        ' enum name.
                        If RevitView3d.DisplayStyle.ToString = "HLR" Then
                            DDL = "Hidden Line"
                        ElseIf RevitView3d.DisplayStyle.ToString = "RealisticWithEdges" Then
                            DDL = "Realistic"
                        ElseIf RevitView3d.DisplayStyle.ToString = "ShadingWithEdges" Then
                            DDL = "Shaded"
                        ElseIf RevitView3d.DisplayStyle.ToString = "FlatColors" Then
                            DDL = "Consistent Colors"
                        Else
                            DDL = RevitView3d.DisplayStyle.ToString
                        End If
                    Else
                        Dim revitSectionView As Autodesk.Revit.DB.ViewSection = TryCast(currentElement, Autodesk.Revit.DB.ViewSection)
                        If revitSectionView IsNot Nothing Then

                            ' Same mapping as for 3D views, applied to section views.
                            If revitSectionView.DisplayStyle.ToString = "HLR" Then
                                DDL = "Hidden Line"
                            ElseIf revitSectionView.DisplayStyle.ToString = "RealisticWithEdges" Then
                                DDL = "Realistic"
                            ElseIf revitSectionView.DisplayStyle.ToString = "ShadingWithEdges" Then
                                DDL = "Shaded"
                            ElseIf revitSectionView.DisplayStyle.ToString = "FlatColors" Then
                                DDL = "Consistent Colors"
                            Else
                                DDL = revitSectionView.DisplayStyle.ToString
                            End If
                        Else
                            Dim RView As Autodesk.Revit.DB.View = TryCast(currentElement, Autodesk.Revit.DB.View)
                            If RView IsNot Nothing Then

                                ' Same mapping, for any other kind of View.
                                If RView.DisplayStyle.ToString = "HLR" Then
                                    DDL = "Hidden Line"
                                ElseIf RView.DisplayStyle.ToString = "RealisticWithEdges" Then
                                    DDL = "Realistic"
                                ElseIf RView.DisplayStyle.ToString = "ShadingWithEdges" Then
                                    DDL = "Shaded"
                                ElseIf RView.DisplayStyle.ToString = "FlatColors" Then
                                    DDL = "Consistent Colors"
                                Else
                                    DDL = RView.DisplayStyle.ToString
                                End If

                            End If
                        End If

                    End If

                Else

                    ' Same mapping, for plan views.
                    If RevitView.DisplayStyle.ToString = "HLR" Then
                        DDL = "Hidden Line"
                    ElseIf RevitView.DisplayStyle.ToString = "RealisticWithEdges" Then
                        DDL = "Realistic"
                    ElseIf RevitView.DisplayStyle.ToString = "ShadingWithEdges" Then
                        DDL = "Shaded"
                    ElseIf RevitView.DisplayStyle.ToString = "FlatColors" Then
                        DDL = "Consistent Colors"
                    Else
                        DDL = RevitView.DisplayStyle.ToString
                    End If

                End If

                Try

                Catch ex As Exception
                End Try
                ' Returns the label from whichever view branch matched, or "" when none did.
                Return DDL


            ElseIf ParameterName.ToLower = "worksharing.createdby" Then
                'Gets the created by text of the selected element.

                Try
                    Dim tooltipInfo As WorksharingTooltipInfo
                    ' Reads the worksharing tooltip data for the element in MyDoc. If the call
                    ' throws, the branch falls through to the final empty return.
                    tooltipInfo = WorksharingUtils.GetWorksharingTooltipInfo(MyDoc, currentElement.Id)
                    ' Creator is the name of the user who created the element.
                    strReturnValue = tooltipInfo.Creator
                    GoTo DoneHere
                Catch ex As Exception
                End Try

            ElseIf ParameterName.ToLower = "worksharing.currentowner" Then
                'Gets the owner of the selected element. You may not have propertiesRead access to an active project, which can cause the owner name to be blank.

                Try
                    Dim tooltipInfo As WorksharingTooltipInfo

                    'GET THE CURRENT OWNER
                    tooltipInfo = WorksharingUtils.GetWorksharingTooltipInfo(MyDoc, currentElement.Id)
                    strReturnValue = tooltipInfo.Owner
                    GoTo DoneHere
                Catch ex As Exception
                End Try

            ElseIf ParameterName.ToLower = "worksharing.lastupdateincentralby" Then
                'Gets name of the last editor of the selected element.

                Try
                    Dim tooltipInfo As WorksharingTooltipInfo
                    ' Uses the same tooltip call as the two keys above and keeps
                    ' LastChangedBy.
                    tooltipInfo = WorksharingUtils.GetWorksharingTooltipInfo(MyDoc, currentElement.Id)
                    strReturnValue = tooltipInfo.LastChangedBy
                    GoTo DoneHere
                Catch ex As Exception
                End Try

            ElseIf ParameterName.ToLower = "guid" Then
                'returns the REVIT GUID - not thr IFC Guid, which is a Parameter
                Try
                    ' UniqueId is Revit's stable identifier string, unlike the numeric id
                    ' returned by "elementid".
                    strReturnValue = currentElement.UniqueId.ToString
                    GoTo DoneHere
                Catch ex As Exception
                End Try

            ElseIf ParameterName.ToLower = "elementid" Then
                ' Returns the numeric ElementId as text. It has no Try, so it relies on the
                ' Nothing check at the top.
                Return currentElement.Id.IntegerValue.ToString

            ElseIf ParameterName.ToLower = "rotation.degrees" Then 'returns angle between +PI (negative) and -PI (Positive) -- so the value is negative until PI and then restarts as positive.

                'ROOMS CAN NOT BE ROTATED - first test for LOADABLE FAMILY OBJECTS 
                Dim rvtFamilyInstance As Autodesk.Revit.DB.FamilyInstance = TryCast(currentElement, Autodesk.Revit.DB.FamilyInstance)
                ' Family instance rotation comes from the hand orientation. Walls use their
                ' Orientation below. Other elements fall through to "".
                If Not rvtFamilyInstance Is Nothing Then
                    Dim rvtFacing As XYZ = New XYZ()
                    rvtFacing = rvtFamilyInstance.FacingOrientation
                    Dim rvtHand As XYZ = New XYZ()
                    rvtHand = rvtFamilyInstance.HandOrientation
                    ' When the facing vector has no horizontal part, the hand vector is turned
                    ' 90 degrees by mapping (x, y) to (y, -x). For example, hand (1,0,0)
                    ' becomes (0,-1,0), and the result is -90.
                    If Math.Abs(rvtFacing.X) < 0.0001 And Math.Abs(rvtFacing.Y) < 0.0001 Then
                        rvtHand = New XYZ(rvtHand.Y, -rvtHand.X, rvtHand.Z)
                        rvtFacing = New XYZ(rvtHand.Y, -rvtHand.X, rvtHand.Z)
                    End If
                    ' Atan2 gives the angle of the horizontal hand vector in radians from -π
                    ' to π. Hand (0,1,0) gives π/2, which is 90 after conversion.
                    Dim dRotation As Double = System.Math.Atan2(rvtHand.Y, rvtHand.X)
                    ' Converted to degrees and rounded to 3 decimals. For example, 0.7853981
                    ' radians becomes 45.
                    Return CStr(System.Math.Round(dRotation * 180 / Math.PI, 3))
                End If

                'NOW TEST FOR THE WALLS
                Dim rvtWall As Autodesk.Revit.DB.Wall = TryCast(currentElement, Autodesk.Revit.DB.Wall)
                If Not rvtWall Is Nothing Then
                    Dim rvtOrientation As XYZ = New XYZ()
                    rvtOrientation = rvtWall.Orientation
                    ' The wall's Orientation vector is turned into an angle the same way.
                    ' Orientation (-1,0,0) gives 180.
                    Dim dRotation As Double = System.Math.Atan2(rvtOrientation.Y, rvtOrientation.X)
                    Return CStr(System.Math.Round(dRotation * 180 / Math.PI, 3))
                End If

            Else
                ' Any key not handled above is treated as an ordinary parameter name and
                ' passed to the parameter lookup helper with the instance-or-type choice.
                Return GetParameterValuebyName(currentElement, ParameterName, MyDoc, InstanceTypeEither)

            End If

        End If

        ' Reached when a matched branch neither returned nor jumped, such as a wrong element
        ' type or a swallowed exception, so those cases give an empty string.
        Return ""

' Branches that store their answer in strReturnValue and jump here: owner view, space boundary,
' room, space, worksharing and guid.
DoneHere:
        Return strReturnValue

    End Function

End Class
