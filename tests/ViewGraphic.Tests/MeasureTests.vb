''' <summary>
''' Measuring a distance by clicking two vertices of the drawing.
''' </summary>
Public Class MeasureTests

    ' The line (0,0)-(100,50) is drawn from pixel (20,90) to (180,10): x -> 20 + 1.6x, y -> 90 - 1.6y.
    Private ReadOnly c As New TestCanvas()
    Private ReadOnly line As New vp_Line()
    Private ReadOnly m As IMeasureDistance
    Private ReadOnly cursor As Cursor
    ''' <summary>
    ''' Counts Stoped events. Each test expects it to end at 1, so a finished or aborted measurement
    ''' must not raise it again on later clicks.
    ''' </summary>
    Private stops As Integer

    ''' <summary>
    ''' xUnit builds a fresh instance for every test, so each test starts with one drawn line, a
    ''' Stoped counter and a measurement already started.
    ''' </summary>
    Public Sub New()
        c.Picture.Add(line)
        line.SetValue(0, 0, 100, 50)
        c.Draw()
        m = c.Picture.MeasureDistance
        AddHandler m.Stoped, Sub() stops += 1
        ' Saved before Start, so tests can check that Start changes the cover's cursor and that
        ' stopping restores this one.
        cursor = c.Cover.Cursor
        m.Start()
    End Sub

    <Fact>
    Public Sub TwoClicksNearLineEndsMeasureTheirDistance()
        Assert.NotEqual(cursor, c.Cover.Cursor)
        Assert.True(m.IsMeasuring)
        c.Cover.Press(MouseButtons.Left, 25, 91) ' 5.1 px from (20,90): nothing
        Assert.Null(m.StartPoint)
        ' Being 3 px off in each axis gives 4.24 px, so the snap reach lies between 4.24 px and
        ' the 5.1 px of the ignored click.
        c.Cover.Press(MouseButtons.Left, 23, 87) ' 4.2 px
        ' This is 2.8 px from (180,10), the line's end. The second snap ends the measurement and
        ' raises Stoped.
        c.Cover.Press(MouseButtons.Left, 178, 12)
        Assert.Equal(1, stops)
        Assert.Same(line.StartPoint, m.StartPoint)
        Assert.Same(line.EndPoint, m.EndPoint)
        ' Distance is in world units, sqrt(12500) = 111.80, not in screen pixels.
        Assert.Equal(Math.Sqrt(100 ^ 2 + 50 ^ 2), m.Distance, 9)
        Assert.Equal(cursor, c.Cover.Cursor)
        Assert.False(m.IsMeasuring)
        ' Once stopped, a click exactly on a vertex is ignored and Stoped is not raised again.
        c.Cover.Press(MouseButtons.Left, 20, 90)
        Assert.Equal(1, stops)
    End Sub

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub RightClickOrEscAbortsWithDistanceZero(ByVal esc As Boolean)
        ' With one point taken, an abort by right click or Escape still raises Stoped once, clears
        ' StartPoint and leaves Distance at 0.
        c.Cover.Press(MouseButtons.Left, 20, 90)
        Assert.Same(line.StartPoint, m.StartPoint)
        If esc Then c.Cover.Key(Keys.Escape) Else c.Cover.Press(MouseButtons.Right, 180, 10)
        Assert.Equal(1, stops)
        Assert.Null(m.StartPoint)
        Assert.Equal(0, m.Distance)
        Assert.Equal(cursor, c.Cover.Cursor)
    End Sub

    <Fact>
    Public Sub SnapsToVerticesAndCentresInNestedGroupsButNotToHiddenObjects()
        Dim outer As New vp_PartPicture(), inner As New vp_PartPicture()
        Dim poly As New vp_Polygon(), pl As New vp_PolyLine(), circle As New vp_Circle()
        c.Picture.Add(outer) : outer.Add(inner) : inner.Add(poly) : outer.Add(pl) : outer.Add(circle)
        ' (52,25) at (103.2,50) is in reach of the first click too, but farther than (50,25).
        poly.CreatePoints(3) : poly.SetPoint(0, 50, 25) : poly.SetPoint(1, 52, 25) : poly.SetPoint(2, 50, 35)
        pl.CreatePoints(2) : pl.SetPoint(0, 25, 0) : pl.SetPoint(1, 25, 10)
        circle.SetValue(75, 25, 10)
        c.Draw()
        ' This is 1.4 px from (100,50) but 2.3 px from (103.2,50), so the nearer vertex wins.
        c.Cover.Press(MouseButtons.Left, 101, 51) ' (50,25) at (100,50)
        c.Cover.Press(MouseButtons.Left, 139, 49) ' (75,25) at (140,50)
        Assert.Same(poly(0), m.StartPoint)
        Assert.Same(circle.MPoint, m.EndPoint)
        Assert.Equal(25, m.Distance, 9)

        ' Reuses the same measurer for a second run. Stops stays at 1 because this run never
        ' finishes.
        m.Start()
        c.Cover.Press(MouseButtons.Left, 60, 89) ' (25,0) at (60,90)
        Assert.Same(pl(0), m.StartPoint)
        circle.Visible = False
        inner.Visible = False
        ' With the circle and the inner group hidden, neither this click nor the next finds a
        ' vertex, so EndPoint stays Nothing.
        c.Cover.Press(MouseButtons.Left, 140, 50)
        c.Cover.Press(MouseButtons.Left, 100, 50)
        Assert.Null(m.EndPoint)
        Assert.Equal(1, stops)
    End Sub

End Class
