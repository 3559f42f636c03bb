''' <summary>
''' Line width on screen, in pixels, and on paper, in millimetres.
''' </summary>
<System.Serializable()> _
Public Class cLineWith

    Private mScreen As Single = 1
    Public Property Screen() As Single
        Get
            Return mScreen
        End Get
        Set(ByVal Value As Single)
            mScreen = Value
        End Set
    End Property

    Private mPrinter As Single = 0.25
    Public Property Printer() As Single
        Get
            Return mPrinter
        End Get
        Set(ByVal Value As Single)
            mPrinter = Value
        End Set
    End Property

End Class
