''' <summary>
''' Carries the object now under the mouse, or Nothing when the mouse left every object.
''' </summary>
Public Class MouseOverEventArgs
    Inherits EventArgs

    Private _MouseOver As IMouseOver

    Public Sub New(ByVal mouseOver As IMouseOver)
        _MouseOver = mouseOver
    End Sub

    Public ReadOnly Property MouseOver() As IMouseOver
        Get
            Return _MouseOver
        End Get
    End Property

End Class
