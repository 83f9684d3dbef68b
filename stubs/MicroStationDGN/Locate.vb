' Stand-in for the CAD's locate commands, a host program's own that can't be had here: the data
' points a user would click in a view are the session file's picks, used in order (see README.md).
Public Enum MsdDrawingMode
    msdDrawingModeNormal = 0
End Enum

Public Class View
End Class

Public Interface ILocateCommandEvents
    Sub Accept(ByVal Element As _Element, ByRef Point As Point3d, ByVal View As View)
    Sub Cleanup()
    Sub Dynamics(ByRef Point As Point3d, ByVal View As View, ByVal DrawMode As MsdDrawingMode)
    Sub LocateFailed()
    Sub LocateFilter(ByVal Element As _Element, ByRef Point As Point3d, ByRef Accepted As Boolean)
    Sub LocateReset()
    Sub Start()
End Interface

Public Class LocateCriteria
    Friend ReadOnly Types As New HashSet(Of MsdElementType)(DirectCast([Enum].GetValues(GetType(MsdElementType)), MsdElementType()))

    Public Sub ExcludeAllTypes()
        Types.Clear()
    End Sub

    Public Sub IncludeType(ByVal Type As MsdElementType)
        Types.Add(Type)
    End Sub
End Class

Public Class CommandState
    Friend ReadOnly Picks As New Queue(Of Point3d)
    Private ReadOnly DesignFile As DesignFile
    Private Criteria As New LocateCriteria
    Private Running As ILocateCommandEvents
    Private HitPoint As Point3d

    Friend Sub New(ByVal DesignFile As DesignFile)
        Me.DesignFile = DesignFile
    End Sub

    ''' <summary>A new criteria locates every type; the flag is not used here.</summary>
    Public Function CreateLocateCriteria(ByVal Flag As Boolean) As LocateCriteria
        Return New LocateCriteria
    End Function

    Public Sub SetLocateCriteria(ByVal Criteria As LocateCriteria)
        Me.Criteria = Criteria
    End Sub

    ''' <summary>There is no cursor to snap here.</summary>
    Public Sub EnableAccuSnap()
    End Sub

    Public Function GetHitPoint() As Point3d
        Return HitPoint
    End Function

    ''' <summary>
    ''' Starts the command, then hands it each remaining pick: the nearest element of a located type
    ''' within 1 unit is filtered and accepted, a pick with none fails. With no pick left the user
    ''' resets.
    ''' </summary>
    Public Sub StartLocate(ByVal Command As ILocateCommandEvents)
        Running = Command
        Command.Start()
        While Running Is Command AndAlso Picks.Count > 0
            Dim pick As Point3d = Picks.Dequeue()
            Dim located As _Element = Nothing, gap As Double = 1
            For Each e As _Element In DesignFile.Elements
                If Not Criteria.Types.Contains(e.Type) Then Continue For
                Dim along As Double, q As Point3d = e.Nearest(pick, along)
                Dim d As Double = Math.Sqrt((pick.X - q.X) ^ 2 + (pick.Y - q.Y) ^ 2)
                If d <= gap Then
                    located = e
                    gap = d
                    HitPoint = q
                End If
            Next
            If located Is Nothing Then
                Command.LocateFailed()
            Else
                Dim accepted As Boolean = True
                Command.LocateFilter(located, pick, accepted)
                If accepted Then Command.Accept(located, pick, Nothing)
            End If
        End While
        If Running Is Command Then Command.LocateReset()
    End Sub

    ''' <summary>Ends the running command.</summary>
    Public Sub StartDefaultCommand()
        Dim ended As ILocateCommandEvents = Running
        Running = Nothing
        If ended IsNot Nothing Then ended.Cleanup()
        Console.WriteLine("command: default")
    End Sub
End Class
