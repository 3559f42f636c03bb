''' <summary>
''' The 3D viewport and the 3D and 2D viewer forms.
''' </summary>
Public Class View3DTests

    Private ReadOnly c As New TestCanvas(New vp_Viewport3D())
    Private ReadOnly vp As vp_Viewport3D = CType(c.Viewport, vp_Viewport3D)
    Private ReadOnly line As New vp_Line()

    ''' <summary>
    ''' The 3D viewer with its protected tool strips reached by button name.
    ''' </summary>
    Private Class Viewer
        Inherits frmViewEdit3D

        Public Sub ClickButton(ByVal name As String)
            For Each strip In {ModeltoolStrip, MoveDriveToolStrip}
                If strip.Items.ContainsKey(name) Then strip.Items(name).PerformClick()
            Next
        End Sub

        Public Sub Press(ByVal keyData As Keys)
            OnKeyDown(New KeyEventArgs(keyData))
        End Sub
    End Class

    Public Sub New()
        c.Picture.Add(line)
        line.SetValue(0, 0, 0, 100, 0, 50)
    End Sub

    Private Shared Function Pos(ByVal p As vp_Point) As Point
        Return New Point(CInt(p.XDraw), CInt(p.YDraw))
    End Function

    <Fact>
    Public Sub ZoomAllFitsTheTurnedModel()
        c.Draw()
        ' From the top (0,0)-(100,0) fills the width at 1.8 px per unit around y = 50.
        Assert.Equal(New Point(190, 50), Pos(line.EndPoint))
        ' RotX(-90) shows Z as height: (0,0)-(100,50) fits at 1.6 px per unit.
        vp.Rot3D.RotX(-90)
        vp.ZoomAll()
        Assert.Equal(New Point(20, 90), Pos(line.StartPoint))
        Assert.Equal(New Point(180, 10), Pos(line.EndPoint))
        Assert.False(c.IsBlank(100, 50))
        Assert.Equal(50.0, line.EndPoint.Z)
    End Sub

    <Fact>
    Public Sub MouseDragTurnsTheModelButNotInZoomWindowMode()
        vp.Rot3D.RotX(-90)
        c.Draw()
        Dim drag = Sub(toX As Integer)
                       vp.MouseDown3D(c.Cover, New MouseEventArgs(MouseButtons.Left, 1, 100, 50, 0))
                       vp.MouseMove3D(c.Cover, New MouseEventArgs(MouseButtons.Left, 0, toX, 50, 0))
                       vp.MouseUp3D(c.Cover, New MouseEventArgs(MouseButtons.Left, 1, toX, 50, 0))
                   End Sub
        vp.ZoomWindow = True
        drag(120)
        Assert.Equal(New Point(180, 10), Pos(line.EndPoint))
        vp.ZoomWindow = False
        ' 20 px turn 10 degrees about Z: x = 20 + 1.6 * 100 * cos 10 = 177.6.
        drag(120)
        Assert.Equal(New Point(178, 10), Pos(line.EndPoint))
        vp.MouseMove3D(c.Cover, New MouseEventArgs(MouseButtons.Left, 0, 160, 50, 0))
        Assert.Equal(New Point(178, 10), Pos(line.EndPoint))
    End Sub

    <Fact>
    Public Sub ViewerButtonsAndKeysTurnAndMoveTheModel()
        Dim yAxis As New vp_Line()
        c.Picture.Add(yAxis)
        yAxis.SetValue(0, 0, 0, 0, 100, 0)
        Using f As New Viewer()
            f.Picture = c.Picture
            f.Show()
            Application.DoEvents()
            Dim o = line.StartPoint
            Dim s = (line.EndPoint.XDraw - o.XDraw) / 100
            ' Offsets from the origin in model units, screen y down.
            Dim at = Function(p As vp_Point) New Point(CInt((p.XDraw - o.XDraw) / s), CInt((p.YDraw - o.YDraw) / s))
            f.ClickButton("tsbModelFront")
            Assert.Equal(New Point(100, -50), at(line.EndPoint))
            Assert.Equal(New Point(0, 0), at(yAxis.EndPoint))
            ' X turns +10 degrees about X first: (0,100,0) rises by 100 * sin 10 = 17.4.
            f.Press(Keys.X)
            Assert.Equal(New Point(0, -17), at(yAxis.EndPoint))
            f.Press(Keys.X Or Keys.Control)
            f.Press(Keys.X Or Keys.Control)
            Assert.Equal(New Point(0, 17), at(yAxis.EndPoint))
            ' SW: RotZ(40), then RotX(-60).
            f.ClickButton("tsbModelSW")
            Assert.Equal(New Point(77, -75), at(line.EndPoint))
            Assert.Equal(New Point(-64, -38), at(yAxis.EndPoint))
            f.ClickButton("tsbModelFront")
            f.deltaAngle = -90
            f.Press(Keys.X)
            Assert.Equal(New Point(0, -100), at(yAxis.EndPoint))
            Dim x0 = o.XDraw
            f.deltaMove = 25
            f.ClickButton("tsbMoveX")
            Assert.Equal(25 * s, o.XDraw - x0, 3)
            ' Once another picture is shown, a drag on the box no longer turns the first one.
            Dim other As New vp_Picture(New vp_Viewport3D())
            other.Add(yAxis.Clone())
            f.Picture = other
            Dim x1 = line.EndPoint.XDraw
            For Each ev In {"OnMouseDown", "OnMouseMove", "OnMouseUp"}
                GetType(Control).GetMethod(ev, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
                    .Invoke(vp.Cover, {New MouseEventArgs(MouseButtons.Left, 1, If(ev = "OnMouseDown", 100, 140), 50, 0)})
            Next
            vp.Refresh()
            Assert.Equal(x1, line.EndPoint.XDraw)
        End Using
    End Sub

    <Fact>
    Public Sub Viewer2DShowsThePictureInItsViewBox()
        Dim vp2 As New vp_Viewport()
        Dim pic As New vp_Picture(vp2)
        Dim l As New vp_Line(vp2)
        pic.Add(l)
        l.SetValue(0, 0, 100, 100)
        Using f As New frmViewEdit2D()
            f.Picture = pic
            f.Show()
            Application.DoEvents()
            Dim box = vp2.Cover
            Assert.Same(f, box.FindForm())
            ' The line's middle shows in the middle of the box, its corner stays blank.
            Assert.True(vp2.UnderCover.GetPixel(box.Width \ 2, box.Height \ 2).GetBrightness() < 0.5)
            Assert.Equal(Color.White.ToArgb(), vp2.UnderCover.GetPixel(2, 2).ToArgb())
        End Using
    End Sub

End Class
