' Stand-in for the HDFrame framework (outside code that can't be had here): the printed page
' as the library sees it, with only the member it reads.

''' <summary>
''' The printable area of one printed page.
''' </summary>
Public Class Print_PHYSICAL

    Private mMarginBounds As RectangleF

    ''' <summary>
    ''' Takes the page's margin bounds as a PrintPageEventArgs gives them, in hundredths of an
    ''' inch.
    ''' </summary>
    Public Sub New(ByVal MarginBounds As Rectangle)
        Const mmPerHundredthInch As Single = 0.254F
        mMarginBounds = New RectangleF(MarginBounds.X * mmPerHundredthInch, MarginBounds.Y * mmPerHundredthInch, _
                                       MarginBounds.Width * mmPerHundredthInch, MarginBounds.Height * mmPerHundredthInch)
    End Sub

    ''' <summary>
    ''' The area inside the page margins, in millimetres.
    ''' </summary>
    Public ReadOnly Property MarginBounds() As RectangleF
        Get
            Return mMarginBounds
        End Get
    End Property

End Class
