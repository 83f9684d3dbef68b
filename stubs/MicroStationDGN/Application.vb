' Stand-in for the CAD, a host program that can't be had here: a plain session read from the text
' file named by DGN_SESSION (see README.md). What the CAD would show its user goes to standard
' output, a line each.
Imports System.Globalization

Public Class Application
    Private Class Session
        Friend ReadOnly ActiveSettings As New Settings
        Friend ReadOnly ActiveDesignFile As New DesignFile
        Friend ReadOnly CommandState As New CommandState(ActiveDesignFile)
    End Class

    ' Every Application made in this process for the same file shares its session.
    Private Shared ReadOnly Sessions As New Dictionary(Of String, Session)
    Private Running As Session

    Public Sub New()
        Dim path As String = Environment.GetEnvironmentVariable("DGN_SESSION")
        If String.IsNullOrEmpty(path) OrElse Not IO.File.Exists(path) Then Return
        path = IO.Path.GetFullPath(path)
        SyncLock Sessions
            If Not Sessions.TryGetValue(path, Running) Then
                Running = Read(path)
                Sessions.Add(path, Running)
            End If
        End SyncLock
    End Sub

    Public ReadOnly Property Visible As Boolean
        Get
            Return Running IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Only this object lets go of its session, which stays in Sessions for other Application
    ''' objects, whereas the real Quit ends the host program.
    ''' </summary>
    Public Sub Quit()
        Running = Nothing
    End Sub

    Public ReadOnly Property ActiveSettings As Settings
        Get
            Return Running.ActiveSettings
        End Get
    End Property

    Public ReadOnly Property ActiveDesignFile As DesignFile
        Get
            Return Running.ActiveDesignFile
        End Get
    End Property

    Public ReadOnly Property CommandState As CommandState
        Get
            Return Running.CommandState
        End Get
    End Property

    Public Sub ShowCommand(ByVal Text As String)
        Console.WriteLine("command: " & Text)
    End Sub

    Public Sub ShowPrompt(ByVal Text As String)
        Console.WriteLine("prompt: " & Text)
    End Sub

    ''' <summary>
    ''' Where the real method redraws the views, this stub writes one line per level, giving its
    ''' name and whether it is on or off.
    ''' </summary>
    Public Sub RedrawAllViews()
        For Each eLevel As Level In Running.ActiveDesignFile.Levels
            Console.WriteLine("level " & eLevel.Name & If(eLevel.IsDisplayed, " on", " off"))
        Next
    End Sub

    ''' <summary>Makes a line string through the vertices; the template is not used here.</summary>
    Public Function CreateLineElement1(ByVal Template As _Element, ByVal Vertices As Point3d()) As LineElement
        Return DirectCast(_Element.Create(MsdElementType.msdElementTypeLineString, Vertices), LineElement)
    End Function

    Private Shared ReadOnly ElementTypes As New Dictionary(Of String, MsdElementType) From {
        {"line", MsdElementType.msdElementTypeLine}, {"linestring", MsdElementType.msdElementTypeLineString},
        {"shape", MsdElementType.msdElementTypeShape}, {"multiline", MsdElementType.msdElementTypeMultiLine},
        {"complexstring", MsdElementType.msdElementTypeComplexString}, {"complexshape", MsdElementType.msdElementTypeComplexShape}}

    Private Shared Function Read(ByVal path As String) As Session
        Dim s As New Session
        For Each line As String In IO.File.ReadAllLines(path)
            Dim words As String() = line.Split("#"c)(0).Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If words.Length = 0 Then Continue For
            Select Case words(0)
                Case "angle"
                    s.ActiveSettings.Radians = Number(words(1)) * Math.PI / 180
                Case "accuracy"
                    s.ActiveSettings.AngleAccuracy = CInt(words(1))
                Case "scale"
                    s.ActiveSettings.ScaleValue = New Point3d With {.X = Number(words(1)), .Y = Number(words(2)), .Z = Number(words(3))}
                Case "level"
                    s.ActiveDesignFile.Levels.Add(New Level(words(1), words.Contains("active"), Not words.Contains("off")))
                Case "pick"
                    s.CommandState.Picks.Enqueue(Vertices(words, 1)(0))
                Case "complexstring", "complexshape"
                    Dim parts As New List(Of _Element)
                    For Each part As String In String.Join(" ", words, 1, words.Length - 1).Split("|"c)
                        Dim partWords As String() = part.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                        If partWords(0) = "arc" Then
                            parts.Add(_Element.Create(MsdElementType.msdElementTypeArc, Vertices(partWords, 1)))
                        Else
                            parts.Add(_Element.Create(MsdElementType.msdElementTypeLineString, Vertices(partWords, 0)))
                        End If
                    Next
                    s.ActiveDesignFile.Elements.Add(_Element.Create(ElementTypes(words(0)), Nothing, parts))
                Case "line", "linestring", "shape", "multiline"
                    s.ActiveDesignFile.Elements.Add(_Element.Create(ElementTypes(words(0)), Vertices(words, 1)))
                Case Else
                    Throw New FormatException(path & ": " & line)
            End Select
        Next
        Return s
    End Function

    ''' <summary>Reads the x,y pairs from the given word on.</summary>
    Private Shared Function Vertices(ByVal words As String(), ByVal first As Integer) As Point3d()
        Dim result As New List(Of Point3d)
        For i As Integer = first To words.Length - 1
            Dim xy As String() = words(i).Split(","c)
            result.Add(New Point3d With {.X = Number(xy(0)), .Y = Number(xy(1))})
        Next
        Return result.ToArray()
    End Function

    Private Shared Function Number(ByVal text As String) As Double
        Return Double.Parse(text, CultureInfo.InvariantCulture)
    End Function
End Class

Public Class Settings
    Friend Radians As Double
    Friend ScaleValue As Point3d

    ''' <summary>Digits after the point that angles are shown with.</summary>
    Public Property AngleAccuracy As Integer

    ''' <summary>The active angle in radians.</summary>
    Public Property Angle As Double
        Get
            Return Radians
        End Get
        Set(ByVal value As Double)
            Radians = value
            Console.WriteLine("angle " & Math.Round(value * 180 / Math.PI, 10).ToString(CultureInfo.InvariantCulture))
        End Set
    End Property

    Public Property Scale As Point3d
        Get
            Return ScaleValue
        End Get
        Set(ByVal value As Point3d)
            ScaleValue = value
            Console.WriteLine(String.Format(CultureInfo.InvariantCulture, "scale {0} {1} {2}", value.X, value.Y, value.Z))
        End Set
    End Property
End Class

Public Class DesignFile
    Public ReadOnly Property Levels As New List(Of Level)
    Friend ReadOnly Elements As New List(Of _Element)
End Class

Public Class Level
    Public ReadOnly Property Name As String
    Public ReadOnly Property IsActive As Boolean
    Public Property IsDisplayed As Boolean

    Friend Sub New(ByVal Name As String, ByVal IsActive As Boolean, ByVal IsDisplayed As Boolean)
        Me.Name = Name
        Me.IsActive = IsActive
        Me.IsDisplayed = IsDisplayed
    End Sub
End Class
