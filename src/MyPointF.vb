''' <summary>
''' A point held by reference, so the viewport and its views can share one instance.
''' </summary>
<System.Serializable()> _
Public Class MyPointF

    Private mX As Single
    Public Property X() As Single
        Get
            Return mX
        End Get
        Set(ByVal Value As Single)
            mX = Value
        End Set
    End Property

    Private mY As Single
    Public Property Y() As Single
        Get
            Return mY
        End Get
        Set(ByVal Value As Single)
            mY = Value
        End Set
    End Property

End Class
