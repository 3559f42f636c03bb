''' <summary>
''' The mouse during a drag, with the point where the drag started and the dragged object.
''' </summary>
Public Class MouseDragArgs
    Inherits MouseEventArgs

    Private _Start As Point
    Private _Dragable As IDragable

    Public Sub New(ByVal start As Point, ByVal button As MouseButtons, ByVal clicks As Integer, ByVal x As Integer, ByVal y As Integer, ByVal delta As Integer, ByVal dragable As IDragable)
        MyBase.New(button, clicks, x, y, delta)
        _Start = start
        _Dragable = dragable
    End Sub

    Public ReadOnly Property Start() As Point
        Get
            Return _Start
        End Get
    End Property

    Public ReadOnly Property Dragable() As IDragable
        Get
            Return _Dragable
        End Get
    End Property

End Class
