' Measures the direction of one segment of a picked linear element and makes it MicroStation's
' active angle. StartMeasure hands this object to the locate command, and MicroStation then calls
' it back. Start limits locating to linear element types and turns on AccuSnap. LocateFilter
' reduces the located element to the two vertices of the segment under the hit point, turns them
' into an angle from 0 up to 180 degrees, and stores and shows it. Complex elements are first
' flattened into a single line element by chaining the vertices of their parts.
Imports MicroStationDGN
Public Class FUAngleMeasure
    Implements ILocateCommandEvents
    ''' <summary>
    ''' Set once by the constructor; every handler reaches command state, active settings and
    ''' prompts through it.
    ''' </summary>
    Private MSApp As Application
    Public Sub New(ByVal argMSApp As Application)
        MSApp = argMSApp
    End Sub
#Region "AngleMeasure"
    Public Sub StartMeasure()
        '線の角度を測る
        MSApp.CommandState.StartLocate(Me)
    End Sub
    Public Sub Accept(ByVal Element As _Element, ByRef Point As Point3d, ByVal View As View) Implements ILocateCommandEvents.Accept
    End Sub
    Public Sub Cleanup() Implements ILocateCommandEvents.Cleanup
    End Sub
    Public Sub Dynamics(ByRef Point As Point3d, ByVal View As View, ByVal DrawMode As MsdDrawingMode) Implements ILocateCommandEvents.Dynamics
    End Sub
    Public Sub LocateFailed() Implements ILocateCommandEvents.LocateFailed
        ' Restarting the locate keeps the command running after a miss instead of ending it.
        Me.MSApp.CommandState.StartLocate(Me)
    End Sub
    Public Sub LocateFilter(ByVal Element As _Element, ByRef Point As Point3d, ByRef Accepted As Boolean) Implements ILocateCommandEvents.LocateFilter
        Dim fAngle As Double = 0.0
        Dim cPoint As Point3d
        Dim Point3ds() As Point3d

        ' The segment is searched around the hit point rather than the Point argument.
        cPoint = Me.MSApp.CommandState.GetHitPoint

        Select Case Element.Type
            Case MsdElementType.msdElementTypeMultiLine
                ' A multiline is replaced by the first element its Drop yields, and that element
                ' is then read as a line.
                Element = Me.GetLineFromMulti(Element.AsMultiLineElement)
                Point3ds = Me.GetClose2Point(Element.AsLineElement, cPoint)
            Case MsdElementType.msdElementTypeShape
                Point3ds = Me.GetClose2Point(Element.AsShapeElement, cPoint)
            Case MsdElementType.msdElementTypeComplexString
                Point3ds = Me.GetClose2Point(Element.AsComplexStringElement, cPoint)
            Case MsdElementType.msdElementTypeComplexShape
                Point3ds = Me.GetClose2Point(Element.AsComplexShapeElement, cPoint)
            Case Else
                ' Lines and line strings, the remaining types that Start allows, are read directly
                ' as line elements.
                Point3ds = Me.GetClose2Point(Element.AsLineElement, cPoint)
        End Select

        ' A complex element with a part that is not a line, such as an arc, has no segment to
        ' measure, so it is not accepted.
        If Point3ds Is Nothing Then
            Accepted = False
            Exit Sub
        End If

        ' Putting the vertex with the larger Y first means the vector from Point3ds(1) to
        ' Point3ds(0) never points downward, so GetAngle stays within 0 to 180 degrees.
        If Point3ds(1).Y > Point3ds(0).Y Then
            Dim mp As Point3d
            mp = Point3ds(1)
            Point3ds(1) = Point3ds(0)
            Point3ds(0) = mp
        End If

        fAngle = Math.Round(Me.GetAngle(Point3ds(0), Point3ds(1)), MSApp.ActiveSettings.AngleAccuracy)
        ' Rounding can give 180, which is folded to 0 so a horizontal segment reads 0 either way;
        ' for example, vertices (0,1) and (1,0) give -45 from Atan plus 180, which is 135.
        If fAngle >= 180.0 Then
            fAngle = fAngle - 180.0
        End If

        ' The active angle is held in radians, so the rounded degree value is converted back,
        ' while the prompt shows degrees.
        Me.MSApp.ActiveSettings.Angle = (Math.PI / 180.0) * fAngle
        Me.MSApp.ShowPrompt("角度 = " & fAngle & "°")

    End Sub

    Public Sub LocateReset() Implements ILocateCommandEvents.LocateReset
        ' Reset ends the measurement by returning to the default command.
        Me.MSApp.CommandState.StartDefaultCommand()
    End Sub
    Public Sub Start() Implements ILocateCommandEvents.Start
        Dim locCriteria As LocateCriteria
        locCriteria = Me.MSApp.CommandState.CreateLocateCriteria(False)
        ' Clearing all types and then adding these six means only the kinds that LocateFilter
        ' handles can be located.
        locCriteria.ExcludeAllTypes()
        locCriteria.IncludeType(MsdElementType.msdElementTypeLine)
        locCriteria.IncludeType(MsdElementType.msdElementTypeLineString)
        locCriteria.IncludeType(MsdElementType.msdElementTypeMultiLine)
        locCriteria.IncludeType(MsdElementType.msdElementTypeShape)
        locCriteria.IncludeType(MsdElementType.msdElementTypeComplexString)
        locCriteria.IncludeType(MsdElementType.msdElementTypeComplexShape)
        Me.MSApp.ShowCommand("線分の角度取得")
        Me.MSApp.ShowPrompt("線分を選択してください")

        Me.MSApp.CommandState.EnableAccuSnap()
        Me.MSApp.CommandState.SetLocateCriteria(locCriteria)

    End Sub
    ''' <summary>
    ''' Finds the segment holding the pick by comparing distances along the element: the loop stops
    ''' at the first vertex whose distance passes mDist, which leaves prevIndex on the vertex before
    ''' it. For example, if Vertex(1), Vertex(2) and Vertex(3) lie at 5, 10 and 20 and the pick is
    ''' at 15, the loop stops at i = 3 with prevIndex = 2, and since 10 is less than 15 the result
    ''' is Vertex(2) and Vertex(3).
    ''' </summary>
    Private Function GetClose2Point(ByVal lElem As LineElement, ByVal Point As Point3d) As Point3d()
        Dim i As Integer
        Dim mDist As Double = 0.0, fDist As Double = 0.0
        Dim inDist As Double
        Dim prevIndex As Integer = 0, VerticesCount As Integer = 0
        Dim ReturnArray(2) As Point3d

        ' A complex element that could not be made into one line comes here as Nothing.
        If lElem Is Nothing Then Return Nothing

        mDist = lElem.DistanceAtPoint(Point)
        VerticesCount = lElem.VerticesCount

        For i = 1 To VerticesCount
            prevIndex = i - 1
            If lElem.DistanceAtPoint(lElem.Vertex(i)) > mDist Then
                Exit For
            End If
        Next

        ' The two vertices come back in vertex order; LocateFilter reorders them by Y, so their
        ' order here does not change the angle.
        ReturnArray(0) = lElem.Vertex(prevIndex)
        If prevIndex = 1 Then
            ReturnArray(1) = lElem.Vertex(prevIndex + 1)
        ElseIf prevIndex = VerticesCount Then
            ReturnArray(1) = lElem.Vertex(prevIndex - 1)
        Else
            ' When the pick lies exactly on the chosen vertex, fDist equals mDist, and the earlier
            ' vertex is kept unless it too lies at or past the pick.
            fDist = lElem.DistanceAtPoint(ReturnArray(0))
            ReturnArray(1) = lElem.Vertex(prevIndex - 1)
            inDist = lElem.DistanceAtPoint(ReturnArray(1))
            ' The following vertex is used when the chosen vertex lies before the pick or the
            ' earlier one lies at or past it, as a complex string's repeated joint vertex does.
            If fDist < mDist Or inDist >= mDist Then
                ReturnArray(1) = lElem.Vertex(prevIndex + 1)
            End If
        End If

        Return ReturnArray

    End Function
    Private Function GetClose2Point(ByVal sElem As ShapeElement, ByVal Point As Point3d) As Point3d()
        Dim lElem As LineElement
        ' A shape is measured as a line through its vertex list, so the same segment search
        ' applies.
        lElem = MSApp.CreateLineElement1(Nothing, sElem.GetVertices)
        Return Me.GetClose2Point(lElem, Point)
    End Function
    Private Function GetClose2Point(ByVal cString As ComplexStringElement, ByVal Point As Point3d) As Point3d()
        Dim cElem As LineElement
        cElem = Me.AsComplexString2Line(cString)
        Return Me.GetClose2Point(cElem, Point)
    End Function
    Private Function GetClose2Point(ByVal cShape As ComplexShapeElement, ByVal Point As Point3d) As Point3d()
        Dim cElem As LineElement
        cElem = Me.AsComplexShape2Line(cShape)
        Return Me.GetClose2Point(cElem, Point)
    End Function

    Private Function GetLineFromMulti(ByVal mElem As MultiLineElement) As _Element
        Dim mEnum As ElementEnumerator
        mEnum = mElem.Drop
        If mEnum.MoveNext Then
            Return mEnum.Current
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Returns the direction of the vector from Point2 to Point1 in degrees from the +X axis,
    ''' ignoring Z. Atan covers vectors pointing right, and adding pi covers vectors pointing left.
    ''' Coincident points give 0.
    ''' </summary>
    Private Function GetAngle(ByVal Point1 As Point3d, ByVal Point2 As Point3d) As Double
        Dim calc As Double = 0.0, Point As Point3d
        Point.X = Point1.X - Point2.X
        Point.Y = Point1.Y - Point2.Y
        If Point.Y = 0 Then
            If Point.X > 0 Then calc = 0.0
            If Point.X < 0 Then calc = Math.PI
        ElseIf Point.X = 0 Then
            If Point.Y > 0 Then calc = Math.PI / 2
            If Point.Y < 0 Then calc = -Math.PI / 2
        Else
            calc = System.Math.Atan(Point.Y / Point.X)
            If Point.X < 0 Then calc = calc + Math.PI
        End If
        calc = calc * 180.0 / Math.PI
        GetAngle = calc
    End Function

    ''' <summary>
    ''' Chains the vertices of every part, in drop order, into one line element; any part that is
    ''' not a line makes the result Nothing. Shared joint points are copied from both parts, so each
    ''' joint appears twice.
    ''' </summary>
    Public Function AsComplexString2Line(ByVal cString As ComplexStringElement) As LineElement
        Dim i As Integer, ArrayIndex As Integer
        Dim cEnum As ElementEnumerator
        Dim VertexArray(0) As Point3d
        Dim PArr() As Point3d
        cEnum = cString.Drop
        While cEnum.MoveNext
            If Not cEnum.Current.IsLineElement = True Then Return Nothing
            PArr = cEnum.Current.AsLineElement.GetVertices
            Array.Resize(VertexArray, VertexArray.Length + PArr.Length)
            For i = 0 To PArr.GetUpperBound(0)
                VertexArray(ArrayIndex) = PArr(i)
                ArrayIndex = ArrayIndex + 1
            Next
        End While
        ' VertexArray began with one spare slot and grew by each part's vertex count, so trimming
        ' one slot leaves exactly the copied vertices.
        Array.Resize(VertexArray, VertexArray.Length - 1)
        Return MSApp.CreateLineElement1(Nothing, VertexArray)

    End Function
    ''' <summary>
    ''' Works like AsComplexString2Line, but a vertex whose X and Y match the last stored one is
    ''' skipped and the array is shrunk by one, so each joint appears once; Z is not compared.
    ''' </summary>
    Public Function AsComplexShape2Line(ByVal cShape As ComplexShapeElement) As LineElement
        Dim i As Integer, ArrayIndex As Integer
        Dim cEnum As ElementEnumerator
        Dim VertexArray(0) As Point3d
        Dim PArr() As Point3d
        cEnum = cShape.Drop
        While cEnum.MoveNext
            If Not cEnum.Current.IsLineElement = True Then Return Nothing
            PArr = cEnum.Current.AsLineElement.GetVertices
            Array.Resize(VertexArray, VertexArray.Length + PArr.Length)
            For i = 0 To PArr.GetUpperBound(0)
                If ArrayIndex > 0 Then
                    If VertexArray(ArrayIndex - 1).X = PArr(i).X And VertexArray(ArrayIndex - 1).Y = PArr(i).Y Then
                        Array.Resize(VertexArray, VertexArray.Length - 1)
                    Else
                        VertexArray(ArrayIndex) = PArr(i)
                        ArrayIndex = ArrayIndex + 1
                    End If
                Else
                    VertexArray(ArrayIndex) = PArr(i)
                    ArrayIndex = ArrayIndex + 1
                End If
            Next
        End While
        Array.Resize(VertexArray, VertexArray.Length - 1)
        Return MSApp.CreateLineElement1(Nothing, VertexArray)

    End Function

#End Region

End Class
