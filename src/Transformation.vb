Namespace Zoom

    ''' <summary>
    ''' A 3D transformation of points, built from moves, turns and mirrors. Each call is appended
    ''' on the point's side, so the call made last acts on the point first: Move(b), RotZ(a),
    ''' Mirror, RotZ(-a), Move(-b) mirrors about an axis through b.
    ''' </summary>
    <System.Serializable()> _
    Public Class Transformation

        Private m(3, 3) As Double

        Public Sub New()
            Init()
        End Sub

        ''' <summary>
        ''' Back to the identity, which leaves every point where it is.
        ''' </summary>
        Public Sub Init()
            For i As Integer = 0 To 3
                For j As Integer = 0 To 3
                    m(i, j) = If(i = j, 1.0, 0.0)
                Next
            Next
        End Sub

        Public Sub Move(ByVal x As Double, ByVal y As Double)
            Move(x, y, 0)
        End Sub

        Public Sub Move(ByVal x As Double, ByVal y As Double, ByVal z As Double)
            Multiply(New Double(,) {{1, 0, 0, x}, {0, 1, 0, y}, {0, 0, 1, z}, {0, 0, 0, 1}})
        End Sub

        ''' <summary>
        ''' Turns about the X axis by angle degrees, counter-clockwise seen from +X.
        ''' </summary>
        Public Sub RotX(ByVal angle As Double)
            Dim c As Double = System.Math.Cos(angle * System.Math.PI / 180)
            Dim s As Double = System.Math.Sin(angle * System.Math.PI / 180)
            Multiply(New Double(,) {{1, 0, 0, 0}, {0, c, -s, 0}, {0, s, c, 0}, {0, 0, 0, 1}})
        End Sub

        Public Sub RotY(ByVal angle As Double)
            Dim c As Double = System.Math.Cos(angle * System.Math.PI / 180)
            Dim s As Double = System.Math.Sin(angle * System.Math.PI / 180)
            Multiply(New Double(,) {{c, 0, s, 0}, {0, 1, 0, 0}, {-s, 0, c, 0}, {0, 0, 0, 1}})
        End Sub

        Public Sub RotZ(ByVal angle As Double)
            Dim c As Double = System.Math.Cos(angle * System.Math.PI / 180)
            Dim s As Double = System.Math.Sin(angle * System.Math.PI / 180)
            Multiply(New Double(,) {{c, -s, 0, 0}, {s, c, 0, 0}, {0, 0, 1, 0}, {0, 0, 0, 1}})
        End Sub

        ''' <summary>
        ''' Scales each axis by its factor; -1 mirrors that axis.
        ''' </summary>
        Public Sub Mirror(ByVal sx As Double, ByVal sy As Double, ByVal sz As Double)
            Multiply(New Double(,) {{sx, 0, 0, 0}, {0, sy, 0, 0}, {0, 0, sz, 0}, {0, 0, 0, 1}})
        End Sub

        ''' <summary>
        ''' Transforms the point in place.
        ''' </summary>
        Public Sub SetPoint(ByRef x As Double, ByRef y As Double, ByRef z As Double)
            Dim px As Double = x
            Dim py As Double = y
            Dim pz As Double = z
            x = m(0, 0) * px + m(0, 1) * py + m(0, 2) * pz + m(0, 3)
            y = m(1, 0) * px + m(1, 1) * py + m(1, 2) * pz + m(1, 3)
            z = m(2, 0) * px + m(2, 1) * py + m(2, 2) * pz + m(2, 3)
        End Sub

        ''' <summary>
        ''' Transforms a plane point, taken at Z = 0.
        ''' </summary>
        Public Sub SetPoint(ByVal p As PointF, ByRef result As PointF)
            Dim x As Double = p.X
            Dim y As Double = p.Y
            Dim z As Double = 0
            SetPoint(x, y, z)
            result = New PointF(CSng(x), CSng(y))
        End Sub

        Private Sub Multiply(ByVal op(,) As Double)
            Dim r(3, 3) As Double
            For i As Integer = 0 To 3
                For j As Integer = 0 To 3
                    For k As Integer = 0 To 3
                        r(i, j) += m(i, k) * op(k, j)
                    Next
                Next
            Next
            m = r
        End Sub

    End Class

End Namespace
