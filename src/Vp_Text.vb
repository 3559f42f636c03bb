' Draws a text label at an insert point using a font, rotation, direction, alignment, an optional
' background fill and an optional overline, and exports it as DXF text. Draw measures the string,
' builds the transform on the Graphics and restores that Graphics afterwards. It keeps the
' unrotated text rectangle and the inverted transform, which IsMouseOver uses to test the mouse
' position, so hits return False until the first Draw. Assigning a viewport subscribes the label
' to that viewport's font events, which replace or resize the font.
Imports System.Math
Imports FentaVan.DXFFormat
Imports FentaVan.DXF

<System.Serializable()> _
Public Class vp_Text
    Inherits vp_ViewBase

#Region " Basis Variables "

    ''' <summary>
    ''' The handlers are detached from the previous viewport before the switch, so only the current
    ''' viewport's font events change this label.
    ''' </summary>
    Public Overrides Property Viewport() As vp_Viewport
        Get
            Return MyBase.Viewport
        End Get
        Set(ByVal value As vp_Viewport)
            If Not Viewport Is Nothing Then
                RemoveHandler Viewport.FontSize, AddressOf OnFontSize
                RemoveHandler Viewport.FontChanged, AddressOf OnFontChanged
            End If
            MyBase.Viewport = value
            If Not Viewport Is Nothing Then
                AddHandler Viewport.FontSize, AddressOf OnFontSize
                AddHandler Viewport.FontChanged, AddressOf OnFontChanged
            End If
        End Set
    End Property

    Private _InsertPoint As New vp_Point(0.0, 0.0)
    ''' <summary>
    ''' The Text property changes only this value, so DXF export keeps the old DXFText until that
    ''' property is also set.
    ''' </summary>
    Protected ContentText As String = String.Empty
    Private _Font As Font = New System.Drawing.Font("Arial", 8)
    Private _DXFColor As Byte = 7
    Private _Color As System.Drawing.Color = Color.Black
    Private _DXFText As String = String.Empty
    ''' <summary>
    ''' This angle is stored in radians, and Angle_DEG converts it to and from degrees.
    ''' </summary>
    Private _Angle As Double = 0
    ''' <summary>
    ''' This holds the inverse of the transform from the last Draw, and it is Nothing before the
    ''' first Draw.
    ''' </summary>
    Private _Matrix As System.Drawing.Drawing2D.Matrix
    ''' <summary>
    ''' This is the text box at the origin of the label's own rotated frame, with the size measured
    ''' in the last Draw.
    ''' </summary>
    Private _TextRectangle As System.Drawing.RectangleF = New RectangleF
    Private _Overline As Boolean = False
    Private _LineWidth As New cLineWith
    Private _HorizontalAlignment As StringAlignment = StringAlignment.Near
    ''' <summary>
    ''' Far puts the bottom edge of the text box on the insert point, and Near on the horizontal
    ''' places the left edge there.
    ''' </summary>
    Private _VerticalAlignment As StringAlignment = StringAlignment.Far
    Private _DirectionAlignment As DirectionTextAlign = DirectionTextAlign.LeftToRight
    Private mFillColor As Color = Drawing.Color.Transparent

    Public Property FillColor() As Drawing.Color
        Get
            Return Viewport.ConvertColor(mFillColor)
        End Get
        Set(ByVal value As Drawing.Color)
            mFillColor = value
        End Set
    End Property
    Public Property Overline() As Boolean
        Get
            Return _Overline
        End Get
        Set(ByVal value As Boolean)
            _Overline = value
        End Set
    End Property
    Public Property LineWidth() As cLineWith
        Get
            Return _LineWidth
        End Get
        Set(ByVal Value As cLineWith)
            _LineWidth = Value
        End Set
    End Property

    Protected ReadOnly Property CurrentLineWith() As Single
        Get
            If Viewport.IsPrinting Then
                Return LineWidth.Printer
            Else
                Return LineWidth.Screen
            End If
        End Get
    End Property

    Public Property Font() As Font
        Get
            Return _Font
        End Get
        Set(ByVal Value As Font)
            _Font = Value
        End Set
    End Property

    ''' <summary>
    ''' A delta close to zero resets the font to the viewport's base size. Otherwise the delta
    ''' applies only when the result stays within 0 exclusive to 72: size 8 plus 2 gives 10, while
    ''' 71 plus 2 is ignored.
    ''' </summary>
    Private Sub OnFontSize(ByVal Sender As Object, ByVal deltaSize As Single)

        If Math.Abs(deltaSize) < 0.001 Then
            _Font = New Font(_Font.Name, Viewport.BaseFontSize, _Font.Style)
        ElseIf (_Font.Size + deltaSize > 0 And _Font.Size + deltaSize <= 72) Then
            _Font = New Font(_Font.Name, _Font.Size + deltaSize, _Font.Style)
        End If
    End Sub

    Private Sub OnFontChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        _Font = Viewport.Font
    End Sub

    Public Enum DirectionTextAlign
        LeftToRight
        TopToBottom
        BottomToTop
    End Enum

    Public Property DirectionAlignment() As DirectionTextAlign
        Get
            Return _DirectionAlignment
        End Get
        Set(ByVal value As DirectionTextAlign)
            _DirectionAlignment = value
        End Set
    End Property

    Public Property Color() As Drawing.Color
        Get
            Return Viewport.ConvertColor(_Color)
        End Get
        Set(ByVal Value As Drawing.Color)
            _Color = Value
        End Set
    End Property
    Public Property DXFColor() As Byte
        Get
            Return _DXFColor
        End Get
        Set(ByVal Value As Byte)
            _DXFColor = Value
        End Set
    End Property
    Public Property Text() As String
        Get
            Return ContentText
        End Get
        Set(ByVal Value As String)
            ContentText = Value
        End Set
    End Property

    Public Property DXFText() As String
        Get
            Return _DXFText
        End Get
        Set(ByVal Value As String)
            _DXFText = Value
        End Set
    End Property
    Public ReadOnly Property InsertPoint() As vp_Point
        Get
            Return _InsertPoint
        End Get
    End Property

    Public Property HorizontalAlignment() As StringAlignment
        Get
            Return _HorizontalAlignment
        End Get
        Set(ByVal value As StringAlignment)
            _HorizontalAlignment = value
        End Set
    End Property

    Public Property VerticalAlignment() As StringAlignment
        Get
            Return _VerticalAlignment
        End Get
        Set(ByVal value As StringAlignment)
            _VerticalAlignment = value
        End Set
    End Property
    Public Property Angle() As Double
        Get
            Return _Angle
        End Get
        Set(ByVal Value As Double)
            _Angle = Value
        End Set
    End Property
    Public Property Angle_DEG() As Double
        Get
            Return _Angle * 180 / PI
        End Get
        Set(ByVal Value As Double)
            _Angle = Value * PI / 180
        End Set
    End Property

    Public Sub New()
    End Sub
    Public Sub New(ByRef _Viewport As vp_Viewport)
        MyClass.new()
        Viewport = _Viewport
    End Sub

#End Region

    Public Sub SetValue(ByVal X As Double, ByVal Y As Double, ByVal Text As String)
        SetValue(X, Y, 0, Text)
        SetMinMax()
    End Sub

    ''' <summary>
    ''' Both the displayed text and the DXF text are set from the same string.
    ''' </summary>
    Public Sub SetValue(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal Text As String)
        _InsertPoint.X = X
        _InsertPoint.Y = Y
        _InsertPoint.Z = Z
        ContentText = Text
        DXFText = Text
        SetMinMax()
    End Sub

    Public Sub SetValue(ByVal X As Double, ByVal Y As Double, ByVal Text As String, _
                        ByVal TextFont As Font)
        SetValue(X, Y, 0, Text, TextFont)
    End Sub

    ''' <summary>
    ''' The font is assigned after SetMinMax, which is harmless because SetBounds does not use the
    ''' font.
    ''' </summary>
    Public Sub SetValue(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal Text As String, _
                        ByVal TextFont As Font)
        SetValue(X, Y, Z, Text)
        _Font = TextFont
    End Sub



    Public Function MeasureString(ByVal g As Graphics) As SizeF
        Return g.MeasureString(ContentText, _Font)
    End Function


    ''' <summary>
    ''' The new vertical alignment is the inverse of the old horizontal one, and the reverse holds
    ''' for the new horizontal. A second call therefore restores the originals. For example,
    ''' Center/Far becomes Near/Center and then becomes Center/Far again. Near/Far and Far/Near are
    ''' left unchanged.
    ''' </summary>
    Private Sub SwapHorizontalVerticalAlignment()
        Dim Save As StringAlignment = _VerticalAlignment
        Select Case _HorizontalAlignment
            Case StringAlignment.Far : _VerticalAlignment = StringAlignment.Near
            Case StringAlignment.Near : _VerticalAlignment = StringAlignment.Far
            Case StringAlignment.Center : _VerticalAlignment = StringAlignment.Center
        End Select

        Select Case Save
            Case StringAlignment.Far : _HorizontalAlignment = StringAlignment.Near
            Case StringAlignment.Near : _HorizontalAlignment = StringAlignment.Far
            Case StringAlignment.Center : _HorizontalAlignment = StringAlignment.Center
        End Select
    End Sub

    ''' <summary>
    ''' The transform is built in this order: translate to the insert point, rotate, apply the
    ''' direction turn, then shift for alignment. After that, the text is drawn into a rectangle at
    ''' the origin.
    ''' </summary>
    Public Overrides Sub Draw(ByRef g As Graphics)
        Dim TextSize As SizeF
        TextSize = g.MeasureString(ContentText, _Font)
        Dim GraphicState As System.Drawing.Drawing2D.GraphicsState = g.Save

        Dim ZeroRectangle As New RectangleF(0, 0, TextSize.Width, TextSize.Height)
        _TextRectangle = ZeroRectangle

        Viewport.TransformPoint(_InsertPoint)
        g.TranslateTransform(_InsertPoint.XDraw, _InsertPoint.YDraw)
        ' A positive RotateTransform turns clockwise on the y-down screen, so the angle is negated
        ' to turn a positive Angle counter-clockwise.
        g.RotateTransform(-Angle_DEG)

        If _DirectionAlignment = DirectionTextAlign.BottomToTop Then
            g.RotateTransform(-90)
        ElseIf _DirectionAlignment = DirectionTextAlign.TopToBottom Then
            g.RotateTransform(90)
        End If

        ' After a 90 degree turn, the screen axes swap, so the alignments are swapped for the
        ' offsets below and swapped back afterwards.
        If _DirectionAlignment <> DirectionTextAlign.LeftToRight Then SwapHorizontalVerticalAlignment()


        ' For a box 40 wide and 12 high with Center/Far, the shift is (-20,-12), which leaves the
        ' insert point at the bottom middle.
        Select Case _HorizontalAlignment
            Case StringAlignment.Center : g.TranslateTransform(-TextSize.Width / 2, 0)
            Case StringAlignment.Far : g.TranslateTransform(-TextSize.Width, 0)
        End Select

        Select Case _VerticalAlignment
            Case StringAlignment.Center : g.TranslateTransform(0, -TextSize.Height / 2)
            Case StringAlignment.Far : g.TranslateTransform(0, -TextSize.Height)
        End Select

        If _DirectionAlignment <> DirectionTextAlign.LeftToRight Then SwapHorizontalVerticalAlignment()

        Try
            If Me.mFillColor <> Color.Transparent Then
                Using fillBrush As New SolidBrush(mFillColor)
                    g.FillRectangle(fillBrush, ZeroRectangle.Left, ZeroRectangle.Top, ZeroRectangle.Width, ZeroRectangle.Height)
                End Using
            End If
            Using textBrush As New SolidBrush(Color)
                g.DrawString(ContentText, _Font, textBrush, ZeroRectangle)
            End Using
            If _Overline Then
                Using overlinePen As New System.Drawing.Pen(Color, CurrentLineWith)
                    g.DrawLine(overlinePen, ZeroRectangle.Left, ZeroRectangle.Top, ZeroRectangle.Left + ZeroRectangle.Width, ZeroRectangle.Top)
                End Using
            End If
            ' The inverse maps screen points back into the frame where _TextRectangle lies at the
            ' origin.
            _Matrix = g.Transform
            _Matrix.Invert()
        Catch
        End Try

        ' Restoring the state keeps this label's transforms from affecting shapes drawn
        ' afterwards.
        g.Restore(GraphicState)

    End Sub

    Public Overrides Sub DXF()
        ' The height is converted into the secondary unit and scaled by the current font size over
        ' the base size. For example, 10 over 8 multiplies it by 1.25.
        Dim Textheight As Double = MeasureConvert.Obj.ConvL(100.0, vp_Viewport.eLongMeasure.e_MM, Viewport.SecondaryLMeasure)
        Textheight *= Viewport.CurrentFontSize / Viewport.BaseFontSize
        Dim alignment As Byte
        ' The horizontal alignment becomes DXF code 0, 1 or 2 for Near, Center or Far.
        Select Case _HorizontalAlignment
            Case StringAlignment.Near : alignment = 0
            Case StringAlignment.Center : alignment = 1
            Case StringAlignment.Far : alignment = 2
        End Select
        Dim Angle As Double = Angle_DEG
        ' One full turn is added to a negative angle, so -30 is written as 330.
        If Angle < 0 Then Angle += 360

        With Viewport
            Dim TransPoint As vp_Point = Viewport.GetTransformPoint(_InsertPoint)
            Dim X As Double = TransPoint.X
            Dim Y As Double = TransPoint.Y
            Dim Z As Double = TransPoint.Z
            Select Case _VerticalAlignment
                ' Y is converted before the height offset is subtracted, because the height is
                ' already in output units. The Far alignment needs no offset.
                Case StringAlignment.Near : Y = Viewport.LConv(Y) - Textheight * DXFFormat.TextHeightFactor
                Case StringAlignment.Center : Y = Viewport.LConv(Y) - Textheight / 2 * DXFFormat.TextHeightFactor
                Case StringAlignment.Far : Y = Viewport.LConv(Y)
            End Select
            DXFFormat.Obj.DXF_Text(DXFLayer, _DXFColor, .LConv(X), Y, .LConv(Z), Textheight, alignment, Angle, DXFText)
        End With
    End Sub

    Public Overrides Sub Move(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        _InsertPoint.X += dx
        _InsertPoint.Y += dy
        _InsertPoint.Z += dz
        SetMinMax()
    End Sub

    ''' <summary>
    ''' The insert point rotates about DrivePoint, and the same angle in degrees is added to the
    ''' text rotation in radians, so 90 adds PI/2.
    ''' </summary>
    Public Overrides Sub Drive(ByVal DrivePoint As FentaVan.ViewGraphic.vp_Point, ByVal Angle As Double)
        Geo.DrivePoint_DEG(_InsertPoint, DrivePoint, Angle)
        _Angle += (Angle * PI / 180)
        SetMinMax()
    End Sub

    ''' <summary>
    ''' Only the insert point is reflected, and the text angle stays the same.
    ''' </summary>
    Public Overrides Sub Mirror(ByVal BasisPoint As FentaVan.ViewGraphic.vp_Point, ByVal Angle As Double)
        Geo.Mirror(_InsertPoint, BasisPoint, Angle)
        SetMinMax()
    End Sub

    Public Overrides Sub Reset()
        If Visible = True Then
            SetMinMax()
        End If
    End Sub

    ''' <summary>
    ''' The bounds form a zero-size rectangle at the insert point and do not include the text
    ''' extent.
    ''' </summary>
    Protected Overrides Sub SetBounds()
        mBounds.X = _InsertPoint.X
        mBounds.Y = _InsertPoint.Y
        mBounds.Width = 0
        mBounds.Height = 0
    End Sub

    Protected Overrides Sub SetMinMax()
        If Visible = True Then
            Viewport.MinMaxXY(_InsertPoint)
            SetBounds()
        End If
    End Sub

    Public Overrides Sub Scaling(ByVal x As Double, ByVal y As Double, ByVal z As Double)
        _InsertPoint.X *= x
        _InsertPoint.Y *= y
        _InsertPoint.Z *= z
        SetMinMax()
    End Sub

    Protected Overrides Sub MoveTo(ByVal x As Double, ByVal y As Double, ByVal z As Double)
        Move(x - _InsertPoint.X, y - _InsertPoint.Y, z - _InsertPoint.Z)
    End Sub

    ''' <summary>
    ''' With an insert point drawn at (100,50), no rotation, Near/Far alignment and a 40 by 12 box,
    ''' a mouse at (110,45) maps to (10,7), which lies inside the box.
    ''' </summary>
    Public Overrides Function IsMouseOver(ByRef e As System.Windows.Forms.MouseEventArgs) As Boolean
        If _Matrix Is Nothing Then
            Return False
        Else
            Dim InvPoint() As PointF = New PointF() {New PointF(e.Location.X, e.Location.Y)}
            _Matrix.TransformPoints(InvPoint)
            Return _TextRectangle.Contains(InvPoint(0))
        End If
    End Function
End Class
