''' <summary>
''' Hover, click, edit and drag on the cover, sub-transformation areas and the viewport's
''' MouseDown event.
''' </summary>
Public Class MouseTests

    ''' <summary>
    ''' Records every observer notification in order, so a test can compare the whole sequence, for
    ''' example a hover then a leave giving {dl, Nothing}.
    ''' </summary>
    Private Class Watcher
        Implements IMouseOverObserver, IMouseClickObserver
        Public Over As New List(Of IMouseOver)
        Public Clicks As New List(Of IMouseClick)

        Public Sub MouseOverChanged(ByVal sender As Object, ByVal e As MouseOverEventArgs) Implements IMouseOverObserver.MouseOverChanged
            Over.Add(e.MouseOver)
        End Sub

        Public Sub MouseClick(ByVal sender As Object, ByVal e As MouseClickEventArgs) Implements IMouseClickObserver.MouseClick
            Clicks.Add(e.MouseClick)
        End Sub
    End Class

    ''' <summary>A clickable, dragable spot: every point left of x = 40.</summary>
    Private Class Spot
        Implements IMouseClick, IDragable
        ''' <summary>
        ''' Every drag event the viewport passes to this spot, in order of arrival.
        ''' </summary>
        Public Drags As New List(Of MouseDragArgs)
        Public Released As Integer
        Public Property Tag As Object Implements IMouseOver.Tag
        Public Property allowHightlighting As Boolean Implements IMouseOver.allowHightlighting
        Public Property allowMouseClick As Boolean Implements IMouseClick.allowMouseClick
        Public Property allowMouseOver As Boolean Implements IMouseClick.allowMouseOver

        ''' <summary>
        ''' One function answers both the click and drag hit tests, so they always agree. Only X
        ''' decides, and Y is ignored.
        ''' </summary>
        Public Function MouseOver(ByVal e As MouseEventArgs) As Boolean Implements IMouseOver.MouseOver, IDragable.IsMouseOver
            Return e.X < 40
        End Function

        Public Sub SetHightLighting(ByVal g As Graphics, ByVal hightLighting As Boolean) Implements IMouseOver.SetHightLighting
        End Sub

        Public Sub OnMouseMove(ByVal sender As Object, ByVal e As MouseDragArgs) Implements IDragable.OnMouseMove
            Drags.Add(e)
        End Sub

        Public Sub release() Implements IDragable.release
            Released += 1
        End Sub
    End Class

    ''' <summary>
    ''' A drawn 1000 long dimension line; x, y is a point on its label "1000", which is centred
    ''' on its insert point and drawn above it.
    ''' </summary>
    Private Shared Function Label(ByVal c As TestCanvas, ByRef x As Integer, ByRef y As Integer) As vp_Dimensional_Line
        Dim dl As New vp_Dimensional_Line(c.Viewport)
        c.Picture.Add(dl)
        dl.SetValue(0, 0, 1000, 0, "")
        c.Draw()
        x = CInt(dl.Text.InsertPoint.XDraw)
        ' Screen Y grows downward, so subtracting 5 moves the point up into the label, which is
        ' drawn above its insert point.
        y = CInt(dl.Text.InsertPoint.YDraw) - 5
        Return dl
    End Function

    <Fact>
    Public Sub HoverHighlightsTheLabelWhileEnabledAndTellsAttachedObservers()
        Dim c As New TestCanvas(), w As New Watcher(), x, y As Integer
        Dim dl = Label(c, x, y)
        ' Hover is allowed on the label, but the viewport is not yet Enabled. The first move must
        ' therefore leave the colour black.
        CType(dl, IMouseClick).allowMouseOver = True
        c.Viewport.Attach(w)
        c.Cover.MoveTo(MouseButtons.None, x, y)
        Assert.Equal(Color.Black, dl.Text.Color)

        c.Viewport.Enabled = True
        c.Cover.MoveTo(MouseButtons.None, x, y)
        Assert.Equal(Color.Blue, dl.Text.Color)
        Assert.True(dl.Text.Font.Underline)
        ' Moving 40 px up leaves the label, which restores black, removes the underline and
        ' notifies the observer with Nothing.
        c.Cover.MoveTo(MouseButtons.None, x, y - 40)
        Assert.Equal(Color.Black, dl.Text.Color)
        Assert.False(dl.Text.Font.Underline)
        Assert.Equal(New IMouseOver() {dl, Nothing}, w.Over)

        ' After Detach, hovering the label again is not reported, so the count stays at 2.
        c.Viewport.Detach(w)
        c.Cover.MoveTo(MouseButtons.None, x, y)
        Assert.Equal(2, w.Over.Count)
    End Sub

    <Fact>
    Public Sub PressRaisesDoEditForAnEditableAndMouseClickOtherwise()
        Dim c As New TestCanvas(), w As New Watcher(), s As New Spot(), x, y As Integer
        Dim dl = Label(c, x, y)
        Dim edits As New List(Of IMouseClick)
        AddHandler c.Viewport.DoEdit, Sub(o, e) edits.Add(e.MouseClick)
        c.Viewport.Enabled = True
        ' An editable label makes a press raise DoEdit instead of MouseClick. The spot is not
        ' editable, so its press reaches the click observers.
        CType(dl, HDFrame.Windows.IEditable).allowEdit = True
        c.Viewport.MouseClickAdd(s)
        c.Viewport.MouseClickAttach(w)
        c.Cover.Press(MouseButtons.Left, x, y)
        ' X = 10 is below 40, so this press hits the spot and not the label.
        c.Cover.Press(MouseButtons.Left, 10, 50)
        Assert.Equal(New IMouseClick() {dl}, edits)
        Assert.Equal(New IMouseClick() {s}, w.Clicks)

        c.Viewport.MouseClickDetach(w)
        ' After MouseClickDetach the observer hears nothing more, so Clicks keeps its single
        ' entry.
        c.Cover.Press(MouseButtons.Left, 10, 50)
        Assert.Single(w.Clicks)
    End Sub

    <Fact>
    Public Sub RegisteredDragableTakesTheLeftDragBeforeClicksUntilRelease()
        Dim c As New TestCanvas(), w As New Watcher(), s As New Spot()
        c.Viewport.Enabled = True
        ' The same spot is both dragable and clickable. The left press starts a drag, which keeps
        ' the click from reaching the observer.
        c.Viewport.MouseDragAdd(s)
        c.Viewport.MouseClickAdd(s)
        c.Viewport.MouseClickAttach(w)
        c.Cover.Press(MouseButtons.Left, 10, 50)
        ' A move with the left button held yields one drag whose Start is the press point and
        ' whose Location is this point.
        c.Cover.MoveTo(MouseButtons.Left, 15, 60)
        c.Cover.Release(MouseButtons.Left, 15, 60)
        ' After the release, a further left-button move produces no drag, so Drags stays single
        ' and release was called exactly once.
        c.Cover.MoveTo(MouseButtons.Left, 30, 70)

        Assert.Empty(w.Clicks)
        Dim d = Assert.Single(s.Drags)
        Assert.Equal(New Point(10, 50), d.Start)
        Assert.Equal(New Point(15, 60), d.Location)
        Assert.Same(s, d.Dragable)
        Assert.Equal(1, s.Released)
    End Sub

    <Fact>
    Public Sub PressInASubTransformationAreaMapsTheMouseToItsWorld()
        ' Limits (0,0)-(180,80): scale 1, world (0,0) at screen (10,90). The group's line
        ' (0,0)-(20,20) is shifted by (100,20), so its area covers world (100,20)-(120,40).
        Dim c As New TestCanvas(), x, y As Double
        Dim ln As New vp_Line(c.Viewport), part As New vp_PartPicture(c.Viewport), pl As New vp_Line(c.Viewport)
        c.Picture.Add(ln)
        ln.SetValue(0, 0, 180, 80)
        c.Picture.Add(part)
        part.Add(pl)
        pl.SetValue(0, 0, 20, 20)
        part.Transformation = New Drawing2D.Matrix(1, 0, 0, 1, 100, 20)
        ' Registering the group as a sub-transformation area makes a press inside its area switch
        ' world coordinates to the group's own.
        c.Viewport.SubTransformationAeras.Add(part)
        c.Draw()
        ' A MouseDown handler already sees the area's world.
        Dim downs As New List(Of Double)
        AddHandler c.Viewport.MouseDown, Sub(o, e)
                                             Dim wx, wy As Double
                                             c.Viewport.GetWorldCoordinates(e.X, e.Y, wx, wy)
                                             downs.Add(wx)
                                         End Sub

        ' Screen (120,60) is world (110,30), in the group's own world (10,10).
        c.Cover.Press(MouseButtons.Left, 120, 60)
        c.Viewport.GetWorldCoordinates(120, 60, x, y)
        Assert.Equal({10.0, 10.0}, {x, y})
        ' Releasing ends the area mapping, so the same pixel maps back to the outer world
        ' (110,30).
        c.Cover.Release(MouseButtons.Left, 120, 60)
        c.Viewport.GetWorldCoordinates(120, 60, x, y)
        Assert.Equal({110.0, 30.0}, {x, y})
        ' Screen (60,60) is world (50,30), outside the area, so the outer world applies.
        c.Cover.Press(MouseButtons.Left, 60, 60)
        c.Viewport.GetWorldCoordinates(60, 60, x, y)
        Assert.Equal({50.0, 30.0}, {x, y})
        ' The MouseDown handler saw the group world's 10 for the first press and 50 for the
        ' second. The release added nothing.
        Assert.Equal({10.0, 50.0}, downs)
    End Sub

End Class
