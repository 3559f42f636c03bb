' Holds a straight line segment between two three-dimensional points and implements the drawing,
' DXF export, transformation and hit-test operations of its base class. Every call that changes
' the coordinates ends in SetMinMax, which reports the points to the viewport and refreshes
' mBounds. Draw also stores screen positions in the points through Viewport.TransformPoint, and
' IsMouseOver later reads those positions, so hit testing reflects the most recent Draw.
Imports System.Math
Imports FentaVan.DXFFormat
Imports FentaVan.DXF

<System.Serializable()> _
Public Class vp_Line
    Inherits vp_LineBase

    Private mStartPoint As New vp_Point(0, 0)
    ''' <summary>
    ''' The live point object is returned, so coordinates changed through it skip SetMinMax until
    ''' another update runs.
    ''' </summary>
    Public ReadOnly Property StartPoint() As vp_Point
        Get
            Return mStartPoint
        End Get
    End Property

    Private mEndPoint As New vp_Point(0, 0)
    Public ReadOnly Property EndPoint() As vp_Point
        Get
            Return mEndPoint
        End Get
    End Property

#Region " New and Setvalue "
    Public Sub New()
        MyBase.New()

    End Sub

    Public Sub New(ByRef _Viewport As vp_Viewport)
        MyClass.new()
        Me.Viewport = _Viewport
    End Sub

    ''' <summary>
    ''' The coordinates are copied into the line's own points, so later changes to the arguments do
    ''' not move the line.
    ''' </summary>
    Public Sub SetValue(ByVal startPoint As vp_Point, ByVal endPoint As vp_Point)
        SetValue(startPoint.X, startPoint.Y, startPoint.Z, endPoint.X, endPoint.Y, endPoint.Z)
    End Sub

    Public Sub SetValue(ByVal AX As Double, ByVal AY As Double, ByVal EX As Double, ByVal EY As Double)
        SetValue(AX, AY, 0, EX, EY, 0)
    End Sub

    ''' <summary>
    ''' Every SetValue overload ends here, which keeps the viewport extents and mBounds in step with
    ''' new coordinates.
    ''' </summary>
    Public Sub SetValue(ByVal AX As Double, ByVal AY As Double, ByVal AZ As Double, _
                          ByVal EX As Double, ByVal EY As Double, ByVal EZ As Double)
        mStartPoint.X = AX
        mStartPoint.Y = AY
        mStartPoint.Z = AZ
        mEndPoint.X = EX
        mEndPoint.Y = EY
        mEndPoint.Z = EZ
        SetMinMax()
    End Sub
#End Region

    ''' <summary>
    ''' The alpha comes from Transparent, where the default of 255 is opaque. The width comes from
    ''' the screen or printer value, and the colour is passed through the viewport's ConvertColor.
    ''' </summary>
    Public Overrides Sub Draw(ByRef objG As System.Drawing.Graphics)
        '----New Pen to draw----
        Dim newPen As System.Drawing.Pen = New System.Drawing.Pen(System.Drawing.Color.FromArgb(Transparent, LineColor), CurrentLineWith)
        '----set the style of line----
        newPen.DashStyle = LineStyle

        '----set the dash pattern of line----
        If LineDashPattern.Length > 0 Then
            newPen.DashPattern = LineDashPattern
        End If

        ' These calls produce the XDraw and YDraw values that are used for drawing and for
        ' IsMouseOver.
        Viewport.TransformPoint(mStartPoint)
        Viewport.TransformPoint(mEndPoint)


        '----Draw a line----
        objG.DrawLine(newPen, mStartPoint.XDraw, mStartPoint.YDraw, mEndPoint.XDraw, mEndPoint.YDraw)
        newPen.Dispose()
    End Sub

    Public Overrides Sub DXF()
        With Viewport
            Dim TransStartPoint As vp_Point = Viewport.GetTransformPoint(mStartPoint)
            Dim TransEndPoint As vp_Point = Viewport.GetTransformPoint(mEndPoint)
            DXFFormat.Obj.DXF_Line(DXFLayer, DXFColor, .LConv(TransStartPoint.X), .LConv(TransStartPoint.Y), .LConv(TransStartPoint.Z), .LConv(TransEndPoint.X), .LConv(TransEndPoint.Y), .LConv(TransEndPoint.Z))
        End With

    End Sub

    Public Overrides Sub Move(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        mStartPoint.X += dx
        mStartPoint.Y += dy
        mStartPoint.Z += dz

        mEndPoint.X += dx
        mEndPoint.Y += dy
        mEndPoint.Z += dz
        SetMinMax()
    End Sub

    ''' <summary>
    ''' Both endpoints are rotated by Angle in degrees about DrivePoint.
    ''' </summary>
    Public Overrides Sub Drive(ByVal DrivePoint As vp_Point, ByVal Angle As Double)
        Geo.DrivePoint_DEG(mStartPoint, DrivePoint, Angle)
        Geo.DrivePoint_DEG(mEndPoint, DrivePoint, Angle)
        SetMinMax()
    End Sub

    Public Overrides Sub Mirror(ByVal BasisPoint As FentaVan.ViewGraphic.vp_Point, ByVal Angle As Double)
        Geo.Mirror(mStartPoint, BasisPoint, Angle)
        Geo.Mirror(mEndPoint, BasisPoint, Angle)
        SetMinMax()
    End Sub

    Public Overrides Sub Reset()
        If Visible = True Then
            SetMinMax()
        End If
    End Sub

    ''' <summary>
    ''' With a start of (5,2) and an end of (1,7), the bounds are X=1, Y=2, Width=4 and Height=5,
    ''' whatever the direction of the line.
    ''' </summary>
    Protected Overrides Sub SetBounds()
        mBounds.X = System.Math.Min(mStartPoint.X, mEndPoint.X)
        mBounds.Y = System.Math.Min(mStartPoint.Y, mEndPoint.Y)
        mBounds.Width = CSng(System.Math.Max(mStartPoint.X, mEndPoint.X)) - mBounds.X
        mBounds.Height = CSng(System.Math.Max(mStartPoint.Y, mEndPoint.Y)) - mBounds.Y
    End Sub

    ''' <summary>
    ''' An invisible line neither widens the viewport extents nor updates its bounds.
    ''' </summary>
    Protected Overrides Sub SetMinMax()
        If Visible = True Then
            Viewport.MinMaxXY(mStartPoint)
            Viewport.MinMaxXY(mEndPoint)
            SetBounds()
        End If
    End Sub


    ''' <summary>
    ''' This is the largest perpendicular distance, in draw coordinates, at which the mouse still
    ''' counts as over the line.
    ''' </summary>
    Private maxAbstLine As Double = 3
    Public Overrides Function IsMouseOver(ByRef e As System.Windows.Forms.MouseEventArgs) As Boolean
        Dim lineLength As Double = Geo.Distance(mStartPoint.XDraw, mStartPoint.YDraw, mEndPoint.XDraw, mEndPoint.YDraw)
        Dim Distanz1 As Double = Geo.Distance(mStartPoint.XDraw, mStartPoint.YDraw, e.X, e.Y)
        Dim Distanz2 As Double = Geo.Distance(mEndPoint.XDraw, mEndPoint.YDraw, e.X, e.Y)
        ' A zero-length line is never hit, which also prevents a division by zero below.
        If lineLength = 0 Then Return False
        ' By the law of cosines, footDistance is the distance from the start point to the foot of
        ' the perpendicular from the mouse. Example: length 10, mouse 4 along and 2 off the line
        ' gives d1²=20, d2²=40, footDistance=(20-40+100)/20=4 and a distance of sqrt(20-16)=2,
        ' which is under 3.
        Dim footDistance As Double = (Pow(Distanz1, 2) - Pow(Distanz2, 2) + Pow(lineLength, 2)) / (2 * lineLength)
        ' A foot outside the segment means the mouse lies beyond one end, so it does not count
        ' even when it is close to the extended line.
        If footDistance < 0 Or footDistance > lineLength Then Return False
        If Sqrt(Pow(Distanz1, 2) - Pow(footDistance, 2)) < maxAbstLine Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Scaling is about the origin, so factor 2 turns a start of (1,3) into (2,6).
    ''' </summary>
    Public Overrides Sub Scaling(ByVal x As Double, ByVal y As Double, ByVal z As Double)
        mStartPoint.X *= x
        mStartPoint.Y *= y
        mStartPoint.Z *= z

        mEndPoint.X *= x
        mEndPoint.Y *= y
        mEndPoint.Z *= z

        SetMinMax()
    End Sub

    ''' <summary>
    ''' The start point lands on (x,y,z) and the end keeps its offset. With a start of (1,1), an end
    ''' of (4,5) and MoveTo(10,0,0), the end becomes (13,4).
    ''' </summary>
    Protected Overrides Sub MoveTo(ByVal x As Double, ByVal y As Double, ByVal z As Double)
        Move(x - mStartPoint.X, y - mStartPoint.Y, z - mStartPoint.Z)
    End Sub
End Class
