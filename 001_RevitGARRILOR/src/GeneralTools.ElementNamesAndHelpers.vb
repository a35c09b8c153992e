' Shared helpers on GeneralTools for naming and handling Revit elements.
' GetFamilyNameAndTypeString joins the outputs of GetCategoryString, GetFamilyStringFromElement
' and GetTypeStringFromElement into one "[category]->family: type" label. Each of those three
' returns an empty string for Nothing, and falls back to the element's own or class name when the
' API throws. The remaining members stand alone: finding loaded linked documents, moving an
' element between two points, parsing numbers written with either decimal convention, collecting a
' category's instances, and setting Access macro-warning registry values.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical

' Members that GeneralTools and its callers call on it, written from their fullest copies elsewhere
' (ParameterXfmrForm.ValueChangerAndElementNames.vb, .ParameterListAndConversions.vb, .ParameterStats.vb, .Purge.vb, PSched2.DocumentAndSPFileParameters.vb) and from the inline registry code of ReferenceDB.
Partial Public Class GeneralTools

    Public Function GetTypeStringFromElement(ByVal ElementToProcess As Element, ByVal MyDoc As Document) As String
        If ElementToProcess Is Nothing Then
            Return ""
        End If
        Dim ElementToReturn As String = ""
        Dim sheet As ViewSheet = TryCast(ElementToProcess, ViewSheet)
        Dim views As View = TryCast(ElementToProcess, View)
        ' Views, sheets included since ViewSheet derives from View, are named by their own Name
        ' rather than by a type.
        If Not views Is Nothing Then
            Return views.Name
        End If
        If Not sheet Is Nothing Then
            Return sheet.Name
        End If
        Try
            Dim typeToCheck As ElementId = ElementToProcess.GetTypeId
            ' A type id of -1 means the element has no type, so its own Name is used. Otherwise
            ' the type element's Name is returned. Any exception also falls back to the element's
            ' Name.
            If typeToCheck.IntegerValue = -1 Then
                ElementToReturn = ElementToProcess.Name
            Else
                ElementToReturn = MyDoc.GetElement(typeToCheck).Name
            End If
        Catch ex As Exception
            ElementToReturn = ElementToProcess.Name
        End Try
        Return ElementToReturn
    End Function

    Public Function GetFamilyStringFromElement(ByVal ElementToProcess As Element, ByVal MyDoc As Document) As String
        If ElementToProcess Is Nothing Then
            Return ""
        End If
        Dim Familystring As String = ""
        Try
            ' An element without a category is labelled with its .NET class name, for example
            ' "ElementType". If reading that throws, its Name is used instead.
            If ElementToProcess.Category Is Nothing Then
                Try
                    Familystring = ElementToProcess.GetType.Name
                Catch ex As Exception
                    Familystring = ElementToProcess.Name
                End Try
                Dim ElementTypeName As String = ""
                Try
                    Dim tryelementtype As ElementType = TryCast(ElementToProcess, ElementType)
                    If tryelementtype IsNot Nothing Then
                        ElementTypeName = ""
                    End If
                Catch ex As Exception

                End Try

                If Not ElementTypeName = "" And Familystring = "ElementType" Then
                    Familystring = ElementTypeName
                End If

                ' Elements without a category jump straight to the return and skip all the family
                ' and view handling below.
                GoTo EndOfFamilyString
            End If

            ' In the two categories tested by id, an ElectricalSystem is labelled by its
            ' PanelName. Any other element there returns the initial empty string.
            If ElementToProcess.Category.Id.IntegerValue = -2008037 Or ElementToProcess.Category.Id.IntegerValue = -2008152 Then
                Dim elesys As ElectricalSystem = TryCast(ElementToProcess, ElectricalSystem)
                If elesys Is Nothing Then
                    GoTo EndOfFamilyString
                End If
                Familystring = elesys.PanelName
                GoTo EndOfFamilyString
            End If

            Dim famInst2 As FamilyInstance = TryCast(ElementToProcess, FamilyInstance)
            If Not famInst2 Is Nothing Then
                ' Family instances take the name of their symbol's family, so every type of one
                ' family shares this label.
                Familystring = famInst2.Symbol.Family.Name
                GoTo EndOfFamilyString
            Else
                Try
                    ' The remaining elements are keyed by their class name. A FamilySymbol or
                    ' RoomTagType gives its family's name. An IndependentTag gives the family of
                    ' its type. An ImportInstance gives its category name. Any other class keeps
                    ' the class name.
                    Familystring = ElementToProcess.GetType.Name
                    If Familystring.ToLower = "familysymbol" Then
                        Try
                            Dim famsym2 As FamilySymbol = TryCast(ElementToProcess, FamilySymbol)
                            Familystring = famsym2.Family.Name
                            GoTo EndOfStr
                        Catch ex As Exception
                            Dim errstr As String = ex.Message
                            GoTo EndOfStr
                        End Try
                    ElseIf Familystring.ToLower = "independenttag" Then
                        Dim elemtypefam As FamilySymbol = TryCast(MyDoc.GetElement(ElementToProcess.GetTypeId), FamilySymbol)
                        Familystring = elemtypefam.Family.Name
                    ElseIf Familystring.ToLower = "roomtagtype" Then
                        Try
                            Dim RoomSymbol As Architecture.RoomTagType = TryCast(ElementToProcess, Architecture.RoomTagType)
                            If Not RoomSymbol Is Nothing Then
                                Familystring = RoomSymbol.Family.Name
                            End If
                            GoTo EndOfStr
                        Catch ex As Exception
                            GoTo EndOfStr
                        End Try
                    ElseIf Familystring.ToLower = "importinstance" Then
                        Familystring = ElementToProcess.Category.Name.ToString
                    End If

EndOfStr:

                    ' The check is case-insensitive on the label built so far. Only elements that
                    ' really cast to View or Viewport are altered: a view template gets "Template"
                    ' appended (ViewPlan gives "ViewPlanTemplate"), and a viewport showing a
                    ' legend gets "Legend" prefixed (giving "LegendViewport").
                    If Familystring.ToLower.Contains("view") Then
                        Dim ViewView As View = TryCast(ElementToProcess, View)
                        If Not ViewView Is Nothing Then
                            Try
                                If ViewView.IsTemplate Then
                                    Familystring = Familystring & "Template"
                                End If
                            Catch ex As Exception
                                Dim errstr As String = ex.Message
                            End Try

                        End If
                        Dim ViewportView As Viewport = TryCast(ElementToProcess, Viewport)
                        If Not ViewportView Is Nothing Then
                            Try
                                Dim ViewonVportView As View = TryCast(MyDoc.GetElement(ViewportView.ViewId), View)
                                If ViewonVportView.ViewType = ViewType.Legend Then
                                    Familystring = "Legend" & Familystring
                                End If
                            Catch ex As Exception
                                Dim errstr As String = ex.Message
                            End Try
                        End If

                    End If
                Catch ex As Exception
                    ' A failure after the category test falls back to the element's Name. A
                    ' failure in the outer block falls back to the class name first.
                    Familystring = ElementToProcess.Name
                End Try
            End If
        Catch ex As Exception
            Try
                Familystring = ElementToProcess.GetType.Name
            Catch
                Familystring = ElementToProcess.Name
            End Try

        End Try
EndOfFamilyString:
        Return Familystring

    End Function

    Public Function GetFamilyNameAndTypeString(ByVal FamilyElementToProcess As Element, ByVal MyDoc As Document) As String
        If FamilyElementToProcess Is Nothing Then
            Return ""
        End If
        Dim FamilyReturnValue As String = GetFamilyStringFromElement(FamilyElementToProcess, MyDoc)
        Dim TypeReturnValue As String = GetTypeStringFromElement(FamilyElementToProcess, MyDoc)
        Dim FamilyResultText As String = FamilyReturnValue

        ' FamilyResultText keeps the bare family label, so the comparison below is not upset by
        ' the category prefix.
        FamilyReturnValue = "[" + GetCategoryString(FamilyElementToProcess, MyDoc) + "]->" + FamilyReturnValue

        ' The type part is added only when it differs from the family part. A ViewPlan named
        ' "Level 1" in the Views category yields "[ViewsPlan]->ViewPlan: Level 1". A category-less
        ' element whose Name equals its class name yields "[System]->ThatName".
        If FamilyResultText <> TypeReturnValue Then
            FamilyReturnValue = FamilyReturnValue + ": " + TypeReturnValue
        End If

        Return FamilyReturnValue
    End Function

    Public Function GetCategoryString(ByVal FamilyElementToProcess As Element, ByVal MyDoc As Document) As String
        If FamilyElementToProcess Is Nothing Then
            Return ""
        End If
        Dim categoryString As String
        Dim ViewTypeSuffix As String = ""
        Try
            ' Plans, 3D views and sections get a suffix that is appended after the category name.
            ' The first matching cast wins, and other views get no suffix.
            Dim ViewCheck As View = TryCast(FamilyElementToProcess, View)
            If Not IsNothing(ViewCheck) Then
                Dim ViewplanCheck As ViewPlan = TryCast(FamilyElementToProcess, ViewPlan)
                If Not IsNothing(ViewplanCheck) Then
                    ViewTypeSuffix = "Plan"
                    GoTo EndofViewType
                End If
                Dim View3DCheck As View3D = TryCast(FamilyElementToProcess, View3D)
                If Not IsNothing(View3DCheck) Then
                    ViewTypeSuffix = "3D"
                    GoTo EndofViewType
                End If
                Dim ViewSectionCheck As ViewSection = TryCast(FamilyElementToProcess, ViewSection)
                If Not IsNothing(ViewSectionCheck) Then
                    ViewTypeSuffix = "Section"
                    GoTo EndofViewType
                End If
EndofViewType:
            End If
        Catch ex As Exception
        End Try

        Try
            ' A missing category, or any exception while reading it, gives "System".
            If FamilyElementToProcess.Category Is Nothing Then
                categoryString = "System"
            Else
                Dim CategoryString1 As String = FamilyElementToProcess.Category.Name.ToString

                ' Any category whose name contains ".dwg" is grouped as "CAD Links", so each
                ' imported file does not get its own label.
                If CategoryString1.ToLower.Contains(".dwg") Then
                    CategoryString1 = "CAD Links"
                End If

                ' Subcategories are written as "Parent: Child", with the view suffix appended
                ' last.
                If FamilyElementToProcess.Category.Parent IsNot Nothing Then
                    categoryString = FamilyElementToProcess.Category.Parent.Name.ToString + ": " + CategoryString1
                Else
                    categoryString = CategoryString1
                End If
                categoryString = categoryString + ViewTypeSuffix
            End If

        Catch ex As Exception
            categoryString = "System"
        End Try
        Return categoryString
    End Function

    Public Function GetLinkedDocuments(ByVal MyCurrentDocument As Document) As DocumentSet
        Dim OutputDocumentSet As DocumentSet = New DocumentSet
        Dim Mylinkcollector As FilteredElementCollector = New FilteredElementCollector(MyCurrentDocument)
        ' Only link types are collected here, not their placed instances.
        Dim MyList As IList(Of Element) = Mylinkcollector.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkType)).ToElements
        For Each MyLinkElement As Element In MyList
            Try
                Dim MyLink As RevitLinkType = TryCast(MyLinkElement, RevitLinkType)
                ' A link is matched to an open document whose Title equals the link type's Name,
                ' and the first match wins. Links with no such loaded document, or that throw, are
                ' silently left out, so the set may be smaller than the number of links.
                For Each MyLoadedDoc As Document In MyCurrentDocument.Application.Documents
                    If MyLoadedDoc.Title.Equals(MyLink.Name) Then
                        OutputDocumentSet.Insert(MyLoadedDoc)
                        Exit For
                    End If
                Next
            Catch ex As Exception
            End Try
        Next
        Return OutputDocumentSet
    End Function

    Function MoveAtoB(ByVal myDoc As Document, ByVal currentElement As Element, ByVal myPoint1 As XYZ, ByVal myPoint2 As XYZ) As Boolean
        ' Equal points, compared within Revit's tolerance, mean nothing is moved.
        If myPoint1.IsAlmostEqualTo(myPoint2) Then
        Else
            Dim myMovementVector As XYZ
            Dim myTag As IndependentTag = TryCast(currentElement, IndependentTag)
            Dim myWire As Wire = TryCast(currentElement, Wire)
            Dim myConduit As Conduit = TryCast(currentElement, Conduit)
            ' Tags and conduits are never moved. Other elements move by the vector point2 minus
            ' point1. For example, (1,2,0) to (4,2,0) gives a vector of (3,0,0).
            If myTag Is Nothing And myConduit Is Nothing Then 'only move new point if not Tag or Conduit
                myMovementVector = New XYZ(CDbl(myPoint2.X - myPoint1.X), CDbl(myPoint2.Y - myPoint1.Y), CDbl(myPoint2.Z - myPoint1.Z))
                ' Wires are moved through their LocationCurve. Other elements go through
                ' ElementTransformUtils, but only when they are not pinned.
                If myWire Is Nothing Then
                    If Not currentElement.Pinned Then
                        ElementTransformUtils.MoveElement(myDoc, currentElement.Id, myMovementVector)
                    End If
                Else
                    Dim mylocation As LocationCurve = TryCast(currentElement.Location, LocationCurve)
                    mylocation.Move(myMovementVector)
                End If
            End If
        End If
    End Function

    Function RegionalConvertToDBLFromText(ByVal texto) As Double 'string
        ' An empty string becomes 0.
        If texto = "" Then
            texto = "0"
        End If 'this converts everything except an empty string
        Dim CleanText
        CleanText = Trim(texto)
        CleanText = Replace(CleanText, " ", "") 'remove all spaces

        Dim DecimalPointChar, DigitGroupingChar 'identify comma and period characters
        ' This works out the current culture. If CDbl reads "3,24" as 324, the comma is the
        ' grouping symbol and the period is the decimal point; otherwise the two are swapped.
        If CDbl("3,24") = 324 Then
            DecimalPointChar = "."
            DigitGroupingChar = ","
        Else
            DecimalPointChar = ","
            DigitGroupingChar = "."
        End If
        If InStr(CleanText, DecimalPointChar) > 0 Then
            ' When both symbols appear, whichever comes last is treated as the decimal point. In a
            ' period-decimal culture, "1,234.5" drops the comma to give 1234.5. "1.234,5" drops
            ' the period and turns the comma into a period, also giving 1234.5.
            If InStr(CleanText, DigitGroupingChar) > 0 Then 'if there are some digit grouping symbols being used
                If InStr(CleanText, DecimalPointChar) > InStr(CleanText, DigitGroupingChar) Then
                    CleanText = Replace(CleanText, DigitGroupingChar, "") 'remove the comma
                Else 'the period comes before the comma
                    CleanText = Replace(CleanText, DecimalPointChar, "")
                    CleanText = Replace(CleanText, DigitGroupingChar, DecimalPointChar)
                End If
            End If
        Else 'swap out all digit grouping symbols, and allow the conversion to number to occur
            ' With no decimal symbol present, any grouping symbol is read as a decimal point. In a
            ' period-decimal culture, "3,5" becomes 3.5 rather than 35.
            CleanText = Replace(CleanText, DigitGroupingChar, DecimalPointChar) 'replace the comma with a period
        End If
        Return CDbl(CleanText)
    End Function

    Public Function GetElementSetFromCategory(ByVal MyDoc As Document, ByVal CategoryToFilter As BuiltInCategory) As ElementSet
        Dim MySet As ElementSet = New ElementSet
        Dim collector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
        Dim categoryFilter As ElementCategoryFilter = New ElementCategoryFilter(CategoryToFilter)
        ' The inverted class filter (True) excludes element types, so only instances of the
        ' category pass.
        Dim familySymFilter As ElementClassFilter = New ElementClassFilter(GetType(ElementType), True)
        Dim multiCatFilter As LogicalAndFilter = New LogicalAndFilter(categoryFilter, familySymFilter)
        For Each OoO As Element In collector.WherePasses(multiCatFilter).ToElements()
            ' The category is compared again by its integer id, so only elements whose own
            ' category is exactly the requested built-in category are kept.
            If OoO.Category.Id.IntegerValue = CategoryToFilter Then
                MySet.Insert(OoO)
            End If
        Next
        Return MySet
    End Function

    ' Lets Access open the databases without macro warnings: VBAWarnings=1 for each Office version.
    Public Sub ClearAccessWarnings()
        For Each OfficeVersion As String In New String() {"12.0", "14.0", "15.0"}
            ' CreateSubKey opens the per-user key, or creates it when it does not exist, for each
            ' listed Office version.
            Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Microsoft\Office\" & OfficeVersion & "\Access\Security")
            If key IsNot Nothing Then
                key.SetValue("VBAWarnings", 1)
                key.Close()
            End If
        Next
    End Sub
End Class
