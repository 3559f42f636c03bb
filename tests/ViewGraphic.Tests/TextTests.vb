''' <summary>
''' Text alignment, direction, overline and fill; the viewport font reaches the texts;
''' black-and-white and fax colours.
''' </summary>
Public Class TextTests

    ' Counts the pixels in r that are not white.
    Friend Shared Function Ink(c As TestCanvas, r As Rectangle) As Integer
        Dim n = 0
        For x = r.Left To r.Right - 1
            For y = r.Top To r.Bottom - 1
                If Not c.IsBlank(x, y) Then n += 1
            Next
        Next
        Return n
    End Function

    ' In DrawingTests.Framed, world (90,40) is pixel (100,50).
    Private Shared Function Text(c As TestCanvas, s As String) As vp_Text
        Dim t As New vp_Text(c.Viewport)
        c.Picture.Add(t)
        t.SetValue(90, 40, s)
        Return t
    End Function

    <Fact>
    Public Sub SetFontSizeAndViewportFontReachATextOnce()
        Dim c = DrawingTests.Framed()
        Dim t = Text(c, "A")
        c.Viewport.SetFontSize(2)
        Assert.Equal(10.0F, t.Font.Size)
        ' 10 + 70 passes 72 and is ignored; a zero delta returns to the base size 10.
        c.Viewport.SetFontSize(70)
        c.Viewport.SetFontSize(-4)
        Assert.Equal(6.0F, t.Font.Size)
        c.Viewport.SetFontSize(0)
        Assert.Equal(10.0F, t.Font.Size)
        c.Viewport.Font = New Font("Arial", 14)
        Assert.Equal(14.0F, t.Font.Size)
    End Sub

    ' The filled text box lies on the (dx, dy) side of the insertion point and not opposite.
    ' Direction 1 (TopToBottom) turns by +90° and 2 (BottomToTop) by -90°, after swapping the
    ' alignments: Far/Far acts as Near/Near, Center/Near as Far/Center.
    <Theory>
    <InlineData(StringAlignment.Near, StringAlignment.Far, 0, 3, -3)>
    <InlineData(StringAlignment.Far, StringAlignment.Near, 0, -3, 3)>
    <InlineData(StringAlignment.Center, StringAlignment.Far, 0, 0, -3)>
    <InlineData(StringAlignment.Near, StringAlignment.Center, 0, 3, 0)>
    <InlineData(StringAlignment.Far, StringAlignment.Far, 1, -3, 3)>
    <InlineData(StringAlignment.Center, StringAlignment.Near, 2, 0, 3)>
    Public Sub AlignmentAndDirectionPlaceTheFilledText(h As StringAlignment, v As StringAlignment, dir As Integer, dx As Integer, dy As Integer)
        Dim c = DrawingTests.Framed()
        Dim t = Text(c, "WW")
        t.HorizontalAlignment = h
        t.VerticalAlignment = v
        t.DirectionAlignment = CType(dir, vp_Text.DirectionTextAlign)
        t.FillColor = Color.Lime
        t.Color = Color.Lime
        c.Draw()
        Assert.Equal(Color.Lime.ToArgb(), c.Pixel(100 + dx, 50 + dy).ToArgb())
        Assert.True(c.IsBlank(100 - dx, 50 - dy))
        Assert.Equal(h, t.HorizontalAlignment)
    End Sub

    <Fact>
    Public Sub OverlineDrawsALineOnTopOfTheText()
        Dim c = DrawingTests.Framed()
        Dim t = Text(c, "___")
        t.VerticalAlignment = StringAlignment.Near
        c.Draw()
        Assert.Equal(0, Ink(c, New Rectangle(101, 50, 10, 1)))
        t.Overline = True
        c.Draw()
        Assert.Equal(10, Ink(c, New Rectangle(101, 50, 10, 1)))
    End Sub

    <Fact>
    Public Sub BlackWhiteGreysColoursAndFaxFillsWhite()
        Dim c As New TestCanvas()
        Dim ln As New vp_Line(c.Viewport)
        c.Picture.Add(ln)
        ln.SetValue(-90, 0, 90, 0)
        ln.SetLineWidth(9, 1)
        ln.LineColor = Color.Lime
        Dim filled As New vp_Circle(), empty As New vp_Circle()
        c.Picture.Add(filled) : c.Picture.Add(empty)
        filled.SetValue(-40, 0, 20) : empty.SetValue(40, 0, 20)
        filled.FillColor = Color.Red
        c.Viewport.OptimizedForFax = True
        c.Draw()
        Assert.True(c.IsBlank(60, 50))
        Assert.Equal(Color.Lime.ToArgb(), c.Pixel(140, 50).ToArgb())
        c.Viewport.OptimizedForFax = False
        c.Viewport.ColorBlackWhite = True
        c.Draw()
        ' Lime greys to 255 * 0.59 = 150.45, so 150.
        Assert.Equal(Color.FromArgb(150, 150, 150).ToArgb(), c.Pixel(100, 50).ToArgb())
        ' Both at once: the unfilled circle still shows the line through it.
        c.Viewport.OptimizedForFax = True
        c.Draw()
        Assert.Equal(Color.FromArgb(150, 150, 150).ToArgb(), c.Pixel(140, 50).ToArgb())
    End Sub

End Class
