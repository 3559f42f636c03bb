''' <summary>
''' A closed, filled area through a list of points. The outline is drawn like vp_Line's, the fill
''' with GetFillColor.
''' </summary>
<System.Serializable()> _
Public Class vp_Polygon
    Inherits vp_AreaBasis

    Private mPoints As New List(Of vp_Point)

    ''' <summary>
    ''' A closed outline returns to the first point and is filled; vp_PolyLine leaves it open.
    ''' </summary>
    Protected mClosed As Boolean = True

#Region " Constructor and points "
    Public Sub New()
        MyBase.New()
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return mPoints.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal index As Integer) As vp_Point
        Get
            Return mPoints(index)
        End Get
    End Property

    ''' <summary>
    ''' Replaces the points by n new points at the origin.
    ''' </summary>
    Public Sub CreatePoints(ByVal n As Integer)
        mPoints.Clear()
        For i As Integer = 1 To n
            mPoints.Add(New vp_Point(0, 0))
        Next
    End Sub

    Public Sub SetPoint(ByVal index As Integer, ByVal x As Double, ByVal y As Double)
        mPoints(index).X = x
        mPoints(index).Y = y
        ReportPoint(mPoints(index))
    End Sub

    ''' <summary>
    ''' Places point index at the point before it plus (dx, dy).
    ''' </summary>
    Public Sub SetPointDelta(ByVal index As Integer, ByVal dx As Double, ByVal dy As Double)
        mPoints(index).X = mPoints(index - 1).X + dx
        mPoints(index).Y = mPoints(index - 1).Y + dy
        mPoints(index).Z = mPoints(index - 1).Z
        ReportPoint(mPoints(index))
    End Sub
#End Region

#Region " Methode "
    Public Overrides Sub Draw(ByRef objG As System.Drawing.Graphics)
        If mPoints.Count < 2 Then Exit Sub

        Dim drawPoints(mPoints.Count - 1) As PointF
        For i As Integer = 0 To mPoints.Count - 1
            Viewport.TransformPoint(mPoints(i))
            drawPoints(i) = New PointF(mPoints(i).XDraw, mPoints(i).YDraw)
        Next

        If mClosed AndAlso GetFillColor.A > 0 Then
            Dim fillBrush As New SolidBrush(GetFillColor)
            objG.FillPolygon(fillBrush, drawPoints)
            fillBrush.Dispose()
        End If

        Dim newPen As New Pen(Color.FromArgb(Transparent, LineColor), CurrentLineWith)
        newPen.DashStyle = LineStyle
        If LineDashPattern.Length > 0 Then
            newPen.DashPattern = LineDashPattern
        End If
        If mClosed Then
            objG.DrawPolygon(newPen, drawPoints)
        Else
            objG.DrawLines(newPen, drawPoints)
        End If
        newPen.Dispose()
    End Sub

    ''' <summary>
    ''' Each edge is exported as a DXF line; a closed outline adds the edge back to the first point.
    ''' </summary>
    Public Overrides Sub DXF()
        Dim lastIndex As Integer = mPoints.Count - 1
        If mClosed Then lastIndex = mPoints.Count
        For i As Integer = 1 To lastIndex
            Dim p1 As vp_Point = Viewport.GetTransformPoint(mPoints(i - 1))
            Dim p2 As vp_Point = Viewport.GetTransformPoint(mPoints(i Mod mPoints.Count))
            With Viewport
                DXFFormat.Obj.DXF_Line(DXFLayer, DXFColor, .LConv(p1.X), .LConv(p1.Y), .LConv(p1.Z), .LConv(p2.X), .LConv(p2.Y), .LConv(p2.Z))
            End With
        Next
    End Sub

    Public Overrides Sub Move(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        For Each p As vp_Point In mPoints
            Geo.Move(p, dx, dy, dz)
        Next
        SetMinMax()
    End Sub

    Public Overrides Sub Drive(ByVal DrivePoint As vp_Point, ByVal Angle As Double)
        For Each p As vp_Point In mPoints
            Geo.DrivePoint_DEG(p, DrivePoint, Angle)
        Next
        SetMinMax()
    End Sub

    Public Overrides Sub Mirror(ByVal BasisPoint As vp_Point, ByVal Angle As Double)
        For Each p As vp_Point In mPoints
            Geo.Mirror(p, BasisPoint, Angle)
        Next
        SetMinMax()
    End Sub

    Public Overrides Sub Reset()
        If Visible = True Then
            SetMinMax()
        End If
    End Sub

    Public Overrides Sub Scaling(ByVal x As Double, ByVal y As Double, ByVal z As Double)
        ' Scales about the origin, like vp_Line.
        For Each p As vp_Point In mPoints
            p.X *= x
            p.Y *= y
            p.Z *= z
        Next
        SetMinMax()
    End Sub

    Protected Overrides Sub SetBounds()
        If mPoints.Count = 0 Then Exit Sub
        Dim minX As Double = mPoints(0).X
        Dim maxX As Double = mPoints(0).X
        Dim minY As Double = mPoints(0).Y
        Dim maxY As Double = mPoints(0).Y
        For Each p As vp_Point In mPoints
            minX = System.Math.Min(minX, p.X)
            maxX = System.Math.Max(maxX, p.X)
            minY = System.Math.Min(minY, p.Y)
            maxY = System.Math.Max(maxY, p.Y)
        Next
        mBounds = New RectangleF(CSng(minX), CSng(minY), CSng(maxX - minX), CSng(maxY - minY))
    End Sub

    ''' <summary>
    ''' Hidden polygons do not widen the viewport extents.
    ''' </summary>
    Protected Overrides Sub SetMinMax()
        If Visible = True Then
            For Each p As vp_Point In mPoints
                Viewport.MinMaxXY(p)
            Next
            SetBounds()
        End If
    End Sub

    ''' <summary>
    ''' Reports one point that was just set, so points not yet set do not widen the extents.
    ''' </summary>
    Private Sub ReportPoint(ByVal p As vp_Point)
        If Visible = True Then
            Viewport.MinMaxXY(p)
            SetBounds()
        End If
    End Sub

    ''' <summary>
    ''' Places the first point at (x, y, z); the others keep their offsets from it.
    ''' </summary>
    Protected Overrides Sub MoveTo(ByVal x As Double, ByVal y As Double, ByVal z As Double)
        Move(x - mPoints(0).X, y - mPoints(0).Y, z - mPoints(0).Z)
    End Sub
#End Region

End Class
