''' <summary>
''' vp_Picture.DXF writes the visible drawing as an ASCII DXF file in the secondary unit.
''' </summary>
Public Class DxfTests

    ''' <summary>
    ''' Reads the ENTITIES section back: one code -> value map per entity, the type under "0".
    ''' </summary>
    Private Shared Function Entities(file As String) As List(Of Dictionary(Of String, String))
        Dim l = IO.File.ReadAllLines(file)
        Dim res As New List(Of Dictionary(Of String, String))
        For i = Array.IndexOf(l, "ENTITIES") + 1 To l.Length - 2 Step 2
            If l(i).Trim() = "0" Then
                If l(i + 1) = "ENDSEC" Then Exit For
                res.Add(New Dictionary(Of String, String))
            End If
            res(res.Count - 1)(l(i).Trim()) = l(i + 1)
        Next
        Return res
    End Function

    <Fact>
    Public Sub ExportsEveryVisibleObjectInTheSecondaryUnit()
        Dim c As New TestCanvas()
        c.Viewport.PrinterMeasure = vp_Viewport.eLongMeasure.e_MM
        c.Viewport.SecondaryLMeasure = vp_Viewport.eLongMeasure.e_M
        Dim ln As New vp_Line(c.Viewport) : c.Picture.Add(ln) : ln.SetValue(0, 0, 3000, 1000)
        Dim arc As New vp_Arc(c.Viewport) : c.Picture.Add(arc) : arc.SetValue(1000, 2000, 500, 500, 300, 60)
        Dim t As New vp_Text(c.Viewport) : c.Picture.Add(t) : t.SetValue(2000, 1000, "W")
        Dim cir As New vp_Circle() : c.Picture.Add(cir) : cir.SetValue(4000, 0, 250)
        Dim pg As New vp_Polygon() : c.Picture.Add(pg) : pg.CreatePoints(3)
        pg.SetPoint(1, 1000, 0) : pg.SetPoint(2, 1000, 1000)
        Dim pl As New vp_PolyLine() : c.Picture.Add(pl) : pl.CreatePoints(2) : pl.SetPoint(1, 2000, 0)
        Dim grp As New vp_PartPicture(c.Viewport) : c.Picture.Add(grp)
        Dim gl As New vp_Line(c.Viewport) : grp.Add(gl) : gl.SetValue(5000, 0, 6000, 0)
        Dim gh As New vp_Line(c.Viewport) : grp.Add(gh) : gh.SetValue(9000, 0, 9500, 0) : gh.Visible = False
        Dim d As New vp_Dimensional_Line(c.Viewport) : c.Picture.Add(d) : d.SetValue(0, 0, 3000, 0, "")
        Dim hid As New vp_Line(c.Viewport) : c.Picture.Add(hid) : hid.SetValue(7000, 0, 8000, 0) : hid.Visible = False
        c.Draw()
        Dim file = IO.Path.GetTempFileName()
        c.Picture.DXF(file)
        Dim e = Entities(file)
        ' The header limits are in the export unit too: $LIMMAX is the group line's end, 6000 mm,
        ' and the arc's top, 2433 mm.
        Dim l = IO.File.ReadAllLines(file)
        Dim lim = Array.IndexOf(l, "$LIMMAX")
        Assert.Equal({"6.0", "2.433013"}, {l(lim + 2), l(lim + 4)})
        IO.File.Delete(file)
        ' Polygon: 3 closed edges, polyline: 1 edge, group: its visible line only, dimension
        ' line: label and its 5 visible lines (no reference line, no arrows); no hidden line.
        Assert.Equal("LINE ARC TEXT ARC LINE LINE LINE LINE LINE TEXT LINE LINE LINE LINE LINE",
                     String.Join(" ", e.ConvertAll(Function(x) x("0"))))
        Assert.Equal("3.0", e(0)("11"))
        Assert.Equal("1.0", e(0)("21"))
        ' Arc centre (1, 2, 0.5) with Z under code 30; start 300 is written as -60 so end >= start.
        Assert.Equal({"1.0", "2.0", "0.5", "0.5", "-60.0", "60.0"}, {e(1)("10"), e(1)("20"), e(1)("30"), e(1)("40"), e(1)("50"), e(1)("51")})
        Assert.Equal("W", e(2)("1"))
        Assert.Equal({"4.0", "0.25", "360.0"}, {e(3)("10"), e(3)("40"), e(3)("51")})
        Assert.Equal({"1.0", "0.0", "0.0"}, {e(6)("10"), e(6)("11"), e(6)("21")})
        Assert.Equal("5.0", e(8)("10"))
        Assert.Equal({"3.00", "1.5", "-0.29"}, {e(9)("1"), e(9)("10"), e(9)("20")})
    End Sub

    <Fact>
    Public Sub UnwritablePathWritesNothing()
        Dim c As New TestCanvas()
        Dim dir = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
        ' A directory cannot be opened as a file.
        Assert.False(DXFFormat.Obj.DXF_Start(dir, 1))
        c.Picture.DXF(dir)
        Assert.Empty(IO.Directory.GetFileSystemEntries(dir))
        IO.Directory.Delete(dir)
    End Sub

End Class
