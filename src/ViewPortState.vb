''' <summary>
''' Base point and zoom of a viewport, kept by SaveState for RestoreState.
''' </summary>
<System.Serializable()> _
Public Class ViewPortState

    Private mBasePoint As PointF
    Private mZoomValue As Double

    Public Sub New(ByVal BasePoint As PointF, ByVal ZoomValue As Double)
        mBasePoint = BasePoint
        mZoomValue = ZoomValue
    End Sub

    Public ReadOnly Property BasePoint() As PointF
        Get
            Return mBasePoint
        End Get
    End Property

    Public ReadOnly Property ZoomValue() As Double
        Get
            Return mZoomValue
        End Get
    End Property

End Class
