''' <summary>
''' Move, Drive, Mirror and Scaling of shapes and groups, a group's own transformation
''' and hit area, z-order, Clone and Clear.
''' </summary>
Public Class ChangeObjectTests

    Private Shared Sub AssertRect(x As Double, y As Double, w As Double, h As Double, r As RectangleF)
        Assert.Equal({x, y, w, h}, {Math.Round(r.X, 3), Math.Round(r.Y, 3), Math.Round(r.Width, 3), Math.Round(r.Height, 3)})
    End Sub

    ' A group holding the line (0,0)-(10,10), shifted by 100 in X by its own matrix.
    Private Shared Function ShiftedGroup(c As TestCanvas, ByRef ln As vp_Line) As vp_PartPicture
        Dim g As New vp_PartPicture()
        c.Picture.Add(g)
        ln = New vp_Line()
        g.Add(ln)
        ln.SetValue(0, 0, 10, 10)
        g.Reset()
        g.Transformation = New Drawing2D.Matrix(1, 0, 0, 1, 100, 0)
        Return g
    End Function

    <Fact>
    Public Sub LineMovesTurnsMirrorsAndScales()
        Dim ln As New vp_Line(New TestCanvas().Viewport)
        ln.SetValue(1, 2, 4, 6)
        ln.Move(1, 1)
        ' End (5,7) is (3,4) from the pivot (2,3); turned 90° it is (-4,3) from it: (-2,6).
        ln.Drive(New vp_Point(2, 3), 90)
        ' The 0° axis flips Y: (2,-3)-(-2,-6); scaled about the origin: (4,-9)-(-4,-18).
        ln.Mirror(New vp_Point(0, 0), 0)
        ln.Scaling(2, 3, 1)
        AssertRect(-4, -18, 8, 9, ln.Bounds)
    End Sub

    <Fact>
    Public Sub ArcCircleAndRectangleTransformsGiveExpectedBounds()
        Dim c As New TestCanvas()
        Dim arc As New vp_Arc(c.Viewport)
        arc.SetValue(0, 0, 10, 0, 90)
        ' Start (10,0), mid, end (0,10); turned by 90° they reach (-10,0).
        arc.Drive(New vp_Point(0, 0), 90)
        AssertRect(-10, 0, 10, 10, arc.Bounds)
        ' The 0° axis flips Y: the quarter arc lies below the X axis now.
        arc.Mirror(New vp_Point(0, 0), 0)
        arc.Move(5, 5, 3)
        AssertRect(-5, -5, 10, 10, arc.Bounds)
        Assert.Equal(3.0, arc.MPoint.Z)
        ' Scaling scales the radius with the points.
        arc.Scaling(2, 2, 1)
        Assert.Equal(20.0, arc.Radius)

        ' A mirror turns an arc's direction round. In the 1:1 frame, the quarter 0° to 90° about
        ' (75, 37.5) mirrored on its 0° axis shows at 315° (pixel 99, 67), not at 45° (99, 38);
        ' the one about (-140, 40) scaled by (-1, 1) shows at 135° (136, 36), not at 45° (164, 36).
        Dim f = DrawingTests.Framed()
        Dim ma As New vp_Arc(f.Viewport) : f.Picture.Add(ma) : ma.SetValue(75, 37.5, 20, 0, 90)
        ma.Mirror(New vp_Point(75, 37.5), 0)
        Dim sa As New vp_Arc(f.Viewport) : f.Picture.Add(sa) : sa.SetValue(-140, 40, 20, 0, 90)
        sa.Scaling(-1, 1, 1)
        f.Draw()
        Assert.Equal({True, False, True, False}, Array.ConvertAll({New Point(99, 67), New Point(99, 38), New Point(136, 36), New Point(164, 36)},
                                                                  Function(p) TextTests.Ink(f, New Rectangle(p.X - 2, p.Y - 2, 5, 5)) > 0))

        Dim cir As New vp_Circle()
        c.Picture.Add(cir)
        cir.SetValue(10, 0, 5)
        cir.Drive(New vp_Point(0, 0), 90)
        AssertRect(-5, 5, 10, 10, cir.Bounds)
        ' The radius takes |x|: centre (0,10), radius 10.
        cir.Scaling(-2, 1, 1)
        AssertRect(-10, 0, 20, 20, cir.Bounds)

        Dim rect As New vp_Rectangle()
        c.Picture.Add(rect)
        rect.SetValue(0, 0, 4, 2)
        ' The axis at 45° swaps X and Y.
        rect.Mirror(New vp_Point(0, 0), 45)
        AssertRect(0, 0, 2, 4, rect.Bounds)
        rect.Drive(New vp_Point(0, 0), 90)
        AssertRect(-4, 0, 4, 2, rect.Bounds)
    End Sub

    <Fact>
    Public Sub GroupChangesItsChildrenAndHiddenGroupKeepsLimits()
        Dim c As New TestCanvas()
        Dim g As New vp_PartPicture()
        c.Picture.Add(g)
        Dim ln As New vp_Line(), cir As New vp_Circle()
        g.Add(ln) : g.Add(cir)
        ln.SetValue(0, 0, 10, 5)
        cir.SetValue(20, 0, 5)
        g.Move(1, 2)
        AssertRect(1, -3, 25, 10, g.Bounds)
        g.Scaling(2, 2, 1)
        AssertRect(2, -6, 50, 20, g.Bounds)
        g.Drive(New vp_Point(0, 0), 180)
        Assert.Equal(-22, ln.EndPoint.X, 9)
        g.Mirror(New vp_Point(0, 0), 0)
        Assert.Equal(14, ln.EndPoint.Y, 9)
        ' With every child hidden the group keeps its last bounds.
        Dim kept = g.Bounds
        ln.Visible = False : cir.Visible = False
        g.Reset()
        Assert.Equal(kept, g.Bounds)
        ln.Visible = True : cir.Visible = True

        c.Draw()
        Dim before = {c.Viewport.Min.X, c.Viewport.Min.Y, c.Viewport.Max.X, c.Viewport.Max.Y}
        g.Visible = False
        g.Move(100, 100)
        g.Scaling(3, 3, 1)
        Assert.Equal(before, {c.Viewport.Min.X, c.Viewport.Min.Y, c.Viewport.Max.X, c.Viewport.Max.Y})
        Assert.False(c.Viewport.MinMaxXYLocked)
    End Sub

    <Fact>
    Public Sub GroupTransformationMovesHitAreaAndWorldCoordinates()
        Dim c As New TestCanvas(), ln As vp_Line = Nothing
        Dim g = ShiftedGroup(c, ln)
        Assert.True(g.IsEnter(105, 5))
        Assert.False(g.IsEnter(5, 5))
        Dim x, y As Double
        g.GetWorldCoordinates(105, 5, x, y)
        Assert.Equal({5.0, 5.0}, {x, y})
        c.Draw()
        Assert.Null(c.Viewport.Transformation)
        ' A matrix that cannot be inverted is no hit area and maps nothing.
        g.Transformation = New Drawing2D.Matrix(0, 0, 0, 0, 0, 0)
        g.GetWorldCoordinates(105, 5, x, y)
        Assert.Equal({105.0, 5.0}, {x, y})
        Assert.False(g.IsEnter(0, 0))
    End Sub

    <Fact>
    Public Sub ZOrderDecidesWhatIsDrawnOnTop()
        Dim c As New TestCanvas()
        Dim a As New vp_Circle(), b As New vp_Circle(), d As New vp_Line(), e As New vp_Line()
        c.Picture.Add(a) : c.Picture.Add(b) : c.Picture.Add(d) : c.Picture.Add(e)
        a.SetValue(0, 0, 10) : a.FillColor = Color.Red
        b.SetValue(0, 0, 10) : b.FillColor = Color.Blue
        c.Picture.BringToFront(a)
        c.Draw()
        Assert.Equal(Color.Red.ToArgb(), c.Pixel(100, 50).ToArgb())
        c.Picture.BringToBack(a)
        c.Draw()
        Assert.Equal(Color.Blue.ToArgb(), c.Pixel(100, 50).ToArgb())
        ' a, b, d, e: each move is looked up after removal.
        c.Picture.BringToFront(a, d)
        Assert.Equal({b, d, a, e}, c.Picture.List)
        c.Picture.BringToBack(e, d)
        Assert.Equal({b, e, d, a}, c.Picture.List)
        c.Picture.BringToFront(b, New vp_Line())
        Assert.Equal({e, d, a, b}, c.Picture.List)
        c.Picture(a) = -3
        Assert.Equal(0, c.Picture(a))
        Assert.Equal(-1, c.Picture(New vp_Line()))
    End Sub

    <Fact>
    Public Sub CloneIsAnIndependentDeepCopy()
        Dim c As New TestCanvas()
        Dim t As New vp_Text(c.Viewport)
        c.Picture.Add(t)
        t.SetValue(1, 2, "A")
        Dim ln As vp_Line = Nothing
        Dim g = ShiftedGroup(c, ln)
        c.Draw()

        Dim t2 = DirectCast(t.Clone(), vp_Text)
        t2.Move(5, 5)
        Assert.Equal({1.0, 6.0}, {t.InsertPoint.X, t2.InsertPoint.X})
        c.Viewport.SetFontSize(2)
        Assert.Equal(10.0F, t2.Font.Size)

        Dim g2 = DirectCast(g.Clone(), vp_PartPicture)
        Dim ln2 = DirectCast(g2.List(0), vp_Line)
        Assert.NotSame(g.Transformation, g2.Transformation)
        Assert.True(g2.IsEnter(105, 5))
        g2.Move(1, 0)
        Assert.Equal({0.0, 1.0}, {ln.StartPoint.X, ln2.StartPoint.X})
    End Sub

    <Fact>
    Public Sub ClearEmptiesPictureLimitsAndCover()
        Dim c As New TestCanvas()
        Dim ln As New vp_Line(c.Viewport)
        c.Picture.Add(ln)
        ln.SetValue(0, 0, 100, 50)
        c.Draw()
        c.Picture.Clear()
        Assert.Equal(0, c.Picture.Count)
        Assert.Equal({0F, 0F}, {c.Viewport.Max.X, c.Viewport.Max.Y})
        Assert.True(c.IsBlank(100, 50))
    End Sub

End Class
