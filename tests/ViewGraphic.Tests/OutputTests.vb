''' <summary>
''' Image files, printing and the context menu of a picture.
''' </summary>
Public Class OutputTests

    ''' <summary>
    ''' A canvas with the line (0,0)-(dx,dy); (100,50) fills the cover at 1.6 px per unit, from
    ''' pixel (20,90) to (180,10).
    ''' </summary>
    Private Shared Function LineCanvas(ByVal dx As Double, ByVal dy As Double) As TestCanvas
        Dim c As New TestCanvas()
        Dim line As New vp_Line(c.Viewport)
        c.Picture.Add(line)
        line.SetValue(0, 0, dx, dy)
        c.Draw()
        Return c
    End Function

    ''' <summary>
    ''' The smallest rectangle holding every dark pixel.
    ''' </summary>
    Private Shared Function DarkBox(ByVal bmp As Bitmap) As Rectangle
        Dim l = bmp.Width, t = bmp.Height, r = -1, b = -1
        For y = 0 To bmp.Height - 1
            For x = 0 To bmp.Width - 1
                If bmp.GetPixel(x, y).GetBrightness() < 0.5 Then
                    l = Math.Min(l, x) : r = Math.Max(r, x) : t = Math.Min(t, y) : b = Math.Max(b, y)
                End If
            Next
        Next
        Return Rectangle.FromLTRB(l, t, r, b)
    End Function

    ''' <summary>
    ''' Prints on a 850 x 1100 page at 100 dpi, so a pixel is 1/100 inch, like the margin bounds.
    ''' </summary>
    Private Shared Function PrintPage(ByVal c As TestCanvas, ByVal printer As HDFrame.Print_PHYSICAL) As Bitmap
        Dim page As New Bitmap(850, 1100)
        page.SetResolution(100, 100)
        Using g = Graphics.FromImage(page)
            g.Clear(Color.White)
            c.Picture.Print(printer, g)
        End Using
        Return page
    End Function

    <Fact>
    Public Sub SaveWritesTheCoverSizedDrawingAsGifByDefault()
        Dim file = IO.Path.GetTempFileName()
        LineCanvas(100, 50).Picture.Save(file)
        Using bmp As New Bitmap(file)
            Assert.Equal(Imaging.ImageFormat.Gif, bmp.RawFormat)
            Assert.Equal(New Size(200, 100), bmp.Size)
            Assert.Equal(New Rectangle(20, 10, 160, 80), DarkBox(bmp))
        End Using
        IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub PrintCentresTheDrawingInTheMarginsAndRestoresTheView()
        Dim c = LineCanvas(300, 200)
        Dim line = CType(c.Picture.List(0), vp_Line)
        ' Margins 100..750 x 100..1000 px: 165.1 x 228.6 mm at 25.4 mm.
        Dim printer As New HDFrame.Print_PHYSICAL(New Rectangle(100, 100, 650, 900))
        ' 300 / (165.1 - 2 * 10) = 2.07, rounded up to 3.
        Assert.Equal(3, c.Viewport.GetPrintScale_PageFrame(printer))
        ' At 1/3 mm per unit the middle lands on the margin centre (425,550), the ends 50 mm
        ' (197 px) to the side and 33.3 mm (131 px) up and down.
        Dim box = DarkBox(PrintPage(c, printer))
        Assert.InRange(box.Left, 226, 230)
        Assert.InRange(box.Right, 620, 624)
        Assert.InRange(box.Top, 417, 421)
        Assert.InRange(box.Bottom, 679, 683)
        Assert.False(c.Viewport.IsPrinting)
        c.Viewport.Refresh()
        Assert.Equal(160.0F, line.EndPoint.XDraw, 3)
    End Sub

    <Fact>
    Public Sub PrintScaleStepsUpFromAWholeNumberAndPrintingIsClippedToTheMargins()
        Dim printer As New HDFrame.Print_PHYSICAL(New Rectangle(100, 100, 650, 900))
        Dim c = LineCanvas(2 * (printer.MarginBounds.Width - 20), 10)
        Assert.Equal(3, c.Viewport.GetPrintScale_PageFrame(printer))
        ' Four times too big: the line crosses the whole margin width, and no further.
        c.Viewport.PrintScale = 0.5
        Dim box = DarkBox(PrintPage(c, printer))
        Assert.InRange(box.Left, 100, 101)
        Assert.InRange(box.Right, 748, 749)
    End Sub

    <Fact>
    Public Sub PartPicturePrintDrawsAtTheZoomAndRestoresTheView()
        Dim c = LineCanvas(100, 50)
        Using page As New Bitmap(400, 200)
            Using g = Graphics.FromImage(page)
                g.Clear(Color.White)
                c.Picture.Print(g, 2)
            End Using
            ' Zoom 2: 3.2 px per unit about the centre (200,100).
            Assert.Equal(New Rectangle(40, 20, 320, 160), DarkBox(page))
        End Using
        c.Viewport.Refresh()
        Assert.Equal(180.0F, CType(c.Picture.List(0), vp_Line).EndPoint.XDraw, 3)
    End Sub

    <Fact>
    Public Sub ContextMenuOnTheCoverSavesImageAndDxfUnderTheNameGiven()
        Dim c = LineCanvas(100, 50)
        Dim provider = c.Picture.ContextMenuProvider
        Dim menu = provider.ContextMenu
        Assert.Same(menu, c.Cover.ContextMenuStrip)
        Dim other As New PictureBox()
        c.Viewport.SetPictureControls(other)
        Assert.Same(menu, other.ContextMenuStrip)
        c.Viewport.SetPictureControls(c.Cover)

        Dim name = ""
        provider.GetFileName = Function() name
        Dim click = Sub(text As String)
                        For Each item As ToolStripItem In menu.Items
                            If item.Text = text Then item.PerformClick()
                        Next
                    End Sub
        click("Save image...")
        click("Export DXF...")
        name = IO.Path.GetTempFileName() & ".png"
        click("Save image...")
        Using bmp As New Bitmap(name)
            Assert.Equal(Imaging.ImageFormat.Png, bmp.RawFormat)
            Assert.Equal(New Size(200, 100), bmp.Size)
        End Using
        name = IO.Path.ChangeExtension(name, ".dxf")
        click("Export DXF...")
        Assert.Contains("LINE", IO.File.ReadAllText(name))
        For Each ext In {Nothing, ".png", ".dxf"}
            IO.File.Delete(IO.Path.ChangeExtension(name, ext))
        Next
    End Sub

End Class
