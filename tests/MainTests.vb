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

End Class
