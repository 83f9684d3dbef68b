Imports System.Drawing
Imports System.Windows.Forms
Imports Xunit

Public Class MainTests

    <Theory>
    <InlineData("30.5", 2, "30.50")>
    <InlineData("-90", 0, "270")>
    Public Sub LoadShowsTheCadsAngleWithItsAccuracyAndItsScale(angle As String, accuracy As Integer, shown As String)
        Using f = Cad.Shown("angle " & angle, "accuracy " & accuracy, "scale 2 0.5 1")
            Assert.Equal(shown, f.nudAngle.Text)
            Assert.Equal("2.000000", f.txtScaleX.Text)
            Assert.Equal("0.500000", f.txtScaleY.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ScaleXOnEnterSetsXAlone()
        Using f = Cad.Shown("scale 1 3 5")
            f.txtScaleX.Text = "2"
            Cad.Raise(f.txtScaleX, "OnKeyDown", New KeyEventArgs(Keys.Enter))
            Dim scale = New MicroStationDGN.Application().ActiveSettings.Scale
            Assert.Equal({2.0, 3.0, 5.0}, {scale.X, scale.Y, scale.Z})
        End Using
    End Sub

    <Fact>
    Public Sub ScaleLockSetsBothAxes()
        Using f = Cad.Shown("scale 1 3 5")
            Dim dgn As New MicroStationDGN.Application
            f.txtScaleX.Text = "2"
            Cad.Raise(f.txtScaleX, "OnKeyDown", New KeyEventArgs(Keys.Enter))
            f.chkAllScale.Checked = True
            Assert.Equal({2.0, 2.0}, {dgn.ActiveSettings.Scale.X, dgn.ActiveSettings.Scale.Y})
            f.txtScaleY.Text = "4"
            Cad.Raise(f.txtScaleY, "OnLeave", EventArgs.Empty)
            Assert.Equal({4.0, 4.0}, {dgn.ActiveSettings.Scale.X, dgn.ActiveSettings.Scale.Y})
            Assert.Equal("4", f.txtScaleX.Text)
        End Using
    End Sub

    <Fact>
    Public Sub EmptiedScaleBoxIsRefilledWithTheLastValue()
        Using f = Cad.Shown("scale 1 3 5")
            f.txtScaleX.Text = "2"
            Cad.Raise(f.txtScaleX, "OnKeyDown", New KeyEventArgs(Keys.Enter))
            f.txtScaleY.Text = ""
            Cad.Raise(f.txtScaleY, "OnKeyDown", New KeyEventArgs(Keys.Enter))
            Assert.Equal("2", f.txtScaleY.Text)
            Assert.Equal(2.0, New MicroStationDGN.Application().ActiveSettings.Scale.Y)
        End Using
    End Sub

    <Fact>
    Public Sub HelpsManualIsInTheProgramsFolder()
        Dim folder = IO.Path.GetDirectoryName(GetType(Main).Assembly.Location)
        Assert.True(IO.File.Exists(IO.Path.Combine(folder, "Torisetsu.pdf")))
    End Sub

End Class
