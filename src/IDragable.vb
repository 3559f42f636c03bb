Imports System.Windows.Forms

''' <summary>
''' Drag able
''' </summary>
Public Interface IDragable
    ''' <summary>
    ''' Show current status
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Function IsMouseOver(e As MouseEventArgs) As Boolean


    ''' <summary>
    ''' Change current status by the specified parameters
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Sub OnMouseMove(sender As Object, e As MouseDragArgs)


    ''' <summary>
    ''' Takes no mouse arguments, so any state it needs must already be held from OnMouseMove.
    ''' </summary>
    Sub release()

End Interface
