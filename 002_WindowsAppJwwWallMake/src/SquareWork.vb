''' <summary>
''' Finds closed loops in the lines held in EachLine and reports their areas. LineSegMake cuts every
''' line at its crossings into the four segment arrays XAxisSeg, YAxisSeg, WAxisSeg and NAxisSeg and
''' prunes loose ends. WholeSquare and AxixSquare then trace loops through those arrays with
''' PolyLineMakeLoop, measuring them with AreaCal, FocusPnt and PolyAveragePnt. WholeSquare leaves
''' the largest loop area in SqrSum, and AxixSquare's fallback reads that value, so SqrSum must be
''' current before AxixSquare runs. AxixSquare removes duplicate loops, subtracts loops lying inside
''' others and leaves the net total in TotalSq, which MensekiDny formats.
''' </summary>
Public Class SquareWork

    ''' <summary>
    ''' AxixSquare sets this to 0 before its island check and to 1 once any loop is found lying
    ''' wholly inside another. While it is 1 and KaniFlg is 0, the room total message is not shown.
    ''' </summary>
    Public Property IlandFlg As Integer

    ''' <summary>
    ''' Writes the current TotalSq into str, divided by 1,000,000 and formatted with thousands
    ''' separators and three decimals. For example, a TotalSq of 12,345,678 becomes "12.346". The
    ''' value is whatever AxixSquare last left in TotalSq, so islands it subtracted are already
    ''' excluded.
    ''' </summary>
    Public Sub MensekiDny(ByRef str As String)
        str = Format(TotalSq / 1000000, "#,##0.000")
    End Sub

    Public Sub ReplaceDecimal(num As Integer)
        iDecimal = num
    End Sub

    ''' <summary>
    ''' Raw crossing points of the line being split by LineSegment. It has one slot per line in
    ''' EachLine and is trimmed to the number of crossings actually kept.
    ''' </summary>
    Private LineIntSec() As Point
    ''' <summary>
    ''' The same crossing points after RowCangePnt2 has reordered them. LineSegment joins
    ''' neighbouring entries of this array into segments.
    ''' </summary>
    Private LineIntSec2() As Point
    ''' <summary>
    ''' Closed edge list of the loop currently being tested, rebuilt for every loop in AxixSquare
    ''' and WholeSquare and handed to ChckLine. Its last edge runs from the final vertex back to
    ''' vertex 0.
    ''' </summary>
    Private ChkLine() As Line

    Private PI As Double = Math.PI
    ''' <summary>
    ''' Chooses AxixSquare's closing message. With 0, the room total is shown only when no island
    ''' was found and the value is not zero. With 1, the total is always shown under the plain area
    ''' caption.
    ''' </summary>
    Public Property KaniFlg As Integer = 0
    ''' <summary>
    ''' AxixSquare sets this to 1 when no segment yields a loop of at least three vertices, and then
    ''' returns without computing any area.
    ''' </summary>
    Public Property ElrFlg As Integer = 0

    ''' <summary>
    ''' Returns the sum of the corner angles of a closed polygon whose vertices are given in order.
    ''' Df holds each edge's direction from MyCal.SegAngfrmOrgn, with Df(0) for the closing edge
    ''' from the last vertex to vertex 0. Kaku(i) is the corner where edge i-1 meets edge i,
    ''' measured from the reversed previous edge to the next edge and lifted into a positive range.
    ''' Corners whose edges are within 0.01 rad of parallel add 0 and are not counted in Cnt, so
    ''' collinear points do not change the result.
    ''' </summary>
    Public Function PolyAngleSum(stPolyline() As Point) As Double

        If stPolyline Is Nothing Then Return 0

        Dim num As Integer = stPolyline.Count - 1
        Dim Df(num) As Double
        Dim DfStnd As Double
        Dim Kaku(num) As Double
        Dim Kakusum As Double
        Dim Cnt As Integer
        Dim i As Integer
        Dim Bx As Double
        Dim By As Double
        Dim Ex As Double
        Dim Ey As Double

        ' With fewer than three vertices there is no corner to measure, so the sum is 0.
        If num < 2 Then
            Return 0
        End If

        Cnt = 0

        ' The first direction stored is that of the closing edge, from the last vertex to vertex
        ' 0. The loop below therefore starts by comparing edge 0 with edge 1, which is the corner
        ' at vertex 0.
        Bx = stPolyline(num).ptX
        By = stPolyline(num).ptY
        Ex = stPolyline(0).ptX
        Ey = stPolyline(0).ptY
        Df(0) = MyCal.SegAngfrmOrgn(Bx, By, Ex, Ey)
        i = 0

        For i = 1 To num - 1
            Bx = stPolyline(i - 1).ptX
            By = stPolyline(i - 1).ptY
            Ex = stPolyline(i).ptX
            Ey = stPolyline(i).ptY
            Df(i) = MyCal.SegAngfrmOrgn(Bx, By, Ex, Ey)

            ' DfStnd is the previous edge turned round by π and wrapped back into 0..2π. For
            ' example, Df(i-1) = 3π/2 gives 5π/2, which becomes π/2.
            If Df(i - 1) + PI > PI * 2 Then
                DfStnd = Df(i - 1) + PI - PI * 2
            Else
                DfStnd = Df(i - 1) + PI
            End If

            ' A difference near 0, π, 2π or 3π, within 0.01, means the two edges are parallel, so
            ' the vertex is straight and contributes nothing. And binds tighter than Or in VB, so
            ' each upper and lower bound is tested as a pair.
            If (Math.Abs(Df(i) - DfStnd) < 0.01 Or _
                Math.Abs(Df(i) - DfStnd) < PI + 0.01 And Math.Abs(Df(i) - DfStnd) > PI - 0.01 Or _
                Math.Abs(Df(i) - DfStnd) < PI * 2 + 0.01 And Math.Abs(Df(i) - DfStnd) > PI * 2 - 0.01 Or _
                Math.Abs(Df(i) - DfStnd) < PI * 3 + 0.01 And Math.Abs(Df(i) - DfStnd) > PI * 3 - 0.01) Then
                Kaku(i) = 0
            Else
                ' Otherwise the difference is raised by 0, 2π or 4π until it is positive, and the
                ' corner is counted. Worked case: Df(i-1) = 0 and Df(i) = π/2 give DfStnd = π and
                ' a difference of −π/2, so Kaku(i) = −π/2 + 2π = 3π/2.
                If (Df(i) - DfStnd > 0) Then
                    Kaku(i) = Df(i) - DfStnd
                    Cnt = Cnt + 1
                ElseIf (Df(i) - DfStnd > PI * -2) Then
                    Kaku(i) = Df(i) - DfStnd + (PI * 2)
                    Cnt = Cnt + 1
                Else
                    Kaku(i) = Df(i) - DfStnd + (PI * 4)
                    Cnt = Cnt + 1
                End If

            End If

            Kakusum = Kakusum + Kaku(i)

        Next i

        ' The corner where edge num-1 meets edge num is handled after the loop, with the same
        ' parallel test and the same range shift.
        i = num
        Bx = stPolyline(num - 1).ptX
        By = stPolyline(num - 1).ptY
        Ex = stPolyline(num).ptX
        Ey = stPolyline(num).ptY
        Df(num) = MyCal.SegAngfrmOrgn(Bx, By, Ex, Ey)
        If Df(num - 1) + PI > PI * 2 Then
            DfStnd = Df(num - 1) + PI - PI * 2 + PI * 2
        Else
            DfStnd = Df(num - 1) + PI
        End If

        If (Math.Abs(Df(num) - DfStnd) < 0.01 Or _
            Math.Abs(Df(num) - DfStnd) < PI + 0.01 And Math.Abs(Df(num) - DfStnd) > PI - 0.01 Or _
            Math.Abs(Df(num) - DfStnd) < PI * 2 + 0.01 And Math.Abs(Df(num) - DfStnd) > PI * 2 - 0.01 Or _
            Math.Abs(Df(i) - DfStnd) < PI * 3 + 0.01 And Math.Abs(Df(i) - DfStnd) > PI * 3 - 0.01) Then
            Kaku(num) = 0
        Else
            If (Df(num) - DfStnd > 0) Then
                Kaku(num) = Df(num) - DfStnd
                Cnt = Cnt + 1
            ElseIf (Df(num) - DfStnd > PI * -2) Then
                Kaku(num) = Df(num) - DfStnd + (PI * 2)
                Cnt = Cnt + 1
            Else
                Kaku(num) = Df(num) - DfStnd + (PI * 4)
                Cnt = Cnt + 1
            End If

        End If
        Kakusum = Kakusum + Kaku(num)

        ' Last comes the corner at the final vertex, between edge num and the closing edge stored
        ' in Df(0). Its result goes into Kaku(0).
        If Df(num) + PI > PI * 2 Then
            DfStnd = Df(num) + PI - PI * 2
        Else
            DfStnd = Df(num) + PI
        End If

        If (Math.Abs(Df(0) - DfStnd) < 0.01 Or _
            Math.Abs(Df(0) - DfStnd) < PI + 0.01 And Math.Abs(Df(0) - DfStnd) > PI - 0.01 Or _
            Math.Abs(Df(0) - DfStnd) < PI * 2 + 0.01 And Math.Abs(Df(0) - DfStnd) > PI * 2 - 0.01 Or _
            Math.Abs(Df(i) - DfStnd) < PI * 3 + 0.01 And Math.Abs(Df(i) - DfStnd) > PI * 3 - 0.01) Then
            Kaku(0) = 0
        Else
            If (Df(0) - DfStnd > 0) Then
                Kaku(0) = Df(0) - DfStnd
                Cnt = Cnt + 1
            ElseIf (Df(0) - DfStnd > PI * -2) Then
                Kaku(0) = Df(0) - DfStnd + (PI * 2)
                Cnt = Cnt + 1
            Else
                Kaku(0) = Df(0) - DfStnd + (PI * 4)
                Cnt = Cnt + 1
            End If
        End If
        Kakusum = Kakusum + Kaku(0)

        ' A simple polygon with Cnt corners has interior angles summing to (Cnt − 2)π. A sum above
        ' (Cnt − 1)π means each corner was measured on the other side, as 2π minus the interior
        ' angle, giving (Cnt + 2)π in total. Subtracting 2π·Cnt and taking the absolute value
        ' recovers (Cnt − 2)π. Example: a square measured that way sums 4 × 3π/2 = 6π, which
        ' exceeds 3π, and |6π − 8π| = 2π.
        If Kakusum > (Cnt - 2) * PI + PI And Cnt > 2 Then

            Kakusum = Math.Abs(Kakusum - Cnt * PI * 2)

        End If

        Return Kakusum


    End Function

    ''' <summary>
    ''' Returns the centre of the polygon's bounding box, halfway between the smallest and largest X
    ''' and Y, rather than the mean of its vertices. For (0,0), (10,0), (10,4) it gives (5,2). A
    ''' Nothing array yields (0,0). AxixSquare uses this as the label point of each kept loop, and
    ''' WholeSquare uses it for stWholeSum and for its second duplicate check.
    ''' </summary>
    Public Function PolyAveragePnt(stPolyline() As Point) As Point

        If stPolyline Is Nothing Then
            PolyAveragePnt.ptX = 0
            PolyAveragePnt.ptY = 0
            Exit Function
        End If

        Dim num As Integer = stPolyline.Count - 1
        Dim Bx As Double
        Dim By As Double
        Dim i As Integer
        ' The extremes start at ±1,000,000 and are held as Single. Each Double coordinate is
        ' therefore rounded to Single precision before the centre is taken.
        Dim XMax As Single = -1000000
        Dim XMin As Single = 1000000
        Dim YMax As Single = -1000000
        Dim YMin As Single = 1000000
        Dim XCen As Single
        Dim YCen As Single

        For i = 0 To num
            Bx = stPolyline(i).ptX
            By = stPolyline(i).ptY

            If XMax < Bx Then XMax = Bx
            If XMin > Bx Then XMin = Bx
            If YMax < By Then YMax = By
            If YMin > By Then YMin = By

        Next

        XCen = (XMax + XMin) / 2
        YCen = (YMax + YMin) / 2

        PolyAveragePnt.ptX = XCen
        PolyAveragePnt.ptY = YCen

    End Function

    ''' <summary>
    ''' Shoelace area of the closed polygon. It sums X(j)·(Y(j+1) − Y(j−1)) with indices wrapping at
    ''' both ends, then halves the sum and takes its absolute value, so clockwise and anticlockwise
    ''' orders give the same area. Here By holds the previous Y and Sx the next Y. Example: (0,0),
    ''' (2,0), (2,2), (0,2) gives 0 + 4 + 4 + 0 = 8, so the area is 4. Nothing, or fewer than three
    ''' vertices, gives 0.
    ''' </summary>
    Public Function AreaCal(stPolyline() As Point) As Double

        If stPolyline Is Nothing Then Return 0
        Dim Totalsq As Double = 0
        Dim Num As Integer = UBound(stPolyline)
        Dim Bx As Double
        Dim By As Double
        Dim Sx As Double
        Dim By_2 As Double
        If Num < 2 Then Return 0

        Dim j As Integer
        For j = 0 To Num
            ' Vertex 0 takes its previous Y from the last vertex, and vertex Num takes its next Y
            ' from vertex 0. This closes the polygon without the first point being repeated at the
            ' end.
            If j = 0 Then
                Bx = stPolyline(0).ptX
                By = stPolyline(Num).ptY
                Sx = stPolyline(1).ptY
            ElseIf j < Num Then
                Bx = stPolyline(j).ptX
                By = stPolyline(j - 1).ptY
                Sx = stPolyline(j + 1).ptY
            Else
                Bx = stPolyline(Num).ptX
                By = stPolyline(Num - 1).ptY
                Sx = stPolyline(0).ptY
            End If
            Totalsq = Totalsq + Bx * (Sx - By)
        Next
        AreaCal = Math.Abs(Totalsq / 2)


    End Function

    ''' <summary>
    ''' Returns the mean of all vertices. For example, (0,0), (4,0), (4,2), (0,2) give (2,1).
    ''' AxixSquare and WholeSquare compare these means within 0.1 to recognise one loop traced from
    ''' different starting segments, since the same vertex set gives the same mean in any rotation.
    ''' The array must not be Nothing and must hold at least one point.
    ''' </summary>
    Public Function FocusPnt(stPolyline() As Point) As Point

        Dim Num As Integer = UBound(stPolyline)
        Dim i As Integer
        Dim Sx As Double = 0
        Dim Sy As Double = 0

        For i = 0 To Num
            Sx = Sx + stPolyline(i).ptX
            Sy = Sy + stPolyline(i).ptY
        Next

        FocusPnt.ptX = Sx / (Num + 1)
        FocusPnt.ptY = Sy / (Num + 1)

    End Function

    ''' <summary>
    ''' Returns the points ordered by increasing distance from the fixed reference (PChk, QChk) =
    ''' (−1,000,000, −1,000,000). Each pass scans the points not yet listed in ChkList and takes the
    ''' nearest one. The reference never moves, so this is a selection sort by distance rather than
    ''' a nearest-neighbour chain. Example: (5,5), (1,1), (3,3) come back as (1,1), (3,3), (5,5),
    ''' which is how LineSegment gets the crossings of one straight line into consecutive order.
    ''' </summary>
    Public Function RowCangePnt2(ColumnPnt() As Point) As Point()

        Dim Ptindex As Integer
        Dim j As Integer
        Dim Num As Integer
        Dim Dist As Double
        Dim NearP As Double
        Dim NearQ As Double
        Dim NearC As Double
        Dim NearD As Double
        Dim index As Integer
        Dim ChkList As New List(Of Integer)
        Dim px As Double
        Dim py As Double
        Dim QChk As Single = -1000000
        Dim PChk As Single = -1000000
        Dim sqChk As Double
        Dim RowRwy() As Point

        Num = UBound(ColumnPnt)

        ReDim RowRwy(Num)

        For Ptindex = 0 To Num
            ' A point farther than 10,000,000 from the reference is never chosen. If a whole pass
            ' finds no point, index, NearC and NearD keep the previous pass's values, and that
            ' point is written again.
            sqChk = 10000000
            For j = 0 To Num
                If ChkList.Contains(j) = False Then
                    NearP = ColumnPnt(j).ptX
                    NearQ = ColumnPnt(j).ptY
                    Dist = Math.Sqrt((NearP - PChk) ^ 2 + (NearQ - QChk) ^ 2)
                    If Dist < sqChk Then
                        sqChk = Dist
                        NearC = NearP
                        NearD = NearQ
                        index = j
                    End If
                End If
            Next j

            ' Only the index is marked as used, not the coordinates, so two equal points are both
            ' output, one after the other.
            ChkList.Add(index)

            RowRwy(Ptindex).ptX = NearC
            RowRwy(Ptindex).ptY = NearD

        Next Ptindex

        ChkList.Clear()
        RowCangePnt2 = RowRwy

    End Function

    ''' <summary>
    ''' Splits the EachLine entry whose Cood and Number match the arguments into the pieces between
    ''' its crossings with every other line in EachLine. Crossings are gathered into LineIntSec,
    ''' ordered by RowCangePnt2 and joined pairwise, so n crossings give n − 1 segments. The parts
    ''' of the line beyond its outermost crossings are not returned. With fewer than two crossings,
    ''' the whole line is returned as one segment.
    ''' </summary>
    Public Function LineSegment(Cood As Integer, Num As Integer) As Line()

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim eqn(3) As Double
        Dim NumLine As Integer
        Dim m As Integer
        Dim sx As Double
        Dim sy As Double
        Dim ex As Double
        Dim ey As Double

        Dim ix As Double
        Dim iy As Double
        Dim jx As Double
        Dim jy As Double


        Dim Lst1 As New List(Of Integer)
        Dim Lst2 As New List(Of Integer)
        Dim LineSegMake() As Line

        With Me

            '繰り返し線分と各線分の交点を求める
            NumLine = UBound(EachLine)
            ' Each other line adds at most one point, because j advances at most once per k. One
            ' slot per EachLine entry is therefore enough, and the array is trimmed to the count
            ' kept afterwards.
            ReDim LineIntSec(NumLine)

            For i = 0 To NumLine

                If EachLine(i).Cood = Cood And EachLine(i).Number = Num Then
                    sx = EachLine(i).ItWall.StPoint.ptX
                    sy = EachLine(i).ItWall.StPoint.ptY
                    ex = EachLine(i).ItWall.EnPoint.ptX
                    ey = EachLine(i).ItWall.EnPoint.ptY
                    ' j counts the crossings kept for this line and doubles as the next free index
                    ' in LineIntSec.
                    j = 0

                    For k = 0 To NumLine
                        If (i <> k) Then
                            ix = EachLine(k).ItWall.StPoint.ptX
                            iy = EachLine(k).ItWall.StPoint.ptY
                            jx = EachLine(k).ItWall.EnPoint.ptX
                            jy = EachLine(k).ItWall.EnPoint.ptY
                            ' MyCal.JdgLineIntSec2 decides whether the two lines cross. Only then
                            ' is MyCal.LineIntSec asked for the crossing, and its first two values
                            ' are read as the point's X and Y.
                            If MyCal.JdgLineIntSec2(sx, sy, ex, ey, ix, iy, jx, jy) Then

                                m = 0

                                For Each item1 In MyCal.LineIntSec(sx, sy, ex, ey, ix, iy, jx, jy)
                                    eqn(m) = item1
                                    m = m + 1
                                Next

                                If j = 0 Then
                                    LineIntSec(j).ptX = eqn(0)
                                    LineIntSec(j).ptY = eqn(1)
                                    j = j + 1
                                Else
                                    ' The first crossing is always kept. A later one is skipped
                                    ' when its X already appears among this line's earlier X
                                    ' values and its Y among the earlier Y values. X and Y are
                                    ' checked separately, by exact Double equality. Both lists
                                    ' grow even when a point is skipped.
                                    If (Lst1.Contains(eqn(0)) And _
                                        Lst2.Contains(eqn(1))) = False Then
                                        LineIntSec(j).ptX = eqn(0)
                                        LineIntSec(j).ptY = eqn(1)
                                        j = j + 1
                                    End If
                                End If
                                Lst1.Add(eqn(0))
                                Lst2.Add(eqn(1))

                            End If
                        End If
                    Next k
                    ' Clearing the lists stops one line's crossings from suppressing the next
                    ' matching line's crossings.
                    Lst1.Clear()
                    Lst2.Clear()
                End If
            Next i
            ' NumLine becomes the index of the last kept crossing. With no crossings it is −1, and
            ' the ReDim Preserve leaves an empty array; RowCangePnt2 turns that into another empty
            ' array, and the last branch below is taken.
            NumLine = j - 1

            ReDim Preserve LineIntSec(NumLine)
            ReDim LineIntSec2(NumLine)

            LineIntSec2 = .RowCangePnt2(LineIntSec)

            NumLine = UBound(LineIntSec2)

            ' With three or more ordered points, each adjacent pair becomes one segment, so points
            ' 0..NumLine give segments 0..NumLine−1. For example, crossings at distances 0, 3, 5
            ' and 9 along the line give 0–3, 3–5 and 5–9. The i = NumLine case rewrites the same
            ' last segment that the Else case wrote for i = NumLine−1.
            If NumLine > 1 Then

                ReDim LineSegMake(NumLine - 1)

                For i = 0 To NumLine
                    If i = 0 Then
                        LineSegMake(0).StPoint.ptX = LineIntSec2(0).ptX
                        LineSegMake(0).StPoint.ptY = LineIntSec2(0).ptY
                        LineSegMake(0).EnPoint.ptX = LineIntSec2(1).ptX
                        LineSegMake(0).EnPoint.ptY = LineIntSec2(1).ptY
                    ElseIf i = NumLine Then
                        LineSegMake(NumLine - 1).StPoint.ptX = LineIntSec2(NumLine - 1).ptX
                        LineSegMake(NumLine - 1).StPoint.ptY = LineIntSec2(NumLine - 1).ptY
                        LineSegMake(NumLine - 1).EnPoint.ptX = LineIntSec2(NumLine).ptX
                        LineSegMake(NumLine - 1).EnPoint.ptY = LineIntSec2(NumLine).ptY
                    Else
                        LineSegMake(i).StPoint.ptX = LineIntSec2(i).ptX
                        LineSegMake(i).StPoint.ptY = LineIntSec2(i).ptY
                        LineSegMake(i).EnPoint.ptX = LineIntSec2(i + 1).ptX
                        LineSegMake(i).EnPoint.ptY = LineIntSec2(i + 1).ptY
                    End If

                Next

            ElseIf NumLine = 1 Then
                ' Exactly two crossings: the single segment runs between them.
                ReDim LineSegMake(0)
                LineSegMake(0).StPoint.ptX = LineIntSec2(0).ptX
                LineSegMake(0).StPoint.ptY = LineIntSec2(0).ptY
                LineSegMake(0).EnPoint.ptX = LineIntSec2(1).ptX
                LineSegMake(0).EnPoint.ptY = LineIntSec2(1).ptY

            Else
                ' With no crossing or one crossing, the line's own end points are used. These were
                ' kept in sx, sy, ex, ey from the matching EachLine entry, and they form the only
                ' segment.
                ReDim LineSegMake(0)
                LineSegMake(0).StPoint.ptX = sx
                LineSegMake(0).StPoint.ptY = sy
                LineSegMake(0).EnPoint.ptX = ex
                LineSegMake(0).EnPoint.ptY = ey

            End If


        End With


        LineSegment = LineSegMake

    End Function

    ''' <summary>
    ''' Traces a closed loop through the four segment arrays, starting from segment Num of family
    ''' Cood (0 XAxisSeg, 1 YAxisSeg, 2 WAxisSeg, 3 NAxisSeg). At each step it stands at the far end
    ''' (sx, sy) of the current segment and gathers every segment of any family with an end point
    ''' within 0.1 of it. It follows the candidate with the smallest MyCal.SegAngle value and
    ''' records the shared point. It stops on re-entering the starting segment at its start point,
    ''' or after 100 steps, and returns the recorded junction points in order.
    ''' </summary>
    Public Function PolyLineMakeLoop(Cood As Integer, Num As Integer, Pstn As Integer) As Point()

        Dim eqn(3) As Double
        Dim i As Integer
        Dim k As Integer
        Dim qx As Double
        Dim qy As Double
        Dim px As Double
        Dim py As Double
        Dim sx As Double
        Dim sy As Double
        Dim ex As Double
        Dim ey As Double

        Dim SX1 As Double
        Dim SY1 As Double
        Dim EX1 As Double
        Dim EY1 As Double
        Dim SX2 As Double
        Dim SY2 As Double
        Dim EX2 As Double
        Dim EY2 As Double
        Dim Coodnx As Integer
        Dim Numberx As Integer
        Dim StEnChk As Integer
        Dim Chk1 As Integer
        Dim Chk2 As Integer
        Dim ksx As Double
        Dim ksy As Double
        Dim kex As Double
        Dim key As Double
        Dim PI As Double
        Dim AngleChk As Integer
        Dim PolyLine() As Point
        Dim st1(0) As Point
        Dim angsmllSpot As Integer
        Dim NumHighx As Integer
        Dim Angle As Double
        Dim Angle2 As Double
        Dim sumChk As Integer
        Dim angFC As Integer
        Dim Numberi As Integer
        Dim Coodni As Integer
        Dim Pstni As Integer
        Dim MkeCod As Integer
        Dim MkeNum As Integer
        Dim ListChk As New List(Of String)

        PI = Math.PI

        ' There is room for LineSum·2 + 1 junctions. Step i writes PolyLine(i), so the number of
        ' steps taken must stay within that size.
        ReDim PolyLine(LineSum * 2)

        Coodnx = Cood
        Numberx = Num
        ' Pstni records which end of the current segment the walk arrived at: 1 for the start, 2
        ' for the end. Callers pass 1, so the first segment is walked from its start towards its
        ' end.
        Pstni = Pstn
        i = 0

        Do While (StEnChk = 0 And i < 100)

            ' Angle2 starts at 2π as the best value so far. Numberi remembers the current segment
            ' so that only that segment is skipped when its own family is scanned.
            angFC = 0
            Angle2 = PI * 2
            Numberi = Numberx

            If Coodnx = 0 Then
                NumHighx = UBound(XAxisSeg)
                ' After arriving at the end (Pstni = 2), the walk leaves from the start, so sx, sy
                ' is taken from StPoint. Otherwise it leaves from EnPoint. Either way, ex, ey is
                ' the end just arrived at, and the next junction is searched for around sx, sy.
                If Pstni = 2 Then
                    sx = XAxisSeg(Numberx).StPoint.ptX
                    sy = XAxisSeg(Numberx).StPoint.ptY
                    ex = XAxisSeg(Numberx).EnPoint.ptX
                    ey = XAxisSeg(Numberx).EnPoint.ptY
                Else
                    ex = XAxisSeg(Numberx).StPoint.ptX
                    ey = XAxisSeg(Numberx).StPoint.ptY
                    sx = XAxisSeg(Numberx).EnPoint.ptX
                    sy = XAxisSeg(Numberx).EnPoint.ptY
                End If

                ' sumChk and Pstni are cleared here. If no candidate matches at this step, Pstni
                ' stays 0, PolyLine(i) keeps its default (0,0), and the next step starts again
                ' from the same segment's EnPoint.
                sumChk = 0
                Pstni = 0

                For k = 0 To UBound(XAxisSeg)
                    ' Only the current segment itself is excluded. Every other segment of every
                    ' family is a candidate.
                    If Numberi <> k Then
                        SX2 = XAxisSeg(k).StPoint.ptX
                        SY2 = XAxisSeg(k).StPoint.ptY
                        EX2 = XAxisSeg(k).EnPoint.ptX
                        EY2 = XAxisSeg(k).EnPoint.ptY

                        AngleChk = 0
                        ' A candidate touches the junction with either its start (sumChk = 1) or
                        ' its end (sumChk = 2). Its points are passed to SegAngle so that the
                        ' candidate always points away from the junction, after the incoming
                        ' direction from (ex, ey) to (sx, sy).
                        If Math.Abs(sx - SX2) < 0.1 And Math.Abs(sy - SY2) < 0.1 Then
                            Angle = MyCal.SegAngle(ex, ey, sx, sy, SX2, SY2, EX2, EY2)
                            sumChk = 1
                            AngleChk = 1
                        ElseIf Math.Abs(sx - EX2) < 0.1 And Math.Abs(sy - EY2) < 0.1 Then
                            Angle = MyCal.SegAngle(ex, ey, sx, sy, EX2, EY2, SX2, SY2)
                            sumChk = 2
                            AngleChk = 1
                        End If

                        ' Only a strictly smaller angle wins, so among equal angles the first
                        ' candidate in scan order is kept. The winner's touching end becomes
                        ' PolyLine(i), and Coodnx, Numberx and Pstni name the segment the next
                        ' step starts from.
                        If AngleChk = 1 And Angle < Angle2 Then
                            Angle2 = Angle
                            If sumChk = 1 Then
                                PolyLine(i).ptX = SX2
                                PolyLine(i).ptY = SY2
                                Coodnx = 0
                                Numberx = k
                                Pstni = 1
                            ElseIf sumChk = 2 Then
                                PolyLine(i).ptX = EX2
                                PolyLine(i).ptY = EY2
                                Coodnx = 0
                                Numberx = k
                                Pstni = 2
                            End If
                        End If
                    End If
                Next k

                ' YAxisSeg, WAxisSeg and NAxisSeg are scanned the same way here. A winner in one
                ' of them switches the walk to family 1, 2 or 3. The self-exclusion is applied
                ' only in the current segment's own family.
                For k = 0 To UBound(YAxisSeg)
                    SX2 = YAxisSeg(k).StPoint.ptX
                    SY2 = YAxisSeg(k).StPoint.ptY
                    EX2 = YAxisSeg(k).EnPoint.ptX
                    EY2 = YAxisSeg(k).EnPoint.ptY

                    AngleChk = 0
                    If Math.Abs(sx - SX2) < 0.1 And Math.Abs(sy - SY2) < 0.1 Then
                        Angle = MyCal.SegAngle(ex, ey, sx, sy, SX2, SY2, EX2, EY2)
                        sumChk = 1
                        AngleChk = 1
                    ElseIf Math.Abs(sx - EX2) < 0.1 And Math.Abs(sy - EY2) < 0.1 Then
                        Angle = MyCal.SegAngle(ex, ey, sx, sy, EX2, EY2, SX2, SY2)
                        sumChk = 2
                        AngleChk = 1
                    End If

                    If AngleChk = 1 And Angle < Angle2 Then
                        Angle2 = Angle
                        If sumChk = 1 Then
                            PolyLine(i).ptX = SX2
                            PolyLine(i).ptY = SY2
                            Coodnx = 1
                            Numberx = k
                            Pstni = 1
                        ElseIf sumChk = 2 Then
                            PolyLine(i).ptX = EX2
                            PolyLine(i).ptY = EY2
                            Coodnx = 1
                            Numberx = k
                            Pstni = 2
                        End If

                    End If
                Next k

                For k = 0 To UBound(WAxisSeg)
                    SX2 = WAxisSeg(k).StPoint.ptX
                    SY2 = WAxisSeg(k).StPoint.ptY
                    EX2 = WAxisSeg(k).EnPoint.ptX
                    EY2 = WAxisSeg(k).EnPoint.ptY

                    AngleChk = 0
                    If Math.Abs(sx - SX2) < 0.1 And Math.Abs(sy - SY2) < 0.1 Then
                        Angle = MyCal.SegAngle(ex, ey, sx, sy, SX2, SY2, EX2, EY2)
                        sumChk = 1
                        AngleChk = 1
                    ElseIf Math.Abs(sx - EX2) < 0.1 And Math.Abs(sy - EY2) < 0.1 Then
                        Angle = MyCal.SegAngle(ex, ey, sx, sy, EX2, EY2, SX2, SY2)
                        sumChk = 2
                        AngleChk = 1
                    End If

                    If AngleChk = 1 And Angle < Angle2 Then
                        Angle2 = Angle
                        If sumChk = 1 Then
                            PolyLine(i).ptX = SX2
                            PolyLine(i).ptY = SY2
                            Coodnx = 2
                            Numberx = k
                            Pstni = 1
                        ElseIf sumChk = 2 Then
                            PolyLine(i).ptX = EX2
                            PolyLine(i).ptY = EY2
                            Coodnx = 2
                            Numberx = k
                            Pstni = 2
                        End If

                    End If

                Next k

                For k = 0 To UBound(NAxisSeg)
                    SX2 = NAxisSeg(k).StPoint.ptX
                    SY2 = NAxisSeg(k).StPoint.ptY
                    EX2 = NAxisSeg(k).EnPoint.ptX
                    EY2 = NAxisSeg(k).EnPoint.ptY

                    AngleChk = 0
                    If Math.Abs(sx - SX2) < 0.1 And Math.Abs(sy - SY2) < 0.1 Then
                        Angle = MyCal.SegAngle(ex, ey, sx, sy, SX2, SY2, EX2, EY2)
                        sumChk = 1
                        AngleChk = 1
                    ElseIf Math.Abs(sx - EX2) < 0.1 And Math.Abs(sy - EY2) < 0.1 Then
                        Angle = MyCal.SegAngle(ex, ey, sx, sy, EX2, EY2, SX2, SY2)
                        sumChk = 2
                        AngleChk = 1
                    End If

                    If AngleChk = 1 And Angle < Angle2 Then
                        Angle2 = Angle
                        If sumChk = 1 Then
                            PolyLine(i).ptX = SX2
                            PolyLine(i).ptY = SY2
                            Coodnx = 3
                            Numberx = k
                            Pstni = 1
                        ElseIf sumChk = 2 Then
                            PolyLine(i).ptX = EX2
                            PolyLine(i).ptY = EY2
                            Coodnx = 3
                            Numberx = k
                            Pstni = 2
                        End If
                    End If
                Next k

            ElseIf Coodnx = 1 Then

                ' The current segment is in YAxisSeg. The same steps run, with the self-exclusion
                ' applied to the YAxisSeg scan, and families are scanned in the order X, Y, W, N.
                NumHighx = UBound(YAxisSeg)
                If Pstni = 2 Then
                    sx = YAxisSeg(Numberx).StPoint.ptX
                    sy = YAxisSeg(Numberx).StPoint.ptY
                    ex = YAxisSeg(Numberx).EnPoint.ptX
                    ey = YAxisSeg(Numberx).EnPoint.ptY
                Else
                    ex = YAxisSeg(Numberx).StPoint.ptX
                    ey = YAxisSeg(Numberx).StPoint.ptY
                    sx = YAxisSeg(Numberx).EnPoint.ptX
                    sy = YAxisSeg(Numberx).EnPoint.ptY
                End If

                sumChk = 0
                Pstni = 0

                For k = 0 To UBound(XAxisSeg)
                    SX2 = XAxisSeg(k).StPoint.ptX
                    SY2 = XAxisSeg(k).StPoint.ptY
                    EX2 = XAxisSeg(k).EnPoint.ptX
                    EY2 = XAxisSeg(k).EnPoint.ptY

                    AngleChk = 0
                    If Math.Abs(sx - SX2) < 0.1 And Math.Abs(sy - SY2) < 0.1 Then
                        Angle = MyCal.SegAngle(ex, ey, sx, sy, SX2, SY2, EX2, EY2)
                        sumChk = 1
                        AngleChk = 1
                    ElseIf Math.Abs(sx - EX2) < 0.1 And Math.Abs(sy - EY2) < 0.1 Then
                        Angle = MyCal.SegAngle(ex, ey, sx, sy, EX2, EY2, SX2, SY2)
                        sumChk = 2
                        AngleChk = 1
                    End If

                    If AngleChk = 1 And Angle < Angle2 Then
                        Angle2 = Angle
                        If sumChk = 1 Then
                            PolyLine(i).ptX = SX2
                            PolyLine(i).ptY = SY2
                            Coodnx = 0
                            Numberx = k
                            Pstni = 1
                        ElseIf sumChk = 2 Then
                            PolyLine(i).ptX = EX2
                            PolyLine(i).ptY = EY2
                            Coodnx = 0
                            Numberx = k
                            Pstni = 2
                        End If
                    End If
                Next k

                For k = 0 To UBound(YAxisSeg)
                    If Numberi <> k Then
                        SX2 = YAxisSeg(k).StPoint.ptX
                        SY2 = YAxisSeg(k).StPoint.ptY
                        EX2 = YAxisSeg(k).EnPoint.ptX
                        EY2 = YAxisSeg(k).EnPoint.ptY

                        AngleChk = 0
                        If Math.Abs(sx - SX2) < 0.1 And Math.Abs(sy - SY2) < 0.1 Then
                            Angle = MyCal.SegAngle(ex, ey, sx, sy, SX2, SY2, EX2, EY2)
                            sumChk = 1
                            AngleChk = 1
                        ElseIf Math.Abs(sx - EX2) < 0.1 And Math.Abs(sy - EY2) < 0.1 Then
                            Angle = MyCal.SegAngle(ex, ey, sx, sy, EX2, EY2, SX2, SY2)
                            sumChk = 2
                            AngleChk = 1
                        End If

                        If AngleChk = 1 And Angle < Angle2 Then
                            Angle2 = Angle
                            If sumChk = 1 Then
                                PolyLine(i).ptX = SX2
                                PolyLine(i).ptY = SY2
                                Coodnx = 1
                                Numberx = k
                                Pstni = 1
                            ElseIf sumChk = 2 Then
                                PolyLine(i).ptX = EX2
                                PolyLine(i).ptY = EY2
                                Coodnx = 1
                                Numberx = k
                                Pstni = 2
                            End If

                        End If
                    End If
                Next k

                For k = 0 To UBound(WAxisSeg)
                    SX2 = WAxisSeg(k).StPoint.ptX
                    SY2 = WAxisSeg(k).StPoint.ptY
                    EX2 = WAxisSeg(k).EnPoint.ptX
                    EY2 = WAxisSeg(k).EnPoint.ptY

                    AngleChk = 0
                    If Math.Abs(sx - SX2) < 0.1 And Math.Abs(sy - SY2) < 0.1 Then
                        Angle = MyCal.SegAngle(ex, ey, sx, sy, SX2, SY2, EX2, EY2)
                        sumChk = 1
                        AngleChk = 1
                    ElseIf Math.Abs(sx - EX2) < 0.1 And Math.Abs(sy - EY2) < 0.1 Then
                        Angle = MyCal.SegAngle(ex, ey, sx, sy, EX2, EY2, SX2, SY2)
                        sumChk = 2
                        AngleChk = 1
                    End If

                    If AngleChk = 1 And Angle < Angle2 Then
                        Angle2 = Angle
                        If sumChk = 1 Then
                            PolyLine(i).ptX = SX2
                            PolyLine(i).ptY = SY2
                            Coodnx = 2
                            Numberx = k
                            Pstni = 1
                        ElseIf sumChk = 2 Then
                            PolyLine(i).ptX = EX2
                            PolyLine(i).ptY = EY2
                            Coodnx = 2
                            Numberx = k
                            Pstni = 2
                        End If

                    End If

                Next k

                For k = 0 To UBound(NAxisSeg)
                    SX2 = NAxisSeg(k).StPoint.ptX
                    SY2 = NAxisSeg(k).StPoint.ptY
                    EX2 = NAxisSeg(k).EnPoint.ptX
                    EY2 = NAxisSeg(k).EnPoint.ptY

                    AngleChk = 0
                    If Math.Abs(sx - SX2) < 0.1 And Math.Abs(sy - SY2) < 0.1 Then
                        Angle = MyCal.SegAngle(ex, ey, sx, sy, SX2, SY2, EX2, EY2)
                        sumChk = 1
                        AngleChk = 1
                    ElseIf Math.Abs(sx - EX2) < 0.1 And Math.Abs(sy - EY2) < 0.1 Then
                        Angle = MyCal.SegAngle(ex, ey, sx, sy, EX2, EY2, SX2, SY2)
                        sumChk = 2
                        AngleChk = 1
                    End If

                    If AngleChk = 1 And Angle < Angle2 Then
                        Angle2 = Angle
                        If sumChk = 1 Then
                            PolyLine(i).ptX = SX2
                            PolyLine(i).ptY = SY2
                            Coodnx = 3
                            Numberx = k
                            Pstni = 1
                        ElseIf sumChk = 2 Then
                            PolyLine(i).ptX = EX2
                            PolyLine(i).ptY = EY2
                            Coodnx = 3
                            Numberx = k
                            Pstni = 2
                        End If
                    End If
                Next k

            ElseIf Coodnx = 2 Then
                ' The current segment is in WAxisSeg. Families are scanned in the order Y, X, W,
                ' N, which only matters when angles tie, and the self-exclusion is applied to the
                ' WAxisSeg scan.
                NumHighx = UBound(WAxisSeg)
                If Pstni = 2 Then
                    sx = WAxisSeg(Numberx).StPoint.ptX
                    sy = WAxisSeg(Numberx).StPoint.ptY
                    ex = WAxisSeg(Numberx).EnPoint.ptX
                    ey = WAxisSeg(Numberx).EnPoint.ptY
                Else
                    ex = WAxisSeg(Numberx).StPoint.ptX
                    ey = WAxisSeg(Numberx).StPoint.ptY
                    sx = WAxisSeg(Numberx).EnPoint.ptX
                    sy = WAxisSeg(Numberx).EnPoint.ptY
                End If

                sumChk = 0
                Pstni = 0
                For k = 0 To UBound(YAxisSeg)
                    SX2 = YAxisSeg(k).StPoint.ptX
                    SY2 = YAxisSeg(k).StPoint.ptY
                    EX2 = YAxisSeg(k).EnPoint.ptX
                    EY2 = YAxisSeg(k).EnPoint.ptY

                    AngleChk = 0
                    If Math.Abs(sx - SX2) < 0.1 And Math.Abs(sy - SY2) < 0.1 Then
                        Angle = MyCal.SegAngle(ex, ey, sx, sy, SX2, SY2, EX2, EY2)
                        sumChk = 1
                        AngleChk = 1
                    ElseIf Math.Abs(sx - EX2) < 0.1 And Math.Abs(sy - EY2) < 0.1 Then
                        Angle = MyCal.SegAngle(ex, ey, sx, sy, EX2, EY2, SX2, SY2)
                        sumChk = 2
                        AngleChk = 1
                    End If

                    If AngleChk = 1 And Angle < Angle2 Then
                        Angle2 = Angle
                        If sumChk = 1 Then
                            PolyLine(i).ptX = SX2
                            PolyLine(i).ptY = SY2
                            Coodnx = 1
                            Numberx = k
                            Pstni = 1
                        ElseIf sumChk = 2 Then
                            PolyLine(i).ptX = EX2
                            PolyLine(i).ptY = EY2
                            Coodnx = 1
                            Numberx = k
                            Pstni = 2
                        End If

                    End If
                Next k

                For k = 0 To UBound(XAxisSeg)
                    SX2 = XAxisSeg(k).StPoint.ptX
                    SY2 = XAxisSeg(k).StPoint.ptY
                    EX2 = XAxisSeg(k).EnPoint.ptX
                    EY2 = XAxisSeg(k).EnPoint.ptY

                    AngleChk = 0
                    If Math.Abs(sx - SX2) < 0.1 And Math.Abs(sy - SY2) < 0.1 Then
                        Angle = MyCal.SegAngle(ex, ey, sx, sy, SX2, SY2, EX2, EY2)
                        sumChk = 1
                        AngleChk = 1
                    ElseIf Math.Abs(sx - EX2) < 0.1 And Math.Abs(sy - EY2) < 0.1 Then
                        Angle = MyCal.SegAngle(ex, ey, sx, sy, EX2, EY2, SX2, SY2)
                        sumChk = 2
                        AngleChk = 1
                    End If

                    If AngleChk = 1 And Angle < Angle2 Then
                        Angle2 = Angle
                        If sumChk = 1 Then
                            PolyLine(i).ptX = SX2
                            PolyLine(i).ptY = SY2
                            Coodnx = 0
                            Numberx = k
                            Pstni = 1
                        ElseIf sumChk = 2 Then
                            PolyLine(i).ptX = EX2
                            PolyLine(i).ptY = EY2
                            Coodnx = 0
                            Numberx = k
                            Pstni = 2
                        End If
                    End If
                Next k

                For k = 0 To UBound(WAxisSeg)
                    If Numberi <> k Then
                        SX2 = WAxisSeg(k).StPoint.ptX
                        SY2 = WAxisSeg(k).StPoint.ptY
                        EX2 = WAxisSeg(k).EnPoint.ptX
                        EY2 = WAxisSeg(k).EnPoint.ptY

                        AngleChk = 0
                        If Math.Abs(sx - SX2) < 0.1 And Math.Abs(sy - SY2) < 0.1 Then
                            Angle = MyCal.SegAngle(ex, ey, sx, sy, SX2, SY2, EX2, EY2)
                            sumChk = 1
                            AngleChk = 1
                        ElseIf Math.Abs(sx - EX2) < 0.1 And Math.Abs(sy - EY2) < 0.1 Then
                            Angle = MyCal.SegAngle(ex, ey, sx, sy, EX2, EY2, SX2, SY2)
                            sumChk = 2
                            AngleChk = 1
                        End If

                        If AngleChk = 1 And Angle < Angle2 Then
                            Angle2 = Angle
                            If sumChk = 1 Then
                                PolyLine(i).ptX = SX2
                                PolyLine(i).ptY = SY2
                                Coodnx = 2
                                Numberx = k
                                Pstni = 1
                            ElseIf sumChk = 2 Then
                                PolyLine(i).ptX = EX2
                                PolyLine(i).ptY = EY2
                                Coodnx = 2
                                Numberx = k
                                Pstni = 2
                            End If

                        End If
                    End If
                Next k

                For k = 0 To UBound(NAxisSeg)
                    SX2 = NAxisSeg(k).StPoint.ptX
                    SY2 = NAxisSeg(k).StPoint.ptY
                    EX2 = NAxisSeg(k).EnPoint.ptX
                    EY2 = NAxisSeg(k).EnPoint.ptY

                    AngleChk = 0
                    If Math.Abs(sx - SX2) < 0.1 And Math.Abs(sy - SY2) < 0.1 Then
                        Angle = MyCal.SegAngle(ex, ey, sx, sy, SX2, SY2, EX2, EY2)
                        sumChk = 1
                        AngleChk = 1
                    ElseIf Math.Abs(sx - EX2) < 0.1 And Math.Abs(sy - EY2) < 0.1 Then
                        Angle = MyCal.SegAngle(ex, ey, sx, sy, EX2, EY2, SX2, SY2)
                        sumChk = 2
                        AngleChk = 1
                    End If

                    If AngleChk = 1 And Angle < Angle2 Then
                        Angle2 = Angle
                        If sumChk = 1 Then
                            PolyLine(i).ptX = SX2
                            PolyLine(i).ptY = SY2
                            Coodnx = 3
                            Numberx = k
                            Pstni = 1
                        ElseIf sumChk = 2 Then
                            PolyLine(i).ptX = EX2
                            PolyLine(i).ptY = EY2
                            Coodnx = 3
                            Numberx = k
                            Pstni = 2
                        End If
                    End If
                Next k

            ElseIf Coodnx = 3 Then
                ' The current segment is in NAxisSeg. Families are scanned in the order X, W, Y,
                ' N, with the self-exclusion on the NAxisSeg scan.
                NumHighx = UBound(NAxisSeg)

                If Pstni = 2 Then
                    sx = NAxisSeg(Numberx).StPoint.ptX
                    sy = NAxisSeg(Numberx).StPoint.ptY
                    ex = NAxisSeg(Numberx).EnPoint.ptX
                    ey = NAxisSeg(Numberx).EnPoint.ptY
                Else
                    ex = NAxisSeg(Numberx).StPoint.ptX
                    ey = NAxisSeg(Numberx).StPoint.ptY
                    sx = NAxisSeg(Numberx).EnPoint.ptX
                    sy = NAxisSeg(Numberx).EnPoint.ptY
                End If

                sumChk = 0
                Pstni = 0
                For k = 0 To UBound(XAxisSeg)
                    SX2 = XAxisSeg(k).StPoint.ptX
                    SY2 = XAxisSeg(k).StPoint.ptY
                    EX2 = XAxisSeg(k).EnPoint.ptX
                    EY2 = XAxisSeg(k).EnPoint.ptY

                    AngleChk = 0
                    If Math.Abs(sx - SX2) < 0.1 And Math.Abs(sy - SY2) < 0.1 Then
                        Angle = MyCal.SegAngle(ex, ey, sx, sy, SX2, SY2, EX2, EY2)
                        sumChk = 1
                        AngleChk = 1
                    ElseIf Math.Abs(sx - EX2) < 0.1 And Math.Abs(sy - EY2) < 0.1 Then
                        Angle = MyCal.SegAngle(ex, ey, sx, sy, EX2, EY2, SX2, SY2)
                        sumChk = 2
                        AngleChk = 1
                    End If

                    If AngleChk = 1 And Angle < Angle2 Then
                        Angle2 = Angle
                        If sumChk = 1 Then
                            PolyLine(i).ptX = SX2
                            PolyLine(i).ptY = SY2
                            Coodnx = 0
                            Numberx = k
                            Pstni = 1
                        ElseIf sumChk = 2 Then
                            PolyLine(i).ptX = EX2
                            PolyLine(i).ptY = EY2
                            Coodnx = 0
                            Numberx = k
                            Pstni = 2
                        End If
                    End If
                Next k

                For k = 0 To UBound(WAxisSeg)
                    SX2 = WAxisSeg(k).StPoint.ptX
                    SY2 = WAxisSeg(k).StPoint.ptY
                    EX2 = WAxisSeg(k).EnPoint.ptX
                    EY2 = WAxisSeg(k).EnPoint.ptY

                    AngleChk = 0
                    If Math.Abs(sx - SX2) < 0.1 And Math.Abs(sy - SY2) < 0.1 Then
                        Angle = MyCal.SegAngle(ex, ey, sx, sy, SX2, SY2, EX2, EY2)
                        sumChk = 1
                        AngleChk = 1
                    ElseIf Math.Abs(sx - EX2) < 0.1 And Math.Abs(sy - EY2) < 0.1 Then
                        Angle = MyCal.SegAngle(ex, ey, sx, sy, EX2, EY2, SX2, SY2)
                        sumChk = 2
                        AngleChk = 1
                    End If

                    If AngleChk = 1 And Angle < Angle2 Then
                        Angle2 = Angle
                        If sumChk = 1 Then
                            PolyLine(i).ptX = SX2
                            PolyLine(i).ptY = SY2
                            Coodnx = 2
                            Numberx = k
                            Pstni = 1
                        ElseIf sumChk = 2 Then
                            PolyLine(i).ptX = EX2
                            PolyLine(i).ptY = EY2
                            Coodnx = 2
                            Numberx = k
                            Pstni = 2
                        End If
                    End If
                Next k

                For k = 0 To UBound(YAxisSeg)
                    SX2 = YAxisSeg(k).StPoint.ptX
                    SY2 = YAxisSeg(k).StPoint.ptY
                    EX2 = YAxisSeg(k).EnPoint.ptX
                    EY2 = YAxisSeg(k).EnPoint.ptY

                    AngleChk = 0
                    If Math.Abs(sx - SX2) < 0.1 And Math.Abs(sy - SY2) < 0.1 Then
                        Angle = MyCal.SegAngle(ex, ey, sx, sy, SX2, SY2, EX2, EY2)
                        sumChk = 1
                        AngleChk = 1
                    ElseIf Math.Abs(sx - EX2) < 0.1 And Math.Abs(sy - EY2) < 0.1 Then
                        Angle = MyCal.SegAngle(ex, ey, sx, sy, EX2, EY2, SX2, SY2)
                        sumChk = 2
                        AngleChk = 1
                    End If

                    If AngleChk = 1 And Angle < Angle2 Then
                        Angle2 = Angle
                        If sumChk = 1 Then
                            PolyLine(i).ptX = SX2
                            PolyLine(i).ptY = SY2
                            Coodnx = 1
                            Numberx = k
                            Pstni = 1
                        ElseIf sumChk = 2 Then
                            PolyLine(i).ptX = EX2
                            PolyLine(i).ptY = EY2
                            Coodnx = 1
                            Numberx = k
                            Pstni = 2
                        End If
                    End If
                Next k

                For k = 0 To UBound(NAxisSeg)
                    If Numberi <> k Then
                        SX2 = NAxisSeg(k).StPoint.ptX
                        SY2 = NAxisSeg(k).StPoint.ptY
                        EX2 = NAxisSeg(k).EnPoint.ptX
                        EY2 = NAxisSeg(k).EnPoint.ptY

                        AngleChk = 0
                        If Math.Abs(sx - SX2) < 0.1 And Math.Abs(sy - SY2) < 0.1 Then
                            Angle = MyCal.SegAngle(ex, ey, sx, sy, SX2, SY2, EX2, EY2)
                            sumChk = 1
                            AngleChk = 1
                        ElseIf Math.Abs(sx - EX2) < 0.1 And Math.Abs(sy - EY2) < 0.1 Then
                            Angle = MyCal.SegAngle(ex, ey, sx, sy, EX2, EY2, SX2, SY2)
                            sumChk = 2
                            AngleChk = 1
                        End If

                        If AngleChk = 1 And Angle < Angle2 Then
                            Angle2 = Angle
                            If sumChk = 1 Then
                                PolyLine(i).ptX = SX2
                                PolyLine(i).ptY = SY2
                                Coodnx = 3
                                Numberx = k
                                Pstni = 1
                            ElseIf sumChk = 2 Then
                                PolyLine(i).ptX = EX2
                                PolyLine(i).ptY = EY2
                                Coodnx = 3
                                Numberx = k
                                Pstni = 2
                            End If

                        End If
                    End If
                Next k
            End If

            ' i counts the junctions recorded so far. Arriving back at the starting segment
            ' through its start point closes the loop, and the point just recorded is then that
            ' start point. The last returned element therefore repeats where the caller's walk
            ' began.
            i = i + 1
            If Coodnx = Cood And Numberx = Num And Pstni = 1 Then
                StEnChk = 1
            Else
                If ListChk.Contains(Coodnx & ":" & Numberx) = False Then
                    ListChk.Add(Coodnx & ":" & Numberx)
                End If
            End If

        Loop

        ' At least one step always runs, so i is at least 1 and the trimmed array holds the i
        ' junctions recorded.
        ReDim Preserve PolyLine(i - 1)

        If StEnChk = 2 Then
            st1(0).ptX = Nothing
            st1(0).ptY = Nothing
            Return st1
        Else
            Return PolyLine
        End If

    End Function

    ''' <summary>
    ''' Traces room loops, drops duplicates and any loop whose area equals the sum of all, sorts by
    ''' area, subtracts loops lying inside others, and reports the total. A segment starts a trace
    ''' only if a probe from its midpoint crosses some line in EachLine. Results go to stSitsu,
    ''' where Square is net of islands, Square_P is the gross area, Square_C the islands' sum, and
    ''' Iland is 1 for a container or 2 for an island. The net total is left in TotalSq.
    ''' </summary>
    Public Sub AxixSquare()

        Dim XStart As Double
        Dim YStart As Double
        Dim XEnd As Double
        Dim YEnd As Double
        Dim wx As Double
        Dim wy As Double
        Dim vc As Vector
        Dim lx1 As Double
        Dim ly1 As Double
        Dim lx2 As Double
        Dim ly2 As Double
        Dim lx3 As Double
        Dim ly3 As Double
        Dim LineMax As Double
        Dim NumHighx As Double
        Dim SumChkx As Integer
        Dim AkiIndex As Integer
        Dim celLine() As Point
        Dim PolyLineCT(0) As Point
        Dim TempIntSec() As Point
        Dim TempIntSec2() As Point
        Dim Sx As Double
        Dim sy As Double
        Dim ex As Double
        Dim ey As Double
        Dim tempPL() As Point
        Dim Tallor As Integer
        Dim HoleSum As Integer
        Dim PloyFrm As List(Of PolyLine)
        Dim TtlSq As Double
        Dim Sqr As Double
        Dim Index As Integer
        Dim tempplc As Integer
        Dim IlTallor As Integer
        Dim IlandNum As Integer
        Dim Sqr2 As Double

        ' Both arrays get LineSum² + 1 slots, and each is trimmed once the number of loops stored
        ' in it is known.
        ReDim stSitsuUnit(LineSum ^ 2)
        ReDim stSitsu(LineSum ^ 2)

        Tallor = 0

        ' The X family comes first. The Y, W and N loops below repeat the same steps with family
        ' numbers 1, 2 and 3.
        For i = 0 To UBound(XAxisSeg)
            SumChkx = 0
            LineMax = 10000
            XStart = XAxisSeg(i).StPoint.ptX
            YStart = XAxisSeg(i).StPoint.ptY
            XEnd = XAxisSeg(i).EnPoint.ptX
            YEnd = XAxisSeg(i).EnPoint.ptY

            ' vc is the vector MyCal.NormalVectorRC returns for the segment's direction. The probe
            ' runs from the segment's midpoint (lx1, ly1) to a point LineMax = 10,000 further
            ' along vc in X and 10,001 in Y.
            vc.X = MyCal.NormalVectorRC(MyCal.AxisToVectorC(XStart, YStart, XEnd, YEnd)).amtX
            vc.Y = MyCal.NormalVectorRC(MyCal.AxisToVectorC(XStart, YStart, XEnd, YEnd)).amtY

            lx1 = (XStart + XEnd) / 2
            ly1 = (YStart + YEnd) / 2
            lx2 = (XStart + XEnd) / 2 + vc.X * LineMax
            ly2 = (YStart + YEnd) / 2 + vc.Y * (LineMax + 1)

            For j = 0 To UBound(EachLine)
                XStart = EachLine(j).ItWall.StPoint.ptX
                YStart = EachLine(j).ItWall.StPoint.ptY
                XEnd = EachLine(j).ItWall.EnPoint.ptX
                YEnd = EachLine(j).ItWall.EnPoint.ptY

                ' A crossing with any line in EachLine is enough to set SumChkx. A segment whose
                ' probe crosses nothing is not traced.
                If MyCal.JdgLineIntSec(XStart, YStart, XEnd, YEnd, lx1, ly1, lx2, ly2) = True Then
                    SumChkx = 1
                End If
            Next j

            If SumChkx = 1 Then

                ' Both buffers get LineSum·2 + 1 points, the same size PolyLineMakeLoop gives its
                ' own array.
                ReDim stSitsuUnit(Tallor).PolyLine(LineSum * 2)
                ReDim PolyLineCT(LineSum * 2)

                ' The walk's start point goes first, and the junctions PolyLineMakeLoop returns
                ' follow it. When the loop closes, the last junction is that same start point
                ' again.
                PolyLineCT(0).ptX = XAxisSeg(i).StPoint.ptX
                PolyLineCT(0).ptY = XAxisSeg(i).StPoint.ptY
                Index = 0

                For Each item1 In PolyLineMakeLoop(0, i, 1)
                    PolyLineCT(Index + 1).ptX = item1.ptX
                    PolyLineCT(Index + 1).ptY = item1.ptY
                    Index = Index + 1
                Next

                ' Index junctions were stored after the start point, so the buffer held Index + 1
                ' points, and keeping 0..Index−1 drops the repeated closing point. Example: a walk
                ' from A that returns B, C, D, A leaves A, B, C, D.
                ReDim Preserve PolyLineCT(Index - 1)
                tempplc = UBound(PolyLineCT)

                ' Fewer than three vertices cannot enclose an area, so such walks are discarded.
                ' Tallor does not advance in that case, and the next trace reuses the same slot.
                If tempplc > 1 Then

                    For j = 0 To tempplc
                        stSitsuUnit(Tallor).PolyLine(j).ptX = PolyLineCT(j).ptX
                        stSitsuUnit(Tallor).PolyLine(j).ptY = PolyLineCT(j).ptY
                    Next

                    ReDim Preserve stSitsuUnit(Tallor).PolyLine(tempplc)
                    Tallor = Tallor + 1

                End If
            End If
        Next i

        For i = 0 To UBound(YAxisSeg)
            SumChkx = 0
            LineMax = 10000
            XStart = YAxisSeg(i).StPoint.ptX
            YStart = YAxisSeg(i).StPoint.ptY
            XEnd = YAxisSeg(i).EnPoint.ptX
            YEnd = YAxisSeg(i).EnPoint.ptY

            vc.X = MyCal.NormalVectorRC(MyCal.AxisToVectorC(XStart, YStart, XEnd, YEnd)).amtX
            vc.Y = MyCal.NormalVectorRC(MyCal.AxisToVectorC(XStart, YStart, XEnd, YEnd)).amtY

            lx1 = (XStart + XEnd) / 2
            ly1 = (YStart + YEnd) / 2
            lx2 = (XStart + XEnd) / 2 + vc.X * LineMax
            ly2 = (YStart + YEnd) / 2 + vc.Y * (LineMax + 1)

            For j = 0 To UBound(EachLine)
                XStart = EachLine(j).ItWall.StPoint.ptX
                YStart = EachLine(j).ItWall.StPoint.ptY
                XEnd = EachLine(j).ItWall.EnPoint.ptX
                YEnd = EachLine(j).ItWall.EnPoint.ptY

                If MyCal.JdgLineIntSec(XStart, YStart, XEnd, YEnd, lx1, ly1, lx2, ly2) = True Then
                    SumChkx = 1
                End If
            Next j

            If SumChkx = 1 Then
                ReDim stSitsuUnit(Tallor).PolyLine(LineSum * 2)
                ReDim PolyLineCT(LineSum * 2)

                PolyLineCT(0).ptX = YAxisSeg(i).StPoint.ptX
                PolyLineCT(0).ptY = YAxisSeg(i).StPoint.ptY
                Index = 0

                For Each item1 In PolyLineMakeLoop(1, i, 1)
                    PolyLineCT(Index + 1).ptX = item1.ptX
                    PolyLineCT(Index + 1).ptY = item1.ptY
                    Index = Index + 1
                Next

                ReDim Preserve PolyLineCT(Index - 1)

                tempplc = UBound(PolyLineCT)

                If tempplc > 1 Then

                    For j = 0 To tempplc
                        stSitsuUnit(Tallor).PolyLine(j).ptX = PolyLineCT(j).ptX
                        stSitsuUnit(Tallor).PolyLine(j).ptY = PolyLineCT(j).ptY
                    Next

                    ReDim Preserve stSitsuUnit(Tallor).PolyLine(tempplc)
                    Tallor = Tallor + 1
                End If
            End If
        Next i

        For i = 0 To UBound(WAxisSeg)
            SumChkx = 0
            LineMax = 10000
            XStart = WAxisSeg(i).StPoint.ptX
            YStart = WAxisSeg(i).StPoint.ptY
            XEnd = WAxisSeg(i).EnPoint.ptX
            YEnd = WAxisSeg(i).EnPoint.ptY

            vc.X = MyCal.NormalVectorRC(MyCal.AxisToVectorC(XStart, YStart, XEnd, YEnd)).amtX
            vc.Y = MyCal.NormalVectorRC(MyCal.AxisToVectorC(XStart, YStart, XEnd, YEnd)).amtY

            lx1 = (XStart + XEnd) / 2
            ly1 = (YStart + YEnd) / 2
            lx2 = (XStart + XEnd) / 2 + vc.X * LineMax
            ly2 = (YStart + YEnd) / 2 + vc.Y * (LineMax + 1)

            For j = 0 To UBound(EachLine)
                XStart = EachLine(j).ItWall.StPoint.ptX
                YStart = EachLine(j).ItWall.StPoint.ptY
                XEnd = EachLine(j).ItWall.EnPoint.ptX
                YEnd = EachLine(j).ItWall.EnPoint.ptY

                If MyCal.JdgLineIntSec(XStart, YStart, XEnd, YEnd, lx1, ly1, lx2, ly2) = True Then
                    SumChkx = 1
                End If
            Next j

            If SumChkx = 1 Then
                ReDim stSitsuUnit(Tallor).PolyLine(LineSum * 2)
                ReDim PolyLineCT(LineSum * 2)

                PolyLineCT(0).ptX = WAxisSeg(i).StPoint.ptX
                PolyLineCT(0).ptY = WAxisSeg(i).StPoint.ptY
                Index = 0

                For Each item1 In PolyLineMakeLoop(2, i, 1)
                    PolyLineCT(Index + 1).ptX = item1.ptX
                    PolyLineCT(Index + 1).ptY = item1.ptY
                    Index = Index + 1
                Next

                ReDim Preserve PolyLineCT(Index - 1)
                tempplc = UBound(PolyLineCT)

                If tempplc > 1 Then

                    For j = 0 To tempplc
                        stSitsuUnit(Tallor).PolyLine(j).ptX = PolyLineCT(j).ptX
                        stSitsuUnit(Tallor).PolyLine(j).ptY = PolyLineCT(j).ptY
                    Next

                    ReDim Preserve stSitsuUnit(Tallor).PolyLine(tempplc)
                    Tallor = Tallor + 1
                End If
            End If
        Next i

        For i = 0 To UBound(NAxisSeg)
            SumChkx = 0
            LineMax = 10000
            XStart = NAxisSeg(i).StPoint.ptX
            YStart = NAxisSeg(i).StPoint.ptY
            XEnd = NAxisSeg(i).EnPoint.ptX
            YEnd = NAxisSeg(i).EnPoint.ptY

            vc.X = MyCal.NormalVectorRC(MyCal.AxisToVectorC(XStart, YStart, XEnd, YEnd)).amtX
            vc.Y = MyCal.NormalVectorRC(MyCal.AxisToVectorC(XStart, YStart, XEnd, YEnd)).amtY

            lx1 = (XStart + XEnd) / 2
            ly1 = (YStart + YEnd) / 2
            lx2 = (XStart + XEnd) / 2 + vc.X * LineMax
            ly2 = (YStart + YEnd) / 2 + vc.Y * (LineMax + 1)

            For j = 0 To UBound(EachLine)
                XStart = EachLine(j).ItWall.StPoint.ptX
                YStart = EachLine(j).ItWall.StPoint.ptY
                XEnd = EachLine(j).ItWall.EnPoint.ptX
                YEnd = EachLine(j).ItWall.EnPoint.ptY

                If MyCal.JdgLineIntSec(XStart, YStart, XEnd, YEnd, lx1, ly1, lx2, ly2) = True Then
                    SumChkx = 1
                End If
            Next j

            If SumChkx = 1 Then
                ReDim stSitsuUnit(Tallor).PolyLine(LineSum * 2)
                ReDim PolyLineCT(LineSum * 2)

                Index = 0

                ' For NAxisSeg the start point is not put in first. The returned junctions are
                ' stored from index 0, so the closing start point stays as the last vertex and the
                ' ReDim Preserve keeps all Index points.
                For Each item1 In PolyLineMakeLoop(3, i, 1)
                    PolyLineCT(Index).ptX = item1.ptX
                    PolyLineCT(Index).ptY = item1.ptY
                    Index = Index + 1
                Next

                ReDim Preserve PolyLineCT(Index - 1)
                tempplc = UBound(PolyLineCT)

                If tempplc > 1 Then

                    For j = 0 To tempplc
                        stSitsuUnit(Tallor).PolyLine(j).ptX = PolyLineCT(j).ptX
                        stSitsuUnit(Tallor).PolyLine(j).ptY = PolyLineCT(j).ptY
                    Next

                    ReDim Preserve stSitsuUnit(Tallor).PolyLine(tempplc)
                    Tallor = Tallor + 1
                End If
            End If
        Next i

        ' No trace gave a loop of three or more vertices. An error box is shown, ElrFlg is set,
        ' and the method returns before any area is computed.
        If Tallor = 0 Then
            MessageBox.Show("領域を構成しない線分が多いため算定できません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ElrFlg = 1
            Exit Sub
        End If

        ' stSitsuUnit is trimmed to the loops actually stored, and HoleSum becomes its last index.
        ReDim Preserve stSitsuUnit(Tallor - 1)

        HoleSum = UBound(stSitsuUnit)

        ' Each loop's edges are closed back to vertex 0 and checked by ChckLine. A loop that
        ' passes gets its vertex mean as FocusPnt; one that fails gets (0,0), which every later
        ' step treats as discarded.
        For i = 0 To HoleSum
            tempplc = UBound(stSitsuUnit(i).PolyLine)
            ReDim ChkLine(tempplc)

            For j = 0 To tempplc - 1

                ChkLine(j).StPoint.ptX = stSitsuUnit(i).PolyLine(j).ptX
                ChkLine(j).StPoint.ptY = stSitsuUnit(i).PolyLine(j).ptY
                ChkLine(j).EnPoint.ptX = stSitsuUnit(i).PolyLine(j + 1).ptX
                ChkLine(j).EnPoint.ptY = stSitsuUnit(i).PolyLine(j + 1).ptY

            Next
            ChkLine(tempplc).StPoint.ptX = stSitsuUnit(i).PolyLine(tempplc).ptX
            ChkLine(tempplc).StPoint.ptY = stSitsuUnit(i).PolyLine(tempplc).ptY
            ChkLine(tempplc).EnPoint.ptX = stSitsuUnit(i).PolyLine(0).ptX
            ChkLine(tempplc).EnPoint.ptY = stSitsuUnit(i).PolyLine(0).ptY

            If ChckLine(ChkLine) = True Then
                stSitsuUnit(i).FocusPnt = FocusPnt(stSitsuUnit(i).PolyLine)
            Else
                stSitsuUnit(i).FocusPnt.ptX = 0
                stSitsuUnit(i).FocusPnt.ptY = 0
            End If
        Next

        ' The same room traced from different starting segments gives the same vertex mean, so
        ' every other loop within 0.1 of a surviving one is cleared. Cleared loops are skipped
        ' when their own turn comes, so the lowest index of each group survives. A loop whose mean
        ' is exactly (0,0) also counts as discarded.
        For i = 0 To HoleSum
            If stSitsuUnit(i).FocusPnt.ptX <> 0 Or _
            stSitsuUnit(i).FocusPnt.ptY <> 0 Then
                Sx = stSitsuUnit(i).FocusPnt.ptX
                sy = stSitsuUnit(i).FocusPnt.ptY
                For j = 0 To HoleSum
                    If i <> j And Math.Abs(stSitsuUnit(j).FocusPnt.ptX - Sx) < 0.1 And _
                        Math.Abs(stSitsuUnit(j).FocusPnt.ptY - sy) < 0.1 Then
                        stSitsuUnit(j).FocusPnt.ptX = 0
                        stSitsuUnit(j).FocusPnt.ptY = 0
                    End If
                Next j
            End If

        Next i

        ' Survivors' FocusPnt is replaced by the bounding-box centre from PolyAveragePnt. The
        ' vertex mean was needed only for matching duplicates.
        For i = 0 To HoleSum
            If stSitsuUnit(i).FocusPnt.ptX <> 0 Or _
                stSitsuUnit(i).FocusPnt.ptY <> 0 Then
                stSitsuUnit(i).FocusPnt = PolyAveragePnt(stSitsuUnit(i).PolyLine)
            End If
        Next

        Tallor = 0
        ' TotalSq becomes the gross sum of all surviving loops' areas. The next step compares each
        ' loop against it.
        TotalSq = 0

        For i = 0 To HoleSum
            If stSitsuUnit(i).FocusPnt.ptX <> 0 Or _
                stSitsuUnit(i).FocusPnt.ptY <> 0 Then
                Sqr = AreaCal(stSitsuUnit(i).PolyLine)
                TotalSq = TotalSq + Sqr
            End If
        Next i

        ' A survivor is copied into stSitsu with its area unless that area is within 1 of TotalSq.
        ' Example: with a single survivor of 12,000,000, TotalSq is also 12,000,000, the
        ' difference is 0, nothing is copied, and the fallback below takes over.
        For i = 0 To HoleSum
            Sqr = AreaCal(stSitsuUnit(i).PolyLine)
            If stSitsuUnit(i).FocusPnt.ptX <> 0 Or _
                stSitsuUnit(i).FocusPnt.ptY <> 0 Then
                If Math.Abs(Sqr - TotalSq) >= 1 Then
                    stSitsu(Tallor) = stSitsuUnit(i)
                    stSitsu(Tallor).Square = Sqr
                    Tallor = Tallor + 1
                End If
            End If
        Next i

        ' If nothing was copied but WholeSquare left a positive SqrSum, stSitsuUnit(0) becomes the
        ' only entry, with its own AreaCal area. If nothing was copied and SqrSum is 0, the Else
        ' branch trims stSitsu to an empty array, and the loops below do not run.
        If SqrSum > 0 And Tallor = 0 Then
            stSitsu(0) = stSitsuUnit(0)
            stSitsu(0).Square = AreaCal(stSitsuUnit(0).PolyLine)
            ReDim Preserve stSitsu(0)
        Else
            ReDim Preserve stSitsu(Tallor - 1)
        End If

        ' HoleSum now indexes stSitsu, which can be shorter than stSitsuUnit after the filter
        ' above.
        HoleSum = UBound(stSitsu)

        Dim StSitsuChk As New List(Of Integer)

        Dim Minm As Double

        Dim stSitsuHantei(HoleSum) As SitsuProper
        StSitsuChk.Clear()

        ' Selection sort by Square, smallest first: each pass moves the smallest area not yet
        ' listed in StSitsuChk into stSitsuHantei. For example, areas 9, 4, 6 come out as 4, 6, 9.
        ' Minm starts at 10,000,000,000, so an area at or above that is never picked, and Index
        ' keeps the previous pass's value.
        For i = 0 To HoleSum

            Minm = 10000000000
            For j = 0 To HoleSum
                If StSitsuChk.Contains(j) = False Then
                    Sqr = stSitsu(j).Square
                    If Sqr < Minm Then
                        Minm = Sqr
                        Index = j

                    End If
                End If

            Next j
            StSitsuChk.Add(Index)
            stSitsuHantei(i) = stSitsu(Index)

        Next

        StSitsuChk.Clear()

        ' Only PolyLine, Square and FocusPnt are copied back. Other fields of stSitsu(i), such as
        ' Square_C and Iland, keep the values held by whichever entry sat at index i before the
        ' sort.
        For i = 0 To HoleSum
            stSitsu(i).PolyLine = stSitsuHantei(i).PolyLine
            stSitsu(i).Square = stSitsuHantei(i).Square
            stSitsu(i).FocusPnt = stSitsuHantei(i).FocusPnt
        Next

        ' Island check: each loop i in turn is written into the MyCal.Bound arrays as a closed
        ' edge list. Every other loop whose vertices all pass MyCal.JdgPntInPoly3 is then counted
        ' as lying inside loop i.
        IlandFlg = 0

        For i = 0 To HoleSum

            tempplc = UBound(stSitsu(i).PolyLine)

            Call ClassLibraryThings.Calculation2D.LineBoundary(tempplc)

            For j = 0 To tempplc

                If j <> tempplc Then
                    Sx = stSitsu(i).PolyLine(j).ptX
                    sy = stSitsu(i).PolyLine(j).ptY
                    ex = stSitsu(i).PolyLine(j + 1).ptX
                    ey = stSitsu(i).PolyLine(j + 1).ptY
                Else
                    Sx = stSitsu(i).PolyLine(tempplc).ptX
                    sy = stSitsu(i).PolyLine(tempplc).ptY
                    ex = stSitsu(i).PolyLine(0).ptX
                    ey = stSitsu(i).PolyLine(0).ptY
                End If
                ' Edge j runs from vertex j to vertex j+1, and the last edge runs back to vertex
                ' 0. JdgPntInPoly3 below receives only a point, and it is called after these
                ' arrays hold loop i.
                MyCal.BoundX1(j) = Sx
                MyCal.BoundY1(j) = sy
                MyCal.BoundX2(j) = ex
                MyCal.BoundY2(j) = ey

            Next j
            ' Square_P keeps the gross area, so after each island Square is recomputed as Square_P
            ' − Square_C. Example: a loop of 50,000,000 holding islands of 4,000,000 and 6,000,000
            ' ends with Square_C 10,000,000 and Square 40,000,000.
            stSitsu(i).Square_P = stSitsu(i).Square

            For j = 0 To HoleSum
                If i <> j Then
                    SumChkx = 0

                    tempplc = UBound(stSitsu(j).PolyLine)

                    For k = 0 To tempplc
                        Sx = stSitsu(j).PolyLine(k).ptX
                        sy = stSitsu(j).PolyLine(k).ptY

                        ' A single vertex of loop j reported outside loop i is enough to reject j
                        ' as an island of i.
                        If MyCal.JdgPntInPoly3(Sx, sy) = False Then
                            SumChkx = 1
                        End If
                    Next k

                    If SumChkx = 0 Then
                        ' stSitsu is sorted by area, so a loop lying strictly inside i has a
                        ' smaller index and was already processed as a container. The Square added
                        ' here is therefore already net of any islands found inside it.
                        stSitsu(i).Square_C = stSitsu(i).Square_C + stSitsu(j).Square
                        stSitsu(i).Square = stSitsu(i).Square_P - stSitsu(i).Square_C
                        ' TotalSq loses the island's area once for every loop found to contain it.
                        TotalSq = TotalSq - stSitsu(j).Square
                        ' Containers come later in the sorted order than the loops inside them. A
                        ' loop that holds an island and also lies inside a larger loop therefore
                        ' ends with Iland = 2.
                        stSitsu(i).Iland = 1
                        stSitsu(j).Iland = 2
                        IlandFlg = 1
                    End If
                End If
            Next j
        Next i


        ' The shown value is TotalSq divided by 1,000,000 with three decimals, so 25,500,000
        ' appears as 25.500. With KaniFlg 0 it appears only when IlandFlg is 0; with KaniFlg 1 it
        ' always appears.
        If KaniFlg = 0 And IlandFlg = 0 Then
            Dim NumberS As String = Format(TotalSq / 1000000, "#,##0.000")
            ' NumberS is compared with the number 0, so text such as "0.000" counts as zero and no
            ' box is shown.
            If NumberS <> 0 Then
                MessageBox.Show("室面積の合計は " & NumberS & " ㎡です。")
            End If
        ElseIf KaniFlg = 1 Then
            Dim NumberS As String = Format(TotalSq / 1000000, "#,##0.000")
            MessageBox.Show("面積の合計は " & NumberS & " ㎡です。")
        End If


    End Sub


    ''' <summary>
    ''' Builds the four segment families from EachLine and prunes loose ends. For each line number
    ''' of each family, up to XAxisNum, YAxisNum, WAxisNum or NAxisNum, LineSegment supplies the
    ''' pieces between crossings, which are appended in order. Then 11 passes keep only segments
    ''' whose start and end each lie within 0.1 of an end point of some other segment. Removing one
    ''' dead end can leave another segment's end free, so the fixed 11 passes limit how far such
    ''' chains are trimmed.
    ''' </summary>
    Public Sub LineSegMake()

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim NumHigh As Integer
        Dim StartX As Double
        Dim StartY As Double
        Dim EndX As Double
        Dim eny As Double
        Dim chkx1 As Integer
        Dim chky1 As Integer
        Dim chkx2 As Integer
        Dim chky2 As Integer
        Dim ckSX As Double
        Dim ckSY As Double
        Dim ckEX As Double
        Dim ckEY As Double
        Dim ckline() As Line
        Dim celLine() As Line
        Dim Tallor As Integer

        ' Each family array is sized to LineSum² + 1 and then trimmed to the count actually
        ' written. A family with no pieces ends up as an empty array.
        ReDim XAxisSeg(LineSum ^ 2)

        Tallor = 0

        NumHigh = XAxisNum - 1

        ' Every line number of the family is split in turn. Pieces keep the order LineSegment
        ' returns, so consecutive entries from one line share end points.
        For i = 0 To NumHigh
            celLine = LineSegment(0, i)

            For Each item1 In celLine
                XAxisSeg(Tallor).StPoint.ptX = item1.StPoint.ptX
                XAxisSeg(Tallor).StPoint.ptY = item1.StPoint.ptY
                XAxisSeg(Tallor).EnPoint.ptX = item1.EnPoint.ptX
                XAxisSeg(Tallor).EnPoint.ptY = item1.EnPoint.ptY
                Tallor = Tallor + 1
            Next
        Next i

        ReDim Preserve XAxisSeg(Tallor - 1)

        ReDim YAxisSeg(LineSum ^ 2)

        NumHigh = YAxisNum - 1

        Tallor = 0

        For i = 0 To NumHigh
            celLine = LineSegment(1, i)

            For Each item1 In celLine
                YAxisSeg(Tallor).StPoint.ptX = item1.StPoint.ptX
                YAxisSeg(Tallor).StPoint.ptY = item1.StPoint.ptY
                YAxisSeg(Tallor).EnPoint.ptX = item1.EnPoint.ptX
                YAxisSeg(Tallor).EnPoint.ptY = item1.EnPoint.ptY
                Tallor = Tallor + 1
            Next
        Next i

        ReDim Preserve YAxisSeg(Tallor - 1)

        ReDim WAxisSeg(LineSum ^ 2)

        NumHigh = WAxisNum - 1

        Tallor = 0

        For i = 0 To NumHigh
            celLine = LineSegment(2, i)

            For Each item1 In celLine
                WAxisSeg(Tallor).StPoint.ptX = item1.StPoint.ptX
                WAxisSeg(Tallor).StPoint.ptY = item1.StPoint.ptY
                WAxisSeg(Tallor).EnPoint.ptX = item1.EnPoint.ptX
                WAxisSeg(Tallor).EnPoint.ptY = item1.EnPoint.ptY
                Tallor = Tallor + 1
            Next
        Next i

        ReDim Preserve WAxisSeg(Tallor - 1)

        ReDim NAxisSeg(LineSum ^ 2)

        NumHigh = NAxisNum - 1

        Tallor = 0

        For i = 0 To NumHigh
            celLine = LineSegment(3, i)

            For Each item1 In celLine
                NAxisSeg(Tallor).StPoint.ptX = item1.StPoint.ptX
                NAxisSeg(Tallor).StPoint.ptY = item1.StPoint.ptY
                NAxisSeg(Tallor).EnPoint.ptX = item1.EnPoint.ptX
                NAxisSeg(Tallor).EnPoint.ptY = item1.EnPoint.ptY
                Tallor = Tallor + 1
            Next
        Next i

        ReDim Preserve NAxisSeg(Tallor - 1)

        Dim Sum As Integer

        ' Within each pass the families are handled in the order X, Y, W, N. Each family's
        ' trimming is already visible to the families checked after it in the same pass.
        For Sum = 0 To 10

            ' The family's current array is copied into ckline, so the original can be compacted
            ' in place while the copy is read.
            For i = 0 To 3

                If i = 0 Then
                    NumHigh = UBound(XAxisSeg)
                    ReDim ckline(NumHigh)
                    For j = 0 To NumHigh
                        ckline(j).StPoint.ptX = XAxisSeg(j).StPoint.ptX
                        ckline(j).StPoint.ptY = XAxisSeg(j).StPoint.ptY
                        ckline(j).EnPoint.ptX = XAxisSeg(j).EnPoint.ptX
                        ckline(j).EnPoint.ptY = XAxisSeg(j).EnPoint.ptY
                    Next j
                ElseIf i = 1 Then
                    NumHigh = UBound(YAxisSeg)
                    ReDim ckline(NumHigh)
                    For j = 0 To NumHigh
                        ckline(j).StPoint.ptX = YAxisSeg(j).StPoint.ptX
                        ckline(j).StPoint.ptY = YAxisSeg(j).StPoint.ptY
                        ckline(j).EnPoint.ptX = YAxisSeg(j).EnPoint.ptX
                        ckline(j).EnPoint.ptY = YAxisSeg(j).EnPoint.ptY
                    Next j

                ElseIf i = 2 Then
                    NumHigh = UBound(WAxisSeg)

                    ReDim ckline(NumHigh)
                    For j = 0 To NumHigh
                        ckline(j).StPoint.ptX = WAxisSeg(j).StPoint.ptX
                        ckline(j).StPoint.ptY = WAxisSeg(j).StPoint.ptY
                        ckline(j).EnPoint.ptX = WAxisSeg(j).EnPoint.ptX
                        ckline(j).EnPoint.ptY = WAxisSeg(j).EnPoint.ptY
                    Next j
                Else
                    NumHigh = UBound(NAxisSeg)

                    ReDim ckline(NumHigh)
                    For j = 0 To NumHigh
                        ckline(j).StPoint.ptX = NAxisSeg(j).StPoint.ptX
                        ckline(j).StPoint.ptY = NAxisSeg(j).StPoint.ptY
                        ckline(j).EnPoint.ptX = NAxisSeg(j).EnPoint.ptX
                        ckline(j).EnPoint.ptY = NAxisSeg(j).EnPoint.ptY
                    Next j
                End If

                Tallor = 0
                For j = 0 To NumHigh
                    ckSX = ckline(j).StPoint.ptX
                    ckSY = ckline(j).StPoint.ptY
                    ckEX = ckline(j).EnPoint.ptX
                    ckEY = ckline(j).EnPoint.ptY

                    chkx1 = 0
                    chky1 = 0
                    For k = 0 To UBound(XAxisSeg)
                        ' A segment is never matched against itself: the pair is skipped only when
                        ' both the family and the index agree. chkx1 and chky1 only need to become
                        ' nonzero; whether a start (1) or an end (2) matched is not used
                        ' afterwards.
                        If i <> 0 Or j <> k Then
                            StartX = XAxisSeg(k).StPoint.ptX
                            StartY = XAxisSeg(k).StPoint.ptY
                            EndX = XAxisSeg(k).EnPoint.ptX
                            eny = XAxisSeg(k).EnPoint.ptY

                            If Math.Abs(ckSX - StartX) < 0.1 And Math.Abs(ckSY - StartY) < 0.1 Then
                                chkx1 = 1
                            ElseIf Math.Abs(ckSX - EndX) < 0.1 And Math.Abs(ckSY - eny) < 0.1 Then
                                chkx1 = 2
                            End If
                            If Math.Abs(ckEX - StartX) < 0.1 And Math.Abs(ckEY - StartY) < 0.1 Then
                                chky1 = 1
                            ElseIf Math.Abs(ckEX - EndX) < 0.1 And Math.Abs(ckEY - eny) < 0.1 Then
                                chky1 = 2
                            End If
                        End If
                    Next k

                    For k = 0 To UBound(YAxisSeg)
                        If i <> 1 Or j <> k Then
                            StartX = YAxisSeg(k).StPoint.ptX
                            StartY = YAxisSeg(k).StPoint.ptY
                            EndX = YAxisSeg(k).EnPoint.ptX
                            eny = YAxisSeg(k).EnPoint.ptY

                            If Math.Abs(ckSX - StartX) < 0.1 And Math.Abs(ckSY - StartY) < 0.1 Then
                                chkx1 = 1
                            ElseIf Math.Abs(ckSX - EndX) < 0.1 And Math.Abs(ckSY - eny) < 0.1 Then
                                chkx1 = 2
                            End If
                            If Math.Abs(ckEX - StartX) < 0.1 And Math.Abs(ckEY - StartY) < 0.1 Then
                                chky1 = 1
                            ElseIf Math.Abs(ckEX - EndX) < 0.1 And Math.Abs(ckEY - eny) < 0.1 Then
                                chky1 = 2
                            End If
                        End If
                    Next k

                    For k = 0 To UBound(WAxisSeg)
                        If i <> 2 Or j <> k Then
                            StartX = WAxisSeg(k).StPoint.ptX
                            StartY = WAxisSeg(k).StPoint.ptY
                            EndX = WAxisSeg(k).EnPoint.ptX
                            eny = WAxisSeg(k).EnPoint.ptY

                            If Math.Abs(ckSX - StartX) < 0.1 And Math.Abs(ckSY - StartY) < 0.1 Then
                                chkx1 = 1
                            ElseIf Math.Abs(ckSX - EndX) < 0.1 And Math.Abs(ckSY - eny) < 0.1 Then
                                chkx1 = 2
                            End If
                            If Math.Abs(ckEX - StartX) < 0.1 And Math.Abs(ckEY - StartY) < 0.1 Then
                                chky1 = 1
                            ElseIf Math.Abs(ckEX - EndX) < 0.1 And Math.Abs(ckEY - eny) < 0.1 Then
                                chky1 = 2
                            End If
                        End If
                    Next k

                    For k = 0 To UBound(NAxisSeg)
                        If i <> 3 Or j <> k Then
                            StartX = NAxisSeg(k).StPoint.ptX
                            StartY = NAxisSeg(k).StPoint.ptY
                            EndX = NAxisSeg(k).EnPoint.ptX
                            eny = NAxisSeg(k).EnPoint.ptY

                            If Math.Abs(ckSX - StartX) < 0.1 And Math.Abs(ckSY - StartY) < 0.1 Then
                                chkx1 = 1
                            ElseIf Math.Abs(ckSX - EndX) < 0.1 And Math.Abs(ckSY - eny) < 0.1 Then
                                chkx1 = 2
                            End If
                            If Math.Abs(ckEX - StartX) < 0.1 And Math.Abs(ckEY - StartY) < 0.1 Then
                                chky1 = 1
                            ElseIf Math.Abs(ckEX - EndX) < 0.1 And Math.Abs(ckEY - eny) < 0.1 Then
                                chky1 = 2
                            End If
                        End If
                    Next k
                    ' Kept segments are written back over the front of the family's own array and
                    ' trimmed to Tallor after the scan. A stub whose far end touches nothing has
                    ' chky1 = 0 and is dropped. If that leaves a neighbour's end free, a later
                    ' pass drops the neighbour too.
                    If chkx1 <> 0 And chky1 <> 0 Then
                        If i = 0 Then
                            XAxisSeg(Tallor).StPoint.ptX = ckSX
                            XAxisSeg(Tallor).StPoint.ptY = ckSY
                            XAxisSeg(Tallor).EnPoint.ptX = ckEX
                            XAxisSeg(Tallor).EnPoint.ptY = ckEY
                            Tallor = Tallor + 1
                        ElseIf i = 1 Then
                            YAxisSeg(Tallor).StPoint.ptX = ckSX
                            YAxisSeg(Tallor).StPoint.ptY = ckSY
                            YAxisSeg(Tallor).EnPoint.ptX = ckEX
                            YAxisSeg(Tallor).EnPoint.ptY = ckEY
                            Tallor = Tallor + 1
                        ElseIf i = 2 Then
                            WAxisSeg(Tallor).StPoint.ptX = ckSX
                            WAxisSeg(Tallor).StPoint.ptY = ckSY
                            WAxisSeg(Tallor).EnPoint.ptX = ckEX
                            WAxisSeg(Tallor).EnPoint.ptY = ckEY
                            Tallor = Tallor + 1
                        Else
                            NAxisSeg(Tallor).StPoint.ptX = ckSX
                            NAxisSeg(Tallor).StPoint.ptY = ckSY
                            NAxisSeg(Tallor).EnPoint.ptX = ckEX
                            NAxisSeg(Tallor).EnPoint.ptY = ckEY
                            Tallor = Tallor + 1
                        End If

                    End If

                Next j

                ' If every segment of a family is dropped, Tallor is 0 and the array becomes
                ' empty. UBound then returns −1, and loops over that family do not run.
                If i = 0 Then
                    ReDim Preserve XAxisSeg(Tallor - 1)
                ElseIf i = 1 Then
                    ReDim Preserve YAxisSeg(Tallor - 1)
                ElseIf i = 2 Then
                    ReDim Preserve WAxisSeg(Tallor - 1)
                Else
                    ReDim Preserve NAxisSeg(Tallor - 1)
                End If

            Next i
        Next Sum

    End Sub

    ''' <summary>
    ''' Finds the largest loop the segments form, stores it in stWholeSum and puts its area in
    ''' SqrSum. Loops are traced twice: first with every segment reversed, so each walk leaves from
    ''' the other end, and then with the segments restored. The larger area across both rounds wins.
    ''' Unlike AxixSquare, every segment starts a trace, with no probe test.
    ''' </summary>
    Public Sub WholeSquare()

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim tempplc As Integer
        Dim NumHigh As Integer
        Dim PolyLineCT() As Point
        Dim StartX As Double
        Dim StartY As Double
        Dim EndX As Double
        Dim EndY As Double
        Dim SumChkx As Integer
        Dim Minm As Double
        Dim setx As Integer
        Dim Sqr As Double
        ' Local total that hides the TotalSq used by AxixSquare and MensekiDny. Here it holds the
        ' largest loop area found so far.
        Dim TotalSq As Double
        Dim StWholeChk As New List(Of Integer)
        Dim Minz As Double
        Dim Tallor As Integer
        Dim sx As Double
        Dim sy As Double

        ' Swapping the start and end of every segment changes which end PolyLineMakeLoop walks
        ' from and which end counts as arriving. The second half of this method swaps them back,
        ' so the arrays end in their original orientation.
        NumHigh = UBound(XAxisSeg)

        For i = 0 To NumHigh
            StartX = XAxisSeg(i).StPoint.ptX
            StartY = XAxisSeg(i).StPoint.ptY
            EndX = XAxisSeg(i).EnPoint.ptX
            EndY = XAxisSeg(i).EnPoint.ptY
            XAxisSeg(i).StPoint.ptX = EndX
            XAxisSeg(i).StPoint.ptY = EndY
            XAxisSeg(i).EnPoint.ptX = StartX
            XAxisSeg(i).EnPoint.ptY = StartY
        Next i

        NumHigh = UBound(YAxisSeg)

        For i = 0 To NumHigh
            StartX = YAxisSeg(i).StPoint.ptX
            StartY = YAxisSeg(i).StPoint.ptY
            EndX = YAxisSeg(i).EnPoint.ptX
            EndY = YAxisSeg(i).EnPoint.ptY
            YAxisSeg(i).StPoint.ptX = EndX
            YAxisSeg(i).StPoint.ptY = EndY
            YAxisSeg(i).EnPoint.ptX = StartX
            YAxisSeg(i).EnPoint.ptY = StartY
        Next i

        NumHigh = UBound(WAxisSeg)

        For i = 0 To NumHigh
            StartX = WAxisSeg(i).StPoint.ptX
            StartY = WAxisSeg(i).StPoint.ptY
            EndX = WAxisSeg(i).EnPoint.ptX
            EndY = WAxisSeg(i).EnPoint.ptY
            WAxisSeg(i).StPoint.ptX = EndX
            WAxisSeg(i).StPoint.ptY = EndY
            WAxisSeg(i).EnPoint.ptX = StartX
            WAxisSeg(i).EnPoint.ptY = StartY
        Next i

        NumHigh = UBound(NAxisSeg)

        For i = 0 To NumHigh
            StartX = NAxisSeg(i).StPoint.ptX
            StartY = NAxisSeg(i).StPoint.ptY
            EndX = NAxisSeg(i).EnPoint.ptX
            EndY = NAxisSeg(i).EnPoint.ptY
            NAxisSeg(i).StPoint.ptX = EndX
            NAxisSeg(i).StPoint.ptY = EndY
            NAxisSeg(i).EnPoint.ptX = StartX
            NAxisSeg(i).EnPoint.ptY = StartY
        Next i

        ReDim stSitsuUnit(LineSum ^ 2)
        ReDim stWhole(LineSum ^ 2)

        Tallor = 0

        NumHigh = UBound(XAxisSeg)

        ' Every segment is traced as in AxixSquare: start point first and the closing repeat
        ' dropped, NAxisSeg results stored without the start point put in first, and loops under
        ' three vertices discarded.
        For i = 0 To NumHigh
            ReDim stSitsuUnit(Tallor).PolyLine(LineSum * 2)
            ReDim PolyLineCT(LineSum * 2)

            PolyLineCT(0).ptX = XAxisSeg(i).StPoint.ptX
            PolyLineCT(0).ptY = XAxisSeg(i).StPoint.ptY
            Dim Index As Integer = 0

            For Each item1 In PolyLineMakeLoop(0, i, 1)
                PolyLineCT(Index + 1).ptX = item1.ptX
                PolyLineCT(Index + 1).ptY = item1.ptY
                Index = Index + 1
            Next

            ReDim Preserve PolyLineCT(Index - 1)
            tempplc = UBound(PolyLineCT)

            If tempplc > 1 Then

                For j = 0 To tempplc
                    stSitsuUnit(Tallor).PolyLine(j).ptX = PolyLineCT(j).ptX
                    stSitsuUnit(Tallor).PolyLine(j).ptY = PolyLineCT(j).ptY
                Next

                ReDim Preserve stSitsuUnit(Tallor).PolyLine(tempplc)
                Tallor = Tallor + 1

            End If
        Next i

        NumHigh = UBound(YAxisSeg)

        For i = 0 To NumHigh

            ReDim stSitsuUnit(Tallor).PolyLine(LineSum * 2)
            ReDim PolyLineCT(LineSum * 2)

            PolyLineCT(0).ptX = YAxisSeg(i).StPoint.ptX
            PolyLineCT(0).ptY = YAxisSeg(i).StPoint.ptY
            Dim Index As Integer = 0

            For Each item1 In PolyLineMakeLoop(1, i, 1)
                PolyLineCT(Index + 1).ptX = item1.ptX
                PolyLineCT(Index + 1).ptY = item1.ptY
                Index = Index + 1
            Next

            ReDim Preserve PolyLineCT(Index - 1)

            tempplc = UBound(PolyLineCT)

            If tempplc > 1 Then

                For j = 0 To tempplc
                    stSitsuUnit(Tallor).PolyLine(j).ptX = PolyLineCT(j).ptX
                    stSitsuUnit(Tallor).PolyLine(j).ptY = PolyLineCT(j).ptY
                Next

                ReDim Preserve stSitsuUnit(Tallor).PolyLine(tempplc)
                Tallor = Tallor + 1
            End If
        Next i


        NumHigh = UBound(WAxisSeg)

        For i = 0 To NumHigh

            ReDim stSitsuUnit(Tallor).PolyLine(LineSum * 2)
            ReDim PolyLineCT(LineSum * 2)

            PolyLineCT(0).ptX = WAxisSeg(i).StPoint.ptX
            PolyLineCT(0).ptY = WAxisSeg(i).StPoint.ptY
            Dim Index As Integer = 0

            For Each item1 In PolyLineMakeLoop(2, i, 1)
                PolyLineCT(Index + 1).ptX = item1.ptX
                PolyLineCT(Index + 1).ptY = item1.ptY
                Index = Index + 1
            Next

            ReDim Preserve PolyLineCT(Index - 1)

            tempplc = UBound(PolyLineCT)

            If tempplc > 1 Then

                For j = 0 To tempplc
                    stSitsuUnit(Tallor).PolyLine(j).ptX = PolyLineCT(j).ptX
                    stSitsuUnit(Tallor).PolyLine(j).ptY = PolyLineCT(j).ptY
                Next

                ReDim Preserve stSitsuUnit(Tallor).PolyLine(tempplc)
                Tallor = Tallor + 1
            End If
        Next i


        NumHigh = UBound(NAxisSeg)

        For i = 0 To NumHigh

            ReDim stSitsuUnit(Tallor).PolyLine(LineSum * 2)
            ReDim PolyLineCT(LineSum * 2)

            Dim Index As Integer = 0

            For Each item1 In PolyLineMakeLoop(3, i, 1)
                PolyLineCT(Index).ptX = item1.ptX
                PolyLineCT(Index).ptY = item1.ptY
                Index = Index + 1
            Next

            ReDim Preserve PolyLineCT(Index - 1)
            tempplc = UBound(PolyLineCT)

            If tempplc > 1 Then

                For j = 0 To tempplc
                    stSitsuUnit(Tallor).PolyLine(j).ptX = PolyLineCT(j).ptX
                    stSitsuUnit(Tallor).PolyLine(j).ptY = PolyLineCT(j).ptY
                Next

                ReDim Preserve stSitsuUnit(Tallor).PolyLine(tempplc)
                Tallor = Tallor + 1
            End If
        Next i

        ReDim Preserve stSitsuUnit(Tallor - 1)

        tempplc = UBound(stSitsuUnit)

        ' This applies the same ChckLine test and vertex-mean duplicate removal as AxixSquare,
        ' with (0,0) marking a rejected loop.
        For i = 0 To tempplc
            NumHigh = UBound(stSitsuUnit(i).PolyLine)
            ReDim ChkLine(NumHigh)

            For j = 0 To NumHigh - 1

                ChkLine(j).StPoint.ptX = stSitsuUnit(i).PolyLine(j).ptX
                ChkLine(j).StPoint.ptY = stSitsuUnit(i).PolyLine(j).ptY
                ChkLine(j).EnPoint.ptX = stSitsuUnit(i).PolyLine(j + 1).ptX
                ChkLine(j).EnPoint.ptY = stSitsuUnit(i).PolyLine(j + 1).ptY

            Next
            ChkLine(NumHigh).StPoint.ptX = stSitsuUnit(i).PolyLine(NumHigh).ptX
            ChkLine(NumHigh).StPoint.ptY = stSitsuUnit(i).PolyLine(NumHigh).ptY
            ChkLine(NumHigh).EnPoint.ptX = stSitsuUnit(i).PolyLine(0).ptX
            ChkLine(NumHigh).EnPoint.ptY = stSitsuUnit(i).PolyLine(0).ptY

            If ChckLine(ChkLine) = True Then
                stSitsuUnit(i).FocusPnt = FocusPnt(stSitsuUnit(i).PolyLine)
            Else
                stSitsuUnit(i).FocusPnt.ptX = 0
                stSitsuUnit(i).FocusPnt.ptY = 0
            End If
        Next
        For i = 0 To tempplc
            If stSitsuUnit(i).FocusPnt.ptX <> 0 Or _
            stSitsuUnit(i).FocusPnt.ptY <> 0 Then
                sx = stSitsuUnit(i).FocusPnt.ptX
                sy = stSitsuUnit(i).FocusPnt.ptY
                For j = 0 To tempplc
                    If i <> j And Math.Abs(stSitsuUnit(j).FocusPnt.ptX - sx) < 0.1 And _
                        Math.Abs(stSitsuUnit(j).FocusPnt.ptY - sy) < 0.1 Then
                        stSitsuUnit(j).FocusPnt.ptX = 0
                        stSitsuUnit(j).FocusPnt.ptY = 0
                    End If
                Next j
            End If

        Next i

        Tallor = 0

        ' Only loops whose FocusPnt is not (0,0) are gathered into stWhole, packed from index 0.
        For i = 0 To tempplc
            If stSitsuUnit(i).FocusPnt.ptX <> 0 Or _
                stSitsuUnit(i).FocusPnt.ptY <> 0 Then
                stWhole(Tallor).a = stSitsuUnit(i).PolyLine
                Tallor = Tallor + 1
            End If
        Next i

        NumHigh = UBound(stWhole)

        ' stWhole is trimmed to the survivors. If none survived, Tallor is 0, the array is
        ' emptied, and the area loop below does not run.
        ReDim Preserve stWhole(Tallor - 1)

        tempplc = UBound(stWhole)

        ' Nothing assigned to a Double gives 0, so any loop with a positive area replaces it.
        TotalSq = Nothing

        For i = 0 To tempplc
            Sqr = AreaCal(stWhole(i).a)


            ' Only a strictly larger area replaces the best so far, so among equal areas the first
            ' loop is kept. stWholeSum stores that loop's area, its vertices and its bounding-box
            ' centre.
            If Sqr > TotalSq Then
                TotalSq = Sqr
                stWholeSum.Square = TotalSq
                stWholeSum.PolyLine = stWhole(i).a
                stWholeSum.FocusPnt = PolyAveragePnt(stWhole(i).a)
            End If
        Next i

        ' The segments are swapped back to their original orientation, and the tracing is
        ' repeated.
        NumHigh = UBound(XAxisSeg)

        For i = 0 To NumHigh
            StartX = XAxisSeg(i).StPoint.ptX
            StartY = XAxisSeg(i).StPoint.ptY
            EndX = XAxisSeg(i).EnPoint.ptX
            EndY = XAxisSeg(i).EnPoint.ptY
            XAxisSeg(i).StPoint.ptX = EndX
            XAxisSeg(i).StPoint.ptY = EndY
            XAxisSeg(i).EnPoint.ptX = StartX
            XAxisSeg(i).EnPoint.ptY = StartY
        Next i

        NumHigh = UBound(YAxisSeg)

        For i = 0 To NumHigh
            StartX = YAxisSeg(i).StPoint.ptX
            StartY = YAxisSeg(i).StPoint.ptY
            EndX = YAxisSeg(i).EnPoint.ptX
            EndY = YAxisSeg(i).EnPoint.ptY
            YAxisSeg(i).StPoint.ptX = EndX
            YAxisSeg(i).StPoint.ptY = EndY
            YAxisSeg(i).EnPoint.ptX = StartX
            YAxisSeg(i).EnPoint.ptY = StartY
        Next i

        NumHigh = UBound(WAxisSeg)

        For i = 0 To NumHigh
            StartX = WAxisSeg(i).StPoint.ptX
            StartY = WAxisSeg(i).StPoint.ptY
            EndX = WAxisSeg(i).EnPoint.ptX
            EndY = WAxisSeg(i).EnPoint.ptY
            WAxisSeg(i).StPoint.ptX = EndX
            WAxisSeg(i).StPoint.ptY = EndY
            WAxisSeg(i).EnPoint.ptX = StartX
            WAxisSeg(i).EnPoint.ptY = StartY
        Next i

        NumHigh = UBound(NAxisSeg)

        For i = 0 To NumHigh
            StartX = NAxisSeg(i).StPoint.ptX
            StartY = NAxisSeg(i).StPoint.ptY
            EndX = NAxisSeg(i).EnPoint.ptX
            EndY = NAxisSeg(i).EnPoint.ptY
            NAxisSeg(i).StPoint.ptX = EndX
            NAxisSeg(i).StPoint.ptY = EndY
            NAxisSeg(i).EnPoint.ptX = StartX
            NAxisSeg(i).EnPoint.ptY = StartY
        Next i

        ReDim stSitsuUnit(LineSum ^ 2)
        ReDim stWhole(LineSum ^ 2)

        Tallor = 0

        NumHigh = UBound(XAxisSeg)

        For i = 0 To NumHigh
            ReDim stSitsuUnit(Tallor).PolyLine(LineSum * 2)
            ReDim PolyLineCT(LineSum * 2)

            PolyLineCT(0).ptX = XAxisSeg(i).StPoint.ptX
            PolyLineCT(0).ptY = XAxisSeg(i).StPoint.ptY
            Dim Index As Integer = 0

            For Each item1 In PolyLineMakeLoop(0, i, 1)
                PolyLineCT(Index + 1).ptX = item1.ptX
                PolyLineCT(Index + 1).ptY = item1.ptY
                Index = Index + 1
            Next

            ReDim Preserve PolyLineCT(Index - 1)
            tempplc = UBound(PolyLineCT)

            If tempplc > 1 Then

                For j = 0 To tempplc
                    stSitsuUnit(Tallor).PolyLine(j).ptX = PolyLineCT(j).ptX
                    stSitsuUnit(Tallor).PolyLine(j).ptY = PolyLineCT(j).ptY
                Next

                ReDim Preserve stSitsuUnit(Tallor).PolyLine(tempplc)
                Tallor = Tallor + 1

            End If
        Next i

        NumHigh = UBound(YAxisSeg)

        For i = 0 To NumHigh

            ReDim stSitsuUnit(Tallor).PolyLine(LineSum * 2)
            ReDim PolyLineCT(LineSum * 2)

            PolyLineCT(0).ptX = YAxisSeg(i).StPoint.ptX
            PolyLineCT(0).ptY = YAxisSeg(i).StPoint.ptY
            Dim Index As Integer = 0

            For Each item1 In PolyLineMakeLoop(1, i, 1)
                PolyLineCT(Index + 1).ptX = item1.ptX
                PolyLineCT(Index + 1).ptY = item1.ptY
                Index = Index + 1
            Next

            ReDim Preserve PolyLineCT(Index - 1)

            tempplc = UBound(PolyLineCT)

            If tempplc > 1 Then

                For j = 0 To tempplc
                    stSitsuUnit(Tallor).PolyLine(j).ptX = PolyLineCT(j).ptX
                    stSitsuUnit(Tallor).PolyLine(j).ptY = PolyLineCT(j).ptY
                Next

                ReDim Preserve stSitsuUnit(Tallor).PolyLine(tempplc)
                Tallor = Tallor + 1
            End If
        Next i


        NumHigh = UBound(WAxisSeg)

        For i = 0 To NumHigh

            ReDim stSitsuUnit(Tallor).PolyLine(LineSum * 2)
            ReDim PolyLineCT(LineSum * 2)

            PolyLineCT(0).ptX = WAxisSeg(i).StPoint.ptX
            PolyLineCT(0).ptY = WAxisSeg(i).StPoint.ptY
            Dim Index As Integer = 0

            For Each item1 In PolyLineMakeLoop(2, i, 1)
                PolyLineCT(Index + 1).ptX = item1.ptX
                PolyLineCT(Index + 1).ptY = item1.ptY
                Index = Index + 1
            Next

            ReDim Preserve PolyLineCT(Index - 1)

            tempplc = UBound(PolyLineCT)

            If tempplc > 1 Then

                For j = 0 To tempplc
                    stSitsuUnit(Tallor).PolyLine(j).ptX = PolyLineCT(j).ptX
                    stSitsuUnit(Tallor).PolyLine(j).ptY = PolyLineCT(j).ptY
                Next

                ReDim Preserve stSitsuUnit(Tallor).PolyLine(tempplc)
                Tallor = Tallor + 1
            End If
        Next i


        NumHigh = UBound(NAxisSeg)

        For i = 0 To NumHigh

            ReDim stSitsuUnit(Tallor).PolyLine(LineSum * 2)
            ReDim PolyLineCT(LineSum * 2)

            Dim Index As Integer = 0

            For Each item1 In PolyLineMakeLoop(3, i, 1)
                PolyLineCT(Index).ptX = item1.ptX
                PolyLineCT(Index).ptY = item1.ptY
                Index = Index + 1
            Next

            ReDim Preserve PolyLineCT(Index - 1)
            tempplc = UBound(PolyLineCT)

            If tempplc > 1 Then

                For j = 0 To tempplc
                    stSitsuUnit(Tallor).PolyLine(j).ptX = PolyLineCT(j).ptX
                    stSitsuUnit(Tallor).PolyLine(j).ptY = PolyLineCT(j).ptY
                Next

                ReDim Preserve stSitsuUnit(Tallor).PolyLine(tempplc)
                Tallor = Tallor + 1
            End If
        Next i

        ReDim Preserve stSitsuUnit(Tallor - 1)

        tempplc = UBound(stSitsuUnit)

        ' This round takes every loop's bounding-box centre from PolyAveragePnt, with no ChckLine
        ' test, and removes duplicates on that centre instead of the vertex mean.
        For i = 0 To tempplc
            stSitsuUnit(i).FocusPnt = PolyAveragePnt(stSitsuUnit(i).PolyLine)
        Next

        For i = 0 To tempplc
            If stSitsuUnit(i).FocusPnt.ptX <> 0 Or _
            stSitsuUnit(i).FocusPnt.ptY <> 0 Then
                sx = stSitsuUnit(i).FocusPnt.ptX
                sy = stSitsuUnit(i).FocusPnt.ptY
                For j = 0 To tempplc
                    If i <> j And Math.Abs(stSitsuUnit(j).FocusPnt.ptX - sx) < 0.1 And _
                        Math.Abs(stSitsuUnit(j).FocusPnt.ptY - sy) < 0.1 Then
                        stSitsuUnit(j).FocusPnt.ptX = 0
                        stSitsuUnit(j).FocusPnt.ptY = 0
                    End If
                Next j
            End If

        Next i

        Tallor = 0

        For i = 0 To tempplc
            If stSitsuUnit(i).FocusPnt.ptX <> 0 Or _
                stSitsuUnit(i).FocusPnt.ptY <> 0 Then
                stWhole(Tallor).a = stSitsuUnit(i).PolyLine
                Tallor = Tallor + 1
            End If
        Next i

        ReDim Preserve stWhole(Tallor - 1)
        tempplc = UBound(stWhole)

        ' TotalSq is not reset, so this round replaces stWholeSum only with a loop larger than the
        ' best of the reversed round. Example: a best of 80,000,000 in the reversed round and
        ' 75,000,000 here leaves the 80,000,000 loop in stWholeSum.
        For i = 0 To tempplc
            Sqr = AreaCal(stWhole(i).a)

            If Sqr > TotalSq Then
                TotalSq = Sqr
                stWholeSum.Square = TotalSq
                stWholeSum.PolyLine = stWhole(i).a
                stWholeSum.FocusPnt = PolyAveragePnt(stWholeSum.PolyLine)
            End If
        Next i

        ' SqrSum carries the largest area on to AxixSquare, which uses it when no loop survives
        ' its own area filter.
        SqrSum = TotalSq

    End Sub


End Class
