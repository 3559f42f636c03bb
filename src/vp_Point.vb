''' <summary>
''' A point of the drawing in world coordinates, with the screen position it was last drawn at.
''' </summary>
<System.Serializable()> _
Public Class vp_Point

    Public X As Double
    Public Y As Double
    Public Z As Double

    ''' <summary>
    ''' The screen position that vp_Viewport.TransformPoint writes.
    ''' </summary>
    Public XDraw As Single
    Public YDraw As Single

#Region " Constructor "
    Public Sub New()
    End Sub

    Public Sub New(ByVal x As Double, ByVal y As Double)
        Me.New(x, y, 0)
    End Sub

    Public Sub New(ByVal x As Double, ByVal y As Double, ByVal z As Double)
        Me.X = x
        Me.Y = y
        Me.Z = z
    End Sub
#End Region

End Class
