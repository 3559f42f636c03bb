' Draws a linear dimension between two points: a dimension line with 45-degree ticks, two
' extension lines, optional arrowheads and a text showing the measured length, a caller-supplied
' text, or both. SetValue builds all points in a frame where the measured segment lies along the X
' axis. It then rotates them about the start point into place and loads them into six line parts,
' two arrow pairs and the text part. Each Draw recomputes the text position and angle from the
' current screen geometry, may turn long centred text, and records the viewport transformation
' that SetHightLighting reuses. Move and Drive delegate to the base and then refresh the bounding
' box.
Imports HDFrame.Math
Imports System.Math

<Serializable()> Public Class vp_Dimensional_Line
  Inherits vp_DimensionalObject

#Region "Member"
  ''' <summary>
  ''' Linie(0) is the hidden reference line between the two tick centres, 1 the dimension line with
  ''' overshoot, 2 and 3 the left and right extension lines, 4 and 5 the left and right 45-degree
  ''' ticks.
  ''' </summary>
  Private Linie(5) As vp_Line

  Private _LeftOpen As Boolean = False
  Private _RightOpen As Boolean = False
  Private _WithArrow As Boolean = False
  ''' <summary>
  ''' Arrowhead strokes; SetArrowVisible shows a side only when WithArrow is set and that side is
  ''' open.
  ''' </summary>
  Private _LeftArrow(1) As vp_Line
  Private _RightArrow(1) As vp_Line

  Private _AllowAutoTextRotation As Boolean = True
  Private _StartPoint As New vp_Point
  Private _EndPoint As New vp_Point

  ''' <summary>
  ''' Running sum of all Drive angles in degrees, added to the text angle when long text is turned
  ''' in Draw.
  ''' </summary>
  Private _DriveAngle As Double = 0
  ''' <summary>
  ''' Last on-screen angle of the dimension line; MaxValue forces the first SetTextPointAndAngle
  ''' call to compute the text placement.
  ''' </summary>
  Private _DimensionLineAngle As Double = Double.MaxValue
  ''' <summary>
  ''' Viewport transformation captured at the end of the last Draw, reused so that highlighting
  ''' redraws at the same place.
  ''' </summary>
  Private _HightLightingTransformation As System.Drawing.Drawing2D.Matrix = Nothing

  ''' <summary>
  ''' Optional rounding applied to the measured length before it is formatted for the text.
  ''' </summary>
  Public SpecialRoundingRule As Func(Of Double, Double)
#End Region

#Region "Properties"
  Public Property TextOverline() As Boolean
    Get
      Return mDLText.Overline
    End Get
    Set(ByVal Value As Boolean)
      mDLText.Overline = Value
    End Set
  End Property

  Public ReadOnly Property Text() As vp_Text
    Get
      Return mDLText
    End Get
  End Property

  Public Property AllowAutoTextRotation() As Boolean
    Get
      Return _AllowAutoTextRotation
    End Get
    Set(ByVal Value As Boolean)
      _AllowAutoTextRotation = Value
    End Set
  End Property

  ''' <summary>
  ''' Opening the left side hides the left extension line and tick; the arrows on that side then
  ''' follow WithArrow.
  ''' </summary>
  Public Property LeftOpen() As Boolean
    Get
      Return _LeftOpen
    End Get
    Set(ByVal Value As Boolean)
      If _LeftOpen <> Value Then
        _LeftOpen = Value
        Linie(2).Visible = Not (Value)
        Linie(4).Visible = Not (Value)
        SetArrowVisible()
      End If
    End Set
  End Property

  Public Property RightOpen() As Boolean
    Get
      Return _RightOpen
    End Get
    Set(ByVal Value As Boolean)
      If _RightOpen <> Value Then
        _RightOpen = Value
        Linie(3).Visible = Not (Value)
        Linie(5).Visible = Not (Value)
        SetArrowVisible()
      End If
    End Set
  End Property

  Public Property WithArrow() As Boolean
    Get
      Return _WithArrow
    End Get
    Set(ByVal Value As Boolean)
      If _WithArrow <> Value Then
        _WithArrow = Value
        SetArrowVisible()
      End If
    End Set
  End Property

  Public ReadOnly Property StartPoint() As vp_Point
    Get
      Return _StartPoint
    End Get
  End Property

  Public ReadOnly Property EndPoint() As vp_Point
    Get
      Return _EndPoint
    End Get
  End Property

#End Region

#Region "Constructor"
  Public Sub New(ByRef _Viewport As vp_Viewport)
    MyBase.New(_Viewport)

    For i = 0 To Linie.GetUpperBound(0)
      Linie(i) = New vp_Line
      Me.Add(Linie(i))
      Linie(i).LineColor = Color.Red
      Linie(i).DXFColor = 1
    Next

    For i = 0 To _LeftArrow.GetUpperBound(0)
      _LeftArrow(i) = New vp_Line
      Me.Add(_LeftArrow(i))
      _LeftArrow(i).LineColor = Color.Red
      _LeftArrow(i).DXFColor = 1

      _RightArrow(i) = New vp_Line
      Me.Add(_RightArrow(i))
      _RightArrow(i).LineColor = Color.Red
      _RightArrow(i).DXFColor = 1
    Next

    ' Both open flags start false, so the arrows begin hidden.
    SetArrowVisible()
  End Sub
#End Region

#Region "Methoden"
  Public Sub SetValue(ByVal AX As Double, ByVal AY As Double, ByVal EX As Double, ByVal EY As Double, ByVal Text As String)
    SetValue(AX, AY, EX, EY, Text, DL_TextAlign.eDLText_Center, DL_Typ.eDLTyp_Standard)
  End Sub

  Public Sub SetValue(ByVal AX As Double, ByVal AY As Double, ByVal EX As Double, ByVal EY As Double, ByVal Text As String, ByVal TextAlign As DL_TextAlign)
    SetValue(AX, AY, EX, EY, Text, TextAlign, DL_Typ.eDLTyp_Standard)
  End Sub

  ''' <summary>
  ''' Rebuilds geometry, text and visibility from scratch on every call. Points are built unrotated
  ''' and turned by Winkel near the end, so the order of the steps below matters.
  ''' </summary>
  Public Sub SetValue(ByVal AX As Double, ByVal AY As Double, ByVal EX As Double, ByVal EY As Double, ByVal Text As String, ByVal TextAlign As DL_TextAlign, ByVal Typ As DL_Typ)
    Dim DL As Double
    Dim Winkel As Double
    Dim h As Double
    Dim insertRight As Boolean = False

    Dim TP(15) As PointF

    Dim tmpText As vp_Viewport.eTextPortrayal
    Dim strText As String

    _StartPoint.X = AX
    _StartPoint.Y = AY

    _EndPoint.X = EX
    _EndPoint.Y = EY

    mText_Text = Text
    mDL_Typ = Typ
    mDL_TextAlign = TextAlign

    ' Winkel is the segment direction in radians, normalised to 0..2π; it drives the rotation, the
    ' text side and the arrow angle.
    Winkel = Math.Atan2(EY - AY, EX - AX)
    If Winkel < 0 Then Winkel += 2 * PI

    TextWinkel = Math.Atan2(EY - AY, EX - AX)
    If TextWinkel < 0 Then TextWinkel += 2 * PI
    ' h widens the 270-degree limit slightly so that a direction of exactly 1.5π still counts as
    ' reversed despite rounding.
    h = 1.000001

    insertRight = False
    ' Directions between 90 and about 270 degrees would draw the text upside down, so the text
    ' angle is turned by π and insertRight records that the reading order is reversed. A segment
    ' from (0,0) to (-1000,0) gives Winkel π and TextWinkel 0.
    If TextWinkel > (PI / 2) And TextWinkel <= 1.5 * h * PI Then
      TextWinkel -= PI
      insertRight = True
    End If

    ' Length of the measured segment; later points place the far end at AX + DL on the unrotated X
    ' axis.
    DL = Pow((EX - AX) ^ 2 + (EY - AY) ^ 2, 0.5) 'Distanz

    If SpecialRoundingRule IsNot Nothing Then
      mText_Zahl = Viewport.Format(SpecialRoundingRule(DL))
    Else
      mText_Zahl = Viewport.Format(DL)
    End If

    'vertikale hilfslinien
    TP(1).X = AX 'Punkte Bemaßung
    ' Example with ML_Fakt 1000 in millimetres and a segment from (0,0) to (1000,0): before
    ' rotation TP1 is (0,-300), TP3 (0,-150), TP5 (0,-363.75), TP7 (-63.75,-300) and TP8
    ' (1063.75,-300).
    TP(1).Y = AY - ML_Abst - ML_lo   'Oberer Punkt vertikale Hilfslinien (oben)(punkte 1 version)
    TP(2).X = AX + DL                '(belibiger(gleicher) X-punkt)
    TP(2).Y = TP(1).Y
    TP(3).X = AX                     'Oberer Punkt vertikale Hilfslinien (unten)
    TP(3).Y = AY - ML_Abst           '(vom hauptpunkt)
    TP(4).X = TP(2).X
    TP(4).Y = TP(3).Y

    TP(5).X = CSng(AX) 'Punkte Bemaßung
    TP(5).Y = TP(1).Y - ML_lu   'Länge vom Anfang (in convex)
    TP(6).X = TP(2).X
    TP(6).Y = TP(5).Y

    TP(7).X = CSng(AX - ML_lu)
    TP(7).Y = TP(1).Y
    TP(8).X = TP(2).X + ML_lu
    TP(8).Y = TP(1).Y  'Ok

    'Mittlere 45-Grad-Linie 
    TP(9).X = CSng(AX + Pow((ML_ls / 2) ^ 2 / 2, 0.5))
    ' Each tick end lies ls/(2√2) from the tick centre on both axes, so the tick is ls long at 45
    ' degrees; with ls 75 the offset is about 26.52.
    TP(9).Y = TP(1).Y + CSng(Pow((ML_ls / 2) ^ 2 / 2, 0.5))
    TP(10).X = TP(2).X + CSng(Pow((ML_ls / 2) ^ 2 / 2, 0.5))
    TP(10).Y = TP(9).Y
    TP(11).X = CSng(AX - Pow((ML_ls / 2) ^ 2 / 2, 0.5))
    TP(11).Y = TP(1).Y - CSng(Pow((ML_ls / 2) ^ 2 / 2, 0.5))
    TP(12).X = TP(2).X - CSng(Pow((ML_ls / 2) ^ 2 / 2, 0.5))
    TP(12).Y = TP(11).Y


    ' For a left-open dimension, TP3 and TP5 land on the unshifted TP9 and TP11, so the left
    ' extension line is moved onto the left tick's end points; the other types keep the standard
    ' layout.
    Select Case mDL_Typ
      Case DL_Typ.eDLTyp_LeftOpen 'geöffnet
        TP(9).X -= 0.05 'Links (X).
        TP(11).X -= 0.05

        TP(3).X = TP(9).X + 0.05   'Oben
        TP(3).Y = TP(9).Y

        TP(5).X = TP(11).X + 0.05   'Länge unten
        TP(5).Y = TP(11).Y
      Case DL_Typ.eDLTyp_RightOpen 'geöffnet

      Case Else
    End Select

    ' TP13 is the unrotated text point: the midpoint for centred text, otherwise the left or right
    ' tick. For the side alignments, reversed reading order swaps Near and Far.
    TP(13).X = CSng(TP(1).X + DL / 2)
    Select Case mDL_TextAlign
      Case DL_TextAlign.eDLText_Left
        If insertRight Then
          mDLText.HorizontalAlignment = System.Drawing.StringAlignment.Near
        Else
          mDLText.HorizontalAlignment = System.Drawing.StringAlignment.Far
        End If
        TP(13).X = TP(1).X
      Case DL_TextAlign.eDLText_Center
        mDLText.HorizontalAlignment = System.Drawing.StringAlignment.Center
      Case DL_TextAlign.eDLText_Right
        If insertRight Then
          mDLText.HorizontalAlignment = System.Drawing.StringAlignment.Far
        Else
          mDLText.HorizontalAlignment = System.Drawing.StringAlignment.Near
        End If
        TP(13).X = TP(2).X
    End Select

    ' The text is offset by ML_AbMt to the side that stays above the line after rotation; for
    ' reversed directions the sign flips.
    If Winkel > (PI / 2) And Winkel <= 1.5 * h * PI Then
      TP(13).Y = TP(1).Y - ML_AbMt 'Über
    Else
      TP(13).Y = TP(1).Y + ML_AbMt 'Bleiben
    End If

    ' TP14 and TP15 lie at the two tick centres on the dimension line level and form the ends of
    ' the reference line Linie(0).
    TP(14).X = TP(3).X 'Convex
    TP(14).Y = TP(7).Y

    TP(15).X = TP(4).X 'Oben(Entf.)
    TP(15).Y = TP(8).Y

    ' Standard rotation of each point about (AX, AY) by Winkel; h holds the old X because X is
    ' overwritten before Y is computed.
    For i As Byte = 1 To 15
      'TP() drehen um (AX!!!, AY).  
      '(AX nur für Bemaßungen mit Öffnung(links=linkes Linie für eine beidseitige Bemaßung))
      h = TP(i).X

      TP(i).X = CSng(AX + ((TP(i).X - AX) * Cos(Winkel)) - ((TP(i).Y - AY) * Sin(Winkel)))
      TP(i).Y = CSng(AY + ((h - AX) * Sin(Winkel)) + ((TP(i).Y - AY) * Cos(Winkel)))
    Next

    mDL_TextAlign = TextAlign

    TextPunkt.X = TP(13).X
    TextPunkt.Y = TP(13).Y

    tmpText = Viewport.TextPortrayal

    ' A per-object portrayal overrides the viewport's setting; when the final value matches none
    ' of the cases, the text stays empty.
    If TextPortrayal <> vp_DimensionalObject.eTextPortrayal.ViewPort Then
      tmpText = CType(TextPortrayal, vp_Viewport.eTextPortrayal)
    End If

    strText = String.Empty
    Select Case tmpText
      Case vp_Viewport.eTextPortrayal.Number
        strText = mText_Zahl
      Case vp_Viewport.eTextPortrayal.Text
        strText = mText_Text
      Case vp_Viewport.eTextPortrayal.TextAndNumber
        strText = mText_Text & mText_Zahl
    End Select

    mDLText.SetValue(TextPunkt.X, TextPunkt.Y, strText, Viewport.Font)
    mDLText.Angle = TextWinkel

    Linie(0).SetValue(TP(14).X, TP(14).Y, TP(15).X, TP(15).Y)
    ' The reference line is kept for the text geometry in Draw and for the bounds, but is never
    ' shown.
    Linie(0).Visible = False
    Linie(1).SetValue(TP(7).X, TP(7).Y, TP(8).X, TP(8).Y)

    Linie(2).SetValue(TP(3).X, TP(3).Y, TP(5).X, TP(5).Y)
    Linie(3).SetValue(TP(4).X, TP(4).Y, TP(6).X, TP(6).Y)
    Linie(4).SetValue(TP(9).X, TP(9).Y, TP(11).X, TP(11).Y)

    Linie(5).SetValue(TP(10).X, TP(10).Y, TP(12).X, TP(12).Y)

    'arrow
    _LeftArrow(0).SetValue(TP(7).X, TP(7).Y, CSng(TP(7).X + ML_lu), CSng(TP(7).Y + ML_lu / 2))
    _LeftArrow(1).SetValue(TP(7).X, TP(7).Y, CSng(TP(7).X + ML_lu), CSng(TP(7).Y - ML_lu / 2))
    ' Both arrow pairs were built along the world X axis from the tips TP7 and TP8. DL is reused
    ' to hold Winkel in degrees, and each pair is rotated about its own tip, since Linie(1) starts
    ' at TP7.
    DL = Winkel * 180 / PI
    _LeftArrow(0).Drive(Linie(1).StartPoint, DL)
    _LeftArrow(1).Drive(Linie(1).StartPoint, DL)

    _RightArrow(0).SetValue(TP(8).X, TP(8).Y, CSng(TP(8).X - ML_lu), CSng(TP(8).Y + ML_lu / 2))
    _RightArrow(1).SetValue(TP(8).X, TP(8).Y, CSng(TP(8).X - ML_lu), CSng(TP(8).Y - ML_lu / 2))
    _RightArrow(0).Drive(_RightArrow(0).StartPoint, DL)
    _RightArrow(1).Drive(_RightArrow(1).StartPoint, DL)


    ' Equal extension-line bases mean a zero-length segment, in which case the whole dimension is
    ' hidden.
    If TP(3).X = TP(4).X And TP(3).Y = TP(4).Y Then
      Me.Visible = False
    Else
      Me.Visible = True
    End If

    SetBounds()
  End Sub

  ''' <summary>
  ''' Transforms the extension line Linie(2) to drawing coordinates with Y negated; the normal of
  ''' its direction gives the on-screen angle of the dimension line in degrees. When that angle has
  ''' moved by less than 0.0001, nothing is recomputed. Otherwise the text angle, side offset and
  ''' alignment are rebuilt from the world points of Linie(0).
  ''' </summary>
  Private Sub SetTextPointAndAngle(ByRef objG As System.Drawing.Graphics, ByVal startPoint As vp_Point, ByVal endPoint As vp_Point)

    Viewport.TransformPoint(Linie(2).StartPoint)
    Viewport.TransformPoint(Linie(2).EndPoint)
    Dim vS As New Vector2D(Linie(2).StartPoint.XDraw, -Linie(2).StartPoint.YDraw)
    Dim vE As New Vector2D(Linie(2).EndPoint.XDraw, -Linie(2).EndPoint.YDraw)
    Dim v As Vector2D = vE - vS
    v = v.Normal

    If Abs(v.Angle - _DimensionLineAngle) < 0.0001 Then
      '-> nichts tun
    Else
      _DimensionLineAngle = v.Angle

      'Winkel holen
      Dim r As Double = v.Angle * Math.PI / 180.0#

      Dim vStartPoint As New Vector2D(startPoint.X, startPoint.Y)
      Dim vEndPoint As New Vector2D(endPoint.X, endPoint.Y)

      v = vEndPoint - vStartPoint

      'wenn Text ansonsten eingegeben ist -> überschreiben mit berechnetem Winkel
      TextWinkel = r
      Dim h = 1.000001
      Dim insertRight As Boolean = False
      If TextWinkel > (PI / 2) And TextWinkel <= 1.5 * h * PI Then
        TextWinkel -= PI
        insertRight = True
      End If

      'Vektor, der senkrecht aufsteht, berechnen
      Dim vDist As Vector2D = v.Normal
      ' Perpendicular offset of length ML_AbMt, reversed for the same direction range that flips
      ' the text.
      vDist *= ML_AbMt
      If r > (PI / 2) And r <= 1.5 * h * PI Then
        vDist *= -1
      End If


      Dim vText As Vector2D = Nothing

      ' Text-Alignment besagt ja wo der Text stehen wird
      Select Case mDL_TextAlign
        ' For left and right alignment, the side on which the right extension line's end lies
        ' decides whether the text is anchored Near or Far. That side is judged relative to the
        ' screen line taken in reading order.
        Case DL_TextAlign.eDLText_Left
          Viewport.TransformPoint(Linie(3).EndPoint)
          Dim vB As New Vector2D(Linie(3).EndPoint.XDraw, -Linie(3).EndPoint.YDraw)
          If insertRight And VectorGeo.IsPointOnRightSide(vE, vS, vB) OrElse Not insertRight And VectorGeo.IsPointOnRightSide(vS, vE, vB) Then
            mDLText.HorizontalAlignment = System.Drawing.StringAlignment.Far
          Else
            mDLText.HorizontalAlignment = System.Drawing.StringAlignment.Near
          End If


          vText = vStartPoint + vDist
        Case DL_TextAlign.eDLText_Center
          mDLText.HorizontalAlignment = System.Drawing.StringAlignment.Center
          vText = vStartPoint + v / 2 + vDist
        Case DL_TextAlign.eDLText_Right
          Viewport.TransformPoint(Linie(3).EndPoint)
          Dim vB As New Vector2D(Linie(3).EndPoint.XDraw, -Linie(3).EndPoint.YDraw)
          If insertRight And VectorGeo.IsPointOnRightSide(vE, vS, vB) _
          OrElse Not insertRight And VectorGeo.IsPointOnRightSide(vS, vE, vB) Then
            mDLText.HorizontalAlignment = System.Drawing.StringAlignment.Near
          Else
            mDLText.HorizontalAlignment = System.Drawing.StringAlignment.Far
          End If

          vText = vEndPoint + vDist
      End Select

      TextPunkt.X = CSng(vText.X)
      TextPunkt.Y = CSng(vText.Y)

      'momentan erst einmal draufhauen! Normal sollte man sich prüfen ob sich was geändert hat
      mDLText.InsertPoint.X = TextPunkt.X
      mDLText.InsertPoint.Y = TextPunkt.Y
      mDLText.Angle = TextWinkel
    End If
  End Sub

  ''' <summary>
  ''' Linie(0) is transformed first because SetTextPointAndAngle and the width test below read its
  ''' drawing coordinates.
  ''' </summary>
  Public Overrides Sub Draw(ByRef objG As System.Drawing.Graphics)
    Viewport.TransformPoint(Linie(0).StartPoint)
    Viewport.TransformPoint(Linie(0).EndPoint)
    SetTextPointAndAngle(objG, Linie(0).StartPoint, Linie(0).EndPoint)
    Dim mSize As SizeF = mDLText.MeasureString(objG)

    Dim restoreAngle As Boolean = False

    ' Centred text that is wider than tall and more than 1.05 times the on-screen length of the
    ' reference line is drawn bottom to top. With a 100-pixel line, a 120 by 12 text qualifies,
    ' since 120 exceeds 105.
    If mDL_TextAlign = DL_TextAlign.eDLText_Center AndAlso _AllowAutoTextRotation And mSize.Width > mSize.Height And mSize.Width > 1.05 * Math.Sqrt(Math.Pow(Linie(0).StartPoint.XDraw - Linie(0).EndPoint.XDraw, 2) + Math.Pow(Linie(0).StartPoint.YDraw - Linie(0).EndPoint.YDraw, 2)) Then
      ' When the text angle lies between 90 and 180 degrees, it is turned back by π and the
      ' accumulated drive angle is added for this draw only; restoreAngle puts TextWinkel back
      ' afterwards.
      If TextWinkel + (PI / 2) >= PI And TextWinkel + (PI / 2) <= 1.5 * PI Then
        mDLText.Angle = (_DriveAngle) * Math.PI / 180.0# + TextWinkel - PI
        restoreAngle = True
      End If

      mDLText.DirectionAlignment = vp_Text.DirectionTextAlign.BottomToTop
    Else
      mDLText.DirectionAlignment = vp_Text.DirectionTextAlign.LeftToRight
    End If

    MyBase.Draw(objG)

    If restoreAngle Then
      mDLText.Angle = TextWinkel
    End If


    ' Stored after drawing so that SetHightLighting can repeat this exact placement.
    _HightLightingTransformation = Viewport.Transformation
  End Sub

  Private Sub SetArrowVisible()
    For i = 0 To _LeftArrow.GetUpperBound(0)
      _LeftArrow(i).Visible = _WithArrow And _LeftOpen
      _RightArrow(i).Visible = _WithArrow And _RightOpen
    Next
  End Sub

  Public Overrides Sub Move(ByVal dx As Double, ByVal dy As Double)
    MyBase.Move(dx, dy)
    SetBounds()
  End Sub

  Public Overrides Sub Move(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
    MyBase.Move(dx, dy, dz)
    SetBounds()
  End Sub

  ''' <summary>
  ''' Angle is in degrees, as Draw converts the accumulated value with π/180.
  ''' </summary>
  Public Overrides Sub Drive(ByVal DrivePoint As vp_Point, ByVal Angle As Double)
    MyBase.Drive(DrivePoint, Angle)
    _DriveAngle += Angle
    SetBounds()
  End Sub

  ''' <summary>
  ''' Moves the start of Linie(2) away from its fixed end by dl along the line. With ML_lo 150 the
  ''' line is 213.75 long, and dl 150 brings its start to the level of the measured point.
  ''' </summary>
  Public Sub ExtendLeftHelpLine(ByVal dl As Double)
    Dim v1 As New Vector2D(Linie(2).StartPoint.X, Linie(2).StartPoint.Y)
    Dim v2 As New Vector2D(Linie(2).EndPoint.X, Linie(2).EndPoint.Y)
    Dim v As Vector2D = v1 - v2
    Dim l As Double = v.Length
    v.Normalize()
    v *= (l + dl)
    Linie(2).StartPoint.X = Linie(2).EndPoint.X + v.X
    Linie(2).StartPoint.Y = Linie(2).EndPoint.Y + v.Y
  End Sub

  ''' <summary>
  ''' Same as ExtendLeftHelpLine, for the right extension line Linie(3).
  ''' </summary>
  Public Sub ExtendRightHelpLine(ByVal dl As Double)
    Dim v1 As New Vector2D(Linie(3).StartPoint.X, Linie(3).StartPoint.Y)
    Dim v2 As New Vector2D(Linie(3).EndPoint.X, Linie(3).EndPoint.Y)
    Dim v As Vector2D = v1 - v2
    Dim l As Double = v.Length
    v.Normalize()
    v *= (l + dl)
    Linie(3).StartPoint.X = Linie(3).EndPoint.X + v.X
    Linie(3).StartPoint.Y = Linie(3).EndPoint.Y + v.Y
  End Sub

  ''' <summary>
  ''' World-coordinate box spanning the start and end points of all six Linie lines, whether visible
  ''' or not; arrows and text are not part of it.
  ''' </summary>
  Protected Overrides Sub SetBounds()

    mBounds.X = CSng(Linie(0).StartPoint.X)
    mBounds.Y = CSng(Linie(0).StartPoint.Y)
    Dim maxX As Double = mBounds.X
    Dim maxY As Double = mBounds.Y

    For i = 0 To Linie.GetUpperBound(0)
      mBounds.X = CSng(Math.Min(Linie(i).StartPoint.X, mBounds.X))
      mBounds.Y = CSng(Math.Min(Linie(i).StartPoint.Y, mBounds.Y))

      mBounds.X = CSng(Math.Min(Linie(i).EndPoint.X, mBounds.X))
      mBounds.Y = CSng(Math.Min(Linie(i).EndPoint.Y, mBounds.Y))

      maxX = Math.Max(Linie(i).StartPoint.X, maxX)
      maxY = Math.Max(Linie(i).StartPoint.Y, maxY)

      maxX = Math.Max(Linie(i).EndPoint.X, maxX)
      maxY = Math.Max(Linie(i).EndPoint.Y, maxY)
    Next

    mBounds.Width = CSng(maxX - mBounds.X)
    mBounds.Height = CSng(maxY - mBounds.Y)
  End Sub
#End Region

#Region "vp_PartPicture-Member implementing"
  ''' <summary>
  ''' Only the text is hit-tested, so the mouse has to be over the dimension text.
  ''' </summary>
  Public Overrides Function MouseOver(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean
    If Not Visible Then Return False
    Return mDLText.IsMouseOver(e)
  End Function

  ''' <summary>
  ''' Before the first Draw no transformation is stored, so the current one is used. Otherwise the
  ''' stored one is swapped in and the caller's is restored afterwards.
  ''' </summary>
  Public Overrides Sub SetHightLighting(ByVal g As System.Drawing.Graphics, ByVal hightLighting As Boolean)
    If hightLighting Then
      mDLText.Color = Color.Blue
      mDLText.Font = New Font(mDLText.Font, FontStyle.Underline)
    Else
      mDLText.Color = Color.Black
      mDLText.Font = New Font(mDLText.Font, FontStyle.Regular)
    End If

    If _HightLightingTransformation Is Nothing Then
      Draw(g)
      Exit Sub
    End If

    Dim tmpTransform = Viewport.Transformation
    Viewport.Transformation = _HightLightingTransformation
    Draw(g)
    Viewport.Transformation = tmpTransform
  End Sub

#End Region

#Region "Eigenschaften (neu)"
  ''' <summary>
  ''' Applies to the six Linie lines only; the arrowheads keep their own colour. The getter reports
  ''' the first line's value, or the default of a new vp_Line.
  ''' </summary>
  Public Overloads Property LineColor() As Color
    Get
      If Me.Linie IsNot Nothing AndAlso Me.Linie.Length > 0 Then
        Return Me.Linie(0).LineColor
      End If
      Return (New vp_Line).LineColor
    End Get
    Set(ByVal value As Color)
      If Me.Linie IsNot Nothing Then
        For Each l In Me.Linie
          l.LineColor = value
        Next
      End If
    End Set
  End Property

  ''' <summary>
  ''' Same pattern as LineColor, applied to the line width of the six Linie lines.
  ''' </summary>
  Public Overloads Property LineWidth() As cLineWith
    Get
      If Me.Linie IsNot Nothing AndAlso Me.Linie.Length > 0 Then
        Return Me.Linie(0).LineWidth
      End If
      Return (New vp_Line).LineWidth
    End Get
    Set(ByVal value As cLineWith)
      If Me.Linie IsNot Nothing Then
        For Each l In Me.Linie
          l.LineWidth = value
        Next
      End If
    End Set
  End Property

  ''' <summary>
  ''' Same pattern as LineColor, applied to the dash style of the six Linie lines.
  ''' </summary>
  Public Overloads Property LineStyle() As Drawing2D.DashStyle
    Get
      If Me.Linie IsNot Nothing AndAlso Me.Linie.Length > 0 Then
        Return Me.Linie(0).LineStyle
      End If
      Return (New vp_Line).LineStyle
    End Get
    Set(ByVal value As Drawing2D.DashStyle)
      If Me.Linie IsNot Nothing Then
        For Each l In Me.Linie
          l.LineStyle = value
        Next
      End If
    End Set
  End Property
#End Region

End Class
