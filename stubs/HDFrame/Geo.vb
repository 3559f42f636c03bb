' Stand-in for the HDFrame framework (outside code that can't be had here): the plane geometry
' the library calls.

Namespace Math

    Public Class VectorGeo

        ''' <summary>
        ''' True when p lies to the right of the directed line from a to b, with Y pointing down as
        ''' on the screen: the cross product (b - a) x (p - a) is positive.
        ''' </summary>
        Public Shared Function IsPointOnRightSide(ByVal a As Vector2D, ByVal b As Vector2D, ByVal p As Vector2D) As Boolean
            Return (b.X - a.X) * (p.Y - a.Y) - (b.Y - a.Y) * (p.X - a.X) > 0
        End Function

    End Class

    Public Class Geo

        ''' <summary>
        ''' True when the direction of P, seen from the centre M, lies within the arc that runs
        ''' from point 1 through the middle point m to point 2.
        ''' </summary>
        Public Shared Function IsPointOnArc(ByVal mx As Double, ByVal my As Double, _
                                            ByVal x1 As Double, ByVal y1 As Double, _
                                            ByVal xm As Double, ByVal ym As Double, _
                                            ByVal x2 As Double, ByVal y2 As Double, _
                                            ByVal px As Double, ByVal py As Double) As Boolean
            ' Every angle is measured counter-clockwise from point 1, in [0, 360).
            Dim a1 As Double = System.Math.Atan2(y1 - my, x1 - mx)
            Dim dm As Double = AngleFrom(a1, System.Math.Atan2(ym - my, xm - mx))
            Dim d2 As Double = AngleFrom(a1, System.Math.Atan2(y2 - my, x2 - mx))
            Dim dp As Double = AngleFrom(a1, System.Math.Atan2(py - my, px - mx))
            If dm <= d2 Then
                ' The arc runs counter-clockwise from 1 to 2.
                Return dp <= d2
            Else
                ' The arc runs clockwise from 1 to 2.
                Return dp >= d2 OrElse dp = 0
            End If
        End Function

        Private Shared Function AngleFrom(ByVal start As Double, ByVal angle As Double) As Double
            Dim d As Double = (angle - start) * 180.0 / System.Math.PI
            While d < 0
                d += 360.0
            End While
            While d >= 360.0
                d -= 360.0
            End While
            Return d
        End Function

    End Class

End Namespace
