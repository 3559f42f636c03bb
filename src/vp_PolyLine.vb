''' <summary>
''' An open line through a list of points: a vp_Polygon that neither closes nor fills.
''' </summary>
<System.Serializable()> _
Public Class vp_PolyLine
    Inherits vp_Polygon

    Public Sub New()
        MyBase.New()
        mClosed = False
    End Sub

End Class
