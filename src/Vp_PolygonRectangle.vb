<System.Serializable()> _
Public Class vp_RectangleP
    Inherits vp_Polygon


#Region " Constructor "
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByRef _Viewport As vp_Viewport)
        MyClass.new()
        Viewport = _Viewport
    End Sub
#End Region

    ''' <summary>
    ''' Sets the Rectangle using Start and endpoint
    ''' </summary>
    ''' <param name="AX"></param>
    ''' <param name="AY"></param>
    ''' <param name="EX"></param>
    ''' <param name="EY"></param>
    ''' <remarks></remarks>
    Public Sub SetValue(ByVal AX As Double, ByVal AY As Double, ByVal EX As Double, ByVal EY As Double)
        SetValue(AX, AY, 0, EX, EY, 0)
    End Sub

    ''' <summary>
    ''' Sets the Rectangle using Start and endpoint
    ''' </summary>
    ''' <param name="AX"></param>
    ''' <param name="AY"></param>
    ''' <param name="AZ"></param>
    ''' <param name="EX"></param>
    ''' <param name="EY"></param>
    ''' <param name="EZ"></param>
    ''' <remarks></remarks>
    Public Sub SetValue(ByVal AX As Double, ByVal AY As Double, ByVal AZ As Double, _
                          ByVal EX As Double, ByVal EY As Double, ByVal EZ As Double)
        ' Converts the end point into a size, so (1,1) to (4,3) gives cx 3 and cy 2. An end point
        ' left of or below the start gives negative sizes.
        SetValueC(AX, AY, AZ, EX - AX, EY - AY, EZ - AZ)
    End Sub

    ''' <summary>
    ''' Sets the Rectangle using Start(Corner) and Delta to HorizontaL and Vertical size.
    ''' </summary>
    ''' <param name="AX"></param>
    ''' <param name="AY"></param>
    ''' <param name="cx"></param>
    ''' <param name="cy"></param>
    ''' <remarks></remarks>
    Public Sub SetValueC(ByVal AX As Double, ByVal AY As Double, ByVal cx As Double, ByVal cy As Double)
        SetValueC(AX, AY, 0, cx, cy, 0)
    End Sub
    ''' <summary>
    ''' Sets the Rectangle using Start(Corner) and Delta to HorizontaL and Vertical size.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetValueC(ByVal AX As Double, ByVal AY As Double, ByVal AZ As Double, _
                         ByVal cx As Double, ByVal cy As Double, ByVal cz As Double)
        ' Points are created only when none exist; later calls overwrite them.
        If Count = 0 Then
            CreatePoints(4)
        End If
        ' Point 0 is the corner, and points 1 to 3 follow with the deltas (cx,0), (0,cy) and
        ' (-cx,0).
        SetPoint(0, AX, AY)
        SetPointDelta(1, cx, 0)
        SetPointDelta(2, 0, cy)
        SetPointDelta(3, -cx, 0)
    End Sub

End Class

''' <summary>
''' Adds nothing to vp_RectangleP; construction and the setters are inherited.
''' </summary>
<System.Serializable()> _
Public Class vp_Rectangle
    Inherits vp_RectangleP
    Public Sub New()
        MyBase.New()
    End Sub
End Class
