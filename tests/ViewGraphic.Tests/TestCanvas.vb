<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A PictureBox whose mouse and key events a test can raise, as the user's mouse would.
''' </summary>
Public Class TestCover
    Inherits PictureBox

    Public Sub Press(ByVal button As MouseButtons, ByVal x As Integer, ByVal y As Integer)
        OnMouseDown(New MouseEventArgs(button, 1, x, y, 0))
    End Sub

    Public Sub MoveTo(ByVal button As MouseButtons, ByVal x As Integer, ByVal y As Integer)
        OnMouseMove(New MouseEventArgs(button, 0, x, y, 0))
    End Sub

    Public Sub Release(ByVal button As MouseButtons, ByVal x As Integer, ByVal y As Integer)
        OnMouseUp(New MouseEventArgs(button, 1, x, y, 0))
    End Sub

    Public Sub Wheel(ByVal delta As Integer, ByVal x As Integer, ByVal y As Integer)
        OnMouseWheel(New MouseEventArgs(MouseButtons.None, 0, x, y, delta))
    End Sub

    Public Sub Key(ByVal keyData As Keys)
        OnKeyDown(New KeyEventArgs(keyData))
    End Sub

End Class

''' <summary>
''' A viewport joined to a 200 x 100 TestCover and a picture on it, as a program sets them up.
''' </summary>
Public Class TestCanvas

    Public ReadOnly Viewport As vp_Viewport
    Public ReadOnly Cover As New TestCover()
    Public ReadOnly Picture As vp_Picture

    Public Sub New()
        Me.New(New vp_Viewport())
    End Sub

    Public Sub New(ByVal viewport As vp_Viewport)
        Me.Viewport = viewport
        Cover.Size = New Size(200, 100)
        viewport.SetPictureControls(Cover)
        Picture = New vp_Picture(viewport)
        Picture.Size(0, 0, 200, 100, False)
    End Sub

    ''' <summary>
    ''' Recomputes the limits and draws the picture into the UnderCover bitmap.
    ''' </summary>
    Public Sub Draw()
        Picture.Reset()
        Viewport.Refresh()
    End Sub

    Public Function Pixel(ByVal x As Integer, ByVal y As Integer) As Color
        Return Viewport.UnderCover.GetPixel(x, y)
    End Function

    Public Function IsBlank(ByVal x As Integer, ByVal y As Integer) As Boolean
        Return Pixel(x, y).ToArgb() = Color.White.ToArgb()
    End Function

End Class
