' Provides stroke settings shared by shapes drawn with a pen: colour, screen and printer widths,
' dash style and pattern, alpha, and a DXF colour number. vp_AreaBasis adds a fill colour on top
' of these. The colour getters pass the stored value through Viewport.ConvertColor, so they need a
' viewport to be assigned.
Imports FentaVan.DXFFormat
<System.Serializable()> _
Public MustInherit Class vp_LineBase
    Inherits vp_ViewBase


    Public Sub New()
        MyBase.New()
        mLineColor = Color.Black
        mDXFColor = 7
        mTransparent = 255

    End Sub

    Private mLineColor As System.Drawing.Color
    Public Property LineColor() As System.Drawing.Color
        Get
            Return Viewport.ConvertColor(mLineColor)
        End Get
        Set(ByVal value As System.Drawing.Color)
            mLineColor = value
        End Set
    End Property

    ''' <summary>
    ''' SetLineWidth writes into this object rather than replacing it.
    ''' </summary>
    Private mLineWidth As New cLineWith
    Public Property LineWidth() As cLineWith
        Get
            Return mLineWidth
        End Get
        Set(ByVal Value As cLineWith)
            mLineWidth = Value
        End Set
    End Property
    ''' <summary>
    ''' This picks the printer width while the viewport is printing and the screen width at all
    ''' other times.
    ''' </summary>
    Protected ReadOnly Property CurrentLineWith() As Single
        Get
            If Viewport.IsPrinting Then
                Return LineWidth.Printer
            Else
                Return LineWidth.Screen
            End If
        End Get
    End Property

    Private mLineStyle As System.Drawing.Drawing2D.DashStyle
    Public Property LineStyle() As System.Drawing.Drawing2D.DashStyle
        Get
            Return mLineStyle
        End Get
        Set(ByVal Value As System.Drawing.Drawing2D.DashStyle)
            mLineStyle = Value
        End Set
    End Property



    Private mDXFColor As Byte
    Public Property DXFColor() As Byte
        Get
            Return mDXFColor
        End Get
        Set(ByVal Value As Byte)
            mDXFColor = Value
        End Set
    End Property

    ''' <summary>
    ''' vp_Line.Draw reads Length on this array, so the empty default means no pattern is applied.
    ''' </summary>
    Private mDashPattern() As Single = New Single() {}
    Public Property LineDashPattern() As Single()
        Get
            Return mDashPattern
        End Get
        Set(ByVal Value() As Single)
            mDashPattern = Value
        End Set
    End Property

    ''' <summary>
    ''' This is used as the alpha channel in Color.FromArgb, from 0 for invisible to 255 for opaque.
    ''' </summary>
    Private mTransparent As Byte
    Public Property Transparent() As Byte
        Get
            Return mTransparent
        End Get
        Set(ByVal Value As Byte)
            mTransparent = Value
        End Set
    End Property

    Public Sub SetLineWidth(ByVal ScreenWidth As Single, ByVal PrinterWidth As Single)
        LineWidth.Screen = ScreenWidth
        LineWidth.Printer = PrinterWidth
    End Sub

End Class

<System.Serializable()> _
Public MustInherit Class vp_AreaBasis
    Inherits vp_LineBase


    Public Sub New()
        MyBase.New()
    End Sub

    Private mFillColor As System.Drawing.Color = Drawing.Color.Transparent
    Public Property FillColor() As System.Drawing.Color
        Get
            Return Viewport.ConvertColor(mFillColor)
        End Get
        Set(ByVal value As System.Drawing.Color)
            mFillColor = value
        End Set
    End Property

    ''' <summary>
    ''' In fax mode, any fill other than Transparent becomes white and Transparent stays unchanged.
    ''' Otherwise the result is the same as FillColor.
    ''' </summary>
    Protected ReadOnly Property GetFillColor() As System.Drawing.Color
        Get
            If Viewport.OptimizedForFax Then
                If mFillColor <> Drawing.Color.Transparent Then
                    Return System.Drawing.Color.White
                Else
                    Return System.Drawing.Color.Transparent
                End If
            Else
                Return Viewport.ConvertColor(mFillColor)
            End If
        End Get
    End Property

End Class
