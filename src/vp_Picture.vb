' Top-level group bound to a vp_Viewport whose events drive repainting. On Change it clears the
' viewport's UnderCover image with BackColor, draws the visible tree into it and refreshes Cover.
' On SetLimits it runs Reset, which resets the viewport, lets the children report their extents
' and then calls SetScale. Bounds come from the viewport's Min and Max rather than from the
' children's union, and clearing, printing, DXF export, saving and clipboard copy run through the
' same viewport.
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports FentaVan.Geometrie
Imports FentaVan

''' <summary>
''' Klasse, um Objekte mit PicturBox-Objekten darzustellen.
''' </summary>
<Serializable()> _
Public NotInheritable Class vp_Picture
    Inherits vp_PartPicture

#Region " Properties "

    ''' <summary>
    ''' Same viewport as the inherited ViewPort, held here WithEvents so that the Handles clauses
    ''' below can attach.
    ''' </summary>
    Private WithEvents mViewPort As vp_Viewport

    Private m_BackColor As Color

    Public Overrides Property Visible() As Boolean
        Get
            Return (MyBase.Visible)
        End Get
        Set(ByVal Value As Boolean)
            ' Work happens only on a change. Becoming visible resets and repaints; hiding does
            ' not. With an empty list the base getter stays False, so each assignment of True
            ' repeats Reset and Refresh.
            If (MyBase.Visible <> Value) Then
                MyBase.Visible = Value
                If (Value = True) Then
                    Call Reset()
                    ViewPort.Refresh()
                End If
            End If
        End Set
    End Property

    Private _MeasureDistance As IMeasureDistance
    Public Property MeasureDistance() As IMeasureDistance
        Get
            Return (_MeasureDistance)
        End Get
        Set(ByVal Value As IMeasureDistance)
            _MeasureDistance = Value
        End Set
    End Property

    Private _ContextMenuProvider As IContextMenuProvider
    Public Property ContextMenuProvider() As IContextMenuProvider
        Get
            Return (_ContextMenuProvider)
        End Get
        Set(ByVal Value As IContextMenuProvider)
            _ContextMenuProvider = Value
        End Set
    End Property

    Public Property BackColor() As System.Drawing.Color
        Get
            Return (m_BackColor)
        End Get
        Set(ByVal Value As Color)
            m_BackColor = Value
        End Set
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return (m_ObjList.Count)
        End Get
    End Property
#End Region

#Region " Methode "

    ''' <summary>
    ''' The background defaults to white, and the measure and context-menu helpers are created for
    ''' this picture.
    ''' </summary>
    Public Sub New(ByVal _Viewport As vp_Viewport)
        MyBase.New(_Viewport)

        m_BackColor = Color.White
        Me._MeasureDistance = New MeasureDistance(Me)
        Me._ContextMenuProvider = New ContextMenuProvider(Me)
        mViewPort = _Viewport
    End Sub

    ''' <summary>
    ''' True while a Clear runs. In mViewPort_Change it stops the background wipe when the viewport
    ''' is frozen as well.
    ''' </summary>
    Private _IsClearing As Boolean = False

    ''' <summary>
    ''' Like Clear(), but repaints only when refreshCanvas is True and a Cover exists.
    ''' </summary>
    Public Overloads Sub Clear(ByVal refreshCanvas As Boolean)
        _IsClearing = True
        Call MyBase.Clear()
        mViewPort.Clear()
        If (refreshCanvas = True AndAlso mViewPort.Cover IsNot Nothing) Then
            mViewPort.Refresh()
        End If
        _IsClearing = False
    End Sub

    Public Overrides Sub Clear()
        _IsClearing = True
        Call MyBase.Clear()
        mViewPort.Clear()
        If (mViewPort.Cover IsNot Nothing) Then
            mViewPort.Refresh()
        End If
        _IsClearing = False
    End Sub

    Public Sub CopyToClipboard()
        Call mViewPort.CopyToClipboard()
    End Sub

    ''' <summary>
    ''' Draws in millimetres at scale 1, clipped to the printer's margins. The previous visible clip
    ''' rectangle is restored afterwards.
    ''' </summary>
    Public Overloads Sub Print(ByVal Printer As HDFrame.Print_PHYSICAL, ByVal objG As System.Drawing.Graphics)
        objG.PageUnit = GraphicsUnit.Millimeter
        objG.PageScale = 1
        Dim aSaveClip As RectangleF = objG.VisibleClipBounds
        objG.SetClip(Printer.MarginBounds)
        mViewPort.StartDoc(Printer)
        Call Me.Draw(objG)
        mViewPort.EndDoc()
        objG.SetClip(aSaveClip)
    End Sub 'Print

    ''' <summary>
    ''' Nothing is written unless DXF_Start succeeds. Limits and viewport use Min and Max through
    ''' LConv, in the order x min, x max, y min, y max. The children are exported directly, not
    ''' through the inherited DXF, so this picture's own Transformation is not swapped in.
    ''' </summary>
    Public Overloads Sub DXF(ByVal FileName As String)
        If DXFFormat.Obj.DXF_Start(FileName, 1) Then
            Call DXFFormat.Obj.DXF_Limiten(ViewPort.LConv(ViewPort.Min.X), _
                                            ViewPort.LConv(ViewPort.Max.X), _
                                            ViewPort.LConv(ViewPort.Min.Y), _
                                            ViewPort.LConv(ViewPort.Max.Y))
            Call DXFFormat.Obj.DXF_VPORT(ViewPort.LConv(ViewPort.Min.X), _
                                          ViewPort.LConv(ViewPort.Max.X), _
                                          ViewPort.LConv(ViewPort.Min.Y), _
                                          ViewPort.LConv(ViewPort.Max.Y))
            Call DXFFormat.Obj.DXF_Layer(DXFLayer)

            For i As Integer = 0 To m_ObjList.Count - 1
                If m_ObjList(i).Visible Then
                    m_ObjList(i).DXF()
                End If
            Next
            Call DXFFormat.Obj.DXF_Close()
        End If
    End Sub 'DXF

    ''' <summary>
    ''' Runs only when the viewport has an UnderCover image to draw into.
    ''' </summary>
    Private Sub mViewPort_Change() Handles mViewPort.Change
        If ViewPort.UnderCover IsNot Nothing Then
            Dim objG As Graphics
            objG = Graphics.FromImage(ViewPort.UnderCover)

            ' The wipe is skipped only when a clear is running and the viewport is frozen at the
            ' same time, which leaves the old image in place.
            If _IsClearing = False Or ViewPort.IsFrozen = False Then objG.Clear(m_BackColor)

            If Visible Then
                Call Me.Draw(objG)
            End If
            objG.Dispose()

            If ViewPort.Cover IsNot Nothing Then
                ViewPort.Cover.Refresh()
            End If
        End If
    End Sub

    Public Sub Size(ByVal BasisX As Single, ByVal BasisY As Single, ByVal Width As Single, ByVal Height As Single, ByVal Refresh As Boolean)
        Call mViewPort.Size(BasisX, BasisY, Width, Height, Refresh)
    End Sub

    ''' <summary>
    ''' GIF is the default format.
    ''' </summary>
    Public Sub Save(ByVal FileName As String)
        Me.Save(FileName, ImageFormat.Gif)
    End Sub

    Public Sub Save(ByVal FileName As String, ByVal ImageFormat As ImageFormat)
        Call mViewPort.Save(FileName, ImageFormat)
    End Sub

    ''' <summary>
    ''' The viewport is reset first, then the base Reset has the visible children report their
    ''' points, and SetScale runs last.
    ''' </summary>
    Public Overrides Sub Reset()
        Call mViewPort.Reset()
        Call MyBase.Reset()
        mViewPort.SetScale()
    End Sub

    ''' <summary>
    ''' Min (0, 0) and Max (200, 100) give width 200 and height 100. Unlike the base, this does not
    ''' rebuild the area polygon.
    ''' </summary>
    Protected Overrides Sub SetBounds()
        mBounds.X = ViewPort.Min.X
        mBounds.Y = ViewPort.Min.Y
        mBounds.Width = ViewPort.Max.X - ViewPort.Min.X
        mBounds.Height = ViewPort.Max.Y - ViewPort.Min.Y
    End Sub

    ''' <summary>
    ''' New viewport limits trigger a full Reset.
    ''' </summary>
    Private Sub mViewPort_SetLimits(ByVal Sender As Object, ByVal e As EventArgs) Handles mViewPort.SetLimits
        Call Me.Reset()
    End Sub

#End Region

End Class 'vp_Picture
