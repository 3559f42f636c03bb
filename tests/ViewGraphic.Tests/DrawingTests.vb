''' <summary>
''' A drawing of every shape reaches the UnderCover bitmap and the cover; hidden objects
''' neither draw nor widen the limits.
''' </summary>
Public Class DrawingTests

    ' A frame (0,0)-(180,80) on the 200 x 100 cover with margin 10 gives scale 1: world (x, y)
    ' is pixel (10 + x, 90 - y).
    Friend Shared Function Framed() As TestCanvas
        Dim c As New TestCanvas()
        Dim frame As New vp_Rectangle()
        c.Picture.Add(frame)
        frame.SetValue(0, 0, 180, 80)
        Return c
    End Function

    <Fact>
    Public Sub DrawingWithEveryShapeShowsOnUnderCoverAndCover()
        Dim c = Framed()
        Dim ln As New vp_Line(c.Viewport) : c.Picture.Add(ln) : ln.SetValue(20, 70, 60, 70)
        Dim arc As New vp_Arc(c.Viewport) : c.Picture.Add(arc) : arc.SetValue(150, 60, 10, 0, 180)
        Dim t As New vp_Text(c.Viewport) : c.Picture.Add(t) : t.SetValue(100, 60, "W")
        Dim cir As New vp_Circle() : c.Picture.Add(cir) : cir.SetValue(40, 30, 10)
        cir.FillColor = Color.Red
        Dim pl As New vp_PolyLine() : c.Picture.Add(pl) : pl.CreatePoints(3)
        pl.SetPoint(0, 100, 10) : pl.SetPoint(1, 140, 10) : pl.SetPoint(2, 140, 50)
        Dim pg As New vp_Polygon() : c.Picture.Add(pg) : pg.CreatePoints(3)
        pg.SetPoint(0, 150, 10) : pg.SetPoint(1, 170, 10) : pg.SetPoint(2, 170, 30)
        pg.FillColor = Color.Blue
        c.Picture.Reset()
        c.Picture.Size(0, 0, 200, 100, True)

        Dim cover As New Bitmap(200, 100)
        c.Cover.DrawToBitmap(cover, New Rectangle(0, 0, 200, 100))
        For Each p In {New Point(10, 50), New Point(50, 20), New Point(160, 20), New Point(130, 80)}
            Assert.Equal(Color.Black.ToArgb(), c.Pixel(p.X, p.Y).ToArgb())
            Assert.Equal(Color.Black.ToArgb(), cover.GetPixel(p.X, p.Y).ToArgb())
        Next
        Assert.Equal(Color.Red.ToArgb(), c.Pixel(50, 60).ToArgb())
        Assert.Equal(Color.Blue.ToArgb(), cover.GetPixel(175, 75).ToArgb())
        ' The text "W" sits right of and above its insertion point (110, 30).
        Assert.InRange(TextTests.Ink(c, New Rectangle(111, 15, 15, 15)), 10, 225)
        ' Below the half arc, and the closing edge the open polyline leaves out.
        Assert.True(c.IsBlank(160, 40) And c.IsBlank(130, 60))
    End Sub

    <Fact>
    Public Sub HiddenShapesNeitherDrawNorWidenLimits()
        Dim c = Framed()
        ' Each hidden shape would cover pixel (195, 50), world (185, 40), and widen the limits.
        Dim ln As New vp_Line(), ln2 As New vp_Line(), arc As New vp_Arc(), t As New vp_Text()
        Dim cir As New vp_Circle(), rect As New vp_Rectangle(), g As New vp_PartPicture()
        For Each o As vp_ViewBase In {ln, arc, t, cir, rect, g}
            o.Visible = False
            c.Picture.Add(o)
        Next
        g.Add(ln2)
        ln.SetValue(185, -100, 185, 200)
        ln2.SetValue(185, -100, 185, 200)
        arc.SetValue(185, -60, 100, 0, 180)
        t.HorizontalAlignment = StringAlignment.Far
        t.VerticalAlignment = StringAlignment.Center
        t.FillColor = Color.Black
        t.SetValue(200, 40, "WWW")
        cir.SetValue(185, 40, 10)
        cir.FillColor = Color.Black
        rect.SetValue(185, -100, 300, 200)
        c.Draw()
        Assert.Equal({0F, 0F, 180F, 80F}, {c.Viewport.Min.X, c.Viewport.Min.Y, c.Viewport.Max.X, c.Viewport.Max.Y})
        Assert.True(c.IsBlank(195, 50))
    End Sub

End Class
