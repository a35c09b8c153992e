Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Exceptions
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class RaytraceMoveDown
    Implements IExternalCommand

    ' This moves the furniture down based on files of the same name.

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, _
        ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute


        Dim ReturnForm1 As SelectOpenDocument

        ' The mode string is the only thing that differs between this command and the Up,
        ' MoveClosestWall and RoomTag commands, which all open the same SelectOpenDocument dialog.
        ReturnForm1 = New SelectOpenDocument(revit, "Down")

        ' The dialog closes itself when nothing is selected, so ShowDialog then throws; that is
        ' caught and ignored, so Revit sees Succeeded.
        Try
            ReturnForm1.ShowDialog()
        Catch ex As Exception

        End Try


        Return Autodesk.Revit.UI.Result.Succeeded
    End Function

End Class

<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class RaytraceMoveUp
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, _
        ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim ReturnForm1 As SelectOpenDocument
        ' Opens the same dialog as RaytraceMoveDown, but in "Up" mode.
        ReturnForm1 = New SelectOpenDocument(revit, "Up")

        Try
            ReturnForm1.ShowDialog()
        Catch ex As Exception

        End Try

        Return Autodesk.Revit.UI.Result.Succeeded
    End Function

End Class

<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class RaytraceElementCreatorSub
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, _
        ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim ReturnForm1 As RayTraceElementCreator
        ' Unlike the mode-string commands, RayTraceElementCreator is given only the command data.
        ReturnForm1 = New RayTraceElementCreator(revit)

        Try
            ReturnForm1.ShowDialog()
        Catch ex As Exception
            message = ex.Message
            Return Autodesk.Revit.UI.Result.Failed

        End Try

        Return Autodesk.Revit.UI.Result.Succeeded
    End Function

End Class

<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class RaytraceMoveToClosestWall
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, _
        ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim ReturnForm1 As SelectOpenDocument
        ' Opens the SelectOpenDocument dialog in "MoveClosestWall" mode.
        ReturnForm1 = New SelectOpenDocument(revit, "MoveClosestWall")
        Try
            ReturnForm1.ShowDialog()
        Catch ex As Exception

        End Try


        Return Autodesk.Revit.UI.Result.Succeeded
    End Function

End Class

<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class RaytraceCopyWindows
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, _
    ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim ReturnForm1 As RaytraceElementCopy
        ' RaytraceElementCopy also receives a mode string, here "RaytraceCopyWindows".
        ReturnForm1 = New RaytraceElementCopy(revit, "RaytraceCopyWindows")
        Try
            ReturnForm1.ShowDialog()
        Catch ex As Exception
            message = ex.Message
            Return Autodesk.Revit.UI.Result.Failed

        End Try

        Return Autodesk.Revit.UI.Result.Succeeded
    End Function

End Class

<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class FreeMove
    Implements IExternalCommand

    Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long

    ''' <summary>
    ''' Moves every selected element except tags and conduits by the horizontal offset between two
    ''' picked points, and Z is always dropped from that offset. Each element's position is recorded
    ''' first. An element whose position has changed since that snapshot is not moved again along
    ''' the changed axis.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute


        Dim ThisApp As UIApplication = revit.Application
        Dim ThisUIDoc As UIDocument = ThisApp.ActiveUIDocument
        Dim ThisDoc As Document = ThisApp.ActiveUIDocument.Document
        Dim ThisSet As ElementSet = ThisUIDoc.Selection.Elements
        Dim Elem As Element

        Dim tx As Transaction = New Transaction(ThisDoc, "Dehost")

        ' The check runs before the transaction starts, so an empty selection leaves no
        ' transaction open.
        If ThisSet.IsEmpty() Then
            MsgBox("Select elements first.", MsgBoxStyle.OkOnly, "Free Move")
            Exit Function
        End If

        tx.Start()
        Try

        Dim OSnap As Autodesk.Revit.UI.Selection.ObjectSnapTypes = Autodesk.Revit.UI.Selection.ObjectSnapTypes.Centers Or _
                                       Autodesk.Revit.UI.Selection.ObjectSnapTypes.Nearest Or _
                                       Autodesk.Revit.UI.Selection.ObjectSnapTypes.WorkPlaneGrid Or _
                                       Autodesk.Revit.UI.Selection.ObjectSnapTypes.Endpoints Or _
                                       Autodesk.Revit.UI.Selection.ObjectSnapTypes.Intersections Or _
                                       Autodesk.Revit.UI.Selection.ObjectSnapTypes.Midpoints

        ' Both points are picked with the snaps set above, and only their X and Y differences are
        ' used.
        Dim FreeHandStart, FreeHandEnd As XYZ
        Try
            FreeHandStart = ThisApp.ActiveUIDocument.Selection.PickPoint(OSnap, "Click to enter move start point")
            FreeHandEnd = ThisApp.ActiveUIDocument.Selection.PickPoint(OSnap, "Click to enter move end point")
        Catch ex As Autodesk.Revit.Exceptions.OperationCanceledException
            tx.RollBack()
            Return Result.Cancelled
        End Try

        Dim ElemMoveCount As Integer = 0
        Dim ElemStartLoc() As XYZ
        ReDim Preserve ElemStartLoc(ElemMoveCount)
        Dim LP As LocationPoint

        ' Records each element's location in selection order, using (0,0,0) for elements without a
        ' point location. The second loop walks the same set in the same order and uses
        ' ElemMoveCount to read this array.
        For Each Elem In ThisSet
            LP = TryCast(Elem.Location, LocationPoint)
            ' ReDim Preserve grows the array one slot per element, so its length ends up equal to
            ' the selection size.
            ReDim Preserve ElemStartLoc(ElemMoveCount)
            If LP Is Nothing Then
                ElemStartLoc(ElemMoveCount) = New XYZ(0, 0, 0)

            Else
                ElemStartLoc(ElemMoveCount) = New XYZ(LP.Point.X, LP.Point.Y, LP.Point.Z)
            End If
            ElemMoveCount += 1
        Next

        ' The counter is reset so the second loop reads the snapshot from index 0.
        ElemMoveCount = 0

        Dim YDist As Double

        Dim ElemLoc As XYZ
        Dim theXYZVector As XYZ
        Dim theTag As IndependentTag
        Dim theWire As Autodesk.Revit.DB.Electrical.Wire
        Dim theConduit As Autodesk.Revit.DB.Electrical.Conduit
        Dim LC As LocationCurve

        For Each Elem In ThisSet
            theTag = TryCast(Elem, Autodesk.Revit.DB.IndependentTag)
            theWire = TryCast(Elem, Autodesk.Revit.DB.Electrical.Wire)
            theConduit = TryCast(Elem, Autodesk.Revit.DB.Electrical.Conduit)

            ' Tags and conduits are skipped, but the counter at the bottom still advances, which
            ' keeps the indexes aligned with the snapshot.
            If theTag Is Nothing And theConduit Is Nothing Then
                theXYZVector = New XYZ(FreeHandEnd.X - FreeHandStart.X, FreeHandEnd.Y - FreeHandStart.Y, 0)

                LP = TryCast(Elem.Location, LocationPoint)

                If LP Is Nothing Then
                    ElemLoc = New XYZ(0, 0, 0)
                Else
                    ElemLoc = New XYZ(LP.Point.X, LP.Point.Y, LP.Point.Z)
                End If

                ' Any axis on which the element has moved more than 0.01 since the snapshot is
                ' zeroed. For example, picks at (0,0) and (3,4) give an offset of (3,4,0), and if
                ' the element's X went from 2 to 5 the move becomes (0,4,0). Elements without a
                ' point location read (0,0,0) both times, so they get the full offset.
                If Math.Abs(ElemLoc.X - ElemStartLoc(ElemMoveCount).X) > 0.01 Then theXYZVector = New XYZ(0, theXYZVector.Y, theXYZVector.Z)
                If Math.Abs(ElemLoc.Y - ElemStartLoc(ElemMoveCount).Y) > 0.01 Then theXYZVector = New XYZ(theXYZVector.X, 0, theXYZVector.Z)

                ' Wires are moved through their location curve, and all other elements go through
                ' ElementTransformUtils.MoveElement.
                If theWire Is Nothing Then
                    ElementTransformUtils.MoveElement(ThisDoc, Elem.Id, theXYZVector)
                Else
                    LC = TryCast(Elem.Location, LocationCurve)
                    LC.Move(theXYZVector)
                End If

            End If

            ElemMoveCount += 1
        Next

        tx.Commit()
        Catch ex As Autodesk.Revit.Exceptions.OperationCanceledException
            tx.RollBack()
            Return Result.Cancelled
        Catch ex As Exception
            If tx.GetStatus() = TransactionStatus.Started Then tx.RollBack()
            message = ex.Message
            Return Result.Failed
        Finally
            tx.Dispose()
        End Try

    End Function

End Class
