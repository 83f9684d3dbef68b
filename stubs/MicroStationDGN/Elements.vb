' Stand-in for the CAD's elements, a host program's own that can't be had here: each element is a
' polyline in X and Y, read from the session file (see README.md).
Public Structure Point3d
    Public X As Double
    Public Y As Double
    Public Z As Double
End Structure

Public Enum MsdElementType
    msdElementTypeLine = 3
    msdElementTypeLineString = 4
    msdElementTypeShape = 6
    msdElementTypeComplexString = 12
    msdElementTypeComplexShape = 14
    msdElementTypeArc = 16
    msdElementTypeMultiLine = 36
End Enum

Public Class _Element
    Private Kind As MsdElementType
    ' All vertices in order; a complex element's are those of its parts, one after another.
    Protected Vertices As Point3d()
    Private Parts As List(Of _Element)

    Friend Shared Function Create(ByVal Type As MsdElementType, ByVal Vertices As Point3d(), Optional ByVal Parts As List(Of _Element) = Nothing) As _Element
        Dim e As _Element
        Select Case Type
            Case MsdElementType.msdElementTypeLine, MsdElementType.msdElementTypeLineString
                e = New LineElement
            Case MsdElementType.msdElementTypeShape
                e = New ShapeElement
                ' A shape is closed: it ends where it starts.
                If Vertices(0).X <> Vertices(Vertices.Length - 1).X OrElse Vertices(0).Y <> Vertices(Vertices.Length - 1).Y Then
                    Vertices = Vertices.Concat({Vertices(0)}).ToArray()
                End If
            Case MsdElementType.msdElementTypeMultiLine
                e = New MultiLineElement
                Parts = New List(Of _Element) From {Create(MsdElementType.msdElementTypeLineString, Vertices)}
            Case MsdElementType.msdElementTypeComplexString
                e = New ComplexStringElement
            Case MsdElementType.msdElementTypeArc
                ' An arc, as the polyline through the points given for it.
                e = New _Element
            Case Else
                e = New ComplexShapeElement
        End Select
        If Vertices Is Nothing Then Vertices = Parts.SelectMany(Function(p) p.Vertices).ToArray()
        e.Kind = Type
        e.Vertices = Vertices
        e.Parts = Parts
        Return e
    End Function

    Public ReadOnly Property Type As MsdElementType
        Get
            Return Kind
        End Get
    End Property

    Public ReadOnly Property IsLineElement As Boolean
        Get
            Return Kind = MsdElementType.msdElementTypeLine OrElse Kind = MsdElementType.msdElementTypeLineString
        End Get
    End Property

    Public Function AsLineElement() As LineElement
        Return DirectCast(Me, LineElement)
    End Function

    Public Function AsShapeElement() As ShapeElement
        Return DirectCast(Me, ShapeElement)
    End Function

    Public Function AsMultiLineElement() As MultiLineElement
        Return DirectCast(Me, MultiLineElement)
    End Function

    Public Function AsComplexStringElement() As ComplexStringElement
        Return DirectCast(Me, ComplexStringElement)
    End Function

    Public Function AsComplexShapeElement() As ComplexShapeElement
        Return DirectCast(Me, ComplexShapeElement)
    End Function

    Public Function GetVertices() As Point3d()
        Return DirectCast(Vertices.Clone(), Point3d())
    End Function

    ''' <summary>The parts of a complex element, or a multiline's line string.</summary>
    Public Function Drop() As ElementEnumerator
        Return New ElementEnumerator(Parts)
    End Function

    ''' <summary>
    ''' The point on the element nearest Point; Along gets its distance along the element from the
    ''' first vertex.
    ''' </summary>
    Friend Function Nearest(ByVal Point As Point3d, ByRef Along As Double) As Point3d
        Dim best As Point3d, bestGap As Double = Double.MaxValue, walked As Double = 0
        For i As Integer = 0 To Vertices.Length - 2
            Dim a As Point3d = Vertices(i), b As Point3d = Vertices(i + 1)
            Dim dx As Double = b.X - a.X, dy As Double = b.Y - a.Y
            Dim length As Double = Math.Sqrt(dx * dx + dy * dy)
            Dim t As Double = 0
            If length > 0 Then t = Math.Max(0, Math.Min(1, ((Point.X - a.X) * dx + (Point.Y - a.Y) * dy) / (length * length)))
            Dim q As New Point3d With {.X = a.X + t * dx, .Y = a.Y + t * dy}
            Dim gap As Double = Math.Sqrt((Point.X - q.X) ^ 2 + (Point.Y - q.Y) ^ 2)
            If gap < bestGap Then
                best = q
                bestGap = gap
                Along = walked + t * length
            End If
            walked += length
        Next
        Return best
    End Function
End Class

Public Class LineElement
    Inherits _Element

    Public ReadOnly Property VerticesCount As Integer
        Get
            Return Vertices.Length
        End Get
    End Property

    ''' <summary>Counted from 1.</summary>
    Public Function Vertex(ByVal Index As Integer) As Point3d
        Return Vertices(Index - 1)
    End Function

    Public Function DistanceAtPoint(ByVal Point As Point3d) As Double
        Dim along As Double
        Nearest(Point, along)
        Return along
    End Function
End Class

Public Class ShapeElement
    Inherits _Element
End Class

Public Class MultiLineElement
    Inherits _Element
End Class

Public Class ComplexStringElement
    Inherits _Element
End Class

Public Class ComplexShapeElement
    Inherits _Element
End Class

''' <summary>
''' This enumerator has only MoveNext and Current, while MicroStation's ElementEnumerator also
''' offers Reset, Clone and BuildArrayFromContents.
''' </summary>
Public Class ElementEnumerator
    Private ReadOnly Items As List(Of _Element)
    Private Index As Integer = -1

    Friend Sub New(ByVal Items As List(Of _Element))
        Me.Items = Items
    End Sub

    Public Function MoveNext() As Boolean
        Index += 1
        Return Index < Items.Count
    End Function

    Public ReadOnly Property Current As _Element
        Get
            Return Items(Index)
        End Get
    End Property
End Class
