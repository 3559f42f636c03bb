''' <summary>
''' A viewport for 3D drawings: every point is turned by Rot3D and then drawn, exported and
''' measured by its X and Y, so the drawing, the limits and the DXF all see the turned model.
''' A left drag on the picture turns the model.
''' </summary>
<Serializable()> _
Public Class vp_Viewport3D
    Inherits vp_Viewport

    ''' <summary>
    ''' Degrees the model turns per pixel of a mouse drag.
    ''' </summary>
    Private Const DegreesPerPixel As Double = 0.5

    Private mRot3D As New Zoom.Transformation
    Private mTurning As Boolean = False
    Private mTurnStart As Point

    Public ReadOnly Property Rot3D() As Zoom.Transformation
        Get
            Return mRot3D
        End Get
    End Property

#Region " Projection "
    Public Overrides Sub TransformPoint(ByVal TPoint As vp_Point)
        Dim turned As vp_Point = Turn(TPoint)
        MyBase.TransformPoint(turned)
        TPoint.XDraw = turned.XDraw
        TPoint.YDraw = turned.YDraw
    End Sub

    Public Overrides Function GetTransformPoint(ByVal TPoint As vp_Point) As vp_Point
        Return MyBase.GetTransformPoint(Turn(TPoint))
    End Function

    Public Overrides Sub MinMaxXY(ByVal TPoint As vp_Point)
        MyBase.MinMaxXY(Turn(TPoint))
    End Sub

    ''' <summary>
    ''' A turned copy of the point; the point itself keeps its model coordinates.
    ''' </summary>
    Private Function Turn(ByVal TPoint As vp_Point) As vp_Point
        Dim turned As New vp_Point(TPoint.X, TPoint.Y, TPoint.Z)
        mRot3D.SetPoint(turned.X, turned.Y, turned.Z)
        Return turned
    End Function
#End Region

#Region " Mouse "
    ''' <summary>
    ''' A left press starts turning, unless a zoom window is being drawn.
    ''' </summary>
    Public Sub MouseDown3D(ByVal sender As Object, ByVal e As MouseEventArgs)
        If e.Button = MouseButtons.Left AndAlso Not ZoomWindow Then
            mTurning = True
            mTurnStart = e.Location
        End If
    End Sub

    ''' <summary>
    ''' A sideways drag turns the model about its Z axis, an up or down drag about its X axis.
    ''' </summary>
    Public Sub MouseMove3D(ByVal sender As Object, ByVal e As MouseEventArgs)
        If mTurning Then
            mRot3D.RotZ((e.X - mTurnStart.X) * DegreesPerPixel)
            mRot3D.RotX((e.Y - mTurnStart.Y) * DegreesPerPixel)
            mTurnStart = e.Location
            Refresh()
        End If
    End Sub

    Public Sub MouseUp3D(ByVal sender As Object, ByVal e As MouseEventArgs)
        mTurning = False
    End Sub
#End Region

End Class
