''' <summary>
''' Checks coordinate's parsing, formatting and geometry with xunit theories and facts. Text in
''' signed decimal, degree-minute and degree-minute-second notations, with or without hemisphere
''' letters, must come out of tryConverseDual as signed decimal degrees, and out-of-range input must
''' be refused. The facts compare formatted strings, distance, bearing, speed, antipode, overlap and
''' movement with fixed values.
''' </summary>
Public Class CoordinateTests
    <Theory>
    <InlineData("-52.3702; -4.8952;10", -52.3702, -4.8952)>
    <InlineData("s52,3702 w4,8952", -52.3702, -4.8952)>
    <InlineData("52.3702S 4.8952W", -52.3702, -4.8952)>
    <InlineData("-49 13.152 -13 22.494", -49.2192, -13.3749)>
    <InlineData("-0 30 -0 30", -0.5, -0.5)>
    <InlineData("S49° 13.152 W013° 22.494", -49.2192, -13.3749)>
    <InlineData("49°13.152S 13°22.494W", -49.2192, -13.3749)>
    <InlineData("-49°13'9.12"" -13°22'29.64""", -49.2192, -13.3749)>
    <InlineData("S49°13'9.12"" W13°22'29.64""", -49.2192, -13.3749)>
    <InlineData("49°13'9.12""S 13°22'29.64""W", -49.2192, -13.3749)>
    Public Sub EachNotationIsRead(text As String, latitude As Decimal, longitude As Decimal)
        Dim lat, lon As Decimal
        ' Minutes are divided by 60: 13.152/60 gives 0.2192, so "-49 13.152" reads as -49.2192,
        ' and "-0 30" shows the minus sign must survive a zero degree part.
        Assert.True(coordinate.tryConverseDual(text, lat, lon))
        Assert.Equal(latitude, lat)
        Assert.Equal(longitude, lon)
    End Sub

    <Theory>
    <InlineData("90.0001 0")>
    <InlineData("N10 W181")>
    <InlineData("49°60'0"" 13°22'29.64""")>
    <InlineData("49°60.5'N 13°22.494'E")>
    Public Sub OutOfRangeValuesAndMinutesOfSixtyAreRefused(text As String)
        ' Literal zeros fill the ByRef outputs, so only the returned flag is checked.
        Assert.False(coordinate.tryConverseDual(text, 0, 0))
    End Sub

    <Fact>
    Public Sub NotationsCarryTheHemisphereLetters()
        Dim sydney As New coordinate(-33.8688D, -151.2093D)
        Assert.Equal("-33.868800 -151.209300", sydney.getFormattedLatitude(0) & " " & sydney.getFormattedLongitude(0))
        ' 0.8688 degrees is 52.128 minutes, and its 0.128 minutes is 7.68 seconds; the hemisphere
        ' letter takes the place of the minus sign.
        Assert.Equal("33°52'7.68"" S 151°12'33.48"" W", sydney.getFormattedLatitude(1) & " " & sydney.getFormattedLongitude(1))
        Assert.Equal("33°52.128' S 151°12.558' W", sydney.getFormattedLatitude(2) & " " & sydney.getFormattedLongitude(2))
        Assert.Equal("-33.8688,-151.2093", sydney.ToString())
    End Sub

    <Fact>
    Public Sub DistanceBearingSpeedAndMovement()
        Dim amsterdam As New coordinate(52.3702D, 4.8952D, New Date(2024, 1, 1, 12, 0, 0))
        Dim paris As New coordinate(48.8584D, 2.2945D, New Date(2024, 1, 1, 13, 0, 0))
        Assert.InRange(amsterdam.distanceTo(paris), 431.7D, 431.8D)
        Assert.Equal(0D, amsterdam.distanceTo(Nothing))
        Assert.InRange(amsterdam.calcBearingWith(paris), 206.1D, 206.2D)
        Assert.InRange(paris.calcBearingWith(amsterdam), 24.1D, 24.2D)
        ' The timestamps are one hour apart, and about 431.75 times 1000 over 3600 gives 119.9.
        Assert.InRange(paris.speedTo(amsterdam), 119.9D, 120D)
        Assert.Equal(0D, paris.speedTo(paris))
        ' Latitude is negated and 180 is taken from longitude: 4.8952 - 180 = -175.1048.
        Assert.Equal("-52.3702,-175.1048", amsterdam.getAntipode().ToString())
        Assert.False(coordinate.isOverlap(New List(Of coordinate) From {amsterdam, paris}, 215))
        Assert.True(coordinate.isOverlap(New List(Of coordinate) From {amsterdam, paris}, 216))
        Assert.InRange(amsterdam.calc_horizontal_movement(10), 0.1471D, 0.1472D)
        Assert.Equal(0.05D, amsterdam.calc_vertical_movement(5.55D))
    End Sub
End Class
