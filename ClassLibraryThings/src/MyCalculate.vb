''' <summary>
''' A vector returned by the functions whose names end in C.
''' </summary>
Public Structure MyVector
    Public amtX As Double
    Public amtY As Double
    Public Sub New(x As Double, y As Double)
        amtX = x
        amtY = y
    End Sub
End Structure

''' <summary>
''' A point returned by the functions whose names end in C.
''' </summary>
Public Structure MyPoint
    Public ptX As Double
    Public ptY As Double
    Public Sub New(x As Double, y As Double)
        ptX = x
        ptY = y
    End Sub
End Structure

''' <summary>
''' Plane geometry in drawing units, y up. Angles are in radians; "left" is the counter-clockwise
''' side of the direction P1 to P2, "right" the clockwise side.
''' </summary>
Public Class MyCalculate

    ' Tolerance of segment parameters and of the parallel test.
    Friend Const ParamEps As Double = 0.000000001
    ' Points closer than this, in drawing units, count as the same point or as on a line.
    Friend Const PosTol As Double = 0.1

    Public Function RadToDeg(rad As Double) As Double
        Return rad * 180 / Math.PI
    End Function

    ''' <summary>
    ''' Direction of P1 to P2 from +X, counter-clockwise, in [0, 2π); 0 for a zero length.
    ''' </summary>
    Public Function SegAngfrmOrgn(x1 As Double, y1 As Double, x2 As Double, y2 As Double) As Double
        If x1 = x2 And y1 = y2 Then Return 0
        Return Turn(Math.Atan2(y2 - y1, x2 - x1))
    End Function

    ''' <summary>
    ''' Counter-clockwise angle from the ray P2 to P1 to the ray P3 to P4, in [0, 2π): a right turn
    ''' of the chain P1, P2 = P3, P4 gives π/2, straight on π, a left turn 3π/2.
    ''' </summary>
    Public Function SegAngle(x1 As Double, y1 As Double, x2 As Double, y2 As Double, x3 As Double, y3 As Double, x4 As Double, y4 As Double) As Double
        Return Turn(Math.Atan2(y4 - y3, x4 - x3) - Math.Atan2(y1 - y2, x1 - x2))
    End Function

    Private Shared Function Turn(a As Double) As Double
        a = a Mod (2 * Math.PI)
        If a < 0 Then a += 2 * Math.PI
        If a >= 2 * Math.PI Then a = 0
        Return a
    End Function

    Public Function AxisToVectorC(x1 As Double, y1 As Double, x2 As Double, y2 As Double) As MyVector
        Return New MyVector(x2 - x1, y2 - y1)
    End Function

    Public Function AxisToUnitC(x1 As Double, y1 As Double, x2 As Double, y2 As Double) As MyVector
        Return VectorToUnitC(AxisToVectorC(x1, y1, x2, y2))
    End Function

    ''' <summary>
    ''' The vector scaled to length 1; a zero vector stays (0, 0).
    ''' </summary>
    Public Function VectorToUnitC(v As MyVector) As MyVector
        Dim l As Double = Math.Sqrt(v.amtX * v.amtX + v.amtY * v.amtY)
        If l = 0 Then Return New MyVector(0, 0)
        Return New MyVector(v.amtX / l, v.amtY / l)
    End Function

    ''' <summary>
    ''' The vector turned 90° to the left, same length.
    ''' </summary>
    Public Function NormalVectorLC(v As MyVector) As MyVector
        Return New MyVector(-v.amtY, v.amtX)
    End Function

    ''' <summary>
    ''' The vector turned 90° to the right, same length.
    ''' </summary>
    Public Function NormalVectorRC(v As MyVector) As MyVector
        Return New MyVector(v.amtY, -v.amtX)
    End Function

    ''' <summary>
    ''' The segment moved by d to its left: {x1, y1, x2, y2}.
    ''' </summary>
    Public Function VecParaMoveLeft(x1 As Double, y1 As Double, x2 As Double, y2 As Double, d As Double) As Double()
        Dim n As MyVector = NormalVectorLC(AxisToUnitC(x1, y1, x2, y2))
        Return {x1 + n.amtX * d, y1 + n.amtY * d, x2 + n.amtX * d, y2 + n.amtY * d}
    End Function

    Public Function VecParaMoveRight(x1 As Double, y1 As Double, x2 As Double, y2 As Double, d As Double) As Double()
        Return VecParaMoveLeft(x1, y1, x2, y2, -d)
    End Function

    ''' <summary>
    ''' The start point moved by d toward the end: {x, y}.
    ''' </summary>
    Public Function AdjustLineSegEdg(x1 As Double, y1 As Double, x2 As Double, y2 As Double, d As Double) As Double()
        Dim u As MyVector = AxisToUnitC(x1, y1, x2, y2)
        Return {x1 + u.amtX * d, y1 + u.amtY * d}
    End Function

    ''' <summary>
    ''' The end point moved on by d in the direction P1 to P2.
    ''' </summary>
    Public Function AdjustLineSegEdg2C(x1 As Double, y1 As Double, x2 As Double, y2 As Double, d As Double) As MyPoint
        Dim p() As Double = LineSegExtend(x1, y1, x2, y2, d)
        Return New MyPoint(p(0), p(1))
    End Function

    ''' <summary>
    ''' The segment re-centred on its midpoint with half-length h: {x1, y1, x2, y2}.
    ''' </summary>
    Public Function AdjustLineSegCnt(x1 As Double, y1 As Double, x2 As Double, y2 As Double, h As Double) As Double()
        Dim u As MyVector = AxisToUnitC(x1, y1, x2, y2)
        Dim cx As Double = (x1 + x2) / 2, cy As Double = (y1 + y2) / 2
        Return {cx - u.amtX * h, cy - u.amtY * h, cx + u.amtX * h, cy + u.amtY * h}
    End Function

    ''' <summary>
    ''' The end point of the segment extended by d beyond P2: {x, y}.
    ''' </summary>
    Public Function LineSegExtend(x1 As Double, y1 As Double, x2 As Double, y2 As Double, d As Double) As Double()
        Dim u As MyVector = AxisToUnitC(x1, y1, x2, y2)
        Return {x2 + u.amtX * d, y2 + u.amtY * d}
    End Function

    ''' <summary>
    ''' Foot of the perpendicular from P onto the infinite line P1 P2; P1 for a zero length.
    ''' </summary>
    Public Function NormalPntToSegLineC(px As Double, py As Double, x1 As Double, y1 As Double, x2 As Double, y2 As Double) As MyPoint
        Dim dx As Double = x2 - x1, dy As Double = y2 - y1
        Dim l2 As Double = dx * dx + dy * dy
        If l2 = 0 Then Return New MyPoint(x1, y1)
        Dim t As Double = ((px - x1) * dx + (py - y1) * dy) / l2
        Return New MyPoint(x1 + t * dx, y1 + t * dy)
    End Function

    ''' <summary>
    ''' Distance from P to the infinite line P1 P2; to P1 for a zero length.
    ''' </summary>
    Public Function LineSegDst(px As Double, py As Double, x1 As Double, y1 As Double, x2 As Double, y2 As Double) As Double
        Dim f As MyPoint = NormalPntToSegLineC(px, py, x1, y1, x2, y2)
        Return Math.Sqrt((px - f.ptX) ^ 2 + (py - f.ptY) ^ 2)
    End Function

    ''' <summary>
    ''' Distance from P to the segment P1 P2.
    ''' </summary>
    Friend Shared Function PntSegDst(px As Double, py As Double, x1 As Double, y1 As Double, x2 As Double, y2 As Double) As Double
        Dim dx As Double = x2 - x1, dy As Double = y2 - y1
        Dim l2 As Double = dx * dx + dy * dy
        Dim t As Double = 0
        If l2 > 0 Then t = Math.Max(0, Math.Min(1, ((px - x1) * dx + (py - y1) * dy) / l2))
        Return Math.Sqrt((px - x1 - t * dx) ^ 2 + (py - y1 - t * dy) ^ 2)
    End Function

    ''' <summary>
    ''' Where the two infinite lines meet, {x, y}; {+∞, +∞} when they are parallel or a segment has
    ''' no length.
    ''' </summary>
    Public Function LineIntSec(x1 As Double, y1 As Double, x2 As Double, y2 As Double, x3 As Double, y3 As Double, x4 As Double, y4 As Double) As Double()
        Dim t As Double, s As Double
        If Not Params(x1, y1, x2, y2, x3, y3, x4, y4, t, s) Then Return {Double.PositiveInfinity, Double.PositiveInfinity}
        Return {x1 + t * (x2 - x1), y1 + t * (y2 - y1)}
    End Function

    ''' <summary>
    ''' True when the segments cross inside both; touching at an end, parallel or collinear
    ''' segments give False.
    ''' </summary>
    Public Function JdgLineIntSec(x1 As Double, y1 As Double, x2 As Double, y2 As Double, x3 As Double, y3 As Double, x4 As Double, y4 As Double) As Boolean
        Dim t As Double, s As Double
        If Not Params(x1, y1, x2, y2, x3, y3, x4, y4, t, s) Then Return False
        Return t > ParamEps And t < 1 - ParamEps And s > ParamEps And s < 1 - ParamEps
    End Function

    ''' <summary>
    ''' True when the segments cross or touch, end points included; parallel or collinear segments
    ''' give False.
    ''' </summary>
    Public Function JdgLineIntSec2(x1 As Double, y1 As Double, x2 As Double, y2 As Double, x3 As Double, y3 As Double, x4 As Double, y4 As Double) As Boolean
        Dim t As Double, s As Double
        If Not Params(x1, y1, x2, y2, x3, y3, x4, y4, t, s) Then Return False
        Return t >= -ParamEps And t <= 1 + ParamEps And s >= -ParamEps And s <= 1 + ParamEps
    End Function

    ''' <summary>
    ''' True when segment 2 lies on line 1 and the two overlap or touch end to end.
    ''' </summary>
    Public Function JdgLineIncruding(x1 As Double, y1 As Double, x2 As Double, y2 As Double, x3 As Double, y3 As Double, x4 As Double, y4 As Double) As Boolean
        Dim lo As Double, hi As Double, len As Double
        If Not Span(x1, y1, x2, y2, x3, y3, x4, y4, lo, hi, len) Then Return False
        Return hi >= -PosTol And lo <= len + PosTol
    End Function

    ''' <summary>
    ''' True when segment 2 lies on line 1 and shares more than PosTol of its length with
    ''' segment 1.
    ''' </summary>
    Public Function JdgLineHolizon(x1 As Double, y1 As Double, x2 As Double, y2 As Double, x3 As Double, y3 As Double, x4 As Double, y4 As Double) As Boolean
        Dim lo As Double, hi As Double, len As Double
        If Not Span(x1, y1, x2, y2, x3, y3, x4, y4, lo, hi, len) Then Return False
        Return Math.Min(hi, len) - Math.Max(lo, 0) > PosTol
    End Function

    ' t and s are where the infinite lines meet, as parameters along segment 1 and segment 2.
    Private Shared Function Params(x1 As Double, y1 As Double, x2 As Double, y2 As Double, x3 As Double, y3 As Double, x4 As Double, y4 As Double, ByRef t As Double, ByRef s As Double) As Boolean
        Dim ax As Double = x2 - x1, ay As Double = y2 - y1
        Dim bx As Double = x4 - x3, by As Double = y4 - y3
        Dim cr As Double = ax * by - ay * bx
        If Math.Abs(cr) <= ParamEps * Math.Sqrt((ax * ax + ay * ay) * (bx * bx + by * by)) Then Return False
        t = ((x3 - x1) * by - (y3 - y1) * bx) / cr
        s = ((x3 - x1) * ay - (y3 - y1) * ax) / cr
        Return True
    End Function

    ' lo and hi are the positions of segment 2's ends along segment 1 (0 at P1, len at P2), when
    ' both ends lie within PosTol of line 1.
    Private Function Span(x1 As Double, y1 As Double, x2 As Double, y2 As Double, x3 As Double, y3 As Double, x4 As Double, y4 As Double, ByRef lo As Double, ByRef hi As Double, ByRef len As Double) As Boolean
        len = Math.Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2)
        If len <= PosTol Then Return False
        If LineSegDst(x3, y3, x1, y1, x2, y2) > PosTol Or LineSegDst(x4, y4, x1, y1, x2, y2) > PosTol Then Return False
        Dim p3 As Double = ((x3 - x1) * (x2 - x1) + (y3 - y1) * (y2 - y1)) / len
        Dim p4 As Double = ((x4 - x1) * (x2 - x1) + (y4 - y1) * (y2 - y1)) / len
        lo = Math.Min(p3, p4)
        hi = Math.Max(p3, p4)
        Return True
    End Function

    Public ReadOnly Property BoundX1 As Double()
        Get
            Return Calculation2D.BoundX1
        End Get
    End Property
    Public ReadOnly Property BoundY1 As Double()
        Get
            Return Calculation2D.BoundY1
        End Get
    End Property
    Public ReadOnly Property BoundX2 As Double()
        Get
            Return Calculation2D.BoundX2
        End Get
    End Property
    Public ReadOnly Property BoundY2 As Double()
        Get
            Return Calculation2D.BoundY2
        End Get
    End Property

    ''' <summary>
    ''' True when (x, y) lies strictly inside the polygon of Calculation2D's Bound arrays.
    ''' </summary>
    Public Function JdgPntInPoly3(x As Double, y As Double) As Boolean
        Return Calculation2D.PntInBoundary(x, y)
    End Function

End Class
