' Maps world coordinates onto the pixels of a PictureBox and drives zooming, panning, print layout
' and mouse interaction for the objects drawn there. SetScale turns the current view's world
' range, its margins, the control size and the zoom into a pixels-per-unit factor (m_GlobalScale)
' and the pixel position of the world origin (m_P_help). TransformPoint, X_phys, Y_phys and
' GetWorldCoordinates all read those two values, so every change of base, size, zoom or view has
' to be followed by SetScale before points are mapped again. The Paint handler and the zoom rubber
' band both copy the UnderCover bitmap onto the control. Mouse events on the control run
' zoom-window selection, middle-button panning, hover highlighting, click or edit events and
' dragging. StartDoc and EndDoc bracket printing: StartDoc saves the screen geometry into one set
' of fields and EndDoc restores it.
Imports Print_PHYSICAL = HDFrame.Print_PHYSICAL
<Serializable()> _
<System.ComponentModel.TypeConverterAttribute(GetType(System.ComponentModel.ExpandableObjectConverter))> _
Public Class vp_Viewport
    Implements IMouseOverHandler
    Implements IMouseClickHandler
    Implements IDragHandler


    Private Const MinZoom As Single = 0.01
    ''' <summary>
    ''' ZoomFenster caps the accumulated m_ZoomValue at MaxZoom by shrinking the step factor, so a
    ''' step that would overshoot lands exactly on 500.
    ''' </summary>
    Private Const MaxZoom As Single = 500

    Public Enum eLongMeasure
        e_MM
        e_CM
        e_M
        e_Scale
    End Enum

    Public Enum eTextPortrayal
        Text = 1
        Number = 2
        TextAndNumber = 3
    End Enum

    Public Enum eRepresentation
        e_2D = 1
        e_3D = 2
    End Enum

    ''' <summary>
    ''' ZoomWindow is set through the ZoomWindow property. While it is active, the next press starts
    ''' a rubber band instead of hit-testing objects.
    ''' </summary>
    Private Enum eStatus
        Null = 0
        ZoomWindow = 1
    End Enum
    Public Enum eForceMeasure
        e_N = 1
        e_kN = 2
        e_MN = 3
    End Enum


    '-----------------------------------------------------------------------
    '***** Variables
    '-----------------------------------------------------------------------

    'for diazo drawings
    Private fColor As Single() = {0.3, 0.59, 0.11}

    ''' <summary>
    ''' These rectangle of this pic control is used for drawing  
    ''' </summary>
    ''' <remarks>
    ''' While negative rectangles are theoretical correct but rather cause trouble
    ''' the points need to be normalized.
    ''' </remarks>
    Private WithEvents m_Cover As System.Windows.Forms.PictureBox

    'Bitmap zum speichern des Bildschirms unter der Maus

    Private m_UnderCover As Bitmap

    'Status der Viewkontrolle Null, ZoomFile, ZoomFenster
    Private m_ZoomRectangle As Boolean
    ''' <summary>
    ''' Pixel position of the last button press. During middle-button panning it is moved along with
    ''' each move event, so there it holds the previous mouse position rather than the press point.
    ''' </summary>
    Private m_MouseStart As Point = New Point()
    Private m_Status As eStatus
    ''' <summary>
    ''' Pixel coordinates at which world point (0,0) is drawn. SetScale derives it, and every
    ''' world/pixel conversion in this class adds or subtracts it.
    ''' </summary>
    Protected m_P_help As PointF = New PointF()
    ''' <summary>
    ''' Pixels per world unit, already multiplied by m_ZoomValue. The inverse conversions divide by
    ''' it, so they depend on SetScale having run with a non-degenerate view.
    ''' </summary>
    Protected m_GlobalScale As Double               ' Skalierung im Zeichenfeld (vergrößern / verkleinern)
    ''' <summary>
    ''' 1 means the view range fits the control inside its margins. The Resize handler treats a
    ''' value within 0.0001 of 1 as the initial state.
    ''' </summary>
    Private m_ZoomValue As Double
    ''' <summary>
    ''' Pixel offset of the drawing. m_FirstBase is written only by Size, and ZoomAll, Reset and
    ''' Clear jump back to it.
    ''' </summary>
    Private m_Base As PointF = New PointF()
    Dim m_FirstBase As PointF = New PointF()
    Private m_Width As Double
    Private m_Height As Double

    ' Viewport in World coordinates
    Private m_Margin As New MyPointF()
    ''' <summary>
    ''' Bounding box grown by MinMaxXY. The first view built by ClearViews holds these same MyPointF
    ''' objects (it must be a reference type, because SetMargin assigns through a property), so the
    ''' collected bounds feed SetScale while that view is current.
    ''' </summary>
    Private m_Min As New MyPointF()
    Private m_Max As New MyPointF()

    ''' <summary>
    ''' mM0_graf is the pixel at which the world centre of the current view appears; mM0_phys is
    ''' that world centre. SetScale fills both, and the Resize handler re-derives m_Base from
    ''' mM0_graf.
    ''' </summary>
    Dim mM0_graf As PointF = New PointF()           'Nullpunkt_grafic
    Dim mM0_phys As PointF = New PointF()           'Nullpunkt _physikal

    ''' <summary>
    ''' Set by PrinterMeasure to 1, 10 or 1000 for mm, cm or m. It multiplies the world range in
    ''' GetPrintScale_PageFrame and StartDoc(Printer).
    ''' </summary>
    Private m_PrintScaleFactor As Integer = 1      'Scalefactor for Printing

    ''' <summary>
    ''' When True, the next point passed to MinMaxXY seeds the bounds instead of extending them.
    ''' Reset and Clear set it again.
    ''' </summary>
    Private m_Change As Boolean                      'Variable für MinMax X,Y
    Private m_IsSelect As Boolean = False
    Private m_TextPortrayal As eTextPortrayal
    Private m_PrinterScale As Double
    Private m_CurrentFontSize As Single
    Private m_BaseFontSize As Single = 10
    Private m_Empty As Boolean
    Private m_DXFLayer As String
    Private m_ColorBlackWhite As Boolean
    Private m_Representation As eRepresentation

    Private m_Printer As Print_PHYSICAL     'Hold a reference to the current printing object
    Private m_PrintScale As Single
    Private m_IsPrinting As Boolean = False
    Private m_PrimeLMeasure As eLongMeasure = eLongMeasure.e_MM
    Private m_SecondaryLMeasure As eLongMeasure = eLongMeasure.e_MM

    ''' <summary>
    ''' One saved set of screen geometry, written by StartDoc and read back by EndDoc. A second
    ''' StartDoc before EndDoc overwrites it with the print values.
    ''' </summary>
    Dim m_OLD_ZoomValue As Double                    'alte ZoomValue
    Dim m_OLD_Base As PointF = New PointF()         'alte Base
    Dim m_OLD_Width As Double                        'alte Width
    Dim m_OLD_Height As Double                       'alte Height


    Private _Font As System.Drawing.Font
    Public Event Change()
    Public Event MouseDown As MouseDownDelegate
    Public Event FontSize(ByVal Sender As Object, ByVal deltaSize As Single)

#Region "FontChanged"
    Public Event FontChanged(ByVal Sender As Object, ByVal e As System.EventArgs)
#End Region

    Public Event SetLimits(ByVal Sender As Object, ByVal e As System.EventArgs)
    Friend Event CoverChanged(ByVal Sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Returns the live list. GetSubTrans searches it in order on every mouse press, so adding or
    ''' removing areas changes which one a press selects.
    ''' </summary>
    Public ReadOnly Property SubTransformationAeras() As List(Of ISubTransformationAera)
        Get
            Return Me._SubTrans
        End Get
    End Property
    ''' <summary>
    ''' Typed wrapper over CollectionBase so that _ViewList yields View objects without casts at
    ''' each use.
    ''' </summary>
    Private Class ViewCollection
        Inherits System.Collections.CollectionBase
        Public Default Property Item(ByVal index As Integer) As View
            Get
                Return CType(List(index), View)
            End Get
            Set(ByVal Value As View)
                List(index) = Value
            End Set
        End Property
        Public Sub Add(ByVal objViewBase As View)
            List.Add(objViewBase)
        End Sub
    End Class
    ''' <summary>
    ''' Stores the MyPointF objects it is given as they are, so later changes to those objects, such
    ''' as SetMargin on the current view, show through Min, Max and Margin.
    ''' </summary>
    Private Class View
        Private _Min As MyPointF
        Private _Max As MyPointF
        Private _Margin As MyPointF
        ''' <summary>
        ''' Viewport Min position 
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Min() As MyPointF
            Get
                Return _Min
            End Get
        End Property
        ''' <summary>
        ''' View port Max position
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Max() As MyPointF
            Get
                Return _Max
            End Get
        End Property
        ''' <summary>
        ''' The relative margin 
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Margin() As MyPointF
            Get
                Return _Margin
            End Get
        End Property
        Public Sub New(ByVal Min As MyPointF, ByVal Max As MyPointF, ByVal Margin As MyPointF)
            _Min = Min
            _Max = Max
            _Margin = Margin
        End Sub
    End Class
    ''' <summary>
    ''' Set to private defaults in New and replaceable through the properties below. LConv and
    ''' Format invoke them without a null check, so assigning Nothing makes those calls throw.
    ''' </summary>
    Private _MeasurementConverter As MeasurementConvertDelegate
    Private _UnitSymbol As UnitSymbolDelegate
    Private _FormatConverter As FormatConvertDelegate
#Region "MeasurementFormater"
    ''' <summary>
    ''' Converts an unconverted value into the current measurement
    ''' </summary>
    ''' <param name="value">a unconverted value</param>
    ''' <returns>The converted value</returns>
    ''' <remarks>This Delegate could be overwrite</remarks>
    Public Delegate Function MeasurementConvertDelegate(ByVal value As Double) As Double
    Public Delegate Function FormatConvertDelegate(ByVal value As Double) As String
    Public Delegate Sub MouseDownDelegate( _
          ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Delegate Function UnitSymbolDelegate() As String

    ''' <summary>
    ''' The conversion of the measurement
    ''' </summary>
    ''' <value></value>
    ''' <returns>Initialized with a default measureconverter</returns>
    ''' <remarks>This Delegate could be overwrite</remarks>
    Public Property MeasurementConverter() As MeasurementConvertDelegate
        Get
            Return Me._MeasurementConverter
        End Get
        Set(ByVal value As MeasurementConvertDelegate)
            _MeasurementConverter = value
        End Set
    End Property
    Public Property UnitSymbol() As UnitSymbolDelegate
        Get
            Return Me._UnitSymbol
        End Get
        Set(ByVal value As UnitSymbolDelegate)
            _UnitSymbol = value
        End Set
    End Property
    ''' <summary>
    ''' The format of a value suitable for measurements.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>This Delegate could be overwrite</remarks>
    Public Property FormatConverter() As FormatConvertDelegate
        Get
            Return Me._FormatConverter
        End Get
        Set(ByVal value As FormatConvertDelegate)
            _FormatConverter = value
        End Set
    End Property

    Public Property ColorBlackWhite() As Boolean
        Get
            Return Me.m_ColorBlackWhite
        End Get
        Set(ByVal value As Boolean)
            m_ColorBlackWhite = value
        End Set
    End Property
    Private _OptimizedForFax As Boolean = False
    Public Property OptimizedForFax() As Boolean
        Get
            Return _OptimizedForFax
        End Get
        Set(ByVal value As Boolean)
            _OptimizedForFax = value
        End Set
    End Property
    Public Property Font() As System.Drawing.Font
        Get
            Return _Font
        End Get
        Set(ByVal value As System.Drawing.Font)
            _Font = value
            ' Reads value.Size, so the setter needs a non-null font. It keeps m_CurrentFontSize in
            ' step with the assigned font.
            m_CurrentFontSize = _Font.Size
            RaiseEvent FontChanged(Me, EventArgs.Empty)
        End Set
    End Property
    ''' <summary>
    ''' The current font size
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Disallow a less than 1 or a greater than 72 number,
    ''' Otherwise the font size is adapted.</remarks>
    Public Property CurrentFontSize() As Single
        Get
            Return m_CurrentFontSize
        End Get
        Set(ByVal value As Single)
            ' Clamps to 1..72. For example, 0.5 becomes 1 and 80 becomes 72.
            If value < 1 Then
                value = 1
            ElseIf value > 72 Then
                value = 72
            End If
            m_CurrentFontSize = value

            ' Builds a new font with the old name and style. Unlike the Font setter, this raises
            ' no FontChanged.
            _Font = New Font(_Font.Name, m_CurrentFontSize, _Font.Style)
        End Set
    End Property
    ''' <summary>
    ''' The base sice of the font
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Initialized with the prefabriched value 10</remarks>
    ReadOnly Property BaseFontSize() As Single
        Get
            Return m_BaseFontSize
        End Get
    End Property
#End Region
    Public Property IsSelect() As Boolean
        Get
            Return Me.m_IsSelect
        End Get
        Set(ByVal value As Boolean)
            m_IsSelect = value
        End Set
    End Property
    ReadOnly Property IsPrinting() As Boolean
        Get
            Return Me.m_IsPrinting
        End Get
    End Property
    Public Property PrintScale() As Single
        Get
            Return Me.m_PrintScale
        End Get
        Set(ByVal value As Single)
            Me.m_PrintScale = value
        End Set
    End Property
    Public Property Printer() As Print_PHYSICAL
        Get
            Return m_Printer
        End Get
        Set(ByVal value As Print_PHYSICAL)
            m_Printer = value
        End Set
    End Property
    Public Property ZoomWindow() As Boolean
        Get
            Return (m_Status = eStatus.ZoomWindow)
        End Get
        Set(ByVal value As Boolean)
            ' Sets or returns a Boolean value indicating whether mouse pointer
            ' shape is the ZoomWindow cursor
            Dim g As Graphics
            Dim srcRect As Rectangle

            ' Entering the mode only switches the cursor and status. The rubber band starts at the
            ' next MouseDown.
            If value = True Then
                m_Status = eStatus.ZoomWindow
                m_Cover.Cursor = System.Windows.Forms.Cursors.Cross
            Else
                ' Leaving the mode repaints UnderCover over the whole control to erase the rubber
                ' band, so both m_Cover and m_UnderCover must be set.
                g = m_Cover.CreateGraphics()
                srcRect = New Rectangle(0, 0, m_Cover.Width, m_Cover.Height)
                g.DrawImage(m_UnderCover, 0, 0, srcRect, GraphicsUnit.Pixel)
                g.Dispose()
                m_Cover.Cursor = System.Windows.Forms.Cursors.Default
                m_Status = eStatus.Null
                m_ZoomRectangle = False
            End If
        End Set
    End Property
    ''' <summary>
    ''' Inverse of TransformPoint's X mapping when no Transformation is set. With m_P_help.X = 10
    ''' and a scale of 7.8, pixel 88 gives world 10.
    ''' </summary>
    Default Public ReadOnly Property X_phys(ByVal X As Double) As Double
        Get
            Return ((X - m_P_help.X) / m_GlobalScale)
        End Get
    End Property
    Public ReadOnly Property Y_phys(ByVal Y As Double) As Double
        Get
            ' Pixel Y grows downwards while world Y grows upwards, hence the subtraction in
            ' reverse order.
            Return ((m_P_help.Y - Y) / m_GlobalScale)
        End Get
    End Property
    Public ReadOnly Property Cover() As System.Windows.Forms.PictureBox
        Get
            Return m_Cover
        End Get
    End Property
    Public ReadOnly Property UnderCover() As Bitmap
        Get
            Return m_UnderCover
        End Get
    End Property
    Public ReadOnly Property PrimeLMeasure() As eLongMeasure
        Get
            Return Me.m_PrimeLMeasure
        End Get
    End Property
    Public WriteOnly Property PrinterMeasure() As eLongMeasure
        Set(ByVal value As eLongMeasure)
            ' e_Scale matches no case, so it keeps the previous m_PrintScaleFactor while still
            ' becoming the primary measure.
            Select Case value
                Case eLongMeasure.e_MM
                    m_PrintScaleFactor = 1
                Case eLongMeasure.e_CM
                    m_PrintScaleFactor = 10
                Case eLongMeasure.e_M
                    m_PrintScaleFactor = 1000
            End Select
            Me.m_PrimeLMeasure = value
        End Set
    End Property
    Public Property SecondaryLMeasure() As eLongMeasure
        Get
            Return Me.m_SecondaryLMeasure
        End Get
        Set(ByVal value As eLongMeasure)
            Me.m_SecondaryLMeasure = value
        End Set
    End Property
    Public Property SecondaryLMeasure_Str() As String
        Get
            Select Case Me.m_SecondaryLMeasure
                Case eLongMeasure.e_MM
                    Return "mm"
                Case eLongMeasure.e_CM
                    Return "cm"
                Case eLongMeasure.e_M
                    Return "m"
                Case Else
                    Return String.Empty
            End Select
        End Get
        Set(ByVal value As String)
            ' The input is trimmed first. Strings other than mm, cm and m leave the secondary
            ' measure unchanged.
            Select Case value.Trim
                Case "mm"
                    Me.m_SecondaryLMeasure = vp_Viewport.eLongMeasure.e_MM
                Case "cm"
                    Me.m_SecondaryLMeasure = vp_Viewport.eLongMeasure.e_CM
                Case "m"
                    SecondaryLMeasure = vp_Viewport.eLongMeasure.e_M
            End Select
        End Set
    End Property
    Public Property DXFLayer() As String
        Get
            Return Me.m_DXFLayer
        End Get
        Set(ByVal value As String)
            Me.m_DXFLayer = value
        End Set
    End Property
    Private _IsFrozen As Boolean = False
    Public Property IsFrozen() As Boolean
        Get
            Return _IsFrozen
        End Get
        Set(ByVal value As Boolean)
            _IsFrozen = value
        End Set
    End Property
    ReadOnly Property Min() As MyPointF
        Get
            Min = m_Min
        End Get
    End Property
    ReadOnly Property Max() As MyPointF
        Get
            Max = m_Max
        End Get
    End Property
    Public Property TextPortrayal() As eTextPortrayal
        Get
            Return m_TextPortrayal
        End Get
        Set(ByVal value As eTextPortrayal)
            m_TextPortrayal = value
        End Set
    End Property

#Region "Mouse Events"
    ''' <summary>
    ''' Enabled gates hover, click and the start of a drag in the mouse handlers. Middle-button
    ''' panning, zoom-window selection and an already active drag are not gated by it.
    ''' </summary>
    Dim _Enabled As Boolean = False
    Public Property Enabled() As Boolean
        Get
            Return _Enabled
        End Get
        Set(ByVal value As Boolean)
            _Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' Lists are searched front to back and the first object that reports a hit wins, so insertion
    ''' order decides priority between overlapping objects.
    ''' </summary>
    Private _MouseOverList As New List(Of IMouseOver)
    Private _CurrentMouseOverObject As IMouseOver = Nothing
    Private _MouseClickList As New List(Of IMouseClick)
    Private _MouseDragList As New List(Of IDragable)

    ''' <summary>
    ''' Holds the dragable chosen at MouseDown until MouseUp. While it is set, left-button moves go
    ''' to OnMouseDrag.
    ''' </summary>
    Private _activeDragable As IDragable = Nothing
#End Region


    ''' <summary>
    ''' ClearViews leaves exactly one entry, the default view built from m_Min, m_Max and m_Margin,
    ''' and makes it current.
    ''' </summary>
    Private _ViewList As New ViewCollection()
    Private _CurrentView As View
    ''' <summary>
    ''' Installs the default converters and sets a world range of 0..1 with 10-pixel margins, so
    ''' SetScale has a non-zero range before any bounds are collected. The font goes through the
    ''' Font property so that m_CurrentFontSize follows it.
    ''' </summary>
    Public Sub New()
        _MeasurementConverter = AddressOf MeasurementConvertDefault
        _FormatConverter = AddressOf FormatConvertDefault
        _UnitSymbol = AddressOf UnitSymbolDefault
        m_Status = eStatus.Null
        m_Margin.X = 10
        m_Margin.Y = 10
        m_ZoomValue = 1
        m_Max.X = 1
        m_Min.X = 0
        m_Max.Y = 1
        m_Min.Y = 0
        m_TextPortrayal = eTextPortrayal.Number
        m_Change = True
        m_ZoomRectangle = False
        m_PrinterScale = 0
        Me.Font = New Font("Arial", 10)
        m_Empty = True
        m_DXFLayer = "Dalnono"
        m_IsSelect = False
        m_ColorBlackWhite = False
        m_Representation = eRepresentation.e_2D
        ' Must run after m_Min, m_Max and m_Margin are initialised, because the default view keeps
        ' those very objects.
        ClearViews()
    End Sub
    Public Sub ClearViews()
        Me._ViewList.Clear()
        AddView(m_Min, m_Max, m_Margin)
        _CurrentView = Me._ViewList(0)
    End Sub
    Public Sub DelView(ByVal ViewNr As Integer)
        ' Only the upper bound is checked. _CurrentView is not touched, so removing the current
        ' view leaves it in use.
        If ViewNr <= _ViewList.Count - 1 Then
            _ViewList.RemoveAt(ViewNr)
        End If
    End Sub
    Public Sub SetView(ByVal ViewNr As Integer)
        ' Indices past the end are ignored. Nothing is rescaled here, so SetScale or Size must
        ' follow before points are transformed for the new view.
        If ViewNr <= _ViewList.Count - 1 Then
            _CurrentView = _ViewList(ViewNr)
        End If
    End Sub
    ''' <summary>
    ''' Without a margin argument the view gets a freshly created MyPointF as its margin.
    ''' </summary>
    Public Sub AddView(ByVal Min As MyPointF, ByVal Max As MyPointF)
        _ViewList.Add(New View(Min, Max, New MyPointF()))
    End Sub
    Public Sub AddView(ByVal Min As MyPointF, ByVal Max As MyPointF, ByVal Margin As MyPointF)
        _ViewList.Add(New View(Min, Max, Margin))
    End Sub


    Dim _ViewPortState As ViewPortState = Nothing
    ''' <summary>
    ''' One slot only: a second SaveState overwrites the first. RestoreState empties the slot, so a
    ''' repeated restore does nothing.
    ''' </summary>
    Public Sub SaveState()
        _ViewPortState = New ViewPortState(m_Base, m_ZoomValue)
    End Sub
    Public Sub RestoreState()
        If _ViewPortState Is Nothing Then Return
        m_Base = _ViewPortState.BasePoint
        m_ZoomValue = _ViewPortState.ZoomValue
        ' Rescales for the restored base and zoom but raises no Change, so the caller decides when
        ' to redraw.
        SetScale()
        _ViewPortState = Nothing

    End Sub

    Public Sub DrawBounds(ByVal g As Graphics, ByVal viewObject As vp_ViewBase)
        DrawBounds(g, viewObject, Color.Red)
    End Sub
    Public Sub DrawBounds(ByVal g As Graphics, ByVal viewObject As vp_ViewBase, ByVal color As Color)
        ' Maps the bounds' top-left and bottom-right corners to pixels. With m_P_help (10,495),
        ' scale 7.8 and bounds (0,0,10,5), pl is (10,495) and pr is (88,456), giving l = 78 and t
        ' = 39.
        Dim pl As vp_Point = New vp_Point(viewObject.Bounds.Left, viewObject.Bounds.Top)
        Dim pr As vp_Point = New vp_Point(viewObject.Bounds.Left + viewObject.Bounds.Width, viewObject.Bounds.Top + viewObject.Bounds.Height)
        TransformPoint(pl)
        TransformPoint(pr)
        Dim l, t As Single

        l = pr.XDraw - pl.XDraw
        t = pl.YDraw - pr.YDraw

        Using boundsPen As New Pen(color, 2)
            ' Because Y is flipped, pl lies lower on screen than pr, so the rectangle's top edge
            ' is pl.YDraw - t, which equals pr.YDraw.
            g.DrawRectangle(boundsPen, pl.XDraw, pl.YDraw - t, l, t)
        End Using

    End Sub


    Private _SubTrans As New List(Of ISubTransformationAera)
    Private _CurrentSubTrans As ISubTransformationAera = Nothing

    ''' <summary>
    '''  Sets the background bitmap without a cover control.
    ''' </summary>
    ''' <param name="VPUnderCover"></param>
    ''' <remarks>
    ''' Sets the windows.uicontrol.picturebox of underlying object to Nothing
    ''' Initializes the background bitmap
    ''' </remarks>

    Public Sub SetPictureControls(ByVal VPUnderCover As Bitmap)
        m_Cover = Nothing
        m_UnderCover = VPUnderCover
        OnCoverChanged()
    End Sub
    Public Sub SetPictureControls(ByVal VPCover As System.Windows.Forms.PictureBox, Optional ByVal VPUnderCover As Bitmap = Nothing)
        ' Assigning a WithEvents field moves the Handles subscriptions from the old control to the
        ' new one.
        m_Cover = VPCover
        If VPUnderCover IsNot Nothing Then
            m_UnderCover = VPUnderCover
        Else
            ' Without a supplied bitmap, a back buffer the size of a maximized window on the
            ' primary monitor is created.
            m_UnderCover = New Bitmap(System.Windows.Forms.SystemInformation.PrimaryMonitorMaximizedWindowSize.Width, System.Windows.Forms.SystemInformation.PrimaryMonitorMaximizedWindowSize.Height)
        End If
        OnCoverChanged()
    End Sub
    Public Sub Escape()
        'Esc pressed -> zoom Status mode cancel
        Select Case m_Status
            Case eStatus.ZoomWindow
                ZoomWindow = False
        End Select
    End Sub

    ''' <summary>
    ''' With width 800, height 600, margins 10, view x 0..100, y 0..50 and zoom 1: horizontal
    ''' 780/100 = 7.8, vertical 580/50 = 11.6, and the smaller 7.8 wins so the whole range fits.
    ''' </summary>
    Public Sub SetScale()
        Dim vScale As Double                             ' Neubehandlung GlobalScale 

        m_GlobalScale = ((m_Width - 2 * _CurrentView.Margin.X) / (_CurrentView.Max.X - _CurrentView.Min.X)) * m_ZoomValue
        vScale = ((m_Height - 2 * _CurrentView.Margin.Y) / (_CurrentView.Max.Y - _CurrentView.Min.Y)) * m_ZoomValue

        ' A zero view range divides into infinity in Double. The vertical scale then replaces the
        ' horizontal one unless it is zero itself.
        If m_GlobalScale = 0 Or (m_GlobalScale > vScale AndAlso vScale <> 0) Then
            m_GlobalScale = vScale

        End If
        ' Continuing the example with base (0,0): the centre pixel is (400,300) and the world
        ' centre is (50,25), so m_P_help is (400 - 50*7.8, 300 + 25*7.8) = (10,495).
        mM0_graf.X = m_Base.X + (m_Width / 2) * m_ZoomValue
        mM0_graf.Y = m_Base.Y + (m_Height / 2) * m_ZoomValue
        mM0_phys.X = (_CurrentView.Max.X + _CurrentView.Min.X) / 2
        mM0_phys.Y = (_CurrentView.Max.Y + _CurrentView.Min.Y) / 2

        m_P_help.X = mM0_graf.X - (mM0_phys.X * m_GlobalScale)
        m_P_help.Y = mM0_graf.Y + (mM0_phys.Y * m_GlobalScale)

    End Sub
    Private _Transformation As System.Drawing.Drawing2D.Matrix


    ''' <summary>
    ''' When set, it is applied to world points before scaling, both in TransformPoint and in the
    ''' bounds collected by MinMaxXY.
    ''' </summary>
    Public Property Transformation() As System.Drawing.Drawing2D.Matrix
        Get
            Return Me._Transformation
        End Get
        Set(ByVal value As System.Drawing.Drawing2D.Matrix)
            Me._Transformation = value

        End Set
    End Property
    ''' <summary>
    ''' One-element buffer shared by TransformPoint, GetTransformPoint and MinMaxXY for
    ''' Matrix.TransformPoints. Each call overwrites it.
    ''' </summary>
    Private pts As System.Drawing.PointF() = New System.Drawing.PointF() {New System.Drawing.PointF()}
    ''' <summary>
    ''' Writes only XDraw and YDraw and leaves X and Y as they were. In the example above, world
    ''' (100,50) lands on pixel (790,105).
    ''' </summary>
    Public Overridable Sub TransformPoint(ByVal TPoint As vp_Point)

        If Transformation Is Nothing Then
            TPoint.XDraw = m_P_help.X + (TPoint.X * m_GlobalScale)
            TPoint.YDraw = m_P_help.Y - (TPoint.Y * m_GlobalScale)

        Else
            pts(0).X = TPoint.X
            pts(0).Y = TPoint.Y
            Transformation.TransformPoints(pts)
            TPoint.XDraw = m_P_help.X + (pts(0).X * m_GlobalScale)
            TPoint.YDraw = m_P_help.Y - (pts(0).Y * m_GlobalScale)

        End If


    End Sub
    ''' <summary>
    ''' Returns a transformed point WITHOUT having changed the X and Y property,
    ''' in opposition to the 
    ''' method Transform that casts the transformed values to the X and Y property of thepoint. 
    ''' </summary>
    ''' <param name="TPoint">the point to transform</param>
    ''' <returns>the tranformed point</returns>
    ''' <remarks></remarks>
    Public Overridable Function GetTransformPoint(ByVal TPoint As vp_Point) As vp_Point
        ' Returns world coordinates after the matrix, not pixels. Z is copied unchanged because
        ' the matrix is two-dimensional.
        If Transformation Is Nothing Then
            Return New vp_Point(TPoint.X, TPoint.Y, TPoint.Z)

        Else
            pts(0).X = TPoint.X
            pts(0).Y = TPoint.Y
            Transformation.TransformPoints(pts)
            Return New vp_Point(pts(0).X, pts(0).Y, TPoint.Z)
        End If
    End Function
    ''' <summary>
    ''' Does nothing while MinMaxXYLocked is set. Otherwise the box is grown with the point, after
    ''' Transformation when one is present, so the bounds match what TransformPoint will draw.
    ''' </summary>
    Public Overridable Sub MinMaxXY(ByVal TPoint As vp_Point)
        If _MinMaxXYLocked = False Then

            If Transformation Is Nothing Then


                If m_Change Then
                    m_Min.X = TPoint.X
                    m_Max.X = TPoint.X
                    m_Min.Y = TPoint.Y
                    m_Max.Y = TPoint.Y
                    m_Change = False

                Else

                    If TPoint.X < m_Min.X Then m_Min.X = TPoint.X
                    If TPoint.X > m_Max.X Then m_Max.X = TPoint.X
                    If TPoint.Y < m_Min.Y Then m_Min.Y = TPoint.Y
                    If TPoint.Y > m_Max.Y Then m_Max.Y = TPoint.Y

                End If
            Else
                pts(0).X = TPoint.X
                pts(0).Y = TPoint.Y
                Transformation.TransformPoints(pts)


                If m_Change Then
                    m_Min.X = pts(0).X
                    m_Max.X = pts(0).X
                    m_Min.Y = pts(0).Y
                    m_Max.Y = pts(0).Y
                    m_Change = False

                Else

                    If pts(0).X < m_Min.X Then m_Min.X = pts(0).X
                    If pts(0).X > m_Max.X Then m_Max.X = pts(0).X
                    If pts(0).Y < m_Min.Y Then m_Min.Y = pts(0).Y
                    If pts(0).Y > m_Max.Y Then m_Max.Y = pts(0).Y

                End If
            End If
        End If
    End Sub

    Private _MinMaxXYLocked As Boolean = False
    Public Property MinMaxXYLocked() As Boolean
        Get
            Return _MinMaxXYLocked
        End Get
        Set(ByVal value As Boolean)
            _MinMaxXYLocked = value
        End Set
    End Property

    Public Function GetPrintScale_PageFrame(ByRef Printer As Print_PHYSICAL) As Single
        ' A ratio of world units (times the unit factor) per printable unit along each axis. For a
        ' range of 2000 mm, a MarginBounds width of 800 and margins of 10: 2000/780 = 2.56.
        Dim PrintScaleX As Single = (((_CurrentView.Max.X - _CurrentView.Min.X) * m_PrintScaleFactor) / (Printer.MarginBounds.Width - 2 * _CurrentView.Margin.X))
        Dim PrintScaleY As Single = (((_CurrentView.Max.Y - _CurrentView.Min.Y) * m_PrintScaleFactor) / (Printer.MarginBounds.Height - 2 * _CurrentView.Margin.Y))

        If (PrintScaleX > PrintScaleY) Then
            ' The larger ratio is used so both axes fit, and Int + 1 rounds up: 2.56 becomes 3. A
            ' whole-number ratio such as 2.0 also becomes 3.
            m_PrintScale = Int(PrintScaleX) + 1
        Else

            m_PrintScale = Int(PrintScaleY) + 1
        End If
        Return m_PrintScale
    End Function
    ''' <summary>
    ''' The base passed here becomes m_FirstBase, the point that ZoomAll, Reset and Clear return to.
    ''' The zoom goes back to 1.
    ''' </summary>
    Public Sub Size(ByVal BaseX As Single, ByVal BaseY As Single, ByVal Width As Single, ByVal Height As Single, ByVal Refresh As Boolean)
        Dim t As PointF() = New PointF() {New PointF(Width, Height)}
        ' This sub is used to setup the viewport position, width and height
        'Windows Uicontrols picture box position an dntrols picture box size
        m_Base.X = BaseX           'Base Point X coordinate
        m_Base.Y = BaseY           'Base Point Y coordinate
        m_FirstBase.X = BaseX      'First Base Point X coordinate (Start point)
        m_FirstBase.Y = BaseY      'First Base Point Y coordinate (Start point)
        m_Width = Width            'Width - Viewport
        m_Height = Height          'Height - Viewport
        m_ZoomValue = 1
        SetScale()
        'Redraw - Graphic
        If Refresh Then
            OnChange()
        End If
    End Sub
    ''' <summary>
    ''' Subtracting the delta moves the drawing with the mouse. A drag from x 100 to x 130 passes
    ''' -30 and shifts m_Base.X by +30.
    ''' </summary>
    Private Sub Move(ByVal DeltaX As Single, ByVal DeltaY As Single)
        ' Ändert die Ursprungsposition
        m_Base.X = m_Base.X - DeltaX
        m_Base.Y = m_Base.Y - DeltaY
        SetScale()
        OnChange()
    End Sub
    ''' <summary>
    ''' Takes a pixel rectangle with (x1,y1) as its lower-left and (x2,y2) as its upper-right
    ''' corner, so y1 must be the larger pixel Y, as the MouseUp handler ensures with Max and Min.
    ''' </summary>
    Public Sub ZoomFenster(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
        Dim vScaleX As Double
        Dim vScaleY As Double
        ' Uses the smaller of the two ratios so the whole rectangle stays visible. If both sides
        ' are zero, both ratios are infinite and the clamp below sets the zoom to MaxZoom.
        vScaleX = m_Width / (x2 - x1)
        vScaleY = m_Height / (y1 - y2)
        If vScaleY < vScaleX Then vScaleX = vScaleY
        If m_ZoomValue * vScaleX > MaxZoom Then
            vScaleX = MaxZoom / m_ZoomValue
        End If
        m_ZoomValue = m_ZoomValue * vScaleX
        ' Traced through SetScale, a pixel p moves to (p - x1) * factor horizontally and to (p -
        ' y1) * factor + height vertically, so x1 lands on the left edge and y1 on the bottom
        ' edge.
        m_Base.X = (m_Base.X - x1) * vScaleX
        m_Base.Y = (m_Base.Y - y1) * vScaleX + m_Height
        SetScale()
        OnChange()
    End Sub
    Public Overridable Sub ZoomAll()
        m_Base.X = m_FirstBase.X
        m_Base.Y = m_FirstBase.Y
        m_ZoomValue = 1
        ' SetLimits is raised only for vp_Viewport3D instances, before SetScale, so its handlers
        ' can update limits that the new scale will then use.
        If TypeOf Me Is vp_Viewport3D Then
            RaiseEvent SetLimits(Me, EventArgs.Empty)
        End If
        SetScale()

        OnChange()
    End Sub
    ''' <summary>
    ''' A step of 0.25 maps a rectangle of 0.75 of the control onto it, a factor of 4/3. ZoomMinus
    ''' maps 1.25 of it, a factor of 0.8, so one of each does not return to the same zoom.
    ''' </summary>
    Public Sub ZoomPlus()
        ZoomCenter(0.25)
    End Sub
    Public Sub ZoomMinus()
        ZoomCenter(-0.25)
    End Sub
    Public Sub ZoomCenter(ByVal DeltaZoom As Single)
        ' Needs m_Cover. With 800x600 and 0.25 this passes (100,525,700,75).
        ZoomFenster(m_Cover.Width * DeltaZoom / 2, m_Cover.Height * (1 - DeltaZoom / 2), m_Cover.Width * (1 - DeltaZoom / 2), m_Cover.Height * DeltaZoom / 2)
    End Sub
    ' Zooms around the mouse position within the PictureControls Rectangle
    Public Sub ZoomCenter(ByVal DeltaZoom As Single, ByVal e As System.Windows.Forms.MouseEventArgs, ByVal dxMouse As Single, ByVal dyMouse As Single)
        ' The offset keeps the pixel under the mouse fixed. On 800x600 with the mouse at
        ' (600,300): dxOffset = 200*0.25 = 50, x1 = 150, and (600-150)*4/3 = 600. dxMouse and
        ' dyMouse are subtracted from the event position first.
        Dim dxOffset As Single = (((e.X - dxMouse) - (Me.m_Cover.Width / 2)) * DeltaZoom)
        Dim dyOffset As Single = (((e.Y - dyMouse) - (Me.m_Cover.Height / 2)) * DeltaZoom)
        ZoomFenster(Me.m_Cover.Width * DeltaZoom / 2 + dxOffset, _
                    Me.m_Cover.Height * (1 - DeltaZoom / 2) + dyOffset, _
                    Me.m_Cover.Width * (1 - DeltaZoom / 2) + dxOffset, _
                    Me.m_Cover.Height * DeltaZoom / 2 + dyOffset)
    End Sub
    ''' <summary>
    ''' Reset the transformed rectangle that results from the user actions on
    '''a viewport to it's previous state.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Reset()
        ' A frozen viewport keeps its pan and zoom. The bounds are cleared either way and m_Change
        ' makes the next MinMaxXY seed them.
        If _IsFrozen = False Then
            m_Base.X = m_FirstBase.X
            m_Base.Y = m_FirstBase.Y
            m_ZoomValue = 1
        End If
        m_Change = True
        m_IsSelect = False
        m_Max.X = 0
        m_Max.Y = 0
        m_Min.X = 0
        m_Min.Y = 0
    End Sub

    ''' <summary>
    ''' Unlike Reset, this also empties the hover, click and drag lists and rebuilds the view list,
    ''' so registrations and extra views are lost.
    ''' </summary>
    Public Sub Clear()
        If _IsFrozen = False Then
            m_Base.X = m_FirstBase.X
            m_Base.Y = m_FirstBase.Y
            m_ZoomValue = 1
        End If
        m_Change = True
        m_IsSelect = False
        _MouseOverList.Clear()
        _MouseClickList.Clear()
        _MouseDragList.Clear()
        ClearViews()
        m_Max.X = 0
        m_Max.Y = 0
        m_Min.X = 0
        m_Min.Y = 0

    End Sub
    ''' <summary>
    ''' Changes the current view's margin only. It takes effect at the next SetScale.
    ''' </summary>
    Public Sub SetMargin(ByVal RandX As Single, ByVal RandY As Single)
        _CurrentView.Margin.X = RandX
        _CurrentView.Margin.Y = RandY
    End Sub
    Public Sub Refresh()
        OnChange()
    End Sub
    ''' <summary>
    ''' Any exception thrown by a Change handler is caught and discarded here, so a failing redraw
    ''' does not propagate to the zoom or pan that triggered it.
    ''' </summary>
    Protected Sub OnChange()
        Try
            RaiseEvent Change()
        Catch ex As System.Exception

        End Try
    End Sub
    ''' <summary>
    ''' Clearing the WithEvents field also drops the control's Handles subscriptions.
    ''' </summary>
    Public Sub SetCoverFree()
        m_Cover = Nothing
    End Sub
    Public Sub StartDoc()
        StartDoc(1)
    End Sub
    ''' <summary>
    ''' Keeps the screen width, height and base and only swaps the zoom, so output keeps the screen
    ''' layout scaled by the given factor.
    ''' </summary>
    Public Sub StartDoc(ByVal zoom As Double)

        'stores the old values
        m_OLD_ZoomValue = m_ZoomValue
        m_OLD_Base.X = m_Base.X
        m_OLD_Base.Y = m_Base.Y
        m_OLD_Width = m_Width
        m_OLD_Height = m_Height

        'sets the values for the printing
        m_ZoomValue = zoom
        SetScale()
        m_IsPrinting = True

    End Sub

    Public Sub StartDoc(ByRef Printer As Print_PHYSICAL)
        'stores the old values
        m_OLD_ZoomValue = m_ZoomValue
        m_OLD_Base.X = m_Base.X
        m_OLD_Base.Y = m_Base.Y
        m_OLD_Width = m_Width
        m_OLD_Height = m_Height

        'sets the values for the printing
        m_Width = (((_CurrentView.Max.X - _CurrentView.Min.X) * m_PrintScaleFactor) / m_PrintScale) + (2 * _CurrentView.Margin.X)
        m_Height = (((_CurrentView.Max.Y - _CurrentView.Min.Y) * m_PrintScaleFactor) / m_PrintScale) + (2 * _CurrentView.Margin.Y)
        ' Centres the drawing inside the printer's MarginBounds.
        m_Base.X = Printer.MarginBounds.X + (Printer.MarginBounds.Width - m_Width) / 2
        m_Base.Y = Printer.MarginBounds.Y + (Printer.MarginBounds.Height - m_Height) / 2
        m_ZoomValue = 1
        SetScale()
        m_IsPrinting = True

    End Sub
    ''' <summary>
    ''' Restores the values saved by the last StartDoc and rescales. It raises no Change.
    ''' </summary>
    Public Sub EndDoc()
        'resets the Viewport-properties
        m_IsPrinting = False
        m_ZoomValue = m_OLD_ZoomValue
        m_Base.X = m_OLD_Base.X
        m_Base.Y = m_OLD_Base.Y
        m_Width = m_OLD_Width
        m_Height = m_OLD_Height
        SetScale()
    End Sub
    ''' <summary>
    ''' The new bitmap has the control's size, so UnderCover is cropped to the visible area. The
    ''' control's Image is used only when no back buffer exists.
    ''' </summary>
    Public Sub CopyToClipboard()
        'Saving the actual image in the Clipboard
        Dim bmp As Bitmap
        If m_Cover IsNot Nothing Then
            bmp = New Bitmap(m_Cover.Width, m_Cover.Height)
            If m_UnderCover IsNot Nothing Then
                Dim g As Graphics = Graphics.FromImage(bmp)
                g.DrawImage(m_UnderCover, 0, 0)
                ' The True argument keeps the data on the clipboard after the application exits.
                Clipboard.SetDataObject(bmp, True)
                g.Dispose()
            ElseIf m_Cover.Image IsNot Nothing Then
                Clipboard.SetDataObject(m_Cover.Image, True)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same source order as CopyToClipboard: the cropped back buffer first, then the control's
    ''' Image. Nothing is written when m_Cover is Nothing.
    ''' </summary>
    Public Sub Save(ByVal FileName As String, ByVal ImageFormat As System.Drawing.Imaging.ImageFormat)
        'Saving the actual image to a file
        If m_Cover IsNot Nothing Then
            Using bmp As New Bitmap(m_Cover.Width, m_Cover.Height)
                If m_UnderCover IsNot Nothing Then
                    Using g As Graphics = Graphics.FromImage(bmp)
                        g.DrawImage(m_UnderCover, 0, 0)
                        bmp.Save(FileName, ImageFormat)
                    End Using
                ElseIf m_Cover.Image IsNot Nothing Then
                    m_Cover.Image.Save(FileName, ImageFormat)
                End If
            End Using
        End If
    End Sub
    Public Function LConv(ByVal value As Double) As Double
        Return _MeasurementConverter(value)
    End Function
    ''' <summary>
    ''' Converts first, then formats. With the secondary measure in cm, a converted 12.345 becomes
    ''' "12.3".
    ''' </summary>
    Public Function Format(ByVal value As Double) As String
        Return _FormatConverter.Invoke(LConv(value))
    End Function
    Private Function MeasurementConvertDefault(ByVal value As Double) As Double
        ' Passes the primary and the secondary measure to the shared converter, so changing either
        ' one changes every value Format produces.
        Return MeasureConvert.Obj.ConvL(value, m_PrimeLMeasure, m_SecondaryLMeasure)
    End Function
    Private Function FormatConvertDefault(ByVal value As Double) As String
        ' The number of decimals follows the secondary measure: none for mm, one for cm, two for
        ' m, and the default ToString for e_Scale.
        Select Case Me.SecondaryLMeasure
            Case eLongMeasure.e_MM
                Return value.ToString("0")
            Case eLongMeasure.e_CM
                Return value.ToString("0.0")
            Case eLongMeasure.e_M
                Return value.ToString("0.00")
            Case Else
                Return value.ToString
        End Select
    End Function
    Private Function UnitSymbolDefault() As String
        Return SecondaryLMeasure_Str
    End Function
    ''' <summary>
    ''' Sets the font size.
    ''' </summary>
    ''' <param name="deltaSize"></param>
    ''' <remarks>If the absolute delta is less than 0.001 the base font size is restored</remarks>
    Public Sub SetFontSize(ByVal deltaSize As Single)
        ' A near-zero delta resets to BaseFontSize (10). Otherwise the delta is added and clamped,
        ' so 71 + 5 gives 72. FontSize is raised with the requested delta, even when clamping cut
        ' it short.
        If Math.Abs(deltaSize) < 0.001 Then
            CurrentFontSize = BaseFontSize
        Else
            CurrentFontSize = CurrentFontSize + deltaSize
        End If
        RaiseEvent FontSize(Me, deltaSize)
    End Sub
    Public Function ConvertColor(ByVal CurrentColor As Color) As Color
        If m_ColorBlackWhite Then
            Dim rr As Integer
            ' The weighted sum goes into an Integer, so pure red (255,0,0) gives 76.5, which
            ' rounds to even as 76. Alpha is kept.
            rr = CurrentColor.R * fColor(0) + CurrentColor.G * fColor(1) + CurrentColor.B * fColor(2)
            Return Color.FromArgb(CurrentColor.A, rr, rr, rr)
        Else
            Return CurrentColor
        End If
    End Function
    ''' <summary>
    ''' Gets the world coordinates from given mouse coordinates,
    ''' based on the base point and the global scale of the viewport.
    ''' </summary>
    ''' <param name="xMouse">X Mouse pointer coordinates </param>
    ''' <param name="yMouse">Y Mouse pointer coordinates </param>
    ''' <param name="xWorld">the X world coordinate value</param>
    ''' <param name="yWorld">the Y world coordinate value</param>
    ''' <remarks></remarks>
    Public Sub GetWorldCoordinates(ByVal xMouse As Double, ByVal yMouse As Double, _
                        ByRef xWorld As Double, ByRef yWorld As Double)
        ' The inverse of the untransformed TransformPoint. The sub-transformation area is set only
        ' between MouseDown and MouseUp, so outside a press the plain viewport mapping is
        ' returned.
        xWorld = (xMouse - m_P_help.X) / m_GlobalScale
        yWorld = (m_P_help.Y - yMouse) / m_GlobalScale
        If _CurrentSubTrans IsNot Nothing Then
            _CurrentSubTrans.GetWorldCoordinates(xWorld, yWorld, xWorld, yWorld)
        End If
    End Sub
    ''' <summary>
    ''' Uses the viewport mapping without the sub-transformation and returns the first area, in list
    ''' order, whose IsEnter accepts the point.
    ''' </summary>
    Private Function GetSubTrans(ByVal xMouse As Double, ByVal yMouse As Double) As ISubTransformationAera
        Dim xWorld As Double
        Dim yWorld As Double

        xWorld = (xMouse - m_P_help.X) / m_GlobalScale
        yWorld = (m_P_help.Y - yMouse) / m_GlobalScale
        For i As Integer = 0 To _SubTrans.Count - 1
            If _SubTrans(i).IsEnter(xWorld, yWorld) Then Return _SubTrans(i)
        Next
        Return Nothing
    End Function

    Private Sub m_Cover_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles m_Cover.MouseDown
        'Mouse pressd
        m_MouseStart.X = e.X
        m_MouseStart.Y = e.Y

        ' Focusing the control lets its KeyDown and MouseWheel handlers receive input after a
        ' click.
        m_Cover.Select()
        _CurrentSubTrans = GetSubTrans(e.X, e.Y)
        RaiseEvent MouseDown(sender, e)
        ' In zoom-window mode the press only starts the rubber band. Objects are not hit-tested
        ' and MouseUp finishes the zoom.
        If m_Status = eStatus.ZoomWindow Then
            m_ZoomRectangle = True

            Exit Sub
        End If

        If (_Enabled) Then

            ' Dragables take precedence: a left press on one starts a drag and skips click
            ' handling.
            If SelectDragable(e) Then
                Return
            End If

            For i As Integer = 0 To _MouseClickList.Count - 1

                If _MouseClickList(i).MouseOver(e) Then

                    'now we get the MouseClickable object to fire the MouseClick event.

                    If _MouseClickList(i) IsNot _CurrentMouseOverObject Then
                        ' Hover highlighting is moved to the clicked object first, so a click on
                        ' an object the mouse never hovered still updates the highlight and raises
                        ' MouseOverChanged.
                        If _CurrentMouseOverObject IsNot Nothing AndAlso _CurrentMouseOverObject.allowHightlighting Then

                            Dim g As Graphics = m_Cover.CreateGraphics()
                            _CurrentMouseOverObject.SetHightLighting(g, False)
                            g.Dispose()

                        End If
                        _CurrentMouseOverObject = _MouseClickList(i)
                        If _CurrentMouseOverObject IsNot Nothing AndAlso _CurrentMouseOverObject.allowHightlighting Then

                            Dim g As Graphics = m_Cover.CreateGraphics()
                            _CurrentMouseOverObject.SetHightLighting(g, True)
                            g.Dispose()

                        End If
                        OnMouseOverChanged(_CurrentMouseOverObject)
                    End If

                    ' Only the first object in the click list that reports a hit receives the
                    ' click.
                    OnMouseClick(e, _MouseClickList(i))
                    Return
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Branches in order of priority: rubber band, active left-button drag, middle-button pan, then
    ''' hover tracking. Any exception in them is swallowed.
    ''' </summary>
    Private Sub m_Cover_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles m_Cover.MouseMove
        'Shift_MouseMove
        Dim srcRect As Rectangle
        Dim gg As Graphics
        Dim sp As Pen

        Try

            If m_ZoomRectangle Then

                ' drawing the rectangle

                Dim sx As Integer = Math.Min(m_MouseStart.X, e.X)
                Dim sy As Integer = Math.Min(m_MouseStart.Y, e.Y)

                ' Copying UnderCover first erases the previous band. Min and Abs normalise the
                ' rectangle for drags in any direction, since negative sizes would not draw.
                gg = m_Cover.CreateGraphics()
                srcRect = New Rectangle(0, 0, m_Cover.Width, m_Cover.Height)
                ' Copy image from UnderCover
                gg.DrawImage(m_UnderCover, 0, 0, srcRect, GraphicsUnit.Pixel)
                sp = New Pen(Color.Black)
                gg.DrawRectangle(sp, sx, sy, Math.Abs(e.X - m_MouseStart.X), Math.Abs(e.Y - m_MouseStart.Y))
                gg.Dispose()
                sp.Dispose()
            ElseIf _activeDragable IsNot Nothing AndAlso e.Button = MouseButtons.Left Then
                OnMouseDrag(e)
            Else

                If e.Button = System.Windows.Forms.MouseButtons.Middle Then
                    'MoveCenter
                    Move(m_MouseStart.X - e.X, m_MouseStart.Y - e.Y)
                    ' Resetting the start point makes each Move use only the delta since the last
                    ' event.
                    m_MouseStart.X = e.X
                    m_MouseStart.Y = e.Y
                    Return

                End If

                If _Enabled And _MouseOverList.Count > 0 Then

                    Dim newCurrentMouseOverObject As IMouseOver = Nothing

                    ' The list is rescanned only after the pointer leaves the current object, so
                    ' an overlapping object earlier in the list does not take over while the
                    ' current one is still hit.
                    If _CurrentMouseOverObject Is Nothing OrElse Not _CurrentMouseOverObject.MouseOver(e) Then

                        For i As Integer = 0 To _MouseOverList.Count - 1

                            If _MouseOverList(i).MouseOver(e) Then
                                newCurrentMouseOverObject = _MouseOverList(i)
                                Exit For
                            End If
                        Next
                        If newCurrentMouseOverObject IsNot _CurrentMouseOverObject Then

                            ' The old highlight is cleared and a full Refresh is raised before the
                            ' new object is highlighted.
                            If _CurrentMouseOverObject IsNot Nothing AndAlso _CurrentMouseOverObject.allowHightlighting Then
                                Dim g As Graphics = m_Cover.CreateGraphics()
                                _CurrentMouseOverObject.SetHightLighting(g, False)
                                Refresh()
                                g.Dispose()

                            End If

                            _CurrentMouseOverObject = newCurrentMouseOverObject

                            If _CurrentMouseOverObject IsNot Nothing AndAlso _CurrentMouseOverObject.allowHightlighting Then
                                Dim g As Graphics = m_Cover.CreateGraphics()
                                _CurrentMouseOverObject.SetHightLighting(g, True)
                                g.Dispose()
                            End If
                            OnMouseOverChanged(_CurrentMouseOverObject)

                        End If
                    End If

                End If

            End If

        Catch ex As System.Exception
        End Try

    End Sub
    Private Sub m_Cover_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles m_Cover.MouseUp

        ' Ends any active drag first, so the dragable is released even when the press was a zoom
        ' rectangle.
        DeselectDragable()

        If m_ZoomRectangle = True Then

            ' Switching the mode off before zooming repaints UnderCover over the band. The corners
            ' are sorted into ZoomFenster's lower-left/upper-right order.
            ZoomWindow = False
            ZoomFenster(Math.Min(m_MouseStart.X, e.X), Math.Max(m_MouseStart.Y, e.Y), Math.Max(m_MouseStart.X, e.X), Math.Min(m_MouseStart.Y, e.Y))
        End If
        ' Dropping the area makes GetWorldCoordinates fall back to the plain viewport mapping
        ' between presses.
        _CurrentSubTrans = Nothing

    End Sub
    Private Sub m_Cover_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles m_Cover.Paint
        Dim srcRect As Rectangle
        srcRect = New Rectangle(0, 0, m_Cover.Width, m_Cover.Height)
        ' Only copies the back buffer. Content appears on screen only after it has been drawn into
        ' UnderCover.
        e.Graphics.DrawImage(Me.m_UnderCover, 0, 0, srcRect, GraphicsUnit.Pixel)
    End Sub

    ''' <summary>
    ''' A zoom of about 1 is treated as a fresh layout: Size resets base and zoom to the new control
    ''' size and redraws.
    ''' </summary>
    Private Sub m_Cover_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_Cover.Resize

        'it appears, that this is an indicator if an initialization request is done - so we need to
        'set the size to the size of the picturebox.
        If Math.Abs(m_ZoomValue - 1) < 0.0001 Then

            Size(0.0, 0.0, m_Cover.Width, m_Cover.Height, True)
            Return
        End If
        m_Width = m_Cover.Width
        m_Height = m_Cover.Height
        ' Picks the zoom at which a later SetScale reproduces the current pixels-per-unit scale
        ' for the view sharing m_Min, m_Max and m_Margin, taking the larger axis ratio because
        ' SetScale keeps the smaller scale.
        m_ZoomValue = Math.Max((m_GlobalScale * (m_Max.X - m_Min.X)) / (m_Width - 2 * m_Margin.X), _
                            (m_GlobalScale * (m_Max.Y - m_Min.Y)) / (m_Height - 2 * m_Margin.Y))
        ' Re-derives the base from the kept centre pixel, so the centre stays put. SetScale is not
        ' called here.
        m_Base.X = mM0_graf.X - (m_Width / 2) * m_ZoomValue
        m_Base.Y = mM0_graf.Y - (m_Height / 2) * m_ZoomValue

    End Sub

    Private Sub m_Cover_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles m_Cover.MouseWheel
        ' Any wheel movement zooms by one 0.25 step around the mouse position, whatever the size
        ' of Delta.
        If e.Delta >= 0 Then
            ZoomCenter(0.25, e, 0, 0)
        ElseIf e.Delta < 0 Then
            ZoomCenter(-0.25, e, 0, 0)
        End If

    End Sub

    Private Sub m_Cover_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles m_Cover.KeyDown
        ' KeyData includes modifier keys, so for example Shift+F2 matches no case. Add and
        ' Subtract are the numeric keypad keys.
        Select Case e.KeyData

            Case System.Windows.Forms.Keys.Escape
                'Esc pressed -> zoom Status mode cancel
                Escape()

            Case System.Windows.Forms.Keys.F2
                ZoomAll()

            Case System.Windows.Forms.Keys.Add
                ZoomPlus()

            Case System.Windows.Forms.Keys.Subtract
                ZoomMinus()


        End Select

    End Sub

    ''' <summary>
    ''' Each Attach adds a handler, so attaching one observer twice delivers every MouseOverChanged
    ''' twice.
    ''' </summary>
    Public Sub Attach(ByVal observer As IMouseOverObserver) Implements IMouseOverHandler.Attach
        AddHandler MouseOverChanged, AddressOf observer.MouseOverChanged
    End Sub
    Public Sub Detach(ByVal observer As IMouseOverObserver) Implements IMouseOverHandler.Detach
        RemoveHandler MouseOverChanged, AddressOf observer.MouseOverChanged
    End Sub
    Public Event MouseOverChanged(ByVal sender As Object, ByVal e As MouseOverEventArgs) Implements IMouseOverHandler.MouseOverChanged
    Public Sub Add(ByVal mouseOver As IMouseOver) Implements IMouseOverHandler.Add
        ' Duplicates are ignored, so one object is hit-tested once per event.
        If Not _MouseOverList.Contains(mouseOver) Then _MouseOverList.Add(mouseOver)

    End Sub
    Public Sub Remove(ByVal mouseOver As IMouseOver) Implements IMouseOverHandler.Remove
        If _MouseOverList.Contains(mouseOver) Then _MouseOverList.Remove(mouseOver)

    End Sub
    Private Sub OnMouseOverChanged(ByVal mouseOver As IMouseOver)

        RaiseEvent MouseOverChanged(Me, New MouseOverEventArgs(mouseOver))

    End Sub
    Protected Sub OnCoverChanged()
        RaiseEvent CoverChanged(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Adds the Class that implements IMouseClick to the list 
    ''' if it is not already contained
    ''' </summary>
    ''' <param name="mouseClick"></param>
    ''' <remarks></remarks>
    Public Sub MouseClickAdd(ByVal mouseClick As IMouseClick) Implements IMouseClickHandler.Add
        If Not _MouseClickList.Contains(mouseClick) Then _MouseClickList.Add(mouseClick)
    End Sub
    ''' <summary>
    ''' attaches the observer to the MouseClick event of the viewport
    ''' </summary>
    ''' <param name="observer"></param>
    ''' <remarks></remarks>
    Public Sub MouseClickAttach(ByVal observer As IMouseClickObserver) Implements IMouseClickHandler.Attach

        AddHandler MouseClick, AddressOf observer.MouseClick

    End Sub
    Public Sub MouseClickDetach(ByVal observer As IMouseClickObserver) Implements IMouseClickHandler.Detach

        RemoveHandler MouseClick, AddressOf observer.MouseClick

    End Sub
    Public Event MouseClick( _
        ByVal sender As Object, _
        ByVal e As MouseClickEventArgs) Implements IMouseClickHandler.MouseClick
    Public Event DoEdit( _
        ByVal sender As Object, _
        ByVal e As MouseClickEventArgs) Implements IMouseClickHandler.DoEdit
    Public Sub MouseClickRemove(ByVal mouseClick As IMouseClick) Implements IMouseClickHandler.Remove
        If _MouseClickList.Contains(mouseClick) Then _MouseClickList.Remove(mouseClick)

    End Sub

    ''' <summary>
    ''' Editable objects with allowEdit raise DoEdit instead of MouseClick. Every other object
    ''' raises MouseClick.
    ''' </summary>
    Private Sub OnMouseClick(ByVal e As System.Windows.Forms.MouseEventArgs, ByVal mouseClick As IMouseClick)

        'DoEdit or MouseClick
        If TypeOf mouseClick Is IEditable Then
            If DirectCast(mouseClick, IEditable).allowEdit Then
                RaiseEvent DoEdit(Me, New MouseClickEventArgs(e.Button, e.Clicks, e.X, e.Y, e.Delta, mouseClick))
            Else
                RaiseEvent MouseClick(Me, New MouseClickEventArgs(e.Button, e.Clicks, e.X, e.Y, e.Delta, mouseClick))
            End If

        Else
            RaiseEvent MouseClick(Me, New MouseClickEventArgs(e.Button, e.Clicks, e.X, e.Y, e.Delta, mouseClick))
        End If

    End Sub

    Public Sub MouseDragAdd(ByVal dragable As IDragable) Implements IDragHandler.Add
        If Not _MouseDragList.Contains(dragable) Then _MouseDragList.Add(dragable)

    End Sub
    ''' <summary>
    ''' Called by SelectDragable for the chosen object and undone by DeselectDragable. Each call
    ''' adds one more handler, so the two must stay paired.
    ''' </summary>
    Public Sub MouseDragAttach(ByVal dragable As IDragable) Implements IDragHandler.Attach


        AddHandler MouseDrag, AddressOf dragable.OnMouseMove

    End Sub
    Public Sub MouseDragDetach(ByVal dragable As IDragable) Implements IDragHandler.Detach

        RemoveHandler MouseDrag, AddressOf dragable.OnMouseMove

    End Sub
    Public Event MouseDrag( _
        ByVal sender As Object, _
        ByVal e As MouseDragArgs) Implements IDragHandler.MouseDrag
    Public Sub MouseDragRemove(ByVal dragable As IDragable) Implements IDragHandler.Remove
        If _MouseDragList.Contains(dragable) Then _MouseDragList.Remove(dragable)
    End Sub
    Private Sub OnMouseDrag(ByVal e As MouseEventArgs)
        ' Passes the press position m_MouseStart, which is not updated during a drag, so receivers
        ' can measure the total displacement.
        RaiseEvent MouseDrag(Me, New MouseDragArgs(m_MouseStart, e.Button, e.Clicks, e.X, e.Y, e.Delta, _activeDragable))

    End Sub

    'activates the next available dragable item on mouse down
    Private Function SelectDragable(ByVal e As MouseEventArgs) As Boolean
        ' Starts a drag only for the left button and only when none is active. The first dragable
        ' in list order that reports the mouse over it is chosen.
        If _activeDragable Is Nothing And e.Button = MouseButtons.Left Then
            For i As Integer = 0 To _MouseDragList.Count - 1

                If _MouseDragList(i).IsMouseOver(e) Then

                    _activeDragable = _MouseDragList(i)
                    MouseDragAttach(_activeDragable)
                    Return True
                End If

            Next
        End If
        Return False
    End Function
    Private Function DeselectDragable() As Boolean
        ' Releases the dragable and unsubscribes it from MouseDrag. It returns False when no drag
        ' was active.
        If _activeDragable IsNot Nothing Then
            _activeDragable.release()
            MouseDragDetach(_activeDragable)
            _activeDragable = Nothing
            Return True
        End If
        Return False
    End Function


End Class
