Imports System.Windows.Forms

''' <summary>
''' Mouse click observer
''' </summary>
Public Interface IMouseClickObserver
    ''' <summary>
    ''' Mouse click
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Sub MouseClick(sender As Object, e As MouseClickEventArgs)

End Interface
