Imports System.Windows.Forms


''' <summary>
''' <see cref="IDragable"></see> handler
''' </summary>
Public Interface IDragHandler
    ''' <summary>
    ''' Add
    ''' </summary>
    ''' <param name="dragable"></param>
    ''' <remarks></remarks>
    Sub Add(dragable As IDragable)

    ''' <summary>
    ''' Remove
    ''' </summary>
    ''' <param name="dragable"></param>
    ''' <remarks></remarks>
    Sub Remove(dragable As IDragable)

    ''' <summary>
    ''' Attach
    ''' </summary>
    ''' <param name="dragable"></param>
    ''' <remarks></remarks>
    Sub Attach(dragable As IDragable)

    ''' <summary>
    ''' Detach
    ''' </summary>
    ''' <param name="dragable"></param>
    ''' <remarks></remarks>
    Sub Detach(dragable As IDragable)

    ''' <summary>
    ''' Mouse move
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Event MouseDrag(sender As Object, e As MouseDragArgs)



End Interface
