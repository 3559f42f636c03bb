' Provides stateless geometry helpers on vp_Point, PointF and plain coordinates: distances,
' angles, point rotation and mirroring, polygon centroid and containment, line intersection,
' projection onto lines, interpolation and cubic Bézier evaluation. Most routines work in the XY
' plane and ignore Z unless an overload takes it. Several build on each other.
' AngleBetweenTwoLines_DEG uses CutLines and then AngleBetweenThreePoints_DEG. PointInPolygon
' combines IsPointOfLine with the bounded form of CutLines. GetPointOnBezierCurveLinear_t uses
' GetPlumbPointOnLine. Many degenerate inputs are answered with Nothing, 0 or False rather than an
' exception, and Move, DrivePoint_* and Mirror change the point passed to them.
Imports System.Drawing

''' <summary>
''' 几何算法
''' </summary>
''' <remarks></remarks>
Public Class Geo

#Region "点"
    ''' <summary>
    ''' 求两点的距离
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function Distance(P1 As vp_Point, P2 As vp_Point) As Double
        ' Full 3D Euclidean distance; the four-argument overload below is the planar form and
        ' ignores Z.
        Return Math.Sqrt(Math.Pow(P2.X - P1.X, 2) + Math.Pow(P2.Y - P1.Y, 2) + Math.Pow(P2.Z - P1.Z, 2))
    End Function

    ''' <summary>
    ''' 求两点的距离
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function Distance(X1 As Double, Y1 As Double, X2 As Double, Y2 As Double) As Double
        Return Math.Sqrt(Math.Pow(X2 - X1, 2) + Math.Pow(Y2 - Y1, 2))
    End Function
    ''' <summary>
    ''' 求两点的距离
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function Distance(X1 As Double, Y1 As Double, Z1 As Double, X2 As Double, Y2 As Double, Z2 As Double) As Double
        Return Math.Sqrt(Math.Pow(X2 - X1, 2) + Math.Pow(Y2 - Y1, 2) + Math.Pow(Z2 - Z1, 2))
    End Function
    ''' <summary>
    ''' 给出以(P0)为顶点的两个向量（P0-P1）,（P0-P2）,求它们之间的夹角(度)。
    ''' </summary>
    ''' <returns>返回范围 (从 0到 180)</returns>
    ''' <remarks></remarks>
    Public Shared Function AngleBetweenThreePoints_DEG(P0 As vp_Point, P1 As vp_Point, P2 As vp_Point) As Double
        ' Only X and Y are used, so the angle is measured in the XY plane even when the points
        ' differ in Z.
        Dim v1 As New vp_Point(P1.X - P0.X, P1.Y - P0.Y)
        Dim v2 As New vp_Point(P2.X - P0.X, P2.Y - P0.Y)
        Dim lengthProduct As Double
        ' The product of the two vector lengths is the denominator of the cosine.
        lengthProduct = Math.Sqrt(v1.X ^ 2 + v1.Y ^ 2) * Math.Sqrt(v2.X ^ 2 + v2.Y ^ 2)
        ' A zero-length vector (P1 or P2 equal to P0) has no direction, so 0 is returned instead
        ' of dividing by zero.
        If lengthProduct = 0 Then Return 0
        ' Acos of the normalised dot product lies in 0..π and is converted to degrees. Example: P0
        ' (0,0), P1 (1,0), P2 (0,1) give dot product 0 and 90°.
        Return Math.Acos((v1.X * v2.X + v1.Y * v2.Y) / lengthProduct) / Math.PI * 180
    End Function
    ''' <summary>
    ''' 求出两条直线夹角
    ''' </summary>
    ''' <returns>返回范围 (从 0到 180)</returns>
    ''' <remarks></remarks>
    Public Shared Function AngleBetweenTwoLines_DEG(P11x As Double, P11y As Double, P12x As Double, P12y As Double, P21x As Double, P21y As Double, P22x As Double, P22y As Double) As Double
        ' The unbounded intersection is used, so segments that do not reach each other still give
        ' an angle; parallel or coincident lines give Nothing and hence 0.
        Dim PCross As vp_Point = CutLines(P11x, P11y, P12x, P12y, P21x, P21y, P22x, P22y)
        If PCross Is Nothing Then Return 0

        Dim P1 As vp_Point = Nothing
        If Distance(PCross.X, PCross.Y, P11x, P11y) > Distance(PCross.X, PCross.Y, P12x, P12y) Then
            P1 = New vp_Point(P11x, P11y)
        Else
            P1 = New vp_Point(P12x, P12y)
        End If
        Dim P2 As vp_Point = Nothing
        If Distance(PCross.X, PCross.Y, P21x, P21y) > Distance(PCross.X, PCross.Y, P22x, P22y) Then
            P2 = New vp_Point(P21x, P21y)
        Else
            P2 = New vp_Point(P22x, P22y)
        End If
        Return AngleBetweenThreePoints_DEG(PCross, P1, P2)
    End Function

    ''' <summary>
    ''' 对点坐标进行偏移
    ''' </summary>
    Public Shared Sub Move(ByRef P As vp_Point, dx As Double, dy As Double)
        ' Only X and Y shift; Z keeps its value in this overload.
        P.X += dx
        P.Y += dy
    End Sub

    ''' <summary>
    ''' 对点坐标进行偏移
    ''' </summary>
    Public Shared Sub Move(ByRef P As vp_Point, dx As Double, dy As Double, dz As Double)
        P.X += dx
        P.Y += dy
        P.Z += dz
    End Sub
    ''' <summary>
    ''' 点绕基点旋转（单位：弧度）
    ''' </summary>
    ''' <param name="P">绕基点旋转的点,这是一个输入输出参数</param>
    ''' <param name="P_Basis">围绕旋转的基点</param>
    ''' <param name="Angle">旋转角度(弧度),负值为顺时针，正值为逆时针</param>
    ''' <remarks></remarks>
    Public Shared Sub DrivePoint_RAD(ByRef P As PointF, P_Basis As PointF, Angle As Double)
        ' PointF is a structure, so it must be passed ByRef for the caller to see the result; the
        ' vp_Point overload needs no ByRef because vp_Point is a reference type (it is compared
        ' with Is Nothing elsewhere). The old X is kept because P.X is overwritten before P.Y is
        ' computed from it. Example: (1,0) about (0,0) by π/2 gives (0,1).
        Dim tempX As Double = P.X
        P.X = P_Basis.X + (P.X - P_Basis.X) * Math.Cos(Angle) - (P.Y - P_Basis.Y) * Math.Sin(Angle)
        P.Y = P_Basis.Y + (tempX - P_Basis.X) * Math.Sin(Angle) + (P.Y - P_Basis.Y) * Math.Cos(Angle)
    End Sub

    ''' <summary>
    ''' 点绕基点旋转(弧度)
    ''' </summary>
    ''' <param name="P">绕基点旋转的点,这是一个输入输出参数</param>
    ''' <param name="P_Basis">围绕旋转的基点</param>
    ''' <param name="Angle">旋转角度(弧度),负值为顺时针，正值为逆时针</param>
    ''' <remarks></remarks>
    Public Shared Sub DrivePoint_RAD(P As vp_Point, P_Basis As vp_Point, Angle As Double)
        ' Same rotation about P_Basis as the PointF overload, applied to the caller's vp_Point
        ' object itself; Z is untouched.
        Dim tempX As Double = P.X
        P.X = P_Basis.X + (P.X - P_Basis.X) * Math.Cos(Angle) - (P.Y - P_Basis.Y) * Math.Sin(Angle)
        P.Y = P_Basis.Y + (tempX - P_Basis.X) * Math.Sin(Angle) + (P.Y - P_Basis.Y) * Math.Cos(Angle)
    End Sub
    ''' <summary>
    ''' 点绕基点旋转(度)
    ''' </summary>
    ''' <param name="P">绕基点旋转的点,这是一个输入输出参数</param>
    ''' <param name="P_Basis">围绕旋转的基点</param>
    ''' <remarks></remarks>
    Public Shared Sub DrivePointXYZ_DEG(P As vp_Point, P_Basis As vp_Point, angleX As Double, angleY As Double, angleZ As Double)
        ' The steps are queued on a Zoom.Transformation in this order: move by the basis, rotate
        ' about X, Y and Z with degree angles, move back, then hand P's coordinates to SetPoint.
        Dim t As New Zoom.Transformation
        t.Move(P_Basis.X, P_Basis.Y, P_Basis.Z)
        t.RotX(angleX)
        t.RotY(angleY)
        t.RotZ(angleZ)
        t.Move(-P_Basis.X, -P_Basis.Y, -P_Basis.Z)
        t.SetPoint(P.X, P.Y, P.Z)
    End Sub
    ''' <summary>
    ''' 点绕基点旋转(弧度)
    ''' </summary>
    ''' <param name="P">绕基点旋转的点,这是一个输入输出参数</param>
    ''' <param name="P_Basis">围绕旋转的基点</param>
    ''' <remarks></remarks>
    Public Shared Sub DrivePointXYZ_RAD(P As vp_Point, P_Basis As vp_Point, angleX As Double, angleY As Double, angleZ As Double)
        ' Each radian angle is converted to degrees before delegating, e.g. π/2 becomes 90.
        DrivePointXYZ_DEG(P, P_Basis, angleX / Math.PI * 180, angleY / Math.PI * 180, angleZ / Math.PI * 180)
    End Sub

    ''' <summary>
    ''' 点绕基点旋转(角度)
    ''' </summary>
    ''' <param name="P">绕基点旋转的点,这是一个输入输出参数</param>
    ''' <param name="P_Basis">围绕旋转的基点</param>
    ''' <param name="Angle">旋转角度(角度)负值为顺时针，正值为逆时针</param>
    ''' <remarks></remarks>
    Public Shared Sub DrivePoint_DEG(ByRef P As PointF, P_Basis As PointF, Angle As Double)
        DrivePoint_RAD(P, P_Basis, Angle * Math.PI / 180)
    End Sub
    ''' <summary>
    ''' 点绕基点旋转(角度)
    ''' </summary>
    ''' <param name="P">绕基点旋转的点,这是一个输入输出参数</param>
    ''' <param name="P_Basis">围绕旋转的基点</param>
    ''' <param name="Angle">旋转角度(角度)负值为顺时针，正值为逆时针</param>
    ''' <remarks></remarks>
    Public Shared Sub DrivePoint_DEG(P As vp_Point, P_Basis As vp_Point, Angle As Double)
        DrivePoint_RAD(P, P_Basis, Angle * Math.PI / 180)
    End Sub
    ''' <summary>
    ''' 点绕基点镜像
    ''' </summary>
    ''' <param name="P">绕基点镜像的点,这是一个输入输出参数</param>
    ''' <param name="P_Basis">围绕镜像的基点</param>
    ''' <param name="Angle">镜像轴与x轴的夹角</param>
    ''' <remarks></remarks>
    Public Shared Sub Mirror(ByRef P As vp_Point, P_Basis As vp_Point, Angle As Double)
        ' Axes within 0.001 of 0 or 90 are handled directly, so Angle is in degrees here. A
        ' horizontal axis flips Y about P_Basis.Y and a vertical one flips X about P_Basis.X.
        ' Example: P (3,5) mirrored on a horizontal axis through (0,2) becomes (3,-1).
        Select Case Angle
            Case -0.001 To 0.001
                P.Y -= P_Basis.Y
                P.Y = -P.Y + P_Basis.Y
                Exit Sub
            Case 89.999 To 90.001
                P.X -= P_Basis.X
                P.X = -P.X + P_Basis.X
                Exit Sub
        End Select
        ' Other angles go through a Zoom.Transformation built from move, rotate, mirror, rotate
        ' back and move back. The point passes through a PointF, so X and Y are held in single
        ' precision on the way, and Z is not changed.
        Dim t As New Zoom.Transformation
        t.Move(P_Basis.X, P_Basis.Y)
        t.RotZ(Angle)
        t.Mirror(1, -1, 1)
        t.RotZ(-Angle)
        t.Move(-P_Basis.X, -P_Basis.Y)
        Dim tmpPF As PointF
        t.SetPoint(New PointF(P.X, P.Y), tmpPF)
        P.X = tmpPF.X
        P.Y = tmpPF.Y
    End Sub
    ''' <summary>
    ''' 求多边形的质心坐标
    ''' </summary>
    ''' <param name="p"></param>
    ''' <param name="xs"></param>
    ''' <param name="ys"></param>
    ''' <remarks></remarks>
    Public Shared Sub CentroidXY(p As List(Of vp_Point), ByRef xs As Double, ByRef ys As Double)
        ' Shoelace formula: each edge's cross product d adds d/2 to the signed area fs and d times
        ' the summed coordinates over 6 to the moments. Varx collects Y sums and Vary X sums,
        ' hence the crossed assignment to xs and ys. The closing edge from the last point to the
        ' first is taken before the loop; repeating the first point at the end only adds a zero
        ' edge. Either winding works because area and moments change sign together. Example: unit
        ' square (0,0),(1,0),(1,1),(0,1) gives fs 1, Vary 0.5, Varx 0.5, so (0.5,0.5).
        Try
            Dim i As Integer
            Dim n As Integer
            n = p.Count - 1
            Dim d As Double
            d = p(n).X * p(0).Y - p(0).X * p(n).Y
            Dim fs As Double
            fs = d / 2
            Dim Varx As Double
            Varx = d * (p(n).Y + p(0).Y) / 6
            Dim Vary As Double
            Vary = d * (p(n).X + p(0).X) / 6
            For i = 1 To n
                d = p(i - 1).X * p(i).Y - p(i).X * p(i - 1).Y
                fs = fs + d / 2
                Varx = Varx + d * (p(i - 1).Y + p(i).Y) / 6
                Vary = Vary + d * (p(i - 1).X + p(i).X) / 6
            Next i

            ' An empty list makes p(n) throw and the Catch yields (0,0). A zero-area outline
            ' divides by zero in Double arithmetic, which gives NaN or infinity rather than an
            ' exception.
            xs = Vary / fs
            ys = Varx / fs
        Catch ex As Exception
            xs = 0
            ys = 0
        End Try

    End Sub
    ''' <summary>
    ''' 求多边形的质心坐标
    ''' </summary>
    ''' <param name="p"></param>
    ''' <param name="xs"></param>
    ''' <param name="ys"></param>
    ''' <remarks></remarks>
    Public Shared Sub CentroidXY(p As List(Of PointF), ByRef xs As Double, ByRef ys As Double)
        ' Same shoelace computation as the vp_Point overload, on PointF values widened to Double.
        Try
            Dim i As Integer
            Dim n As Integer
            n = p.Count - 1
            Dim d As Double
            d = p(n).X * p(0).Y - p(0).X * p(n).Y
            Dim fs As Double
            fs = d / 2
            Dim Varx As Double
            Varx = d * (p(n).Y + p(0).Y) / 6
            Dim Vary As Double
            Vary = d * (p(n).X + p(0).X) / 6
            For i = 1 To n
                d = p(i - 1).X * p(i).Y - p(i).X * p(i - 1).Y
                fs = fs + d / 2
                Varx = Varx + d * (p(i - 1).Y + p(i).Y) / 6
                Vary = Vary + d * (p(i - 1).X + p(i).X) / 6
            Next i

            xs = Vary / fs
            ys = Varx / fs
        Catch ex As Exception
            xs = 0
            ys = 0
        End Try

    End Sub
    ''' <summary>
    ''' 得到两直线的交点, 如果没有交点则返回NUll
    ''' </summary>
    ''' <param name="PA1">直线1的起点</param>
    ''' <param name="PE1">直线1的终点</param>
    ''' <param name="PA2">直线2的起点</param>
    ''' <param name="PE2">直线2的终点</param>
    ''' <remarks></remarks>
    Public Shared Function CutLines(PA1 As vp_Point, PE1 As vp_Point, PA2 As vp_Point, PE2 As vp_Point) As vp_Point
        ' Unbounded intersection: neither segment limits where the crossing may lie.
        Return CutLines(PA1.X, PA1.Y, PE1.X, PE1.Y, PA2.X, PA2.Y, PE2.X, PE2.Y, False, False)
    End Function

    Public Shared Function CutLines(PA1 As vp_Point, PE1 As vp_Point, PA2 As vp_Point, PE2 As vp_Point, CutPointOnLine1 As Boolean, CutPointOnLine2 As Boolean) As vp_Point
        Return CutLines(PA1.X, PA1.Y, PE1.X, PE1.Y, PA2.X, PA2.Y, PE2.X, PE2.Y, CutPointOnLine1, CutPointOnLine2)
    End Function

    ''' <summary>
    ''' 得到两直线的交点
    ''' </summary>
    ''' <param name="X11">直线1起点的X坐标</param>
    ''' <param name="Y11">直线1起点的y坐标</param>
    ''' <param name="X12">直线1终点的x坐标</param>
    ''' <param name="Y12">直线1终点的y坐标</param>
    ''' <param name="X21">直线2起点的x坐标</param>
    ''' <param name="Y21">直线2起点的y坐标</param>
    ''' <param name="X22">直线2终点的x坐标</param>
    ''' <param name="Y22">直线2终点的y坐标</param>
    ''' <returns>返回交点坐标，如果无交点则返回NUll</returns>
    Public Shared Function CutLines(X11 As Double, Y11 As Double, X12 As Double, Y12 As Double, X21 As Double, Y21 As Double, X22 As Double, Y22 As Double) As vp_Point
        Return CutLines(X11, Y11, X12, Y12, X21, Y21, X22, Y22, False, False)
    End Function


    ''' <summary>
    ''' 得到两直线的交点
    ''' </summary>
    ''' <param name="X11">直线1起点的X坐标</param>
    ''' <param name="Y11">直线1起点的y坐标</param>
    ''' <param name="X12">直线1终点的x坐标</param>
    ''' <param name="Y12">直线1终点的y坐标</param>
    ''' <param name="X21">直线2起点的x坐标</param>
    ''' <param name="Y21">直线2起点的y坐标</param>
    ''' <param name="X22">直线2终点的x坐标</param>
    ''' <param name="Y22">直线2终点的y坐标</param>
    ''' <param name="CutPointOnLine1">交点是否只存在于直线1上</param>
    ''' <param name="CutPointOnLine2">交点是否只存在于直线2上</param>
    ''' <returns>返回交点坐标，如果无交点则返回NUll</returns>
    Public Shared Function CutLines(X11 As Double, Y11 As Double, X12 As Double, Y12 As Double, X21 As Double, Y21 As Double, X22 As Double, Y22 As Double, CutPointOnLine1 As Boolean, CutPointOnLine2 As Boolean) As vp_Point
        Dim tempX As Double
        Dim TempY As Double
        Try
            Dim tempAB As Double = (X22 - X21)
            Dim tempCD As Double = (Y22 - Y21)
            '如果两条线平行
            If Not (Math.Abs(tempAB * (Y12 - Y11) - tempCD * (X12 - X11)) > 0.0001) Then  '无交点则返回NUll
                Return Nothing
            End If
            '利用线的参数方程计算交点
            Dim tt As Double = ((tempCD * (X11 - X21) - tempAB * (Y11 - Y21)) / (tempAB * (Y12 - Y11) - tempCD * (X12 - X11)))
            tempX = X11 + tt * (X12 - X11)
            TempY = Y11 + tt * (Y12 - Y11)
            If CutPointOnLine1 Then
                ' The ends are inclusive: a tt of exactly 0 or 1 is kept.
                If tt < 0 Or tt > 1 Then  '交点不在线1上
                    Return Nothing
                End If
            End If
            If CutPointOnLine2 Then
                Dim tt2 As Double  '求出在线2上的百分比位置(交点在线2上的比例)
                If Math.Abs(X22 - X21) > 0.0001 Then
                    tt2 = (tempX - X21) / (X22 - X21)
                ElseIf Math.Abs(Y22 - Y21) > 0.0001 Then
                    tt2 = (TempY - Y21) / (Y22 - Y21)
                Else
                    Return Nothing
                End If
                If tt2 < 0 Or tt2 > 1 Then  '交点不在线2上
                    Return Nothing
                End If
            End If
        Catch
            Return Nothing
        End Try
        Return New vp_Point(tempX, TempY)
    End Function


    ''' <summary>
    ''' 点是否在直线上(默认容差为0.01)
    ''' </summary>
    ''' <param name="lX1">直线的第一点X坐标</param>
    ''' <param name="lY1">直线的第一点Y坐标</param>
    ''' <param name="lX2">直线的第二点X坐标</param>
    ''' <param name="lY2">直线的第二点Y坐标</param>
    ''' <param name="Px">制定点的X坐标</param>
    ''' <param name="Py">制定点的Y坐标</param>
    ''' <returns>True为点在直线上，否则不在</returns>
    Public Shared Function IsPointOfLine(lX1 As Double, lY1 As Double, lX2 As Double, lY2 As Double, Px As Double, Py As Double) As Boolean
        Return IsPointOfLine(lX1, lY1, lX2, lY2, Px, Py, 0.01)
    End Function


    ''' <summary>
    ''' 点是否在直线上
    ''' </summary>
    ''' <param name="lX1">直线的第一点X坐标</param>
    ''' <param name="lY1">直线的第一点Y坐标</param>
    ''' <param name="lX2">直线的第二点X坐标</param>
    ''' <param name="lY2">直线的第二点Y坐标</param>
    ''' <param name="Px">制定点的X坐标</param>
    ''' <param name="Py">制定点的Y坐标</param>
    ''' <returns>True为点在直线上，否则不在</returns>
    Public Shared Function IsPointOfLine(lX1 As Double, lY1 As Double, lX2 As Double, lY2 As Double, Px As Double, Py As Double, Distancetolerance As Double) As Boolean
        Try
            Dim L As Double = Distance(lX1, lY1, lX2, lY2)
            Dim LP1 As Double = Distance(lX1, lY1, Px, Py)
            Dim LP2 As Double = Distance(lX2, lY2, Px, Py)
            ' Up is the distance from the first line point to the foot of the perpendicular from
            ' P, found by the law of cosines: LP2² = LP1² + L² − 2·L·Up.
            Dim Up As Double = (LP1 ^ 2 - LP2 ^ 2 + L ^ 2) / (2 * L)
            ' A foot outside 0..L means P lies beyond an end, so the test is against the segment,
            ' not the infinite line. If the two line points coincide, L is 0 and Up is NaN, every
            ' comparison fails, and the result is False.
            If Up < 0 Or Up > L Then
                Return False
            End If
            ' Rounding can make LP1² slightly smaller than Up² for a point right on the line; that
            ' is treated as distance 0.
            If LP1 ^ 2 - Up ^ 2 < 0 Then
                Return True
            End If
            ' Example: line (0,0)-(10,0), P (5,0.005): L 10, Up 5, perpendicular sqrt(25.000025 −
            ' 25) = 0.005, below the 0.01 default, so True.
            If Math.Sqrt(LP1 ^ 2 - Up ^ 2) < Distancetolerance Then
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try
        Return False
    End Function

    ''' <summary>
    ''' 求点到直线的最短距离
    ''' </summary>
    ''' <param name="P"></param>
    ''' <param name="P1"></param>
    ''' <param name="P2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function MinDistancePointfromLine(P As System.Drawing.PointF, P1 As System.Drawing.PointF, P2 As System.Drawing.PointF) As Double
        Try
            ' 求点到直线的最短距离, 
            ' 用向量法计算点投影到直线的长度
            Dim norm_length As Double
            ' 使用平方值比较速度较快，但这里为易於理解使用真正长度来运算：
            norm_length = Math.Sqrt((P2.X - P1.X) ^ 2 + (P2.Y - P1.Y) ^ 2)
            ' Coincident P1 and P2 give 0 rather than the distance to that point.
            If norm_length = 0 Then Return 0
            Dim projection As Double
            ' The dot product divided by the length is P's projection along the line. The result
            ' is the Pythagorean remainder to the infinite line. Example: P1 (0,0), P2 (4,0), P
            ' (1,3) give projection=1 and sqrt(10-1)=3.
            projection = ((P2.X - P1.X) * (P.X - P1.X) + (P2.Y - P1.Y) * (P.Y - P1.Y)) / norm_length
            Return System.Math.Sqrt((P.X - P1.X) ^ 2 + (P.Y - P1.Y) ^ 2 - projection ^ 2)
        Catch ex As Exception
            Return 0
        End Try
    End Function
#End Region

#Region "内插计算"
    ''' <summary>
    ''' 已知2点(X1,Y1),(X2,Y2),求任何X对应的Y(已知X求Y)
    ''' </summary>
    '''<param name="X1">第一点的X坐标</param>
    '''<param name="Y1">第一点的Y坐标</param>
    '''<param name="X2">第二点的X坐标</param>
    '''<param name="Y2">第二点的Y坐标</param>
    '''<param name="X">已知此点的X坐标，求Y</param>
    ''' <remarks></remarks>
    Public Shared Function Interpolation(X1 As Double, Y1 As Double, X2 As Double, Y2 As Double, X As Double) As Double
        ' Equal X values have no single Y for a given X, so 0 is returned. X outside X1..X2 is
        ' extrapolated. Example: (0,0), (10,20) and X 5 give 10.
        If X2 - X1 <> 0 Then
            Return ((Y2 - Y1) * (X - X1) / (X2 - X1)) + Y1
        End If
        Return 0
    End Function


#End Region

#Region "没有分类"

    ''' <summary>
    ''' 将彩色转换成黑白色显示。
    ''' </summary>
    ''' <param name="CurrentColor">颜色</param>
    ''' <remarks>此函数可转换彩色图像为黑白色显示:彩色R*0.3+G*0.59+B*0.11</remarks>
    Public Shared Function ConvertColorToBlackWhite(CurrentColor As Color) As Color
        ' The weights sum to 1, so the grey level stays within 0..255, and assigning the Double to
        ' Int32 rounds it to an integer. Example: grey (100,100,100) stays 100. The source alpha
        ' is discarded and 255 is used.
        Dim tempBlack As Int32 = CurrentColor.R * 0.3 + CurrentColor.G * 0.59 + CurrentColor.B * 0.11
        Return Color.FromArgb(255, tempBlack, tempBlack, tempBlack)
    End Function

    Public Shared Sub SwapValues(ByRef Value1 As Double, ByRef Value2 As Double)
        Dim tmpValue As Double
        tmpValue = Value1
        Value1 = Value2
        Value2 = tmpValue
    End Sub

    ''' <summary>
    ''' 点在区域内
    ''' </summary>
    ''' <param name="points"></param>
    ''' <param name="point"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function PointInPolygon(points As PointF(), point As PointF) As Boolean
        Dim nC = 0 '交点个数
        Dim rightX As Double
        Dim i As Integer
        Dim n = points.Length - 1 '最后一个点的索引
        '如果点数小于等於2个为线
        If points.Length < 3 Then
            Return False
        End If
        '看点是否多边形上
        For i = 0 To n - 1
            If IsPointOfLine(points(i).X, points(i).Y, points(i + 1).X, points(i + 1).Y, point.X, point.Y) = True Then
                Return True
            End If
        Next
        If IsPointOfLine(points(n).X, points(n).Y, points(0).X, points(0).Y, point.X, point.Y) = True Then
            Return True
        End If


        ' rightX is set 10 beyond the largest X, so the horizontal ray from the point to (rightX,
        ' point.Y) reaches past every edge on its right.
        rightX = points(0).X
        For i = 1 To points.Length - 1
            If points(i).X > rightX Then rightX = points(i).X
        Next

        rightX += 10

        '看直线是否通过多边形
        '判断交点的个数，是奇数在为在多边形内，偶数表示点在多边形外
        ' An edge counts only when one end lies above the ray and the other at or below it, so a
        ' vertex on the ray is counted once, and not at all where the outline only touches it.
        For i = 0 To n - 1
            ' CutLines is bounded on both the ray and the edge, so only crossings to the right of
            ' the point count. Example: square (0,0),(4,0),(4,4),(0,4) and point (2,2): edge
            ' (4,0)-(4,4) is crossed at (4,2); the left edge straddles the ray but its crossing
            ' (0,2) lies behind the point, so nC is 1.
            If (points(i).Y > point.Y) <> (points(i + 1).Y > point.Y) AndAlso CutLines(point.X, point.Y, rightX, point.Y, points(i).X, points(i).Y, points(i + 1).X, points(i + 1).Y, True, True) IsNot Nothing Then
                nC += 1
            End If
        Next

        ' Closing edge from the last point back to the first, with the same straddle test.
        If (points(0).Y > point.Y) <> (points(n).Y > point.Y) AndAlso CutLines(point.X, point.Y, rightX, point.Y, points(0).X, points(0).Y, points(n).X, points(n).Y, True, True) IsNot Nothing Then
            nC += 1
        End If
        ' Int(nC/2) differs from nC/2 only for odd counts, so odd means inside; in the square
        ' example nC 1 gives True.
        If Math.Abs(Int(nC / 2) - nC / 2) > 0.000001 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 求点在线上，到第一个点的距离为distanceOfP1的位置,两点在同一条直线上
    ''' </summary>
    ''' <param name="p1"></param>
    ''' <param name="p2"></param>
    ''' <param name="distanceOfP1">点距离P1的距离</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetPointOnLineWithDistance(p1 As vp_Point, p2 As vp_Point, distanceOfP1 As Double) As vp_Point
        ' Coincident points give no direction, so Nothing. The fraction distanceOfP1/length moves
        ' along p1→p2 in 3D. Values beyond the length or below zero extrapolate past p2 or behind
        ' p1. Example: p1 (0,0,0), p2 (4,0,0) and distance 1 give (1,0,0).
        If Geo.Distance(p1, p2) = 0 Then Return Nothing '两点重合
        Dim temp1 As Double = distanceOfP1 / Geo.Distance(p1, p2)
        Return New vp_Point(p1.X + temp1 * (p2.X - p1.X), p1.Y + temp1 * (p2.Y - p1.Y), p1.Z + temp1 * (p2.Z - p1.Z))
    End Function

    ''' <summary>
    ''' 求点在线上，到第二个点的距离为distanceOfP2的位置,两点在同一条直线上
    ''' </summary>
    ''' <param name="p1"></param>
    ''' <param name="p2"></param>
    ''' <param name="distanceOfP2">点距离P2的距离</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetPointOnLineWithDistanceFromEndPoint(p1 As vp_Point, p2 As vp_Point, distanceOfP2 As Double) As vp_Point
        Dim tempDistance As Double = Geo.Distance(p1, p2)
        If tempDistance <> 0 Then
            ' Adding 1 to the fraction starts from p2, so the point lies distanceOfP2 beyond p2 in
            ' the direction from p1 to p2. Example: p1 (0,0,0), p2 (4,0,0) and distance 2 give
            ' fraction 1.5 and (6,0,0).
            Dim temp2 As Double = distanceOfP2 / tempDistance + 1
            Return New vp_Point(p1.X + temp2 * (p2.X - p1.X), p1.Y + temp2 * (p2.Y - p1.Y), p1.Z + temp2 * (p2.Z - p1.Z))
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' 得到一点到一直线的垂直点
    ''' </summary>
    ''' <param name="lP1">直线第一点</param>
    ''' <param name="lP2">直线第二点</param>
    ''' <param name="P">目标点</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetPlumbPointOnLine(lP1 As vp_Point, lP2 As vp_Point, P As vp_Point) As vp_Point
        '利用三角型之相似关系来求出垂直点的长度
        Dim PL As Double
        PL = Math.Sqrt((lP2.X - lP1.X) ^ 2 + (lP2.Y - lP1.Y) ^ 2) ' The length of line.
        ' A line shorter than 0.0001 has no usable direction, so Nothing.
        If PL < 0.0001 Then Return Nothing
        Dim PR As Double
        ' PR is the signed length of P's projection along the line, measured from lP1.
        PR = ((lP2.X - lP1.X) * (P.X - lP1.X) + (lP2.Y - lP1.Y) * (P.Y - lP1.Y)) / PL ' The factor of P on line.
        Dim PX As Double
        ' PX turns that length into a fraction of the segment, |PR|/PL, and the next line restores
        ' its sign. Example: lP1 (0,0), lP2 (4,0), P (1,3): PL 4, PR 1, PX 0.25, foot (1,0).
        PX = Math.Sqrt(PR ^ 2 / ((lP2.X - lP1.X) ^ 2 + (lP2.Y - lP1.Y) ^ 2))
        If PR < 0 Then PX = -PX
        ' Only X and Y are given to the result, and the foot lies outside the segment when PX is
        ' outside 0..1.
        Return New vp_Point((lP2.X - lP1.X) * PX + lP1.X, (lP2.Y - lP1.Y) * PX + lP1.Y)
    End Function

    ''' <summary>
    ''' 获取三阶贝塞尔曲线上某点的坐标
    ''' </summary>
    ''' <param name="startPoint">起始点</param>
    ''' <param name="cp1">第一个控制点</param>
    ''' <param name="cp2">第二个控制点</param>
    ''' <param name="endPoint">结束点</param>
    ''' <param name="t">表示该点位于整个曲线百分之几的位置</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetPointOnBezierCurve(startPoint As vp_Point, cp1 As vp_Point, cp2 As vp_Point, endPoint As vp_Point, t As Double) As vp_Point
        ' Cubic Bernstein form: t 0 gives startPoint and t 1 gives endPoint, while the control
        ' points pull the curve without lying on it. Z is not used.
        Dim tmpX As Double = (1 - t) ^ 3 * startPoint.X + 3 * t * (1 - t) ^ 2 * cp1.X + 3 * t ^ 2 * (1 - t) * cp2.X + t ^ 3 * endPoint.X
        Dim tmpY As Double = (1 - t) ^ 3 * startPoint.Y + 3 * t * (1 - t) ^ 2 * cp1.Y + 3 * t ^ 2 * (1 - t) * cp2.Y + t ^ 3 * endPoint.Y
        Return New vp_Point(tmpX, tmpY)
    End Function

    ''' <summary>
    ''' 得到三阶贝塞尔曲线上一点的坐标通过该点到第一个点的直线距离（正交分解）
    ''' </summary>
    ''' <param name="startPoint">起始点</param>
    ''' <param name="cp1">第一个控制点</param>
    ''' <param name="cp2">第二个控制点</param>
    ''' <param name="endPoint">结束点</param>
    ''' <param name="tL">点到第一个点的直线距离（正交分解）在整个直线距离（正交分解）中所占的百分比</param>
    ''' <returns>点的坐标</returns>
    ''' <remarks></remarks>
    Public Shared Function GetPointOnBezierCurveLinear_t(startPoint As vp_Point, cp1 As vp_Point, cp2 As vp_Point, endPoint As vp_Point, tL As Double) As vp_Point
        ' A chord shorter than 0.001 has no direction to measure along, so Nothing.
        If Geo.Distance(startPoint, endPoint) < 0.001 Then
            Return Nothing
        Else
            Dim minT As Double = 0.0
            Dim maxT As Double = 1.0
            Dim tmpT As Double = (maxT - minT) / 2 + minT
            Dim tmpX As Double, tmpY As Double
            ' Bisection on the curve parameter. Each pass evaluates the curve at tmpT, projects
            ' that point onto the chord from startPoint to endPoint and compares its fraction
            ' along the chord with tL. The interval halves each pass, so the loop runs 24 times
            ' before its width drops to 1e-7. The right point is found only where that fraction
            ' grows steadily with t; tL outside 0..1 drives t toward 0 or 1.
            While System.Math.Abs(maxT - minT) > 0.0000001
                tmpX = (1 - tmpT) ^ 3 * startPoint.X + 3 * tmpT * (1 - tmpT) ^ 2 * cp1.X + 3 * tmpT ^ 2 * (1 - tmpT) * cp2.X + tmpT ^ 3 * endPoint.X
                tmpY = (1 - tmpT) ^ 3 * startPoint.Y + 3 * tmpT * (1 - tmpT) ^ 2 * cp1.Y + 3 * tmpT ^ 2 * (1 - tmpT) * cp2.Y + tmpT ^ 3 * endPoint.Y
                Dim tmpPoint As vp_Point = Geo.GetPlumbPointOnLine(startPoint, endPoint, New vp_Point(tmpX, tmpY))
                Dim temp As Double
                ' The fraction is read from X unless the chord is nearly vertical, then from Y.
                If System.Math.Abs(endPoint.X - startPoint.X) > 0.0001 Then
                    temp = (tmpPoint.X - startPoint.X) / (endPoint.X - startPoint.X)
                Else
                    temp = (tmpPoint.Y - startPoint.Y) / (endPoint.Y - startPoint.Y)
                End If
                ' A projection past tL means the wanted t is smaller, so the upper bound moves
                ' down and tmpT goes to the middle of the new interval; otherwise the lower bound
                ' moves up.
                If tL < temp Then
                    maxT = tmpT
                    tmpT -= (tmpT - minT) / 2
                Else
                    minT = tmpT
                    tmpT = (maxT - tmpT) / 2 + tmpT
                End If
            End While
            ' The returned point is the last one evaluated, computed before the final halving.
            Return New vp_Point(tmpX, tmpY)
        End If
    End Function

    Public Shared Function IsPointOnArc(ArcM As vp_Point, ArcP1 As vp_Point, ArcPM As vp_Point, ArcP2 As vp_Point, P As vp_Point) As Boolean
        ' Delegates with the X and Y of each point; Z is dropped.
        Return HDFrame.Math.Geo.IsPointOnArc(ArcM.X, ArcM.Y, ArcP1.X, ArcP1.Y, ArcPM.X, ArcPM.Y, ArcP2.X, ArcP2.Y, P.X, P.Y)
    End Function


#End Region

End Class
