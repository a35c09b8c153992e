Imports System

Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices

Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Turns number text in either comma or period notation into a Double under the current
    ''' culture. Empty text gives 0, and text that CDbl still cannot read after cleaning raises its
    ''' usual conversion exception, which is not caught here.
    ''' </summary>
    Function RegionalConvertToDBLFromText(ByVal texto) As Double 'string
        If texto = "" Then
            texto = "0"
        End If 'this converts everything except an empty string
        'and simply returns a cleaned text string for input into the parameters
        Dim CleanText
        ' Inner spaces are removed as well, so "1 234,5" is treated like "1234,5".
        CleanText = Trim(texto)
        CleanText = Replace(CleanText, " ", "") 'remove all spaces

        Dim DecimalPointChar, DigitGroupingChar 'identify comma and period characters
        ' Probes the current culture: if CDbl reads "3,24" as 324, the comma is a grouping symbol
        ' and the period is the decimal point; otherwise the roles are reversed.
        If CDbl("3,24") = 324 Then
            DecimalPointChar = "."
            DigitGroupingChar = ","
        Else
            DecimalPointChar = ","
            DigitGroupingChar = "."
        End If
        'clean text to remove any digit groups,
        'and only leave the decimal point active
        'that way, numbers in text form can be read by cDbl()
        If InStr(CleanText, DecimalPointChar) > 0 Then
            ' With a period decimal point, "1,234.5" has the decimal point after the comma, so the
            ' commas are dropped to give "1234.5" (1234.5).
            If InStr(CleanText, DigitGroupingChar) > 0 Then 'if there are some digit grouping symbols being used
                'to simplify the problem, handle the case where a comma and period
                'are being used in a clean string: take off the symbol to the left of the
                If InStr(CleanText, DecimalPointChar) > InStr(CleanText, DigitGroupingChar) Then
                    CleanText = Replace(CleanText, DigitGroupingChar, "") 'remove the comma
                Else 'the period comes before the comma
                    ' Here the grouping symbol comes last, as in "1.234,5" under a period culture:
                    ' the periods are dropped to give "1234,5", and then the comma becomes the
                    ' decimal point, giving "1234.5".
                    CleanText = Replace(CleanText, DecimalPointChar, "")
                    CleanText = Replace(CleanText, DigitGroupingChar, DecimalPointChar)
                End If
            End If
        Else 'swap out all digit grouping symbols, and allow the conversion to number to occur
            ' With no decimal point present, every grouping symbol is read as a decimal point, so
            ' "3,5" gives 3.5 and "1,234" gives 1.234.
            CleanText = Replace(CleanText, DigitGroupingChar, DecimalPointChar) 'replace the comma with a period
        End If
        Return CDbl(CleanText)
    End Function

    ''' <summary>
    ''' Builds the names offered in the dialog. It starts with fixed pseudo-property names, then
    ''' adds, once per distinct family, wall width, room parameters (prefixed "Room: "), space
    ''' parameters (prefixed "Space: ") and the element's instance and type parameter names, all
    ''' without duplicates. Flags gathered along the way add "Sheet Number" and "OwnerView" at the
    ''' end.
    ''' </summary>
    Public Function GetListOfPropertiesAndParametersFromSet() As String()
        ' This returns a list of the parameters/properties of the current selected elements.
        ' This also includes the properties of the room/space/linked room of the element.
        Dim ListOfFamilies() As String = Nothing
        ' Grown one slot at a time with ReDim Preserve; current is always the next free index,
        ' which equals the array's length.
        Dim ListOfParamsAndProps() As String = Nothing
        ' Declared outside the loop. It is only non-Nothing once a room has been loaded and
        ' ShouldLoadRoom set, so each new room search starts from Nothing.
        Dim ObjCurrentRoom As Autodesk.Revit.DB.Architecture.Room = Nothing
        Dim numFamilies As Integer = 0
        Dim current As Integer = 0
        Dim ShouldLoadView As Boolean = False
        Dim ShouldLoadElemView As Boolean = False
        Dim ShouldLoadRoom As Boolean = False
        Dim ShouldLoadSpace As Boolean = False
        Dim ShouldLoadElemWall As Boolean = False

        ' An empty selection returns a one-item array holding an empty string rather than Nothing,
        ' so callers can always index item 0.
        If ElementsToModify.Size = 0 Then
            ReDim Preserve ListOfParamsAndProps(current)
            ListOfParamsAndProps(current) = ""
            Return ListOfParamsAndProps
        End If

        ' These fixed names always come first and in this order, ahead of any parameter names
        ' found on the elements.
        ReDim Preserve ListOfParamsAndProps(current)
        ListOfParamsAndProps(current) = "Type"
        current += 1
        ReDim Preserve ListOfParamsAndProps(current)
        ListOfParamsAndProps(current) = "Family"
        current += 1
        ReDim Preserve ListOfParamsAndProps(current)
        ListOfParamsAndProps(current) = "Family and Type"
        current += 1
        ReDim Preserve ListOfParamsAndProps(current)
        ListOfParamsAndProps(current) = "Space.Boundary"
        current += 1
        ReDim Preserve ListOfParamsAndProps(current)
        ListOfParamsAndProps(current) = "Property.Host"
        current += 1
        ReDim Preserve ListOfParamsAndProps(current)
        ListOfParamsAndProps(current) = "Category"
        current += 1
        ReDim Preserve ListOfParamsAndProps(current)
        ListOfParamsAndProps(current) = "Property.IsWorkPlaneFlipped"
        current += 1
        ReDim Preserve ListOfParamsAndProps(current)
        ListOfParamsAndProps(current) = "Rotation.Degrees"
        current += 1
        ReDim Preserve ListOfParamsAndProps(current)
        ListOfParamsAndProps(current) = "Location.X"
        current += 1
        ReDim Preserve ListOfParamsAndProps(current)
        ListOfParamsAndProps(current) = "Location.Y"
        current += 1
        ReDim Preserve ListOfParamsAndProps(current)
        ListOfParamsAndProps(current) = "Location.Z"
        current += 1
        ReDim Preserve ListOfParamsAndProps(current)
        ListOfParamsAndProps(current) = "Geometry.Edges"
        current += 1
        ReDim Preserve ListOfParamsAndProps(current)
        ListOfParamsAndProps(current) = "Geometry.Center.X"
        current += 1
        ReDim Preserve ListOfParamsAndProps(current)
        ListOfParamsAndProps(current) = "Geometry.Center.Y"
        current += 1
        ReDim Preserve ListOfParamsAndProps(current)
        ListOfParamsAndProps(current) = "Geometry.Center.Z"
        current += 1
        ReDim Preserve ListOfParamsAndProps(current)
        ListOfParamsAndProps(current) = "Element.Pinned"
        current += 1
        ReDim Preserve ListOfParamsAndProps(current)
        ListOfParamsAndProps(current) = "Location.EndPointX"
        current += 1
        ReDim Preserve ListOfParamsAndProps(current)
        ListOfParamsAndProps(current) = "Location.EndPointY"
        current += 1
        ReDim Preserve ListOfParamsAndProps(current)
        ListOfParamsAndProps(current) = "Location.EndPointZ"
        current += 1
        ReDim Preserve ListOfParamsAndProps(current)
        ListOfParamsAndProps(current) = "View.VisualStyle"
        current += 1
        ReDim Preserve ListOfParamsAndProps(current)
        ListOfParamsAndProps(current) = "Project.FilePath"
        current += 1
        ReDim Preserve ListOfParamsAndProps(current)
        ListOfParamsAndProps(current) = "Worksharing.CreatedBy"
        current += 1
        ReDim Preserve ListOfParamsAndProps(current)
        ListOfParamsAndProps(current) = "Worksharing.CurrentOwner"
        current += 1
        ReDim Preserve ListOfParamsAndProps(current)
        ListOfParamsAndProps(current) = "Worksharing.LastUpdateInCentralBy"
        current += 1
        ReDim Preserve ListOfParamsAndProps(current)
        ListOfParamsAndProps(current) = "GUID"
        current += 1
        ReDim Preserve ListOfParamsAndProps(current)
        ListOfParamsAndProps(current) = "ElementID"
        current += 1
        ' Each element's family string decides whether the element is examined at all; later
        ' elements of a family already seen add nothing.
        For Each CurrElem As Element In ElementsToModify
            FamilyName = GetFamilyStringFromElement(CurrElem, MyDoc)
            ' ListOfFamilies is Nothing until the first family is recorded, and OrElse keeps
            ' Array.IndexOf from being called on Nothing.
            If ListOfFamilies Is Nothing OrElse Array.IndexOf(ListOfFamilies, FamilyName) <= -1 Then
                ' "Wall.Width" is added at most once, for the first wall among the new families.
                If ShouldLoadElemWall = False AndAlso TryCast(CurrElem, Wall) IsNot Nothing Then
                    ReDim Preserve ListOfParamsAndProps(current)
                    ListOfParamsAndProps(current) = "Wall.Width"
                    current += 1
                    ShouldLoadElemWall = True
                End If
                ' Only records that a view was selected; "Sheet Number" is appended after the
                ' loop.
                If ShouldLoadView = False AndAlso TryCast(CurrElem, View) IsNot Nothing Then
                    ShouldLoadView = True
                End If
                ' Any exception while reading the category is swallowed, leaving the flag False
                ' for this element.
                If ShouldLoadElemView = False Then
                    Try
                        If CurrElem.Category IsNot Nothing Then
                            If CurrElem.Category.Name.ToString = "View Reference" Then
                                ShouldLoadElemView = True
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                End If
                ' Room and space parameters are loaded from the first element that yields a room
                ' or space respectively; after that these lookups are skipped.
                If ShouldLoadRoom = False Or ShouldLoadSpace = False Then
                    If ShouldLoadRoom = False Then
                        Dim BoundaryOK As Boolean = False
                        ' BoundaryOK becomes True only when the Room property could be read
                        ' without an exception, so the linked-model search below runs only for
                        ' family instances and spaces.
                        If TypeOf CurrElem Is FamilyInstance Then
                            Dim CurrFam As FamilyInstance = CurrElem
                            Try
                                ObjCurrentRoom = CurrFam.Room
                                BoundaryOK = True
                            Catch ex As Exception
                            End Try
                        ElseIf TypeOf CurrElem Is Mechanical.Space Then
                            Dim CurrSpace As Mechanical.Space = CurrElem
                            Try
                                ObjCurrentRoom = CurrSpace.Room
                                BoundaryOK = True
                            Catch ex As Exception
                            End Try
                        End If
                        ' No room in the host document: try to find one in a linked model at the
                        ' element's location.
                        If ObjCurrentRoom Is Nothing And BoundaryOK Then
                            Dim LinkedDocuments As DocumentSet = GetLinkedDocuments(MyDoc)
                            For Each LinkedDocument As Document In LinkedDocuments
                                ' Link instances are collected from the host document. The first
                                ' one whose name starts with the linked document's title supplies
                                ' the transform whose inverse maps host coordinates into that link.
                                Dim collector As New FilteredElementCollector(MyDoc)
                                Dim ObjFamilyInstanceCollection As IList(Of Element) = collector.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkInstance)).ToElements()
                                Dim TotalTransform As Transform
                                For Each ObjRoomLink As Element In ObjFamilyInstanceCollection
                                    Try
                                        Dim CurrentRevitLinkInstance As RevitLinkInstance = TryCast(ObjRoomLink, RevitLinkInstance)
                                        If CurrentRevitLinkInstance IsNot Nothing Then
                                            If CurrentRevitLinkInstance.Name.StartsWith(LinkedDocument.Title) Then
                                                TotalTransform = CurrentRevitLinkInstance.GetTotalTransform()
                                                Exit For
                                            End If
                                        End If
                                    Catch ex As Exception
                                    End Try
                                Next
                                ' A point-based element uses its insertion point, and a
                                ' curve-based element uses the curve's start point
                                ' (GetEndPoint(0)). Any other location leaves ptLoc Nothing, and
                                ' the next linked document is tried.
                                Dim ObjLocP As LocationPoint = TryCast(CurrElem.Location, LocationPoint)
                                Dim ObjLocC As LocationCurve
                                Dim ptLoc As XYZ
                                If ObjLocP IsNot Nothing Then
                                    ptLoc = (New XYZ(ObjLocP.Point.X, ObjLocP.Point.Y, ObjLocP.Point.Z))
                                Else
                                    ObjLocC = TryCast(CurrElem.Location, LocationCurve)
                                    If ObjLocC IsNot Nothing Then
                                        ptLoc = (New XYZ(ObjLocC.Curve.GetEndPoint(0).X, ObjLocC.Curve.GetEndPoint(0).Y, ObjLocC.Curve.GetEndPoint(0).Z))
                                    End If
                                End If
                                ' When no link instance name matched, the host-coordinate point is
                                ' used unchanged in the linked document.
                                If Not (TotalTransform Is Nothing) And Not (ptLoc Is Nothing) Then
                                    ptLoc = TotalTransform.Inverse.OfPoint(ptLoc)
                                End If
                                If ptLoc IsNot Nothing Then
                                    ' GetRoomAtPoint finds the room in the linked document that
                                    ' contains the transformed point.
                                    ObjCurrentRoom = LinkedDocument.GetRoomAtPoint(ptLoc)
                                    If ObjCurrentRoom IsNot Nothing Then
                                        Exit For
                                    Else
                                        ' For a space with no containing room, falls back to a
                                        ' room whose own location point is within the API's
                                        ' tolerance of the space point. The last such room wins,
                                        ' and rooms without a point location throw and are skipped
                                        ' by the Catch.
                                        If TypeOf CurrElem Is Mechanical.Space Then
                                            Dim colection As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Rooms, LinkedDocument)
                                            Dim CurrMepSpc As Mechanical.Space = CurrElem
                                            For Each roomi As Element In colection
                                                Try
                                                    Dim pt2XYZ As Autodesk.Revit.DB.Architecture.Room = TryCast(roomi, Autodesk.Revit.DB.Architecture.Room)
                                                    Dim location As LocationPoint = TryCast(roomi.Location, LocationPoint)
                                                    Dim ptcXYZ As XYZ = New XYZ(location.Point.X, location.Point.Y, location.Point.Z)
                                                    If ptLoc.IsAlmostEqualTo(ptcXYZ) Then
                                                        ObjCurrentRoom = pt2XYZ
                                                    End If
                                                Catch ex As Exception
                                                End Try
                                            Next
                                        End If
                                    End If
                                    ' Once a location point exists, only this first linked
                                    ' document is searched, whether or not a room was found.
                                    Exit For
                                End If
                            Next
                        End If
                        If ObjCurrentRoom IsNot Nothing Then
                            ' Room parameter names are stored with a "Room: " prefix, so they
                            ' never clash with the element's own parameter names, and repeats are
                            ' skipped.
                            Dim CurrentElementParameters As ParameterSetIterator = ObjCurrentRoom.Parameters.GetEnumerator
                            While (CurrentElementParameters.MoveNext)
                                Dim CurrentElementParameter As Parameter = CurrentElementParameters.Current
                                If CurrentElementParameter.Definition IsNot Nothing Then
                                    If ListOfParamsAndProps Is Nothing OrElse Array.IndexOf(ListOfParamsAndProps, "Room: " & CurrentElementParameter.Definition.Name) <= -1 Then
                                        ReDim Preserve ListOfParamsAndProps(current)
                                        ListOfParamsAndProps(current) = "Room: " & CurrentElementParameter.Definition.Name
                                        current += 1
                                    End If
                                End If
                            End While
                            ' Set only when a room was actually found, so the next new-family
                            ' element tries again if this one had none.
                            ShouldLoadRoom = True
                        End If
                    End If
                    If ShouldLoadSpace = False Then
                        If TypeOf CurrElem Is FamilyInstance Then
                            Dim CurrFam As FamilyInstance = CurrElem
                            Dim CurrSpace As Autodesk.Revit.DB.Mechanical.Space = Nothing
                            Try
                                ' Reading Space can throw; any exception is swallowed and the
                                ' space parameters stay unloaded for this element.
                                CurrSpace = CurrFam.Space

                                If CurrSpace IsNot Nothing Then
                                    Dim CurrentElementParameters As ParameterSetIterator = CurrSpace.Parameters.GetEnumerator
                                    While (CurrentElementParameters.MoveNext)
                                        Dim CurrentElementParameter As Parameter = CurrentElementParameters.Current
                                        If CurrentElementParameter.Definition IsNot Nothing Then
                                            If ListOfParamsAndProps Is Nothing OrElse Array.IndexOf(ListOfParamsAndProps, "Space: " & CurrentElementParameter.Definition.Name) <= -1 Then
                                                ReDim Preserve ListOfParamsAndProps(current)
                                                ListOfParamsAndProps(current) = "Space: " & CurrentElementParameter.Definition.Name
                                                current += 1
                                            End If
                                        End If
                                    End While
                                    ' Like ShouldLoadRoom, this is set only when a space was found
                                    ' and its parameters added.
                                    ShouldLoadSpace = True
                                End If
                            Catch ex As Exception
                            End Try

                        End If
                    End If
                End If
                ' The family is recorded only after the room and space checks, so every later
                ' element of the same family is skipped at the IndexOf test above.
                ReDim Preserve ListOfFamilies(numFamilies)
                ListOfFamilies(numFamilies) = FamilyName
                numFamilies += 1
                ' Instance parameter names are added without a prefix. Parameters lacking a
                ' Definition are ignored, and names already present are not repeated.
                Dim CurrElemParameters As ParameterSetIterator = CurrElem.Parameters.GetEnumerator
                While (CurrElemParameters.MoveNext)
                    Dim CurrentElementParameter As Parameter = CurrElemParameters.Current
                    If CurrentElementParameter.Definition IsNot Nothing Then
                        If ListOfParamsAndProps Is Nothing OrElse Array.IndexOf(ListOfParamsAndProps, CurrentElementParameter.Definition.Name) <= -1 Then
                            ReDim Preserve ListOfParamsAndProps(current)
                            ListOfParamsAndProps(current) = CurrentElementParameter.Definition.Name
                            current += 1
                        End If
                    End If
                End While
                ' Type parameter names share the same unprefixed namespace, so a type parameter
                ' named like an instance parameter appears only once.
                Dim CurrentTypeParameters As ParameterSetIterator = GetTypeParameterSetIterator(CurrElem, MyDoc)
                ' The helper returns Nothing when the type cannot be read, so the check here is
                ' required.
                If CurrentTypeParameters IsNot Nothing Then
                    While (CurrentTypeParameters.MoveNext)
                        Dim CurrentTypeParameter As Parameter = CurrentTypeParameters.Current
                        If CurrentTypeParameter.Definition IsNot Nothing Then
                            If ListOfParamsAndProps Is Nothing OrElse Array.IndexOf(ListOfParamsAndProps, CurrentTypeParameter.Definition.Name) <= -1 Then
                                ReDim Preserve ListOfParamsAndProps(current)
                                ListOfParamsAndProps(current) = CurrentTypeParameter.Definition.Name
                                current += 1
                            End If
                        End If
                    End While
                End If
            End If
        Next
        ' "Sheet Number" is appended only if a view was selected and no element already
        ' contributed a parameter of that name.
        If ShouldLoadView And Array.IndexOf(ListOfParamsAndProps, "Sheet Number") <= -1 Then
            ReDim Preserve ListOfParamsAndProps(current)
            ListOfParamsAndProps(current) = "Sheet Number"
            current += 1
        End If
        ' "OwnerView" follows the same rule for elements whose category is "View Reference".
        If ShouldLoadElemView And Array.IndexOf(ListOfParamsAndProps, "OwnerView") <= -1 Then
            ReDim Preserve ListOfParamsAndProps(current)
            ListOfParamsAndProps(current) = "OwnerView"
            current += 1
        End If
        Return ListOfParamsAndProps
    End Function

    ''' <summary>
    ''' Returns the parameters of the element's type: the Symbol for a family instance, otherwise
    ''' the element found through GetTypeId. Any exception, such as a Nothing Symbol or an invalid
    ''' type id making GetElement return Nothing, ends in the Catch, and the function then returns
    ''' Nothing.
    ''' </summary>
    Private Function GetTypeParameterSetIterator(ByVal CurrentElem As Element, ByVal MyDoc As Document) As ParameterSetIterator
        'This function returns a parameterset iterator for either the current element's type or the current element itself.
        Try
            If TypeOf CurrentElem Is FamilyInstance Then
                'This there is no direct way to tell if a familyinstance has no symbol (family type). We always try first to get the type of the element which is the most common way to get properties of the family.
                'If the element is not a familyinstance (not loadable) then we check and we only try to get the element parameters directly. The catch exception is needed (ex. if we have a detail line).
                Dim fi As FamilyInstance = CType(CurrentElem, FamilyInstance)
                Return fi.Symbol.Parameters.GetEnumerator
            Else
                Dim CurrParams As ParameterSet = MyDoc.GetElement(CurrentElem.GetTypeId()).Parameters
                Return CurrParams.GetEnumerator
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' An element id counts as a key-schedule entry only when GetParameterOrPropertyValue reports
    ''' its family as "[System]" and the element has a parameter named "Key Name" in any letter
    ''' case. A missing element or any exception gives False.
    ''' </summary>
    Private Function IsKeyScheduleValue(ByVal CurrentElementID As ElementId) As Boolean
        Try
            Dim CurrElement As Element = MyDoc.GetElement(CurrentElementID)
            If CurrElement Is Nothing Then
                Return False
            End If
            ' The "[System]" text is compared exactly as returned, so any other family string
            ' means the element is not a key-schedule entry.
            Dim FamilyStr As String = GetParameterOrPropertyValue(CurrElement, "family", MyDoc, "Instance", False)
            If FamilyStr = "[System]" Then
                Dim StudyParam As Parameter
                Dim KeySchedNameDefined As Boolean = False
                Dim CurrentElementParameters As ParameterSetIterator = CurrElement.Parameters.GetEnumerator
                ' The scan stops at the first match. A parameter without a Definition throws here,
                ' and the Catch turns that into False.
                While (CurrentElementParameters.MoveNext)
                    StudyParam = CurrentElementParameters.Current
                    If UCase(StudyParam.Definition.Name) = "KEY NAME" Then
                        KeySchedNameDefined = True
                        Exit While
                    End If
                End While
                If KeySchedNameDefined Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
