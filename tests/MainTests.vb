Imports System.Drawing
Imports System.Windows.Forms
Imports Xunit

Public Class MainTests

    <Theory>
    <InlineData("30.5", 2, "30.50")>
    <InlineData("-90", 0, "270")>
    Public Sub LoadShowsTheCadsAngleWithItsAccuracyAndItsScale(angle As String, accuracy As Integer, shown As String)
        ' An angle of -90 at accuracy 0 is expected as 270, so the box shows the angle within 0 to
        ' 360; the scale boxes show six decimals.
        Using f = Cad.Shown("angle " & angle, "accuracy " & accuracy, "scale 2 0.5 1")
            Assert.Equal(shown, f.nudAngle.Text)
            Assert.Equal("2.000000", f.txtScaleX.Text)
            Assert.Equal("0.500000", f.txtScaleY.Text)
        End Using
    End Sub

    <Fact>
    Public Sub AngleBoxSetsTheCadsAngleAndActivationRereadsIt()
        Using f = Cad.Shown("angle 0", "accuracy 2")
            ' This Application shares the form's session, since both read the same DGN_SESSION
            ' file.
            Dim dgn As New MicroStationDGN.Application
            f.nudAngle.Value = 30
            Assert.Equal(30, Cad.Degrees(dgn))
            f.nudAngle.Value = 0
            ' One step down from 0 is expected to wrap to 345, both in the box and in the CAD.
            f.nudAngle.DownButton()
            Assert.Equal(345D, f.nudAngle.Value)
            Assert.Equal(345, Cad.Degrees(dgn))
            f.btnAngle0.PerformClick()
            Assert.Equal(0, Cad.Degrees(dgn))
            ' The angle is set through the CAD, not the form, so only activation can bring the box
            ' to 90.
            dgn.ActiveSettings.Angle = Math.PI / 2
            Cad.Raise(f, "OnActivated", EventArgs.Empty)
            Assert.Equal(90D, f.nudAngle.Value)
        End Using
    End Sub

    <Theory>
    <InlineData("tsiAllLevelOn", "level A on|level B on|level C on|")>
    <InlineData("tsiAllLevelOff", "level A off|level B on|level C off|")>
    Public Sub LevelButtonsSetTheLevelsAndRedraw(button As String, shown As String)
        ' Level B is active and off, so turning all levels off leaves it the only level on; the
        ' output lines are those RedrawAllViews writes.
        Using f = Cad.Shown("level A off", "level B active off", "level C")
            Dim output = Cad.Output(Sub() f.ToolStrip1.Items(button).PerformClick())
            Assert.Equal(shown, output.Replace(Environment.NewLine, "|"))
        End Using
    End Sub

    <Fact>
    Public Sub LineAngleToolSetsThePickedLinesAngle()
        Using f = Cad.Shown("accuracy 2", "line 0,0 10,10", "pick 5,5")
            Dim output = Cad.Output(Sub() f.tsiAngleLine.PerformClick())
            ' A new Application attaches to the same session, so it sees the angle the tool set.
            Assert.Equal(45, Cad.Degrees(New MicroStationDGN.Application))
            Assert.Contains("prompt: 角度 = 45°", output)
        End Using
    End Sub

    <Fact>
    Public Sub WindowOpensWhereItWasMoved()
        Using f = Cad.Shown("angle 0")
            f.Location = New Point(120, 80)
        End Using
        ' Closing the form must store its location in the settings, and the next form opens there.
        Assert.Equal(New Point(120, 80), Global.PD_EasyTools.My.MySettings.Default.MainLocation)
        Using f = Cad.Shown("angle 0")
            Assert.Equal(New Point(120, 80), f.Location)
        End Using
    End Sub

    <Fact>
    Public Sub ScaleBoxOnEnterSetsItsAxisAndAnEmptiedBoxGetsTheLastValue()
        Using f = Cad.Shown("scale 1 3 5")
            Dim dgn As New MicroStationDGN.Application
            f.txtScaleX.Text = "2"
            ' Enter on X sets only X, leaving Y at 3 and Z at 5.
            Cad.Raise(f.txtScaleX, "OnKeyDown", New KeyEventArgs(Keys.Enter))
            Assert.Equal({2.0, 3.0, 5.0}, {dgn.ActiveSettings.Scale.X, dgn.ActiveSettings.Scale.Y, dgn.ActiveSettings.Scale.Z})
            ' Y is emptied after X was set to 2 and expects 2, the last value entered, not its own
            ' former 3.
            f.txtScaleY.Text = ""
            Cad.Raise(f.txtScaleY, "OnKeyDown", New KeyEventArgs(Keys.Enter))
            Assert.Equal("2", f.txtScaleY.Text)
            Assert.Equal(2.0, dgn.ActiveSettings.Scale.Y)
        End Using
    End Sub

    <Fact>
    Public Sub ScaleBoxTextThatIsNoNumberKeepsTheLastValue()
        Using f = Cad.Shown("scale 1 3 5")
            Dim dgn As New MicroStationDGN.Application
            For Each box In {f.txtScaleX, f.txtScaleY}
                box.Text = "-"
                ' A key press while the text is only "-" must leave that partial entry as it is.
                Cad.Raise(box, "OnKeyDown", New KeyEventArgs(Keys.D2))
                Assert.Equal("-", box.Text)
                box.Text = "abc"
                ' Leaving with text that is no number restores 1: for X its own value, and for Y
                ' the last value, which also replaces Y's 3 in the CAD.
                Cad.Raise(box, "OnLeave", EventArgs.Empty)
                Assert.Equal("1", box.Text)
            Next
            Assert.Equal({1.0, 1.0}, {dgn.ActiveSettings.Scale.X, dgn.ActiveSettings.Scale.Y})
        End Using
    End Sub

    <Fact>
    Public Sub ScaleLockSetsBothAxes()
        Using f = Cad.Shown("scale 1 3 5")
            Dim dgn As New MicroStationDGN.Application
            f.txtScaleX.Text = "2"
            Cad.Raise(f.txtScaleX, "OnKeyDown", New KeyEventArgs(Keys.Enter))
            ' Checking the lock copies X's 2 to Y; after that, leaving Y with 4 sets both axes and
            ' the X box.
            f.chkAllScale.Checked = True
            Assert.Equal({2.0, 2.0}, {dgn.ActiveSettings.Scale.X, dgn.ActiveSettings.Scale.Y})
            f.txtScaleY.Text = "4"
            Cad.Raise(f.txtScaleY, "OnLeave", EventArgs.Empty)
            Assert.Equal({4.0, 4.0}, {dgn.ActiveSettings.Scale.X, dgn.ActiveSettings.Scale.Y})
            Assert.Equal("4", f.txtScaleX.Text)
        End Using
    End Sub

    <Fact>
    Public Sub HelpsManualIsInTheProgramsFolder()
        Dim folder = IO.Path.GetDirectoryName(GetType(Main).Assembly.Location)
        ' Torisetsu.pdf must sit in the same folder as the assembly that holds Main.
        Assert.True(IO.File.Exists(IO.Path.Combine(folder, "Torisetsu.pdf")))
    End Sub

End Class
