Namespace Global.HDFrame.Windows

    ''' <summary>
    ''' A clickable object that can be edited: with allowEdit a press raises DoEdit instead of
    ''' MouseClick.
    ''' </summary>
    Public Interface IEditable
        Inherits FentaVan.ViewGraphic.IMouseClick

        Property allowEdit() As Boolean

        Property ID() As String

    End Interface

End Namespace
