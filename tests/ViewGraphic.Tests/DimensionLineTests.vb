''' <summary>
''' Dimension lines measure, format and label a length in the viewport's units and draw
''' their extension lines, strokes and arrows.
''' </summary>
Public Class DimensionLineTests

    ' List order: 0 label, 1-6 lines 0-5 (2 dimension line, 3/4 left/right extension line,
    ' 5/6 left/right stroke), 7/9 left arrow, 8/10 right arrow.
    Private Shared Function NewLine(c As TestCanvas, ax As Double, ay As Double, ex As Double, ey As Double) As vp_Dimensional_Line
        Dim d As New vp_Dimensional_Line(c.Viewport)
        c.Picture.Add(d)
        d.SetValue(ax, ay, ex, ey, "L=")
        Return d
    End Function

    <Theory>
    <InlineData(vp_Viewport.eLongMeasure.e_MM, "3000")>
    <InlineData(vp_Viewport.eLongMeasure.e_CM, "300.0")>
    <InlineData(vp_Viewport.eLongMeasure.e_M, "3.00")>
    Public Sub LabelShowsLengthInSecondaryUnit(unit As vp_Viewport.eLongMeasure, expected As String)
        Dim c As New TestCanvas()
        c.Viewport.PrinterMeasure = vp_Viewport.eLongMeasure.e_MM
        c.Viewport.SecondaryLMeasure = unit
        Assert.Equal(expected, NewLine(c, 0, 0, 3000, 0).Text.Text)
    End Sub

    <Fact>
    Public Sub PortrayalConverterAndRoundingRuleShapeTheLabel()
        Dim c As New TestCanvas()
        c.Viewport.TextPortrayal = vp_Viewport.eTextPortrayal.Text
        Dim d = NewLine(c, 0, 0, 3010, 0)
        Assert.Equal("L=", d.Text.Text)
        c.Viewport.SecondaryLMeasure = vp_Viewport.eLongMeasure.e_M
        c.Viewport.FormatConverter = Function(v) v.ToString("0.000") & "m"
        d.TextPortrayal = vp_DimensionalObject.eTextPortrayal.TextAndNumber
        d.SetValue(0, 0, 3010, 0, "L=")
        Assert.Equal("L=3.010m", d.Text.Text)
        ' The rule rounds in the prime unit before conversion: 3010 mm -> 3050 mm -> 3.050 m.
        d.SpecialRoundingRule = Function(x) Math.Ceiling(x / 50) * 50
        d.SetValue(0, 0, 3010, 0, "L=")
        Assert.Equal("L=3.050m", d.Text.Text)
    End Sub

    ' In mm the dimension line lies 300 below the measured line (before turning) and the label
    ' 10 above it; a direction in (90, 270] degrees turns the label by 180 so it reads upright.
    <Theory>
    <InlineData(0, 0, 3000, 0, 0, 1500, -290)>
    <InlineData(3000, 0, 0, 0, 0, 1500, 310)>
    <InlineData(0, 3000, 0, 0, 90, -310, 1500)>
    Public Sub LabelStandsUprightAboveTheDimensionLine(ax As Double, ay As Double, ex As Double, ey As Double, deg As Double, x As Double, y As Double)
        Dim c As New TestCanvas()
        Dim d = NewLine(c, ax, ay, ex, ey)
        c.Draw()
        Assert.Equal(deg, d.Text.Angle_DEG, 3)
        Assert.Equal(x, d.Text.InsertPoint.X, 2)
        Assert.Equal(y, d.Text.InsertPoint.Y, 2)
    End Sub

    <Fact>
    Public Sub AlignmentPlacesTheLabelAtAnEnd()
        Dim c As New TestCanvas()
        Dim d = NewLine(c, 0, 0, 3000, 0)
        d.SetValue(0, 0, 3000, 0, "", vp_DimensionalObject.DL_TextAlign.eDLText_Right)
        c.Draw()
        Assert.Equal(3000, d.Text.InsertPoint.X, 2)
        ' Draw places the label as SetValue does: starting at the right end.
        Assert.Equal(StringAlignment.Near, d.Text.HorizontalAlignment)
        d.SetValue(0, 0, 3000, 0, "", vp_DimensionalObject.DL_TextAlign.eDLText_Left)
        c.Draw()
        Assert.Equal(0, d.Text.InsertPoint.X, 2)
    End Sub

    <Fact>
    Public Sub OpenSidesHideExtensionLinesAndShowArrows()
        Dim c As New TestCanvas()
        Dim d = NewLine(c, 3000, 0, 0, 0)
        d.LeftOpen = True
        Assert.False(d.List(3).Visible Or d.List(5).Visible Or d.List(7).Visible)
        Assert.True(d.List(4).Visible)
        d.WithArrow = True
        Assert.True(d.List(7).Visible And d.List(9).Visible)
        Assert.False(d.List(8).Visible)
        ' The left arrow is built at the start and turned with the line by 180 degrees.
        Dim a = CType(d.List(7), vp_Line)
        Assert.Equal(3063.75, a.StartPoint.X, 2)
        Assert.Equal(268.125, a.EndPoint.Y, 2)
        d.RightOpen = True
        Assert.True(d.List(8).Visible And d.List(10).Visible)
    End Sub

    <Fact>
    Public Sub HelpLinesExtendAwayFromTheirFixedEnd()
        Dim c As New TestCanvas()
        Dim d = NewLine(c, 0, 0, 3000, 0)
        ' Extension lines run from y -150 to -363.75 (length 213.75).
        d.ExtendLeftHelpLine(100)
        d.ExtendRightHelpLine(-50)
        Assert.Equal(-50, CType(d.List(3), vp_Line).StartPoint.Y, 2)
        Assert.Equal(-200, CType(d.List(4), vp_Line).StartPoint.Y, 2)
        Assert.Equal(-363.75, CType(d.List(4), vp_Line).EndPoint.Y, 2)
    End Sub

    <Fact>
    Public Sub LineColourWidthAndStyleReachLinesButNotArrows()
        Dim c As New TestCanvas()
        Dim d = NewLine(c, 0, 0, 3000, 0)
        Dim w As New cLineWith()
        d.LineColor = Color.Blue
        d.LineWidth = w
        d.LineStyle = Drawing2D.DashStyle.Dash
        Dim l = CType(d.List(2), vp_Line)
        Dim a = CType(d.List(7), vp_Line)
        Assert.Equal(Color.Blue, l.LineColor)
        Assert.Same(w, l.LineWidth)
        Assert.Equal(Drawing2D.DashStyle.Dash, l.LineStyle)
        Assert.Equal(Color.Red, a.LineColor)
        Assert.Equal(Drawing2D.DashStyle.Solid, a.LineStyle)
    End Sub

End Class
