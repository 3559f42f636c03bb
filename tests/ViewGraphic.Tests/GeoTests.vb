''' <summary>
''' The Geo helpers and the edge cases their comments document.
''' </summary>
Public Class GeoTests

    Private Shared Function P(x As Double, y As Double, Optional z As Double = 0) As vp_Point
        Return New vp_Point(x, y, z)
    End Function

    Private Shared Function R(a As vp_Point) As Double()
        Return {Math.Round(a.X, 5), Math.Round(a.Y, 5), Math.Round(a.Z, 5)}
    End Function

    ' The point at deg degrees on the unit circle.
    Private Shared Function U(deg As Double) As vp_Point
        Return P(Math.Cos(deg * Math.PI / 180), Math.Sin(deg * Math.PI / 180))
    End Function

    <Fact>
    Public Sub DistancesAndAngles()
        Assert.Equal(13, Geo.Distance(P(0, 0), P(3, 4, 12)))
        Assert.Equal(5, Geo.Distance(0, 0, 3, 4))
        Assert.Equal(90, Geo.AngleBetweenThreePoints_DEG(P(0, 0), P(1, 0), P(0, 1)), 9)
        Assert.Equal(0, Geo.AngleBetweenThreePoints_DEG(P(0, 0), P(0, 0), P(0, 1)))
        ' The lines cross at (0,0), an end of line 1 and off line 2: the farther ends are used.
        Assert.Equal(45, Geo.AngleBetweenTwoLines_DEG(0, 0, 2, 0, 1, 1, 3, 3), 9)
        Assert.Equal(0, Geo.AngleBetweenTwoLines_DEG(0, 0, 1, 0, 0, 1, 1, 1))
    End Sub

    <Fact>
    Public Sub CutLinesCrossingParallelAndSegments()
        Dim x = Geo.CutLines(P(0, 0), P(4, 4), P(0, 4), P(4, 0))
        Assert.Equal({2.0, 2.0, 0.0}, R(x))
        Assert.Null(Geo.CutLines(0, 0, 1, 1, 0, 1, 1, 2))
        ' (2,2) lies past the end of line 1.
        Assert.Null(Geo.CutLines(0, 0, 1, 1, 0, 4, 4, 0, True, False))
        ' A crossing at a segment's end is on it.
        Assert.NotNull(Geo.CutLines(0, 0, 2, 2, 0, 4, 4, 0, True, True))
        ' Vertical line 2 is measured along Y: (2,0) lies below (2,1)-(2,3).
        Assert.Null(Geo.CutLines(0, 0, 4, 0, 2, 1, 2, 3, False, True))
    End Sub

    <Fact>
    Public Sub PointOnLineAndInPolygon()
        Assert.True(Geo.IsPointOfLine(0, 0, 4, 0, 2, 0.005))
        Assert.False(Geo.IsPointOfLine(0, 0, 4, 0, 2, 0.02))
        Assert.False(Geo.IsPointOfLine(0, 0, 4, 0, 5, 0))
        Assert.True(Geo.IsPointOfLine(0, 0, 4, 0, 1, 3, 3.5))
        ' A U shape open at the top between x 1 and 2.
        Dim u = {New PointF(0, 0), New PointF(3, 0), New PointF(3, 3), New PointF(2, 3),
                 New PointF(2, 1), New PointF(1, 1), New PointF(1, 3), New PointF(0, 3)}
        Assert.True(Geo.PointInPolygon(u, New PointF(0.5, 2)))
        Assert.False(Geo.PointInPolygon(u, New PointF(1.5, 2)))
        Assert.True(Geo.PointInPolygon(u, New PointF(1.5, 1)))
        Assert.False(Geo.PointInPolygon({New PointF(0, 0), New PointF(3, 0)}, New PointF(1, 0)))
        ' The ray from the middle of a diamond runs through its right corner: one crossing.
        Assert.True(Geo.PointInPolygon({New PointF(0, -1), New PointF(1, 0), New PointF(0, 1), New PointF(-1, 0)}, New PointF(0, 0)))
    End Sub

    <Fact>
    Public Sub CentroidAndInterpolation()
        Dim xs, ys As Double
        Geo.CentroidXY(New List(Of vp_Point) From {P(0, 0), P(0, 3), P(6, 0)}, xs, ys)
        Assert.Equal({2.0, 1.0}, {xs, ys})
        Geo.CentroidXY(New List(Of vp_Point), xs, ys)
        Assert.Equal({0.0, 0.0}, {xs, ys})
        Assert.Equal(2, Geo.Interpolation(0, 0, 2, 4, 1))
        Assert.Equal(0, Geo.Interpolation(1, 5, 1, 9, 1))
    End Sub

    <Fact>
    Public Sub TurningPoints()
        Dim f As New PointF(2, 1)
        Geo.DrivePoint_DEG(f, New PointF(1, 1), 90)
        Assert.Equal({1.0, 2.0, 0.0}, R(P(f.X, f.Y)))
        Dim a = P(2, 1, 7)
        Geo.DrivePoint_RAD(a, P(1, 1), Math.PI)
        Assert.Equal({0.0, 1.0, 7.0}, R(a))
        Dim b = P(3, 1, 5)
        Geo.DrivePointXYZ_DEG(b, P(1, 1), 0, 0, 30)
        Assert.Equal({2.73205, 2.0, 5.0}, R(b))
        ' Z turns first, then X: (1,0,0) -> (0,1,0) -> (0,0,1).
        Dim c = P(1, 0)
        Geo.DrivePointXYZ_DEG(c, P(0, 0), 90, 0, 90)
        Assert.Equal({0.0, 0.0, 1.0}, R(c))
    End Sub

    <Theory>
    <InlineData(0, 3, -1)>
    <InlineData(90, -1, 5)>
    <InlineData(45, 4, 4)>
    Public Sub MirrorAboutAnAxisThroughTheBasis(angle As Double, x As Double, y As Double)
        Dim a = P(3, 5, 7)
        Geo.Mirror(a, P(1, 2), angle)
        Assert.Equal({x, y, 7.0}, R(a))
    End Sub

    <Fact>
    Public Sub BezierAndPlumbPoints()
        Dim b = Geo.GetPointOnBezierCurve(P(0, 0, 5), P(0, 1), P(1, 1), P(1, 0), 0.5)
        Assert.Equal({0.5, 0.75, 0.0}, R(b))
        Dim f = Geo.GetPlumbPointOnLine(P(0, 0), P(4, 0), P(-1, 3))
        Assert.Equal({-1.0, 0.0, 0.0}, R(f))
        Assert.Null(Geo.GetPlumbPointOnLine(P(0, 0), P(0.00001, 0), P(1, 3)))
    End Sub

    <Fact>
    Public Sub ColourTurnsGreyWithFullAlpha()
        ' 255 * 0.3 = 76.5 rounds half to even.
        Assert.Equal(Color.FromArgb(255, 76, 76, 76).ToArgb(), Geo.ConvertColorToBlackWhite(Color.FromArgb(10, 255, 0, 0)).ToArgb())
    End Sub

    <Fact>
    Public Sub PointOnArc()
        ' Counter-clockwise from 300 through 0 to 60 degrees.
        Assert.True(Geo.IsPointOnArc(P(0, 0), U(300), U(0), U(60), U(30)))
        Assert.True(Geo.IsPointOnArc(P(0, 0), U(300), U(0), U(60), U(330)))
        Assert.False(Geo.IsPointOnArc(P(0, 0), U(300), U(0), U(60), U(180)))
        ' Clockwise from 90 through 45 to 0 degrees.
        Assert.True(Geo.IsPointOnArc(P(0, 0), U(90), U(45), U(0), U(30)))
        Assert.False(Geo.IsPointOnArc(P(0, 0), U(90), U(45), U(0), U(180)))
    End Sub

End Class
