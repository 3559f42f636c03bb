Imports System.Runtime.Serialization

''' <summary>
''' Base of every drawing object: it knows its viewport, draws, exports to DXF, reports its limits
''' and can be moved, turned, mirrored and scaled. Groups hold their children in List.
''' </summary>
<System.Serializable()> _
Public MustInherit Class vp_ViewBase
    Implements HDFrame.Common.IComposite(Of vp_ViewBase)

#Region " Fields "
    ''' <summary>
    ''' Not part of a serialized copy; Clone hands the same viewport to the copy.
    ''' </summary>
    <NonSerialized()> _
    Private mViewport As vp_Viewport

    Private mVisible As Boolean = True
    Private mTag As Object
    Private mDXFLayer As String = String.Empty

    ''' <summary>
    ''' The limits of the object in world coordinates, kept by SetBounds.
    ''' </summary>
    Protected mBounds As RectangleF
#End Region

#Region " Properties "
    Public Overridable Property Viewport() As vp_Viewport
        Get
            Return mViewport
        End Get
        Set(ByVal value As vp_Viewport)
            mViewport = value
        End Set
    End Property

    ''' <summary>
    ''' Hidden objects neither draw nor widen the viewport limits.
    ''' </summary>
    Public Overridable Property Visible() As Boolean
        Get
            Return mVisible
        End Get
        Set(ByVal Value As Boolean)
            mVisible = Value
        End Set
    End Property

    Public Property Tag() As Object
        Get
            Return mTag
        End Get
        Set(ByVal Value As Object)
            mTag = Value
        End Set
    End Property

    ''' <summary>
    ''' The DXF layer; an object without a layer of its own uses the viewport's.
    ''' </summary>
    Public Property DXFLayer() As String
        Get
            If String.IsNullOrEmpty(mDXFLayer) AndAlso Viewport IsNot Nothing Then
                Return Viewport.DXFLayer
            End If
            Return mDXFLayer
        End Get
        Set(ByVal Value As String)
            mDXFLayer = Value
        End Set
    End Property

    Public ReadOnly Property Bounds() As RectangleF
        Get
            Return mBounds
        End Get
    End Property

    ''' <summary>
    ''' The children of a group; Nothing for a single object.
    ''' </summary>
    Public Overridable ReadOnly Property List() As List(Of vp_ViewBase) Implements HDFrame.Common.IComposite(Of vp_ViewBase).List
        Get
            Return Nothing
        End Get
    End Property
#End Region

#Region " Methode "
    Public Overridable Sub Clear()
    End Sub

    Public Overridable Sub Dispose()
    End Sub

    ''' <summary>
    ''' A deep copy made through serialization. The viewport is not copied: the copy gets the same
    ''' viewport as this object.
    ''' </summary>
    Public Overridable Function Clone() As vp_ViewBase
        Dim context As New StreamingContext(StreamingContextStates.Clone)
        Dim selector As New SurrogateSelector()
        selector.AddSurrogate(GetType(Drawing2D.Matrix), context, New MatrixSurrogate())
        Dim formatter As New Formatters.Binary.BinaryFormatter(selector, context)
        Using stream As New System.IO.MemoryStream()
            formatter.Serialize(stream, Me)
            stream.Position = 0
            Dim newObj As vp_ViewBase = CType(formatter.Deserialize(stream), vp_ViewBase)
            newObj.Viewport = Viewport
            Return newObj
        End Using
    End Function

    Public Overridable Sub Move(ByVal dx As Double, ByVal dy As Double)
        Move(dx, dy, 0)
    End Sub

    ''' <summary>
    ''' False unless the object tests the mouse position itself.
    ''' </summary>
    Public Overridable Function IsMouseOver(ByRef e As System.Windows.Forms.MouseEventArgs) As Boolean
        Return False
    End Function

    Public MustOverride Sub Draw(ByRef objG As System.Drawing.Graphics)
    Public MustOverride Sub DXF()
    Public MustOverride Sub Move(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
    Public MustOverride Sub Drive(ByVal DrivePoint As vp_Point, ByVal Angle As Double)
    Public MustOverride Sub Mirror(ByVal BasisPoint As vp_Point, ByVal Angle As Double)
    Public MustOverride Sub Reset()
    Public MustOverride Sub Scaling(ByVal x As Double, ByVal y As Double, ByVal z As Double)
    Protected MustOverride Sub SetBounds()
    Protected MustOverride Sub SetMinMax()
    Protected MustOverride Sub MoveTo(ByVal x As Double, ByVal y As Double, ByVal z As Double)
#End Region

    ''' <summary>
    ''' A GDI+ matrix cannot be serialized, so Clone copies it through its elements.
    ''' </summary>
    Private Class MatrixSurrogate
        Implements ISerializationSurrogate

        Public Sub GetObjectData(ByVal obj As Object, ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializationSurrogate.GetObjectData
            info.AddValue("Elements", CType(obj, Drawing2D.Matrix).Elements)
        End Sub

        Public Function SetObjectData(ByVal obj As Object, ByVal info As SerializationInfo, ByVal context As StreamingContext, ByVal selector As ISurrogateSelector) As Object Implements ISerializationSurrogate.SetObjectData
            Dim e() As Single = CType(info.GetValue("Elements", GetType(Single())), Single())
            Return New Drawing2D.Matrix(e(0), e(1), e(2), e(3), e(4), e(5))
        End Function
    End Class

End Class
