Imports Xunit

Public Class AngleMeasureTests

    ''' <summary>
    ''' Each expected angle is the picked segment's direction within 0 to 180 degrees. The multiline
    ''' from 0,10 to 10,0 is -45 and expects 135. A pick on the shared vertex 10,10 expects the
    ''' angle of the part that starts there.
    ''' </summary>
    <Theory>
    <InlineData("linestring 0,0 10,0 10,10", "10,5", 90)>
    <InlineData("shape 0,0 10,0 0,10", "5,5", 135)>
    <InlineData("complexstring 0,0 10,0 | 10,0 20,10", "15,5", 45)>
    <InlineData("complexstring 0,0 10,10 | 10,10 10,20", "10,10", 90)>
    <InlineData("complexshape 0,0 10,0 | 10,0 10,10 | 10,10 0,0", "5,5", 45)>
    <InlineData("multiline 0,10 10,0", "5,5", 135)>
    <InlineData("line 0,0 10,0", "5,0", 0)>
    <InlineData("line 0,0 3,1", "1.5,0.5", 18.43)>
    Public Sub PickedSegmentsAngleBecomesTheActiveAngle(element As String, pick As String, angle As Double)
        Dim dgn = Cad.Session("accuracy 2", element, "pick " & pick)
        Dim output = Cad.Output(Sub() Call New FUAngleMeasure(dgn).StartMeasure())
        ' Degrees keeps 9 places, so expecting 18.43 for atan(1/3), about 18.4349, means the
        ' active angle itself was rounded to the 2 digits of accuracy 2.
        Assert.Equal(angle, Cad.Degrees(dgn))
        Assert.Contains("prompt: 角度 = " & angle & "°", output)
    End Sub

    <Theory>
    <InlineData("complexstring 20,0 30,0 | arc 30,0 33,1 35,5")>
    <InlineData("complexshape 20,0 30,0 | arc 30,0 32,5 30,10 | 30,10 20,0")>
    Public Sub ComplexElementWithAnArcIsNotAccepted(element As String)
        ' Pick 25,0 locates the complex element's straight part, 25 units from the line, yet only
        ' pick 0,5 on the line may set the angle, hence 90 and a single prompt.
        Dim dgn = Cad.Session("accuracy 0", "angle 30", element, "line 0,0 0,10", "pick 25,0", "pick 0,5")
        Dim output = Cad.Output(Sub() Call New FUAngleMeasure(dgn).StartMeasure())
        Assert.Equal(90, Cad.Degrees(dgn))
        Assert.Equal(1, output.Split({"prompt: 角度 ="}, StringSplitOptions.None).Length - 1)
    End Sub

    <Fact>
    Public Sub MissLocatesAgainAndResetEndsTheCommand()
        ' Pick 50,50 is more than 1 unit from the line, so the locate fails before pick 0,5 is
        ' accepted; once no pick is left, LocateReset follows.
        Dim dgn = Cad.Session("accuracy 0", "line 0,0 0,10", "pick 50,50", "pick 0,5")
        Dim output = Cad.Output(Sub() Call New FUAngleMeasure(dgn).StartMeasure())
        Assert.Equal(90, Cad.Degrees(dgn))
        Assert.Equal(2, output.Split({"command: 線分の角度取得"}, StringSplitOptions.None).Length - 1)
        Assert.EndsWith("command: default" & Environment.NewLine, output)
    End Sub

End Class
