' Groups child view objects into one ordered list that is drawn and exported in index order, so
' later entries paint over earlier ones and the reordering methods control stacking. An optional
' matrix is swapped into the viewport while the children draw or export, then restored. Its cached
' inverse maps main-world points into the group, and the group's bounds, mapped by the matrix,
' form the polygon that IsEnter tests. Geometric edits are forwarded to each child, with the
' viewport's MinMaxXYLocked flag set while the group is hidden. SetMinMax resets the visible
' children and unions their bounds.
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports FentaVan.Geometrie
Imports FentaVan
Imports System.Math

''' <summary>
''' Klasse, um Objekte mit Hilfe von ViewObjekten darzustellen.
''' </summary>
<Serializable()> _
Public Class vp_PartPicture
    Inherits vp_ViewBase
    Implements ISubTransformationAera


#Region "Fields"

    '''<summary>
    ''' View-Object-List (Liste, um die Objekte einzufügen!)
    '''</summary>
    Protected m_ObjList As List(Of vp_ViewBase)

    ''' <summary>
    ''' Kept in step with m_inverse by the Transformation setter.
    ''' </summary>
    Private m_Transformation As System.Drawing.Drawing2D.Matrix
    ''' <summary>
    ''' Nothing when there is no matrix or it cannot be inverted; IsEnter and GetWorldCoordinates
    ''' treat that as having no sub-area.
    ''' </summary>
    Private m_inverse As System.Drawing.Drawing2D.Matrix
    ''' <summary>
    ''' One-element buffer reused by IsEnter and GetWorldCoordinates, because Matrix.TransformPoints
    ''' works on arrays.
    ''' </summary>
    Private pts() As PointF = New PointF(0) {}
    ''' <summary>
    ''' Corners of mBounds in order around the rectangle, mapped by the matrix. SetBounds and the
    ''' Transformation setter refresh it.
    ''' </summary>
    Private areaPoints() As PointF = New PointF(3) {}


#End Region

#Region "Properties"
    Public Overridable Property Transformation() As System.Drawing.Drawing2D.Matrix
        Get
            Return m_Transformation
        End Get
        Set(ByVal Value As System.Drawing.Drawing2D.Matrix)
            m_Transformation = Value
            If Not (Value Is Nothing) Then
                ' The inverse is a clone, so inverting it leaves the caller's matrix unchanged.
                If m_Transformation.IsInvertible = True Then
                    m_inverse = Value.Clone()
                    m_inverse.Invert()
                Else : m_inverse = Nothing
                End If
            Else : m_inverse = Nothing
            End If
            ' The area polygon is rebuilt from the current mBounds with the new matrix.
            Call SetAreaPoints()
        End Set
    End Property

    Public Overrides Property Visible() As Boolean
        Get
            ' An empty group reads as hidden whatever flag was set, which also skips drawing,
            ' export and bounds updates for it.
            If List.Count = 0 Then
                Return (False)
            Else
                Return (MyBase.Visible)
            End If
        End Get
        Set(ByVal Value As Boolean)
            MyBase.Visible = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Index in the list, which is the draw order, or -1 when the object is absent. Setting it
    ''' removes the object and reinserts it at the value, with negatives taken as 0: in [A, B, C],
    ''' ZOrder(A) = 2 gives [B, C, A]. A value above the remaining count makes List.Insert throw
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Default Public Property ZOrder(ByVal ViewObj As vp_ViewBase) As Integer
        Get
            If m_ObjList.Contains(ViewObj) Then
                Return (m_ObjList.IndexOf(ViewObj))
            Else : Return (-1)
            End If
        End Get
        Set(ByVal value As Integer)
            If m_ObjList.Contains(ViewObj) Then
                m_ObjList.Remove(ViewObj)
                m_ObjList.Insert(Math.Max(0, value), ViewObj)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns m_ObjList itself, so objects added through it skip Add's ViewPort assignment.
    ''' </summary>
    Public Overrides ReadOnly Property List() As System.Collections.Generic.List(Of vp_ViewBase)
        Get
            Return (m_ObjList)
        End Get

    End Property

#Region " Methode "
    Public Sub New()
        m_ObjList = New List(Of vp_ViewBase)
        m_ObjList.Clear()
    End Sub

    Public Sub New(ByVal _Viewport As vp_Viewport)
        m_ObjList = New List(Of vp_ViewBase)
        ViewPort = _Viewport
        m_ObjList.Clear()
    End Sub

    ''' <summary>
    ''' The child takes this group's viewport before it is appended on top. Nothing is ignored, and
    ''' no duplicate check is made.
    ''' </summary>
    Public Sub Add(ByVal ViewObj As vp_ViewBase)
        If Not (ViewObj Is Nothing) Then
            ViewObj.ViewPort = ViewPort
            m_ObjList.Add(ViewObj)
        End If
    End Sub

    Public Sub Remove(ByVal ViewObj As vp_ViewBase)
        If Not (ViewObj Is Nothing) Then
            m_ObjList.Remove(ViewObj)
        End If
    End Sub

    ''' <summary>
    ''' Index 0 is drawn first, so the object ends up beneath all others.
    ''' </summary>
    Public Sub BringToBack(ByVal viewObj As vp_ViewBase)
        If m_ObjList.Contains(viewObj) Then
            m_ObjList.Remove(viewObj)
            m_ObjList.Insert(0, viewObj)
        End If
    End Sub

    ''' <summary>
    ''' Puts the object directly beneath the reference, using the reference's index after the
    ''' removal: [A, B, C] with C under B gives [A, C, B]. If the reference is not in the list, the
    ''' object goes to index 0.
    ''' </summary>
    Public Sub BringToBack(ByVal viewObj As vp_ViewBase, ByVal refrenceViewObj As vp_ViewBase)
        If m_ObjList.Contains(viewObj) Then
            Dim idx As Integer = 0
            m_ObjList.Remove(viewObj)
            If m_ObjList.Contains(refrenceViewObj) Then
                idx = m_ObjList.IndexOf(refrenceViewObj)
            End If
            m_ObjList.Insert(idx, viewObj)
        End If
    End Sub

    ''' <summary>
    ''' The last entry is drawn last and so lies on top.
    ''' </summary>
    Public Sub BringToFront(ByVal viewObj As vp_ViewBase)
        If m_ObjList.Contains(viewObj) Then
            m_ObjList.Remove(viewObj)
            m_ObjList.Add(viewObj)
        End If
    End Sub

    ''' <summary>
    ''' Places the object directly above the reference: [A, B, C] with A above B gives [B, A, C].
    ''' The default index is taken before the removal and so equals the shortened count, which means
    ''' a missing reference appends at the end.
    ''' </summary>
    Public Sub BringToFront(ByVal viewObj As vp_ViewBase, ByVal refrenceViewObj As vp_ViewBase)
        If m_ObjList.Contains(viewObj) Then
            Dim idx As Integer = m_ObjList.Count - 1
            m_ObjList.Remove(viewObj)
            If m_ObjList.Contains(refrenceViewObj) Then
                idx = m_ObjList.IndexOf(refrenceViewObj) + 1
            End If
            m_ObjList.Insert(idx, viewObj)
        End If
    End Sub

    ''' <summary>
    ''' ClearList disposes the children before the list is emptied.
    ''' </summary>
    Public Overrides Sub Clear()
        ClearList(m_ObjList)
        m_ObjList.Clear()
    End Sub

    ''' <summary>
    ''' Mouse handling is switched off before disposal, and nested groups are emptied before they
    ''' themselves are disposed.
    ''' </summary>
    Private Sub ClearList(ByVal viewList As List(Of vp_ViewBase))
        For i As Integer = 0 To viewList.Count - 1
            Dim viewObj As vp_ViewBase = viewList(i)

            If TypeOf viewObj Is IMouseClick Then
                Dim icc As IMouseClick = CType(viewObj, IMouseClick)
                icc.allowMouseOver = False
                icc.allowMouseClick = False
            End If

            If TypeOf viewObj Is vp_PartPicture Then
                ClearList(CType(viewObj, vp_PartPicture).List)
                viewObj.Clear()
            End If
            viewObj.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' For the children's draw calls, the viewport's matrix is replaced, not combined, with this
    ''' group's, and put back afterwards.
    ''' </summary>
    Public Overrides Sub Draw(ByRef objG As System.Drawing.Graphics)

        If Visible Then
            If Not Me.Transformation Is Nothing Then
                Dim savedTransformation As System.Drawing.Drawing2D.Matrix = Viewport.Transformation
                Viewport.Transformation = Me.Transformation
                For i As Integer = 0 To m_ObjList.Count - 1
                    If m_ObjList(i).Visible Then
                        m_ObjList(i).Draw(objG)
                    End If
                Next
                Viewport.Transformation = savedTransformation
            Else
                For i As Integer = 0 To m_ObjList.Count - 1
                    If m_ObjList(i).Visible Then
                        m_ObjList(i).Draw(objG)
                    End If
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same swap-and-restore pattern as Draw, applied to export.
    ''' </summary>
    Public Overrides Sub DXF()

        If Visible = False Then Exit Sub

        If Not Me.Transformation Is Nothing Then
            Dim savedTransformation As System.Drawing.Drawing2D.Matrix = Viewport.Transformation
            Viewport.Transformation = Me.Transformation
            For i As Integer = 0 To m_ObjList.Count - 1
                If m_ObjList(i).Visible Then
                    m_ObjList(i).DXF()
                End If
            Next
            Viewport.Transformation = savedTransformation
        Else
            For i As Integer = 0 To m_ObjList.Count - 1
                If m_ObjList(i).Visible Then
                    m_ObjList(i).DXF()
                End If
            Next
        End If


    End Sub 'DXF

    ''' <summary>
    ''' MinMaxXYLocked is set only while the group is hidden and then restored to its saved value.
    ''' No SetMinMax follows here, so this group's mBounds changes only on a later update.
    ''' </summary>
    Public Overrides Sub Mirror(ByVal BasisPoint As vp_Point, ByVal Angle As Double)

        Dim saved As Boolean = Viewport.MinMaxXYLocked

        If Visible = False Then
            Viewport.MinMaxXYLocked = True
        End If

        For i As Integer = 0 To m_ObjList.Count - 1
            m_ObjList(i).Mirror(BasisPoint, Angle)
        Next

        If Visible = False Then
            Viewport.MinMaxXYLocked = saved
        End If

    End Sub

    ''' <summary>
    ''' The SetMinMax after forwarding refreshes this group's bounds, and does nothing while the
    ''' group is hidden.
    ''' </summary>
    Public Overrides Sub Move(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)

        Dim saved As Boolean = Viewport.MinMaxXYLocked

        If Visible = False Then
            Viewport.MinMaxXYLocked = True
        End If

        For i As Integer = 0 To m_ObjList.Count - 1
            m_ObjList(i).Move(dx, dy, dz)
        Next
        Call SetMinMax()

        If Visible = False Then
            Viewport.MinMaxXYLocked = saved
        End If

    End Sub

    ''' <summary>
    ''' As in Mirror, no SetMinMax follows the forwarded rotation.
    ''' </summary>
    Public Overrides Sub Drive(ByVal DrivePoint As vp_Point, ByVal Angle As Double)

        Dim saved As Boolean = Viewport.MinMaxXYLocked

        If Visible = False Then
            Viewport.MinMaxXYLocked = True
        End If

        For i As Integer = 0 To m_ObjList.Count - 1
            m_ObjList(i).Drive(DrivePoint, Angle)
        Next

        If Visible = False Then
            Viewport.MinMaxXYLocked = saved
        End If

    End Sub

    Public Overridable Sub Print(ByRef objG As System.Drawing.Graphics)
        Me.Print(objG, 1)
    End Sub

    ''' <summary>
    ''' StartDoc must come before Draw and EndDoc after it. The overload without zoom passes 1.
    ''' </summary>
    Public Overridable Sub Print(ByRef objG As System.Drawing.Graphics, ByVal zoom As Double)

        Viewport.StartDoc(zoom)
        Call Me.Draw(objG)
        Viewport.EndDoc()

    End Sub 'Print

    Public Overrides Sub Reset()

        If Visible Then
            Call SetMinMax()
        End If

    End Sub 'Reset

    ''' <summary>
    ''' Each visible child is reset so that its own bounds are current before SetBounds unions them.
    ''' </summary>
    Protected Overrides Sub SetMinMax()

        If Visible Then
            For i As Integer = 0 To m_ObjList.Count - 1
                If m_ObjList(i).Visible Then
                    m_ObjList(i).Reset()
                End If
            Next
            Call SetBounds()
        End If

    End Sub 'SetMinMax

    ''' <summary>
    ''' Union of the visible children's boxes: (0, 0, 10, 5) and (8, -2, 4, 4) give min (0, -2) and
    ''' max (12, 5), so X 0, Y -2, width 12 and height 7. Min starts at Single.MaxValue and max at
    ''' Single.MinValue, so with no visible child max.X stays below min.X.
    ''' </summary>
    Protected Overrides Sub SetBounds()
        Dim min As New PointF(Single.MaxValue, Single.MaxValue)
        Dim max As New PointF(Single.MinValue, Single.MinValue)

        ' An empty list, or one with no visible child, keeps the previous bounds.
        If m_ObjList.Count = 0 Then Exit Sub

        For i As Integer = 0 To m_ObjList.Count - 1
            If m_ObjList(i).Visible Then
                min.X = Math.Min(min.X, m_ObjList(i).Bounds.X)
                max.X = Math.Max(max.X, m_ObjList(i).Bounds.X + m_ObjList(i).Bounds.Width)
                min.Y = Math.Min(min.Y, m_ObjList(i).Bounds.Y)
                max.Y = Math.Max(max.Y, m_ObjList(i).Bounds.Y + m_ObjList(i).Bounds.Height)
            End If
        Next
        If max.X < min.X Then Exit Sub

        mBounds.X = min.X
        mBounds.Y = min.Y
        mBounds.Width = max.X - min.X
        mBounds.Height = max.Y - min.Y
        SetAreaPoints()

    End Sub

    ''' <summary>
    ''' Without a matrix the polygon is the plain rectangle. With a translation by (100, 50), the
    ''' corner (0, 0) becomes (100, 50).
    ''' </summary>
    Private Sub SetAreaPoints()

        areaPoints(0).X = mBounds.X
        areaPoints(0).Y = mBounds.Y
        areaPoints(1).X = areaPoints(0).X + mBounds.Width
        areaPoints(1).Y = areaPoints(0).Y
        areaPoints(2).X = areaPoints(1).X
        areaPoints(2).Y = areaPoints(0).Y + mBounds.Height
        areaPoints(3).X = areaPoints(0).X
        areaPoints(3).Y = areaPoints(2).Y

        If Not Me.Transformation Is Nothing Then
            Me.Transformation.TransformPoints(areaPoints)
        End If

    End Sub

    ''' <summary>
    ''' Walks the tree depth first through each List, giving every descendant this group's ViewPort.
    ''' An object whose List is Nothing ends that branch.
    ''' </summary>
    Private Sub SetViewPort(ByVal obj As vp_ViewBase)
        If obj IsNot Nothing AndAlso obj.List IsNot Nothing Then
            For i As Integer = 0 To obj.List.Count - 1
                obj.List(i).ViewPort = ViewPort
                SetViewPort(obj.List(i))
            Next
        End If
    End Sub

    ''' <summary>
    ''' After the base clone, the copy and all its descendants are pointed at this group's ViewPort.
    ''' </summary>
    Public Overrides Function Clone() As vp_ViewBase
        Dim newObj As vp_PartPicture = CType(MyBase.Clone(), vp_PartPicture)
        newObj.ViewPort = ViewPort
        SetViewPort(newObj)
        Return newObj
    End Function

    ''' <summary>
    ''' Same locking and bounds refresh as Move.
    ''' </summary>
    Public Overrides Sub Scaling(ByVal x As Double, ByVal y As Double, ByVal z As Double)
        Dim saved As Boolean = ViewPort.MinMaxXYLocked

        If Visible = False Then
            ViewPort.MinMaxXYLocked = True
        End If

        For i As Integer = 0 To m_ObjList.Count - 1
            m_ObjList(i).Scaling(x, y, z)
        Next
        Call SetMinMax()

        If Visible = False Then
            ViewPort.MinMaxXYLocked = saved
        End If
    End Sub

    ''' <summary>
    ''' SetBounds runs first so that the minimum corner is current; bounds X 2, Y 3 and MoveTo(10,
    ''' 10, 0) call Move(8, 7, 0). z goes on as the Z shift itself, not as a difference.
    ''' </summary>
    Protected Overrides Sub MoveTo(ByVal x As Double, ByVal y As Double, ByVal z As Double)
        Call SetBounds()
        Call Move(x - Bounds.X, y - Bounds.Y, z)
    End Sub

    ''' <summary>
    ''' The point is in main-world coordinates and is tested against the mapped bounds polygon.
    ''' Without a usable matrix the group claims no area.
    ''' </summary>
    Public Function IsEnter(ByVal x As Double, ByVal y As Double) As Boolean Implements ISubTransformationAera.IsEnter
        If Me.Transformation Is Nothing OrElse m_inverse Is Nothing Then
            Return False
        End If
        pts(0).X = CSng(x)
        pts(0).Y = CSng(y)
        Return Geo.PointInPolygon(areaPoints, pts(0))
    End Function


    ''' <summary>
    ''' Without a usable matrix the point passes through unchanged. Otherwise the inverse maps it,
    ''' so for a translation by (100, 50), (110, 60) becomes (10, 10). Values pass through Single on
    ''' the way.
    ''' </summary>
    Public Sub GetWorldCoordinates(ByVal xMainWorld As Double, ByVal yMainWorld As Double, _
                                   ByRef xSubWorld As Double, ByRef ySubWorld As Double) Implements ISubTransformationAera.GetWorldCoordinates

        If Me.Transformation Is Nothing OrElse m_inverse Is Nothing Then
            xSubWorld = xMainWorld
            ySubWorld = yMainWorld
            Exit Sub
        End If

        pts(0).X = CSng(xMainWorld)
        pts(0).Y = CSng(yMainWorld)
        m_inverse.TransformPoints(pts)

        xSubWorld = pts(0).X
        ySubWorld = pts(0).Y
    End Sub


#End Region

End Class 'vp_PartPicture
