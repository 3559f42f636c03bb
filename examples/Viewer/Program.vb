''' <summary>
''' Opens the 3D viewer on a small drawing: a box of lines with Z, an arc, a text and a dimension
''' line.
''' </summary>
Module Program

    Sub Main()
        Application.EnableVisualStyles()

        Dim viewport As New vp_Viewport3D()
        Dim picture As New vp_Picture(viewport)

        ' The floor and the roof of a 3000 x 2000 x 1000 box, joined by four posts.
        For Each z As Double In New Double() {0, 1000}
            AddLine(picture, viewport, 0, 0, z, 3000, 0, z)
            AddLine(picture, viewport, 3000, 0, z, 3000, 2000, z)
            AddLine(picture, viewport, 3000, 2000, z, 0, 2000, z)
            AddLine(picture, viewport, 0, 2000, z, 0, 0, z)
        Next
        For Each corner As PointF In New PointF() {New PointF(0, 0), New PointF(3000, 0), New PointF(3000, 2000), New PointF(0, 2000)}
            AddLine(picture, viewport, corner.X, corner.Y, 0, corner.X, corner.Y, 1000)
        Next

        Dim arc As New vp_Arc(viewport)
        arc.SetValue(1500, 1000, 0, 800, 0, 180)
        picture.Add(arc)

        Dim text As New vp_Text(viewport)
        text.SetValue(1500, 1000, 0, "FentaVan")
        text.HorizontalAlignment = StringAlignment.Center
        picture.Add(text)

        Dim dimension As New vp_Dimensional_Line(viewport)
        picture.Add(dimension)
        dimension.SetValue(0, 0, 3000, 0, "L = ")

        Dim form As New frmViewEdit3D()
        form.Picture = picture
        Application.Run(form)
    End Sub

    Private Sub AddLine(ByVal picture As vp_Picture, ByVal viewport As vp_Viewport, _
                        ByVal x1 As Double, ByVal y1 As Double, ByVal z1 As Double, _
                        ByVal x2 As Double, ByVal y2 As Double, ByVal z2 As Double)
        Dim line As New vp_Line(viewport)
        line.SetValue(x1, y1, z1, x2, y2, z2)
        picture.Add(line)
    End Sub

End Module
