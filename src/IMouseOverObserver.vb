Imports System.Windows.Forms

''' <summary>
''' Mouse over Observer
''' </summary>
Public Interface IMouseOverObserver
    ''' <summary>
    ''' Mouse over changed
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Sub MouseOverChanged(sender As Object, e As MouseOverEventArgs)
End Interface
