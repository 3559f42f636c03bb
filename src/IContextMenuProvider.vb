Imports System.Windows.Forms

''' <summary>
''' Provide context menu
''' </summary>
Public Interface IContextMenuProvider
    ''' <summary>
    ''' Get the context menu
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Property ContextMenu() As ContextMenuStrip

    ''' <summary>
    ''' Lets the provider fetch a file name when needed; an unset property is Nothing.
    ''' </summary>
    Delegate Function GetFileNameDelegate() As String

    Property GetFileName() As GetFileNameDelegate

End Interface
