' Provides the common base for dimension annotations drawn in a vp_Viewport: a set of size
' parameters, a text child part and the editing hooks that dimension subclasses share. The
' constructor first derives the sizes from ML_Fakt and the viewport's primary length unit. It then
' creates the text part and adds it to the picture, so subclasses can position it in their own
' geometry code. The editing flags register the object with the viewport's click and mouse-over
' handlers, while hit testing and highlight drawing are left to subclasses.
Imports HDFrame.Windows

<Serializable()> Public MustInherit Class vp_DimensionalObject
  Inherits vp_PartPicture
  Implements IEditable


#Region "Members"
  Protected ML_lo As Single 'vertikale Hilfslinie über Bemaßungslinie
  Protected ML_lu As Single 'vertikale Hilfslinie unter Bemaßungslinie
  Protected ML_Abst As Single 'Abstand der vertikalen Hilfslinie von Hauptpunkt (Pfeilspitze)
  Protected ML_u As Single 'Raster beim schraffieren
  Protected ML_ls As Single 'Strichstärke der 45-Grad-Linie
  Protected ML_AbMt As Single 'Abstand der Maßtext (Distanz von Bemaßungslinie)
  ''' <summary>
  ''' Base scale for every ML_ size; SetMLDimension multiplies it in place by the unit factor before
  ''' deriving the other values.
  ''' </summary>
  Protected ML_Fakt As Single = 1
  Protected TP(1) As PointF 'Punkte für Pfeilspitze
  ''' <summary>
  ''' Angle of the dimension text in radians, as assigned to the text part's Angle.
  ''' </summary>
  Protected TextWinkel As Double
  Protected mText_Text As String = String.Empty 'Text (Bemaßung)
  Protected mText_Zahl As String = String.Empty 'Zahl (Bemaßung)
  Protected TextPunkt As New PointF
  Protected mDLText As vp_Text

  Protected mDL_TextAlign As DL_TextAlign = DL_TextAlign.eDLText_Center
  Protected mDL_Typ As DL_Typ = DL_Typ.eDLTyp_Standard

  Protected mID As String = String.Empty

  Protected mEnabled As Boolean = True
  Protected mMultiplier As Integer = 0

  Public ToolTipText As String = String.Empty

  ''' <summary>
  ''' ViewPort means the viewport's own portrayal setting decides what text is shown; any other
  ''' value overrides it for this object only.
  ''' </summary>
  Protected mTextPortrayal As eTextPortrayal = eTextPortrayal.ViewPort
#End Region

#Region "Enumeration"
  Public Enum DL_Typ
    eDLTyp_Standard = 0
    eDLTyp_LeftOpen = 1
    eDLTyp_RightOpen = 2
  End Enum

  Public Enum DL_TextAlign
    eDLText_Left = 2
    eDLText_Center = 6
    eDLText_Right = 0
  End Enum

  ''' <summary>
  ''' Text, Number and TextAndNumber are converted by value into vp_Viewport.eTextPortrayal, so
  ''' their numbers must stay equal to the matching members of that enum.
  ''' </summary>
  Public Enum eTextPortrayal
    ViewPort = 0
    Text = 1
    Number = 2
    TextAndNumber = 3
  End Enum
#End Region

#Region "Properties"
  ''' <summary>
  ''' Setting the factor reruns SetMLDimension, which scales the stored value again by the unit, so
  ''' setting 1 in millimetres reads back as 1000.
  ''' </summary>
  Public Property MLFakt() As Single
    Get
      Return ML_Fakt
    End Get
    Set(ByVal value As Single)
      ML_Fakt = value
      SetMLDimension()
    End Set
  End Property

  ''' <summary>
  ''' Sum ML_lo + ML_lu, which in the line subclass is the length of each extension line; with ML_lo
  ''' 150 it is 213.75.
  ''' </summary>
  Public ReadOnly Property Height() As Single
    Get
      Return (ML_lo + ML_lu)
    End Get
  End Property

  Public Property Multiplier() As Integer
    Get
      Return mMultiplier
    End Get
    Set(ByVal value As Integer)
      mMultiplier = value
    End Set
  End Property

  Public Property TextPortrayal() As eTextPortrayal
    Get
      Return mTextPortrayal
    End Get
    Set(ByVal value As eTextPortrayal)
      mTextPortrayal = value
    End Set
  End Property
#End Region

#Region "Constructor"
  ''' <summary>
  ''' Sizes are computed before the text part is created, and the text is added as a child part of
  ''' this picture so subclasses only need to position it.
  ''' </summary>
  Public Sub New(ByRef _Viewport As vp_Viewport)
    MyBase.New(_Viewport)
    SetMLDimension()

    mDLText = New vp_Text
    Me.Add(mDLText)
    mDLText.DXFColor = 7
  End Sub

#End Region

#Region "Methoden"
  ''' <summary>
  ''' Worked example in millimetres with ML_Fakt 1: the factor becomes 1000, giving ML_lo 150, ML_lu
  ''' 63.75, ML_Abst 150, ML_u 37.5, ML_ls 75 and ML_AbMt 10. Metres, or a unit outside the three
  ''' cases, leave the factor unchanged.
  ''' </summary>
  Protected Sub SetMLDimension()
    Select Case Viewport.PrimeLMeasure
      Case vp_Viewport.eLongMeasure.e_MM : ML_Fakt *= 1000
      Case vp_Viewport.eLongMeasure.e_CM : ML_Fakt *= 100
      Case vp_Viewport.eLongMeasure.e_M : ML_Fakt *= 1
    End Select
    ML_lo = 0.15 * ML_Fakt
    ML_lu = 0.425 * ML_lo
    ML_Abst = ML_lo
    ML_u = ML_lo / 4
    ML_ls = ML_lo / 2
    ML_AbMt = 0.01 * ML_Fakt      'Abstand vom Mass über Bemaßungslinie
  End Sub
#End Region

#Region "IEditable-Member implementing"
  ''' <summary>
  ''' Edit permission is the click registration itself, so enabling editing adds the object to the
  ''' viewport's click handler.
  ''' </summary>
  Private Property allowEdit() As Boolean Implements HDFrame.Windows.IEditable.allowEdit
    Get
      Return allowMouseClick
    End Get
    Set(ByVal Value As Boolean)
      allowMouseClick = Value
    End Set
  End Property

  Private _allowMouseClick As Boolean = False
  Private Property allowMouseClick() As Boolean Implements HDFrame.Windows.IEditable.allowMouseClick
    Get
      Return _allowMouseClick
    End Get
    Set(ByVal Value As Boolean)
      ' Only a real change touches the handler, so repeated sets never add the object twice or
      ' remove it when it is not registered.
      If _allowMouseClick <> Value Then
        _allowMouseClick = Value

        Dim handler As IMouseClickHandler = Me.Viewport
        If _allowMouseClick Then
          handler.Add(Me)
        Else
          handler.Remove(Me)
        End If
      End If
    End Set
  End Property

  Private _allowHightlighting As Boolean = True
  Private Property allowHightlighting() As Boolean Implements HDFrame.Windows.IEditable.allowHightlighting
    Get
      Return _allowHightlighting
    End Get
    Set(ByVal Value As Boolean)
      _allowHightlighting = Value
    End Set
  End Property

  Private _allowMouseOver As Boolean = False
  Private Property allowMouseOver() As Boolean Implements HDFrame.Windows.IEditable.allowMouseOver
    Get
      Return _allowMouseOver
    End Get
    Set(ByVal Value As Boolean)
      ' Same change guard as allowMouseClick, here for the viewport's mouse-over handler list.
      If _allowMouseOver <> Value Then
        _allowMouseOver = Value

        Dim handler As IMouseOverHandler = Me.Viewport
        If _allowMouseOver Then
          handler.Add(Me)
        Else
          handler.Remove(Me)
        End If
      End If
    End Set
  End Property

  Private _ID As String
  Private Property ID() As String Implements HDFrame.Windows.IEditable.ID
    Get
      Return _ID
    End Get
    Set(ByVal Value As String)
      _ID = Value
    End Set
  End Property

  ''' <summary>
  ''' Shadows the base Tag so that IEditable reads and writes the same stored value as
  ''' vp_PartPicture.
  ''' </summary>
  Public Shadows Property Tag() As Object Implements HDFrame.Windows.IEditable.Tag
    Get
      Return MyBase.Tag
    End Get
    Set(ByVal Value As Object)
      MyBase.Tag = Value
    End Set
  End Property

  ''' <summary>
  ''' Subclasses supply hit testing and highlight drawing for the editing framework.
  ''' </summary>
  Public MustOverride Function MouseOver(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean Implements HDFrame.Windows.IEditable.MouseOver
  Public MustOverride Sub SetHightLighting(ByVal g As System.Drawing.Graphics, ByVal hightLighting As Boolean) Implements HDFrame.Windows.IEditable.SetHightLighting
#End Region

End Class
