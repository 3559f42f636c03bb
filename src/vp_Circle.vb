''' <summary>
''' A full circle about MPoint, drawn like vp_Arc's circle and filled with GetFillColor.
''' </summary>
<System.Serializable()> _
Public Class vp_Circle
    Inherits vp_AreaBasis

    ''' <summary>
    ''' The centre in world coordinates; Draw also leaves its screen position in XDraw and YDraw
    ''' through TransformPoint.
    ''' </summary>
    Private mMPoint As New vp_Point(0, 0)
    ''' <summary>
    ''' Scratch point for Draw only, rewritten before each use, so its starting value has no effect.
    ''' </summary>
    Private mRadiusPoint As New vp_Point(0, 1)
    Private _Radius As Double

#Region " Properties "
    ReadOnly Property MPoint() As vp_Point
        Get
            Return mMPoint
        End Get
    End Property

    ReadOnly Property Radius() As Double
        Get
            Return _Radius
        End Get
    End Property
#End Region

#Region " Methode "
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub SetValue(ByVal X As Double, ByVal Y As Double, ByVal r As Double)
        SetValue(X, Y, 0, r)
    End Sub

    ''' <summary>
    ''' Centre and radius are set together before SetMinMax, so the reported quadrant points and
    ''' bounds always match the new circle.
    ''' </summary>
    Public Sub SetValue(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal r As Double)
        mMPoint.X = X
        mMPoint.Y = Y
        mMPoint.Z = Z
        _Radius = r
        SetMinMax()
    End Sub

    Public Overrides Sub Draw(ByRef objG As System.Drawing.Graphics)
        ' Written as Not (> 0) so a NaN radius is skipped as well as zero and negative ones.
        If Not (_Radius > 0) Then Exit Sub

        ' As in vp_Arc, the screen radius is the screen distance to the point above the centre.
        mRadiusPoint.X = mMPoint.X
        mRadiusPoint.Y = mMPoint.Y + _Radius
        mRadiusPoint.Z = mMPoint.Z
        Viewport.TransformPoint(mMPoint)
        Viewport.TransformPoint(mRadiusPoint)
        ' Example: centre at YDraw 300 and the point above it at YDraw 220 give r = 80, a
        ' 160-pixel square; a view where the point above lands lower on screen gives r ≤ 0 and
        ' nothing is drawn.
        Dim r As Single = mMPoint.YDraw - mRadiusPoint.YDraw
        If Not (r > 0) Then Exit Sub
        Dim circleRectangle As New RectangleF(mMPoint.XDraw - r, mMPoint.YDraw - r, 2 * r, 2 * r)

        ' A fully transparent fill colour skips the brush entirely.
        If GetFillColor.A > 0 Then
            Dim fillBrush As New SolidBrush(GetFillColor)
            objG.FillEllipse(fillBrush, circleRectangle)
            fillBrush.Dispose()
        End If

        ' Transparent is used as the alpha of the outline colour.
        Dim m_Pen As New Pen(Color.FromArgb(Transparent, LineColor), CurrentLineWith)
        m_Pen.DashStyle = LineStyle
        ' An empty pattern keeps the plain DashStyle.
        If LineDashPattern.Length > 0 Then
            m_Pen.DashPattern = LineDashPattern
        End If
        objG.DrawEllipse(m_Pen, circleRectangle)
        m_Pen.Dispose()
    End Sub

    ''' <summary>
    ''' Exported as a DXF arc from 0 to 360 degrees.
    ''' </summary>
    Public Overrides Sub DXF()
        ' Only the centre goes through the viewport transformation; the radius is converted by
        ' LConv alone.
        Dim MP As vp_Point = Viewport.GetTransformPoint(mMPoint)
        With Viewport
            DXFFormat.Obj.DXFARC(DXFLayer, DXFColor, .LConv(MP.X), .LConv(MP.Y), .LConv(MP.Z), .LConv(_Radius), 0, 360)
        End With
    End Sub

    Public Overrides Sub Move(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        Geo.Move(mMPoint, dx, dy, dz)
        SetMinMax()
    End Sub

    Public Overrides Sub Drive(ByVal DrivePoint As vp_Point, ByVal Angle As Double)
        Geo.DrivePoint_DEG(mMPoint, DrivePoint, Angle)
        SetMinMax()
    End Sub

    Public Overrides Sub Mirror(ByVal BasisPoint As vp_Point, ByVal Angle As Double)
        Geo.Mirror(mMPoint, BasisPoint, Angle)
        SetMinMax()
    End Sub

    Public Overrides Sub Reset()
        ' SetMinMax checks visibility again, so hidden circles never report extents.
        If Visible = True Then
            SetMinMax()
        End If
    End Sub

    ''' <summary>
    ''' Scales the centre about the origin and the radius by the X factor.
    ''' </summary>
    Public Overrides Sub Scaling(ByVal x As Double, ByVal y As Double, ByVal z As Double)
        mMPoint.X *= x
        mMPoint.Y *= y
        mMPoint.Z *= z
        ' Abs keeps the radius positive when x mirrors, and the Y and Z factors never touch it:
        ' Scaling(-2, 3, 1) on radius 10 gives 20.
        _Radius *= System.Math.Abs(x)
        SetMinMax()
    End Sub

    Protected Overrides Sub SetBounds()
        ' The bounds cover world X and Y only; Z is ignored.
        mBounds = New RectangleF(CSng(mMPoint.X - _Radius), CSng(mMPoint.Y - _Radius), CSng(2 * _Radius), CSng(2 * _Radius))
    End Sub

    ''' <summary>
    ''' The four quadrant points are the extremes of the circle. A hidden circle never widens the
    ''' canvas limits.
    ''' </summary>
    Protected Overrides Sub SetMinMax()
        If Visible = False Then Exit Sub
        Viewport.MinMaxXY(New vp_Point(mMPoint.X + _Radius, mMPoint.Y, mMPoint.Z))
        Viewport.MinMaxXY(New vp_Point(mMPoint.X, mMPoint.Y + _Radius, mMPoint.Z))
        Viewport.MinMaxXY(New vp_Point(mMPoint.X - _Radius, mMPoint.Y, mMPoint.Z))
        Viewport.MinMaxXY(New vp_Point(mMPoint.X, mMPoint.Y - _Radius, mMPoint.Z))
        SetBounds()
    End Sub

    Protected Overrides Sub MoveTo(ByVal x As Double, ByVal y As Double, ByVal z As Double)
        ' Example: centre (5, 5, 0) with MoveTo(10, 0, 0) moves by (5, -5, 0), so Move's SetMinMax
        ' runs.
        Move(x - mMPoint.X, y - mMPoint.Y, z - mMPoint.Z)
    End Sub
#End Region

End Class
