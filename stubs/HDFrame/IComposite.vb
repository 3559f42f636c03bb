' Stand-in for the HDFrame framework (outside code that can't be had here).

Namespace Common

    ''' <summary>
    ''' A node of a tree whose children are held in a list.
    ''' </summary>
    Public Interface IComposite(Of T)

        ''' <summary>
        ''' The children; Nothing for a leaf.
        ''' </summary>
        ReadOnly Property List() As List(Of T)

    End Interface

End Namespace
