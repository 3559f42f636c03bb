''' <summary>
''' Zoom and pan of the viewport: keys, wheel, zoom window, middle-button pan, resize, saved
''' state, views and margins, seen through the world-to-screen mapping.
''' </summary>
Public Class ZoomPanTests

    ' A line (0,0)-(180,80) on the 200 x 100 cover with margin 10 gives scale 1 both ways:
    ' world (90,40) sits at the centre (100,50), so world (0,0) is at screen (10,90).
    Private Shared Function Canvas() As TestCanvas
        Dim c As New TestCanvas()
        c.Picture.Add(New vp_Line(c.Viewport))
        CType(c.Picture.List(0), vp_Line).SetValue(0, 0, 180, 80)
        c.Draw()
        Return c
    End Function

    Private Shared Sub AssertScreen(ByVal c As TestCanvas, ByVal wx As Double, ByVal wy As Double, ByVal sx As Double, ByVal sy As Double)
        Dim p As New vp_Point(wx, wy)
        c.Viewport.TransformPoint(p)
        Assert.Equal(sx, p.XDraw, 2)
        Assert.Equal(sy, p.YDraw, 2)
    End Sub

    <Fact>
    Public Sub KeysZoomAboutTheCentreAndF2ZoomsAll()
        Dim c = Canvas()
        AssertScreen(c, 0, 0, 10, 90)
        ' Add: window 25..175 by 12.5..87.5, zoom 4/3 about (100,50): (0,0) -> (100-120, 50+53.333).
        c.Cover.Key(Keys.Add)
        AssertScreen(c, 0, 0, -20, 103.33)
        c.Cover.Key(Keys.F2)
        AssertScreen(c, 0, 0, 10, 90)
        ' Subtract: zoom 0.8 about the centre: (0,0) -> (100-72, 50+32).
        c.Cover.Key(Keys.Subtract)
        AssertScreen(c, 0, 0, 28, 82)
        ' With a modifier held the key does nothing.
        c.Cover.Key(Keys.Add Or Keys.Shift)
        AssertScreen(c, 0, 0, 28, 82)
    End Sub

    <Theory>
    <InlineData(120, 150.0)>
    <InlineData(0, 150.0)>
    <InlineData(-120, 250.0)>
    Public Sub WheelZoomKeepsTheWorldPointUnderTheMouse(ByVal delta As Integer, ByVal worldWidth As Double)
        Dim c = Canvas()
        Dim x, y, x0, y0, x1, y1 As Double
        c.Cover.Wheel(delta, 50, 30)
        c.Viewport.GetWorldCoordinates(50, 30, x, y)
        Assert.Equal(40.0, x, 2)
        Assert.Equal(60.0, y, 2)
        ' One step of 0.25 whatever the delta: 200 pixels span 200 / (4/3) or 200 / 0.8.
        c.Viewport.GetWorldCoordinates(0, 0, x0, y0)
        c.Viewport.GetWorldCoordinates(200, 0, x1, y1)
        Assert.Equal(worldWidth, x1 - x0, 2)
    End Sub

    <Fact>
    Public Sub ZoomWindowFitsTheDraggedRectangleAndEscCancels()
        Dim c = Canvas()
        c.Viewport.ZoomWindow = True
        c.Cover.Press(MouseButtons.Left, 100, 20)
        c.Cover.Key(Keys.Escape)
        c.Cover.Release(MouseButtons.Left, 50, 70)
        Assert.False(c.Viewport.ZoomWindow)
        AssertScreen(c, 0, 0, 10, 90)

        ' Dragged from (100,20) to (50,70): factors 200/50 and 100/50, so zoom 2 and the
        ' window's lower-left corner, world (40,20), lands at the cover's lower-left corner.
        c.Viewport.ZoomWindow = True
        c.Cover.Press(MouseButtons.Left, 100, 20)
        c.Cover.MoveTo(MouseButtons.Left, 50, 70)
        c.Cover.Release(MouseButtons.Left, 50, 70)
        Assert.False(c.Viewport.ZoomWindow)
        AssertScreen(c, 40, 20, 0, 100)
        AssertScreen(c, 90, 70, 100, 0)
    End Sub

    <Fact>
    Public Sub MiddleButtonDragPansByTheMouseMovement()
        Dim c = Canvas()
        c.Cover.Press(MouseButtons.Middle, 100, 50)
        c.Cover.MoveTo(MouseButtons.Middle, 120, 40)
        c.Cover.MoveTo(MouseButtons.Middle, 130, 45)
        c.Cover.Release(MouseButtons.Middle, 130, 45)
        AssertScreen(c, 0, 0, 40, 85)
    End Sub

    <Fact>
    Public Sub ResizeRefitsAtZoomOneAndKeepsThePixelScaleWhenZoomed()
        Dim c = Canvas()
        ' Zoom 1: refit to 300 x 100; Y gives scale 1, centre (150,50).
        c.Cover.Size = New Size(300, 100)
        AssertScreen(c, 0, 0, 60, 90)
        ' Add on 300 wide: zoom 4/3 about (150,50): (0,0) -> (150-120, 50+53.33).
        c.Viewport.ZoomPlus()
        AssertScreen(c, 0, 0, 30, 103.33)
        ' Zoomed: scale 4/3 stays, taking effect at the next SetScale.
        c.Cover.Size = New Size(400, 100)
        c.Viewport.SetScale()
        AssertScreen(c, 0, 0, 30, 103.33)
        ' ZoomAll then fits the new width: scale 1, centre (200,50).
        c.Viewport.ZoomAll()
        AssertScreen(c, 0, 0, 110, 90)
    End Sub

    <Fact>
    Public Sub RestoreStateReturnsToTheSavedZoomOnlyOnce()
        Dim c = Canvas()
        c.Viewport.SaveState()
        c.Viewport.ZoomPlus()
        c.Viewport.RestoreState()
        AssertScreen(c, 0, 0, 10, 90)
        c.Viewport.ZoomPlus()
        c.Viewport.RestoreState()
        AssertScreen(c, 0, 0, -20, 103.33)
    End Sub

    <Fact>
    Public Sub ViewsAndMarginsChooseTheFittedExtent()
        Dim c = Canvas()
        Dim mn As New MyPointF(), mx As New MyPointF()
        mx.X = 100
        mx.Y = 50
        ' View 1 has no margin: 200/100 = 100/50 = 2, (0,0) at (0,100).
        c.Viewport.AddView(mn, mx)
        c.Viewport.SetView(1)
        c.Viewport.ZoomAll()
        AssertScreen(c, 100, 50, 200, 0)
        ' Margin on the current view: (200-40)/100 = 1.6, centre 50 -> 100-80.
        c.Viewport.SetMargin(20, 0)
        c.Viewport.ZoomAll()
        AssertScreen(c, 0, 0, 20, 90)
        ' Deleting the current view does not leave it.
        c.Viewport.DelView(1)
        c.Viewport.ZoomAll()
        AssertScreen(c, 0, 0, 20, 90)
        ' View 0 with margin 0: min(200/180, 100/80) = 10/9, so x 0..180 spans the cover.
        c.Viewport.SetView(0)
        c.Viewport.SetMargin(0, 0)
        c.Viewport.ZoomAll()
        AssertScreen(c, 0, 0, 0, 94.44)
        AssertScreen(c, 180, 80, 200, 5.56)
    End Sub

End Class
