Imports System.Windows.Forms

''' <summary>
''' Handle <see cref="IMouseOver"></see> object
''' </summary>
Public Interface IMouseOverHandler
    ''' <summary>
    ''' Add
    ''' </summary>
    ''' <param name="mouseOver"></param>
    ''' <remarks></remarks>
    Sub Add(mouseOver As IMouseOver)

    ''' <summary>
    ''' Remove
    ''' </summary>
    ''' <param name="mouseOver"></param>
    ''' <remarks></remarks>
    Sub Remove(mouseOver As IMouseOver)

    ''' <summary>
    ''' Mouse over observer
    ''' </summary>
    ''' <param name="observer"></param>
    ''' <remarks></remarks>
    Sub Attach(observer As IMouseOverObserver)
    ''' <summary>
    ''' Mouse over observer
    ''' </summary>
    ''' <param name="observer"></param>
    ''' <remarks></remarks>
    Sub Detach(observer As IMouseOverObserver)
    ''' <summary>
    ''' Mouse over changed
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Event MouseOverChanged(sender As Object, e As MouseOverEventArgs)
End Interface
