' A 3D viewing form built on the 2D view form. It adds two tool strips: one resets the viewport
' rotation to a fixed standard view, and the other nudges the current view by one movement or
' rotation step. The Picture setter moves the ViewBox mouse handlers from the old viewport to the
' new one, so mouse drags reach only the shown 3D viewport. The X, Y and Z keys go through
' PerformClick on the drive buttons, so keyboard and toolbar share one code path.
Imports System
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D

Imports FentaVan
Imports HDFrame
Imports HDFrame.CsDirect
Imports HDFrame.Windows.Forms.DirectGraphics
Imports HDFrame.Windows.Forms.Direct3DGraphics
Imports HDFrame.Math.Vector
Imports HDFrame.Math.Matrix

Public Class frmViewEdit3D
  Inherits frmViewEdit2D

#Region "   --   コンストラクタ   --   "

  Public Sub New()

    ' この呼び出しはデザイナーで必要です。
    InitializeComponent()

    ' InitializeComponent() 呼び出しの後で初期化を追加してください。

    ToolStripContainer1.LeftToolStripPanel.Controls.Add(ModeltoolStrip)
    ' Docking the two strips in the side panels of the container places the model-view buttons on
    ' the left and the move/drive buttons on the right.
    ToolStripContainer1.RightToolStripPanel.Controls.Add(MoveDriveToolStrip)

  End Sub

  ''' <summary>
  ''' Translation step passed to Rot3D.Move for each move click. With the default of 100, three
  ''' clicks of tsbMoveX shift the view by 300.
  ''' </summary>
  Private _deltaMove As Single = 100.0F
  ''' <summary>
  ''' Rotation step in degrees. Because the default is negative, each "plus" drive button rotates by
  ''' -10 and each "Minus" button rotates by +10.
  ''' </summary>
  Private _deltaAngle As Single = -10.0F

  Private Sub frmViewEdit3D_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    ' Every ToolStripButton on a strip shares one handler, which tells the buttons apart by sender
    ' identity. Other item types get no handler.
    For Each item As ToolStripItem In ModeltoolStrip.Items
      If TypeOf item Is ToolStripButton Then
        AddHandler CType(item, ToolStripButton).Click, AddressOf ModelToolStripButton_Click
      End If
    Next item

    For Each item As ToolStripItem In MoveDriveToolStrip.Items
      If TypeOf item Is ToolStripButton Then
        AddHandler CType(item, ToolStripButton).Click, AddressOf MoveDriveToolStripButton_Click
      End If
    Next item

  End Sub

#End Region

#Region "   --   ピクチャー   --   "

  Public Overloads Property Picture() As vp_Picture
    Get
      Return MyBase.Picture
    End Get
    Set(ByVal aValue As vp_Picture)
      ' The old picture's handlers leave ViewBox first, so only the shown picture turns.
      If Picture IsNot Nothing Then
        With CType(Picture.Viewport, vp_Viewport3D)
          RemoveHandler ViewBox.MouseDown, AddressOf .MouseDown3D
          RemoveHandler ViewBox.MouseMove, AddressOf .MouseMove3D
          RemoveHandler ViewBox.MouseUp, AddressOf .MouseUp3D
        End With
      End If
      ' The base setter runs between the RemoveHandler and AddHandler blocks, so the Picture read
      ' below returns the new value.
      MyBase.Picture = aValue

      If aValue IsNot Nothing Then
        With CType(Picture.Viewport, vp_Viewport3D)
          AddHandler ViewBox.MouseDown, AddressOf .MouseDown3D
          AddHandler ViewBox.MouseMove, AddressOf .MouseMove3D
          AddHandler ViewBox.MouseUp, AddressOf .MouseUp3D
        End With
      End If
    End Set
  End Property

#End Region

#Region "   --   ツールスイッチ -- "

  '--- ボタンクリック ---

  Private Sub ModelToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs)

    If Picture Is Nothing Then Exit Sub

    With CType(Picture.Viewport, vp_Viewport3D)
      If TypeOf Picture.Viewport Is vp_Viewport3D Then
        ' Init resets the transform before each preset, so every button gives an absolute view
        ' rather than adding to the current one. For example, Front is RotX(-90), and Back applies
        ' the same tilt and then turns a further 180 about Z.
        .Rot3D.Init()

        If sender Is tsbModelTop Then
          ' nothing
        ElseIf sender Is tsbModelBottom Then
          .Rot3D.RotX(180.0)
        ElseIf sender Is tsbModelLeft Then
          .Rot3D.RotX(-90.0)
          .Rot3D.RotZ(90.0)
        ElseIf sender Is tsbModelRight Then
          .Rot3D.RotX(-90.0)
          .Rot3D.RotZ(-90.0)
        ElseIf sender Is tsbModelFront Then
          .Rot3D.RotX(-90.0)
        ElseIf sender Is tsbModelBack Then
          .Rot3D.RotX(-90.0)
          .Rot3D.RotZ(180.0)
        ElseIf sender Is tsbModelSW Then
          ' Each diagonal view tilts -60 about X and then turns about Z: SW by 40, SE by -40, NE
          ' by -140 and NW by 140.
          .Rot3D.RotX(-60.0)
          .Rot3D.RotZ(40.0)
        ElseIf sender Is tsbModelSE Then
          .Rot3D.RotX(-60.0)
          .Rot3D.RotZ(-40.0)
        ElseIf sender Is tsbModelNE Then
          .Rot3D.RotX(-60.0)
          .Rot3D.RotZ(-140.0)
        ElseIf sender Is tsbModelNW Then
          .Rot3D.RotX(-60.0)
          .Rot3D.RotZ(140.0)
        End If

        ' A redraw is needed after the transform changes, or the new view would not appear until
        ' the next repaint.
        Picture.Viewport.Refresh()
      End If
    End With

  End Sub

  Private Sub MoveDriveToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs)

    If Picture Is Nothing Then Exit Sub

    With CType(Picture.Viewport, vp_Viewport3D)
      If TypeOf Picture.Viewport Is vp_Viewport3D Then
        ' No Init is done here, so each click adds its step to whatever transform is already in
        ' place.
        If sender Is tsbMoveX Then
          .Rot3D.Move(_deltaMove, 0.0, 0.0)
        ElseIf sender Is tsbMoveXMinus Then
          .Rot3D.Move(-_deltaMove, 0.0, 0.0)
        ElseIf sender Is tsbMoveY Then
          .Rot3D.Move(0.0, _deltaMove, 0.0)
        ElseIf sender Is tsbMoveYMinus Then
          .Rot3D.Move(0.0, -_deltaMove, 0.0)
        ElseIf sender Is tsbMoveZ Then
          .Rot3D.Move(0.0, 0.0, _deltaMove)
        ElseIf sender Is tsbMoveZMinus Then
          .Rot3D.Move(0.0, 0.0, -_deltaMove)
        ElseIf sender Is tsbDriveX Then
          .Rot3D.RotX(_deltaAngle)
        ElseIf sender Is tsbDriveXMinus Then
          .Rot3D.RotX(-_deltaAngle)
        ElseIf sender Is tsbDriveY Then
          .Rot3D.RotY(_deltaAngle)
        ElseIf sender Is tsbDriveYMinus Then
          .Rot3D.RotY(-_deltaAngle)
        ElseIf sender Is tsbDriveZ Then
          .Rot3D.RotZ(_deltaAngle)
        ElseIf sender Is tsbDriveZMinus Then
          .Rot3D.RotZ(-_deltaAngle)
        End If

        Picture.Viewport.Refresh()
      End If
    End With

  End Sub

  '--- キーイベント ---

  Private Sub frmViewEdit3D_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

    ' Holding Control picks the "plus" drive button, and the plain key picks the "Minus" one. With
    ' the default step, Ctrl+X rotates -10 about X and X alone rotates +10. Handled is set only
    ' for these three keys, and all other keys pass through untouched.
    Select Case e.KeyCode
      Case Keys.X
        e.Handled = True
        If e.Control = True Then
          tsbDriveX.PerformClick()
        Else
          tsbDriveXMinus.PerformClick()
        End If
      Case Keys.Y
        e.Handled = True
        If e.Control = True Then
          tsbDriveY.PerformClick()
        Else
          tsbDriveYMinus.PerformClick()
        End If
      Case Keys.Z
        e.Handled = True
        If e.Control = True Then
          tsbDriveZ.PerformClick()
        Else
          tsbDriveZMinus.PerformClick()
        End If
      Case Else
        Exit Sub
    End Select

  End Sub


  '--- プロパティ（デリゲート用） ---

  Public Property deltaMove() As Double
    Get
      Return _deltaMove
    End Get
    Set(ByVal aValue As Double)
      ' CSng narrows the value to Single, so the getter can return a slightly different Double.
      ' For example, setting 0.1 reads back as about 0.100000001490116.
      _deltaMove = CSng(aValue)
    End Set
  End Property

  Public Property deltaAngle() As Double
    Get
      Return _deltaAngle
    End Get
    Set(ByVal aValue As Double)
      ' The same Single narrowing applies here, and a negative value keeps the inverted button
      ' direction described at the field.
      _deltaAngle = CSng(aValue)
    End Set
  End Property

#End Region

End Class
