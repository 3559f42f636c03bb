Imports System.Windows.Forms

''' <summary>
''' Handle <see cref="IMouseClick"></see> 
''' </summary>
Public Interface IMouseClickHandler
    ''' <summary>
    ''' Add 
    ''' </summary>
    ''' <param name="mouseClick"></param>
    ''' <remarks></remarks>
    Sub Add(mouseClick As IMouseClick)

    ''' <summary>
    '''  Remove
    ''' </summary>
    ''' <param name="mouseClick"></param>
    ''' <remarks></remarks>
    Sub Remove(mouseClick As IMouseClick)

    ''' <summary>
    ''' Attach mouse click observer
    ''' </summary>
    ''' <param name="observer"></param>
    ''' <remarks></remarks>
    Sub Attach(observer As IMouseClickObserver)
    ''' <summary>
    ''' Detach mouse click observer
    ''' </summary>
    ''' <param name="observer"></param>
    ''' <remarks></remarks>
    Sub Detach(observer As IMouseClickObserver)

    ''' <summary>
    ''' Mouse click
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Event MouseClick(sender As Object, e As MouseClickEventArgs)

    ''' <summary>
    '''  Edit
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Event DoEdit(sender As Object, e As MouseClickEventArgs)

End Interface
