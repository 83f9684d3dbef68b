Imports System.Reflection

''' <summary>Sessions of the CAD stand-in, and the form's events as a user raises them.</summary>
Friend Module Cad

    ''' <summary>Writes a session file, points DGN_SESSION at it and attaches to it.</summary>
    Function Session(ParamArray lines As String()) As MicroStationDGN.Application
        Dim path As String = IO.Path.GetTempFileName()
        IO.File.WriteAllLines(path, lines)
        Environment.SetEnvironmentVariable("DGN_SESSION", path)
        Return New MicroStationDGN.Application
    End Function

    ''' <summary>The form Main, shown on a new session.</summary>
    Function Shown(ParamArray lines As String()) As Main
        Session(lines)
        Dim form As New Main
        form.Show()
        Return form
    End Function

    ''' <summary>The CAD's active angle in degrees.</summary>
    Function Degrees(cad As MicroStationDGN.Application) As Double
        Return Math.Round(cad.ActiveSettings.Angle * 180 / Math.PI, 9)
    End Function

    ''' <summary>Calls a control's protected OnKeyDown, OnLeave or OnActivated, as a user's action does.</summary>
    Sub Raise(target As Object, name As String, e As EventArgs)
        target.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(target, {e})
    End Sub

    ''' <summary>What the CAD shows its user while the action runs.</summary>
    Function Output(action As Action) As String
        Dim was As IO.TextWriter = Console.Out, text As New IO.StringWriter
        Console.SetOut(text)
        Try
            action()
        Finally
            Console.SetOut(was)
        End Try
        Return text.ToString()
    End Function

End Module
