Imports System.Windows.Forms

''' <summary>
''' Provide mouse over status
''' </summary>
Public Interface IMouseOver
    ''' <summary>
    ''' Holds user innformation <see cref="IMouseOver"></see>
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property Tag() As Object

    ''' <summary>
    ''' Show current status
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Function MouseOver(e As MouseEventArgs) As Boolean

    Property allowHightlighting() As Boolean





    ''' <summary>
    ''' Receives the Graphics to draw on, so the highlight is painted directly; False requests the
    ''' un-highlighted look.
    ''' </summary>
    Sub SetHightLighting(g As System.Drawing.Graphics, hightLighting As Boolean)

End Interface
