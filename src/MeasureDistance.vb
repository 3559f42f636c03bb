Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' 测量两点间的距离类
''' </summary>
''' <remarks></remarks>
Public Class MeasureDistance : Implements IMeasureDistance

#Region "Declare"

    Private _IsMeasuring As Boolean = False
    Private _Parent As vp_ViewBase = Nothing
    Private _StartPoint As vp_Point = Nothing
    Private _EndPoint As vp_Point = Nothing
    ''' <summary>
    ''' _tmpPoint and _minMouseDistance are scratch state shared across the recursive SearchPoint
    ''' calls: the best vertex found so far and its pixel distance from the mouse.
    ''' </summary>
    Private _tmpPoint As vp_Point = Nothing
    Private _MousePoint As PointF = New PointF
    Private _minMouseDistance As Double = Double.MaxValue
    ''' <summary>
    ''' Snap radius in pixels, compared with the distance between the mouse and each vertex's
    ''' XDraw/YDraw position.
    ''' </summary>
    Private _SnapRadius As Int32 = 5
    ''' <summary>
    ''' Loaded from a resource embedded in this assembly when the object is created.
    ''' </summary>
    Private _MeasureCursor As New Cursor(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("FentaVan.ViewGraphic.MeasureCursor.cur"))
    ''' <summary>
    ''' Holds the cursor that was on the Cover before Start, so StopMeasure can put it back.
    ''' </summary>
    Private _BufferCursor As Cursor

#End Region

#Region "Events"

    Public Event Started As IMeasureDistance.StartedEventHandler Implements IMeasureDistance.Started
    Public Event Stoped As IMeasureDistance.StopedEventHandler Implements IMeasureDistance.Stoped

#End Region

#Region "Sub New"

    Public Sub New(parent As vp_ViewBase)
        Me._Parent = parent
    End Sub

#End Region

#Region "Property"

    ''' <summary>
    ''' 距离
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Distance As Double Implements IMeasureDistance.Distance
        Get
            ' 0 until both points are set; otherwise the full 3D distance between the snapped
            ' model points, not between their screen positions.
            If (Me._StartPoint Is Nothing) Or (Me._EndPoint Is Nothing) Then
                Return 0
            Else
                Return Geo.Distance(Me._StartPoint, Me._EndPoint)
            End If
        End Get
    End Property

    ''' <summary>
    ''' 终点
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property EndPoint As vp_Point Implements IMeasureDistance.EndPoint
        Get
            Return Me._EndPoint
        End Get
    End Property

    ''' <summary>
    ''' 是否正在测量
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsMeasuring As Boolean Implements IMeasureDistance.IsMeasuring
        Get
            Return Me._IsMeasuring
        End Get
    End Property

    ''' <summary>
    ''' 起点
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property StartPoint As vp_Point Implements IMeasureDistance.StartPoint
        Get
            Return Me._StartPoint
        End Get
    End Property

#End Region

#Region "Function"

    ''' <summary>
    ''' 开始测量
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Start() Implements IMeasureDistance.Start
        ' Without a Cover nothing happens: no handlers, no state change and no Started event.
        If Me._Parent.Viewport.Cover IsNot Nothing Then '开始测量
            '绑定事件
            AddHandler Me._Parent.Viewport.Cover.MouseDown, AddressOf Cover_MouseDown
            AddHandler Me._Parent.Viewport.Cover.MouseMove, AddressOf Cover_MouseMove
            AddHandler Me._Parent.Viewport.Cover.KeyDown, AddressOf Cover_KeyDown
            '数据清零
            Me.Clear()
            '光标改变
            Me._BufferCursor = Me._Parent.Viewport.Cover.Cursor
            Me._Parent.Viewport.Cover.Cursor = Me._MeasureCursor
            Me._IsMeasuring = True
            Me.OnStarted()
        End If
    End Sub

    ''' <summary>
    ''' 中断测量
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AbortMeasure() Implements IMeasureDistance.AbortMeasure
        '清空数据并撤销事件
        Me.Clear()
        ' Clearing before stopping means Stoped handlers see both points as Nothing and Distance
        ' as 0, which tells an abort apart from a finished measurement.
        Me.StopMeasure()
    End Sub

#Region "Events"

    Private Sub Cover_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        '判断是否结束测量
        If e.Button = Windows.Forms.MouseButtons.Right Then
            '结束测量
            Me.AbortMeasure()
            Exit Sub
        End If
        ' Only a left click can set the start point; if no vertex is within the snap radius,
        ' GetPoint returns Nothing and the click is ignored.
        If Me.StartPoint Is Nothing Then '设置起点
            If e.Button = Windows.Forms.MouseButtons.Left Then
                Me._StartPoint = Me.GetPoint(e)
            End If
        Else
            ' Once a start point exists, any button other than right sets the end point. A click
            ' away from vertices leaves it Nothing and measuring continues.
            Me._EndPoint = Me.GetPoint(e)
            If Me.EndPoint IsNot Nothing Then
                '测量结束
                Me.StopMeasure()
            End If
        End If
    End Sub

    Private Sub Cover_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        If Me.StartPoint IsNot Nothing Then '画线
            ' Each move paints the UnderCover image over the whole Cover to erase the previous
            ' line, then draws the new line from the start point's drawing position to the cursor.
            ' The control does not keep this drawing, and StopMeasure's Invalidate repaints it
            ' away.
            Dim rect As New Rectangle(0, 0, Me._Parent.Viewport.Cover.Width, Me._Parent.Viewport.Cover.Height)
            Using gp As Graphics = Me._Parent.Viewport.Cover.CreateGraphics
                gp.DrawImage(Me._Parent.Viewport.UnderCover, 0, 0, rect, GraphicsUnit.Pixel)
                gp.DrawLine(Pens.Black, Me.StartPoint.XDraw, Me.StartPoint.YDraw, CSng(e.X), CSng(e.Y))
            End Using
        End If
    End Sub

    Private Sub Cover_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyData
            ' KeyData includes modifier keys, so Escape aborts only when pressed alone.
            Case Keys.Escape
                '结束测量
                Me.AbortMeasure()
        End Select
    End Sub

#End Region

#Region "Private"

    ''' <summary>
    ''' 获取捕捉到点
    ''' </summary>
    ''' <param name="e"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetPoint(e As System.Windows.Forms.MouseEventArgs) As vp_Point
        Me._MousePoint = e.Location
        ' These are reset so that a click with no vertex in range returns Nothing, and so that
        ' each click snaps to the vertex nearest to it.
        Me._tmpPoint = Nothing
        Me._minMouseDistance = Double.MaxValue
        Me.SearchPoint(Me._Parent)
        Return Me._tmpPoint
    End Function

    ''' <summary>
    ''' 捕捉点
    ''' </summary>
    ''' <param name="comp"></param>
    ''' <remarks></remarks>
    Private Sub SearchPoint(comp As HDFrame.Common.IComposite(Of vp_ViewBase))
        ' A node without a list ends this branch of the search.
        If comp.List Is Nothing Then
            Exit Sub
        End If
        Dim tmpDistance As Double = 0
        For i As Int32 = 0 To comp.List.Count - 1
            ' Hidden items are skipped together with everything beneath them.
            If comp.List(i).Visible Then '如果显示
                ' Lines offer both ends, polylines and polygons every vertex, and circles only
                ' their centre.
                If TypeOf comp.List(i) Is vp_Line Then
                    Dim tmpL As vp_Line = comp.List(i)
                    '起点
                    tmpDistance = System.Math.Sqrt(((Me._MousePoint.X - tmpL.StartPoint.XDraw) ^ 2) + ((Me._MousePoint.Y - tmpL.StartPoint.YDraw) ^ 2))
                    ' The distance must be strictly below both the radius and the best so far, so
                    ' an equally close vertex does not replace an earlier one and the first found
                    ' wins a tie.
                    If (tmpDistance < Me._SnapRadius) And (tmpDistance < Me._minMouseDistance) Then
                        Me._minMouseDistance = tmpDistance
                        Me._tmpPoint = tmpL.StartPoint
                    End If
                    '终点
                    tmpDistance = System.Math.Sqrt(((Me._MousePoint.X - tmpL.EndPoint.XDraw) ^ 2) + ((Me._MousePoint.Y - tmpL.EndPoint.YDraw) ^ 2))
                    If (tmpDistance < Me._SnapRadius) And (tmpDistance < Me._minMouseDistance) Then
                        Me._minMouseDistance = tmpDistance
                        Me._tmpPoint = tmpL.EndPoint
                    End If
                ElseIf TypeOf comp.List(i) Is vp_PolyLine Then
                    Dim tmpPL As vp_PolyLine = comp.List(i)
                    For j As Int32 = 0 To tmpPL.Count - 1
                        tmpDistance = System.Math.Sqrt(((Me._MousePoint.X - tmpPL(j).XDraw) ^ 2) + ((Me._MousePoint.Y - tmpPL(j).YDraw) ^ 2))
                        If (tmpDistance < Me._SnapRadius) And (tmpDistance < Me._minMouseDistance) Then
                            Me._minMouseDistance = tmpDistance
                            Me._tmpPoint = tmpPL(j)
                        End If
                    Next
                ElseIf TypeOf comp.List(i) Is vp_Polygon Then
                    Dim tmpPy As vp_Polygon = comp.List(i)
                    For j As Int32 = 0 To tmpPy.Count - 1
                        tmpDistance = System.Math.Sqrt(((Me._MousePoint.X - tmpPy(j).XDraw) ^ 2) + ((Me._MousePoint.Y - tmpPy(j).YDraw) ^ 2))
                        If (tmpDistance < Me._SnapRadius) And (tmpDistance < Me._minMouseDistance) Then
                            Me._minMouseDistance = tmpDistance
                            Me._tmpPoint = tmpPy(j)
                        End If
                    Next
                ElseIf TypeOf comp.List(i) Is vp_Circle Then
                    Dim tmpC As vp_Circle = comp.List(i)
                    tmpDistance = System.Math.Sqrt(((Me._MousePoint.X - tmpC.MPoint.XDraw) ^ 2) + ((Me._MousePoint.Y - tmpC.MPoint.YDraw) ^ 2))
                    If (tmpDistance < Me._SnapRadius) And (tmpDistance < Me._minMouseDistance) Then
                        Me._minMouseDistance = tmpDistance
                        Me._tmpPoint = tmpC.MPoint
                    End If
                End If
                ' Every visible child is searched recursively whatever its type, so nested groups
                ' are covered.
                Me.SearchPoint(comp.List(i))
            End If
        Next
    End Sub

    ''' <summary>
    ''' 清空数据
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Clear()
        '数据清零
        Me._StartPoint = Nothing
        Me._EndPoint = Nothing
        Me._tmpPoint = Nothing
        Me._minMouseDistance = Double.MaxValue
    End Sub

    ''' <summary>
    ''' 停止测量
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub StopMeasure()
        ' Handlers are removed and the saved cursor is restored only if the Cover still exists,
        ' while IsMeasuring is reset and Stoped raised in either case. Invalidate clears the line
        ' drawn directly on the Cover.
        If Me._Parent.Viewport.Cover IsNot Nothing Then
            '停止测量
            RemoveHandler Me._Parent.Viewport.Cover.MouseDown, AddressOf Cover_MouseDown
            RemoveHandler Me._Parent.Viewport.Cover.MouseMove, AddressOf Cover_MouseMove
            RemoveHandler Me._Parent.Viewport.Cover.KeyDown, AddressOf Cover_KeyDown
            Me._Parent.Viewport.Cover.Cursor = Me._BufferCursor
            Me._Parent.Viewport.Cover.Invalidate()
        End If
        Me._IsMeasuring = False
        Me.OnStoped()
    End Sub

#End Region

#End Region

#Region "Event Invoke"
    ''' <summary>
    ''' 开始测量
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub OnStarted()
        RaiseEvent Started(Me, EventArgs.Empty)
    End Sub
    ''' <summary>
    ''' 内部结束测量 测量完成
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub OnStoped()
        RaiseEvent Stoped(Me, EventArgs.Empty)
    End Sub
#End Region

End Class
