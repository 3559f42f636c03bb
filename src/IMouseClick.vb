Imports System.Windows.Forms

''' <summary>
''' An <see cref="IMouseOver"></see> object that can also be clicked
''' </summary>
Public Interface IMouseClick
    Inherits IMouseOver

    ''' <summary>
    ''' Whether a press on the object raises MouseClick
    ''' </summary>
    Property allowMouseClick() As Boolean

    ''' <summary>
    ''' Whether the object takes part in hovering
    ''' </summary>
    Property allowMouseOver() As Boolean

End Interface
