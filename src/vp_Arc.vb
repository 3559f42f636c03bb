' Models a circular arc by its centre and three points on the circle, at the start, middle and end
' angles, rather than by angles alone. SetValue builds those points by turning a point at angle
' zero about the centre. Draw and DXF read the angles back from the points, so Move, Drive, Mirror
' and Scaling only have to transform points. SetValue, Move, Drive, Mirror and Scaling each end in
' SetMinMax, which reports extreme points to the viewport and then calls SetBounds.
Imports System.Drawing
Imports FentaVan.ViewDraw
Imports FentaVan.Geometrie

<Serializable()> _
Public NotInheritable Class vp_Arc : Inherits vp_LineBase

    Private mMPoint As New vp_Point(0, 0)
    ''' <summary>
    ''' Helper point straight above the centre at radius distance. Draw rebuilds it before each use
    ''' and maps it to the screen to get the drawn radius.
    ''' </summary>
    Private mRadiusPoint As New vp_Point(1, 0)
    ''' <summary>
    ''' Point on the circle at the start angle. Together with the mid and end points it fixes which
    ''' side of the circle the arc covers.
    ''' </summary>
    Private mStartAnglePoint As New vp_Point(1, 0)
    Private mMidAnglePoint As New vp_Point(1, 1)
    Private mEndAnglePoint As New vp_Point(0, 1)

    Private _Radius As Double
    Private _StartAngle As Double
    Private _EndAngle As Double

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

    Sub New()
        Call MyBase.New()
    End Sub 'New

    Sub New(ByRef _Viewport As vp_Viewport)
        Call Me.New()
        Viewport = _Viewport
    End Sub 'New

    ''' <summary>
    ''' Places the arc at Z = 0.
    ''' </summary>
    Sub SetValue(ByVal X As Double, _
                  ByVal Y As Double, _
                  ByVal r As Double, _
                  ByVal StartAngle As Double, _
                  ByVal EndAngle As Double)

        Call Me.SetValue(X, Y, 0, r, StartAngle, EndAngle)

    End Sub 'SetValue

    ''' <summary>
    ''' Angles are in degrees. Each arc point starts at (X + r, Y, Z), which is angle zero, and is
    ''' turned about the centre by Geo.DrivePoint_DEG.
    ''' </summary>
    Sub SetValue(ByVal X As Double, _
                  ByVal Y As Double, _
                  ByVal Z As Double, _
                  ByVal r As Double, _
                  ByVal StartAngle As Double, _
                  ByVal EndAngle As Double)

        mMPoint.X = X
        mMPoint.Y = Y
        mMPoint.Z = Z
        _Radius = r
        _StartAngle = StartAngle
        _EndAngle = EndAngle

        mStartAnglePoint = New vp_Point(X + r, Y, Z)
        Call Geo.DrivePoint_DEG(mStartAnglePoint, mMPoint, StartAngle)

        mMidAnglePoint = New vp_Point(X + r, Y, Z)

        ' When StartAngle > EndAngle the arc crosses 0°, so the midpoint is taken over the wrapped
        ' range. Start 300 and end 60 give (300 + 60 + 360) / 2 = 360, the 0° point. In the other
        ' branch, start 30 and end 90 give 60.
        If StartAngle > EndAngle Then
            Call Geo.DrivePoint_DEG(mMidAnglePoint, mMPoint, (((StartAngle Mod 360) + (EndAngle Mod 360) + 360) / 2))
        Else
            Call Geo.DrivePoint_DEG(mMidAnglePoint, mMPoint, (StartAngle + EndAngle) / 2)
        End If

        mEndAnglePoint = New vp_Point(X + r, Y, Z)
        Call Geo.DrivePoint_DEG(mEndAnglePoint, mMPoint, EndAngle)

        Call SetMinMax()

    End Sub 'SetValue

    Public Overrides Sub Draw(ByRef objG As System.Drawing.Graphics)

        ' A zero, negative or NaN radius draws nothing.
        If Not (_Radius > 0) Then Exit Sub

        Dim m_Pen As New Pen(Color.FromArgb(Transparent, LineColor), CurrentLineWith)
        m_Pen.DashStyle = LineStyle

        If LineDashPattern.Length > 0 Then
            m_Pen.DashPattern = LineDashPattern
        End If

        ' The screen radius comes from mapping this point and the centre; their YDraw difference
        ' is half the side of the square that DrawArc expects.
        mRadiusPoint.X = mMPoint.X
        mRadiusPoint.Y = mMPoint.Y + _Radius
        mRadiusPoint.Z = mMPoint.Z

        ' GDI+ DrawArc measures angles clockwise, so the counter-clockwise angle from Atan2 is
        ' negated; an end point straight above the centre gives -90. The next two lines move
        ' positive results into (-360, 0].
        Dim startAngle As Double = -CSng(Math.Atan2((mStartAnglePoint.Y - MPoint.Y), (mStartAnglePoint.X - MPoint.X)) * 180 / Math.PI)
        Dim endAngle As Double = -CSng(Math.Atan2((mEndAnglePoint.Y - MPoint.Y), (mEndAnglePoint.X - MPoint.X)) * 180 / Math.PI)

        If startAngle > 0 Then startAngle -= 360
        If endAngle > 0 Then endAngle -= 360

        ' This keeps endAngle <= startAngle, so the sweep is zero or negative. For example, start
        ' 270° and end 90° give startAngle = -270 → 90 and endAngle = -90, so the sweep is -180.
        If endAngle > startAngle Then startAngle += 360 'Wegen Formel endAngle-startAngle

        ' After these calls, XDraw and YDraw are read from these same two point objects.
        Call Viewport.TransformPoint(mMPoint)
        Call Viewport.TransformPoint(mRadiusPoint)

        Dim ArcRectangle As RectangleF
        ' Square of side 2 × screen radius, centred on the centre's screen position. That radius
        ' is the centre's YDraw minus the helper's, so it is positive only when a higher world Y
        ' maps to a smaller screen Y.
        ArcRectangle = New RectangleF((mMPoint.XDraw - (mMPoint.YDraw - mRadiusPoint.YDraw)), _
                                       (mMPoint.YDraw - (mMPoint.YDraw - mRadiusPoint.YDraw)), _
                                       2 * (mMPoint.YDraw - mRadiusPoint.YDraw), _
                                       2 * (mMPoint.YDraw - mRadiusPoint.YDraw))

        ' Skips drawing when the screen radius is zero or negative.
        If ArcRectangle.Height > 0 And ArcRectangle.Width > 0 Then
            objG.DrawArc(m_Pen, _
                          ArcRectangle, _
                          CSng(startAngle), _
                          CSng(endAngle - startAngle))
        End If

        m_Pen.Dispose()

    End Sub 'Draw

    ''' <summary>
    ''' Centre and angle points are taken through Viewport.GetTransformPoint. Unlike Draw, the
    ''' angles stay counter-clockwise and are brought into [0, 360) by the next two checks. The
    ''' radius goes out through LConv without passing through the transformation.
    ''' </summary>
    Public Overrides Sub DXF()

        Dim MP As vp_Point = Viewport.GetTransformPoint(MPoint)
        Dim AP As vp_Point = Viewport.GetTransformPoint(mStartAnglePoint)
        Dim EP As vp_Point = Viewport.GetTransformPoint(mEndAnglePoint)
        Dim startAngle As Single = CSng(Math.Atan2((AP.Y - MP.Y), (AP.X - MP.X)) * 180 / Math.PI)
        Dim endAngle As Single = CSng(Math.Atan2((EP.Y - MP.Y), (EP.X - MP.X)) * 180 / Math.PI)

        If startAngle < 0 Then
            startAngle += 360
        End If

        If endAngle < 0 Then
            endAngle += 360
        End If


        ' Keeps endAngle >= startAngle. For example, start 300 and end 60 make startAngle = -60.
        If endAngle < startAngle Then
            startAngle -= 360
        End If

        With Viewport
            Call DXFFormat.Obj.DXFARC(DXFLayer, _
                                       DXFColor, _
                                       .LConv(MP.X), _
                                       .LConv(MP.Y), _
                                       .LConv(MP.Z), _
                                       .LConv(_Radius), _
                                       startAngle, _
                                       endAngle)
        End With

    End Sub 'DXF

    ''' <summary>
    ''' The helper point is not shifted because Draw rebuilds it from the centre each time.
    ''' </summary>
    Public Overrides Sub Move(ByVal dx As Double, _
                               ByVal dy As Double, _
                               ByVal dz As Double)

        mMPoint.X += dx
        mMPoint.Y += dy
        mMPoint.Z += dz

        mStartAnglePoint.X += dx
        mStartAnglePoint.Y += dy
        mStartAnglePoint.Z += dz

        mMidAnglePoint.X += dx
        mMidAnglePoint.Y += dy
        mMidAnglePoint.Z += dz

        mEndAnglePoint.X += dx
        mEndAnglePoint.Y += dy
        mEndAnglePoint.Z += dz

        Call SetMinMax()

    End Sub

    ''' <summary>
    ''' All four points turn about DrivePoint by the same angle, so their distances to the centre,
    ''' and with them _Radius, stay as they are.
    ''' </summary>
    Public Overrides Sub Drive(ByVal DrivePoint As vp_Point, _
                                ByVal Angle As Double)

        Geo.DrivePoint_DEG(mMPoint, DrivePoint, Angle)
        Geo.DrivePoint_DEG(mStartAnglePoint, DrivePoint, Angle)
        Geo.DrivePoint_DEG(mMidAnglePoint, DrivePoint, Angle)
        Geo.DrivePoint_DEG(mEndAnglePoint, DrivePoint, Angle)

        Call SetMinMax()

    End Sub

    Public Overrides Sub Mirror(ByVal BasisPoint As vp_Point, ByVal Angle As Double)

        Geo.Mirror(mMPoint, BasisPoint, Angle)
        Geo.Mirror(mStartAnglePoint, BasisPoint, Angle)
        Geo.Mirror(mMidAnglePoint, BasisPoint, Angle)
        Geo.Mirror(mEndAnglePoint, BasisPoint, Angle)

        ' A mirror turns the arc's direction round, so start and end change places.
        Dim help As vp_Point = mStartAnglePoint
        mStartAnglePoint = mEndAnglePoint
        mEndAnglePoint = help

        Call SetMinMax()

    End Sub 'Mirror

    ''' <summary>
    ''' A hidden arc keeps its bounds and reports nothing to the viewport.
    ''' </summary>
    Public Overrides Sub Reset()

        If Visible = True Then
            Call SetMinMax()
        End If

    End Sub 'Reset

    ''' <summary>
    ''' The box spans only the start, mid and end points. A centre (0, 0) with r = 1 from 0° to 90°
    ''' gives (1, 0), (0.71, 0.71) and (0, 1), so the bounds are X 0..1 and Y 0..1. The axis
    ''' extremes tested in SetMinMax go to the viewport, not to this box.
    ''' </summary>
    Protected Overrides Sub SetBounds()

        Dim mx1 As Double = mStartAnglePoint.X
        Dim mx2 As Double = mStartAnglePoint.X
        Dim my1 As Double = mStartAnglePoint.Y
        Dim my2 As Double = mStartAnglePoint.Y

        mx1 = Math.Min(mx1, mMidAnglePoint.X)
        mx2 = Math.Max(mx2, mMidAnglePoint.X)
        my1 = Math.Min(my1, mMidAnglePoint.Y)
        my2 = Math.Max(my2, mMidAnglePoint.Y)

        mx1 = Math.Min(mx1, mEndAnglePoint.X)
        mx2 = Math.Max(mx2, mEndAnglePoint.X)
        my1 = Math.Min(my1, mEndAnglePoint.Y)
        my2 = Math.Max(my2, mEndAnglePoint.Y)

        Me.mBounds.X = CSng(mx1)
        Me.mBounds.Y = CSng(my1)
        Me.mBounds.Height = CSng(my2 - my1)
        Me.mBounds.Width = CSng(mx2 - mx1)

    End Sub

    ''' <summary>
    ''' Does nothing for a hidden arc, not even SetBounds.
    ''' </summary>
    Protected Overrides Sub SetMinMax()

        If Visible = False Then
            Exit Sub
        End If

        'Untere Grenzen
        Call Viewport.MinMaxXY(mStartAnglePoint)
        Call Viewport.MinMaxXY(mMidAnglePoint)
        Call Viewport.MinMaxXY(mEndAnglePoint)

        'Obere Grenzen
        Dim arcPoint As New vp_Point(0, 0)

        ' The four candidates are the circle's right, top, left and bottom points. Each is passed
        ' on only if Geo.IsPointOnArc places it on the arc; an arc from 300° to 60° adds the right
        ' point (X + r, Y). One arcPoint object is reused for all four.
        arcPoint.X = mMPoint.X + _Radius
        arcPoint.Y = mMPoint.Y
        arcPoint.Z = mMPoint.Z

        If Geo.IsPointOnArc(mMPoint, mStartAnglePoint, mMidAnglePoint, mEndAnglePoint, arcPoint) Then
            Call Viewport.MinMaxXY(arcPoint)
        End If

        arcPoint.X = mMPoint.X
        arcPoint.Y = mMPoint.Y + _Radius
        arcPoint.Z = mMPoint.Z

        If Geo.IsPointOnArc(mMPoint, mStartAnglePoint, mMidAnglePoint, mEndAnglePoint, arcPoint) Then
            Call Viewport.MinMaxXY(arcPoint)
        End If

        arcPoint.X = mMPoint.X - _Radius
        arcPoint.Y = mMPoint.Y
        arcPoint.Z = mMPoint.Z

        If Geo.IsPointOnArc(mMPoint, mStartAnglePoint, mMidAnglePoint, mEndAnglePoint, arcPoint) Then
            Call Viewport.MinMaxXY(arcPoint)
        End If

        arcPoint.X = mMPoint.X
        arcPoint.Y = mMPoint.Y - _Radius
        arcPoint.Z = mMPoint.Z

        If Geo.IsPointOnArc(mMPoint, mStartAnglePoint, mMidAnglePoint, mEndAnglePoint, arcPoint) Then
            Call Viewport.MinMaxXY(arcPoint)
        End If

        Call SetBounds()
    End Sub

    ''' <summary>
    ''' Scales about the origin, not the centre, so factor 2 moves a centre at (1, 0) to (2, 0). The
    ''' radius follows the X factor alone: x = -2 turns radius 3 into 6.
    ''' </summary>
    Public Overrides Sub Scaling(ByVal x As Double, _
                                  ByVal y As Double, _
                                  ByVal z As Double)

        mMPoint.X *= x
        mMPoint.Y *= y
        mMPoint.Z *= z

        mRadiusPoint.X *= x
        mRadiusPoint.Y *= y
        mRadiusPoint.Z *= z

        mStartAnglePoint.X *= x
        mStartAnglePoint.Y *= y
        mStartAnglePoint.Z *= z

        mMidAnglePoint.X *= x
        mMidAnglePoint.Y *= y
        mMidAnglePoint.Z *= z

        mEndAnglePoint.X *= x
        mEndAnglePoint.Y *= y
        mEndAnglePoint.Z *= z

        _Radius *= Math.Abs(x)

        ' A negative factor on one axis mirrors the arc, so start and end change places.
        If x * y < 0 Then
            Dim help As vp_Point = mStartAnglePoint
            mStartAnglePoint = mEndAnglePoint
            mEndAnglePoint = help
        End If

        Call SetMinMax()
    End Sub

    ''' <summary>
    ''' (x, y, z) is the new centre. A centre at (2, 3, 0) moved to (5, 3, 0) becomes Move(3, 0, 0).
    ''' </summary>
    Protected Overrides Sub MoveTo(ByVal x As Double, _
                                    ByVal y As Double, _
                                    ByVal z As Double)

        Call Me.Move(x - mMPoint.X, y - mMPoint.Y, z - mMPoint.Z)

    End Sub 'MoveTo

#End Region

End Class 'vp_Arc
