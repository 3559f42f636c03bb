''' <summary>
''' The mouse press together with the object that was clicked.
''' </summary>
Public Class MouseClickEventArgs
    Inherits MouseEventArgs

    Private _MouseClick As IMouseClick

    Public Sub New(ByVal button As MouseButtons, ByVal clicks As Integer, ByVal x As Integer, ByVal y As Integer, ByVal delta As Integer, ByVal mouseClick As IMouseClick)
        MyBase.New(button, clicks, x, y, delta)
        _MouseClick = mouseClick
    End Sub

    Public ReadOnly Property MouseClick() As IMouseClick
        Get
            Return _MouseClick
        End Get
    End Property

End Class
