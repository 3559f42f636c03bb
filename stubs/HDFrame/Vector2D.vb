' Stand-in for the HDFrame framework (outside code that can't be had here): a plane vector with
' the members the library calls.

Namespace Math

    ''' <summary>
    ''' A vector in the plane.
    ''' </summary>
    Public Structure Vector2D

        Public X As Double
        Public Y As Double

        Public Sub New(ByVal x As Double, ByVal y As Double)
            Me.X = x
            Me.Y = y
        End Sub

        Public ReadOnly Property Length() As Double
            Get
                Return System.Math.Sqrt(X * X + Y * Y)
            End Get
        End Property

        ''' <summary>
        ''' The unit vector turned by +90 degrees (counter-clockwise).
        ''' </summary>
        Public ReadOnly Property Normal() As Vector2D
            Get
                Dim n As New Vector2D(-Y, X)
                n.Normalize()
                Return n
            End Get
        End Property

        ''' <summary>
        ''' The direction in degrees, from 0 up to 360.
        ''' </summary>
        Public ReadOnly Property Angle() As Double
            Get
                Dim a As Double = System.Math.Atan2(Y, X) * 180.0 / System.Math.PI
                If a < 0 Then a += 360.0
                Return a
            End Get
        End Property

        ''' <summary>
        ''' Scales the vector to length 1; a zero vector stays zero.
        ''' </summary>
        Public Sub Normalize()
            Dim l As Double = Length
            If l > 0 Then
                X /= l
                Y /= l
            End If
        End Sub

        Public Shared Operator +(ByVal a As Vector2D, ByVal b As Vector2D) As Vector2D
            Return New Vector2D(a.X + b.X, a.Y + b.Y)
        End Operator

        Public Shared Operator -(ByVal a As Vector2D, ByVal b As Vector2D) As Vector2D
            Return New Vector2D(a.X - b.X, a.Y - b.Y)
        End Operator

        Public Shared Operator *(ByVal a As Vector2D, ByVal f As Double) As Vector2D
            Return New Vector2D(a.X * f, a.Y * f)
        End Operator

        Public Shared Operator /(ByVal a As Vector2D, ByVal f As Double) As Vector2D
            Return New Vector2D(a.X / f, a.Y / f)
        End Operator

    End Structure

End Namespace
