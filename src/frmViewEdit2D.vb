''' <summary>
''' A window that shows a 2D picture in ViewBox. KeyPreview hands the keys to the form first, so
''' a derived form's KeyDown gets them.
''' </summary>
Public Class frmViewEdit2D

#Region "   --   Picture   --   "

  Private _Picture As vp_Picture

  ''' <summary>
  ''' Setting a picture joins its viewport to ViewBox, fits the drawing to the box and draws it;
  ''' the viewport then follows the box when the window is resized.
  ''' </summary>
  Public Property Picture() As vp_Picture
    Get
      Return _Picture
    End Get
    Set(ByVal aValue As vp_Picture)
      _Picture = aValue

      If aValue IsNot Nothing Then
        aValue.Viewport.SetPictureControls(ViewBox)
        aValue.Size(0, 0, ViewBox.Width, ViewBox.Height, False)
        aValue.Reset()
        aValue.Viewport.Refresh()
      End If
    End Set
  End Property

#End Region

End Class
