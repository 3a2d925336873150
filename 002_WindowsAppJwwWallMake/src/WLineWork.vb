''' <summary>
''' Turns wall centre lines into drafted wall outlines in three passes over program-wide arrays.
''' LineMaxVector copies every wall segment of stAxis into EachLine and groups the segments into the
''' three most common directions. It puts a near-vertical group, when one exists, at Cood 0 and
''' numbers each segment by its rank inside its group, optionally filling XAxis, YAxis and WAxis.
''' WallMake1D offsets each segment to both sides to form its left and right faces in stWalls,
''' visiting segments in the same order so that stWalls(k) and EachLine(k) describe the same
''' segment. HoulakuInteglate needs both results: it cuts each face where other walls' faces cross
''' it and writes the kept pieces to stWallSegs, and the added edge and end-closing lines to
''' stAddEdgLines and stAddTrmLines. RowCangePnt and RowCangeLine are the selection sorts used along
''' the way.
''' </summary>
Public Class WLineWork
    ''' <summary>
    ''' Scratch list of crossing points for the face being cut in HoulakuInteglate. Before each face
    ''' pass it is resized to twice the last EachLine index, which fits up to two crossings (left
    ''' and right face) from every other wall. It is then trimmed to the number of crossings
    ''' actually found.
    ''' </summary>
    Dim LineIntSec() As Hairetsu.Point
    ''' <summary>
    ''' Holds the crossings of LineIntSec after RowCangePnt has reordered them, nearest first from
    ''' the start point of the face being cut. The piece-building code in HoulakuInteglate indexes
    ''' only this sorted copy.
    ''' </summary>
    Dim LineIntSec2() As Hairetsu.Point

    ''' <summary>
    ''' Returns the points of ColumnPnt ordered by straight-line distance from (X0, Y0), nearest
    ''' first, using a selection sort: each outer pass scans all indices not yet in ListNum and
    ''' takes the closest. Ties go to the lower index because the test is a strict &lt;. Only ptX
    ''' and ptY are written into the result. For origin (0, 0) and points (3, 0), (1, 0), (2, 0) the
    ''' result is (1, 0), (2, 0), (3, 0). An empty input gives an empty result because UBound is -1
    ''' and both loops are skipped.
    ''' </summary>
    Public Function RowCangePnt(ByVal ColumnPnt() As Hairetsu.Point, ByVal X0 As Double, ByVal Y0 As Double) As Hairetsu.Point()
        Dim i, k, h, u As Integer
        Dim x, y As Double
        Dim X2, Y2 As Double
        Dim dis, dis2 As Double
        Dim StackPnt() As Hairetsu.Point

        Dim ListNum As List(Of Integer) = New List(Of Integer)

        u = UBound(ColumnPnt)
        ReDim StackPnt(u)

        For i = 0 To u
            ' Each pass restarts from 1.0E+06, so a point can be chosen in that pass only if it is
            ' closer than that; if none is, h, X2 and Y2 keep the values from the previous pass.
            dis = 1.0E+06
            For k = 0 To u

                ' ListNum records chosen indices, not coordinates, so two points at the same
                ' position both appear in the result instead of one of them being taken twice.
                If ListNum.Contains(k) = False Then
                    x = ColumnPnt(k).ptX
                    y = ColumnPnt(k).ptY
                    dis2 = Math.Sqrt(Math.Pow(x - X0, 2) + Math.Pow(y - Y0, 2))
                    If dis2 < dis Then
                        dis = dis2
                        X2 = x
                        Y2 = y
                        h = k
                    End If
                End If
            Next

            ListNum.Add(h)

            StackPnt(i).ptX = X2
            StackPnt(i).ptY = Y2

        Next
        ListNum.Clear()
        Return StackPnt

    End Function
    ''' <summary>
    ''' Returns a copy of Values sorted ascending, using the same index-tracking selection sort as
    ''' RowCangePnt. Equal values are all kept because ListNum excludes indices, not values. For
    ''' Values = {5, 2, 9, 2} the passes pick indices 1, 3, 0 and 2 and return {2, 2, 5, 9}. Because
    ''' each pass starts from 100000000, only values below that can be picked. LineMaxVector uses
    ''' this method to order the distance values of each direction group.
    ''' </summary>
    Public Function RowCangeLine(ByVal Values() As Double) As Double()
        Dim i, k, h, u As Integer
        Dim Val2 As Double
        Dim dis As Double
        Dim StackVal() As Double

        Dim ListNum As List(Of Integer) = New List(Of Integer)

        u = UBound(Values)
        ReDim StackVal(u)

        For i = 0 To u
            dis = 100000000
            For k = 0 To u

                If ListNum.Contains(k) = False Then
                    If Values(k) < dis Then
                        dis = Values(k)
                        h = k
                        Val2 = Values(k)
                    End If
                End If
            Next

            ListNum.Add(h)
            StackVal(i) = Val2
        Next
        ListNum.Clear()
        Return StackVal

    End Function

    ''' <summary>
    ''' Rebuilds EachLine from stAxis and classifies every segment by direction. It copies each
    ''' segment with its angle, wall width and a distance value measured from the fixed point (c,
    ''' c). It then counts how many segments share each direction and picks the three largest
    ''' direction groups. Those groups are mapped to Cood 0, 1 and 2, and every other segment gets
    ''' Cood 3. Each segment receives a Number equal to its rank by distance value inside its group.
    ''' XAxisNum, YAxisNum, WAxisNum and NAxisNum are set to the group sizes.
    ''' </summary>
    Public Sub LineMaxVector()

        Dim i, k, f, u, t, w1, w2, w3, Flag As Integer
        Dim qq1 As Integer
        Dim Ang1, Ang2, Ang3, PI, kaku2, kaku3 As Double
        Dim stx, sty, enx, eny As Double
        Dim v2() As Integer
        Dim Lkaku() As Double
        Dim DsBSXA() As Double
        Dim DsBSYA() As Double
        Dim DsBSWA() As Double

        Dim c As Double

        Dim ListNum As List(Of Integer) = New List(Of Integer)
        Dim ListNum3 As List(Of Integer) = New List(Of Integer)
        Dim ListNum4 As List(Of Integer) = New List(Of Integer)
        Dim ListNum5 As List(Of Integer) = New List(Of Integer)

        ' Angles are compared modulo a half turn.
        PI = Math.PI

        ' EachLine gets LineSum + 1 slots, and the copy loop below fills them in axis-then-segment
        ' order. The per-line scratch arrays get the same size because at most one direction group
        ' can start at each line.
        ReDim EachLine(LineSum)
        ReDim v2(LineSum)
        ReDim Lkaku(LineSum)
        ReDim DsBSXA(LineSum)
        ReDim DsBSYA(LineSum)
        ReDim DsBSWA(LineSum)

        ' c puts the reference point for DsdFrmBS at (-1000000, -1000000). Every segment is
        ' measured from this same point, so the DsdFrmBS values inside one direction group can be
        ' compared and sorted against each other.
        c = -1000000
        u = UBound(stAxis)
        t = 0
        For i = 0 To u
            ' An axis with no wall segments ends the whole method here. EachLine is then filled
            ' only up to the previous axis, and none of the grouping, Cood or Number steps below
            ' run.
            If stAxis(i).ItWall Is Nothing Then Exit Sub
            f = UBound(stAxis(i).ItWall)
            For k = 0 To f
                stx = stAxis(i).ItWall(k).StPoint.ptX
                sty = stAxis(i).ItWall(k).StPoint.ptY
                enx = stAxis(i).ItWall(k).EnPoint.ptX
                eny = stAxis(i).ItWall(k).EnPoint.ptY
                ' Only coordinates, angle, distance value and width are set here. Cood and Number
                ' are assigned by the later steps of this method.
                EachLine(t).ItWall.StPoint.ptX = stx
                EachLine(t).ItWall.StPoint.ptY = sty
                EachLine(t).ItWall.EnPoint.ptX = enx
                EachLine(t).ItWall.EnPoint.ptY = eny
                ' The grouping below treats LineAng as radians: it compares LineAng against PI and
                ' converts it with RadToDeg.
                EachLine(t).LineAng = MyCal.SegAngfrmOrgn(stx, sty, enx, eny)
                EachLine(t).DsdFrmBS = MyCal.LineSegDst(c, c, stx, sty, enx, eny)
                EachLine(t).WallWide = stAxis(i).WallWide
                t = t + 1
            Next
        Next
        u = UBound(EachLine)
        t = 0
        For i = 0 To u
            ' Each line not yet claimed by an earlier group starts a new group. ListNum collects
            ' every line that matches a group's direction, so those members are not counted again
            ' as starters of later groups.
            If i = 0 Or ListNum.Contains(i) = False Then
                qq1 = 0
                For k = 0 To u
                    ' Two angles match when they differ by less than 0.01 radians, either directly
                    ' or after adding or subtracting PI. A segment drawn in the opposite direction
                    ' therefore joins the same group. The starter itself is excluded by i <> k, so
                    ' qq1 counts only the other members: five parallel segments give a count of 4.
                    If i <> k And (Math.Abs(EachLine(i).LineAng - EachLine(k).LineAng) < 0.01 Or Math.Abs(EachLine(i).LineAng - (EachLine(k).LineAng + PI)) < 0.01 Or Math.Abs(EachLine(i).LineAng - (EachLine(k).LineAng - PI)) < 0.01) Then
                        qq1 = qq1 + 1
                        ListNum.Add(k)
                    End If
                Next
                ' Lkaku keeps the starter's angle as the group's representative and v2 keeps the
                ' matching count. t ends as the number of groups found.
                Lkaku(t) = EachLine(i).LineAng
                v2(t) = qq1

                t = t + 1

            End If
        Next

        ' With t groups found, both arrays are trimmed to exactly t entries, indices 0 to t - 1.
        ReDim Preserve Lkaku(t - 1)
        ReDim Preserve v2(t - 1)

        ' -10 stays in Ang1, Ang2 or Ang3 when there are not enough distinct groups to fill it.
        ' With -10 in place, the line-matching tests in the branches below find nothing for that
        ' slot.
        Ang1 = -10

        u = UBound(Lkaku)
        k = -1
        For i = 0 To u
            ' Families are ranked by size using a strict >, so on a tie the earliest family wins.
            ' Ang1 is the largest family, Ang2 the next, and Ang3 the third.
            If v2(i) > k Then
                k = v2(i)
                Ang1 = Lkaku(i)
            End If
        Next

        ' The difference test for Ang2 and Ang3 is direct, without the ±PI forms. This holds up
        ' because each representative comes from a line that matched no earlier group, so no two
        ' representatives sit within 0.01 of each other modulo PI.
        Ang2 = -10

        u = UBound(Lkaku)
        k = -1
        For i = 0 To u
            If Math.Abs(Lkaku(i) - Ang1) > 0.01 And v2(i) > k Then
                k = v2(i)
                Ang2 = Lkaku(i)
            End If
        Next

        Ang3 = -10

        u = UBound(Lkaku)
        k = -1
        For i = 0 To u
            If Math.Abs(Lkaku(i) - Ang1) > 0.01 And (Math.Abs(Lkaku(i) - Ang2) > 0.01) And v2(i) > k Then
                k = v2(i)
                Ang3 = Lkaku(i)
            End If
        Next

        ' w1, w2 and w3 count the lines put into Cood 0, 1 and 2. They also serve as the next free
        ' slot in DsBSXA, DsBSYA and DsBSWA.
        u = UBound(EachLine)
        w1 = 0
        w2 = 0
        w3 = 0

        ' The first of Ang1, Ang2 and Ang3 that lies within 30 degrees of vertical (either sign,
        ' either direction) is the family that gets Cood 0 and fills XAxis. And binds tighter than
        ' Or, so each pair of bounds is one range.
        If MyCal.RadToDeg(Ang1) >= 60 And MyCal.RadToDeg(Ang1) <= 120 Or MyCal.RadToDeg(Ang1) >= 240 And MyCal.RadToDeg(Ang1) <= 300 Or MyCal.RadToDeg(Ang1) >= -120 And MyCal.RadToDeg(Ang1) <= -60 Or MyCal.RadToDeg(Ang1) >= -300 And MyCal.RadToDeg(Ang1) <= -240 Then
            ' Ang1 is the vertical group, so rank order is kept: Ang1 goes to Cood 0, Ang2 to Cood
            ' 1 and Ang3 to Cood 2.
            For i = 0 To u
                ' The checks run in the order Ang1, Ang2, Ang3, so a line close to more than one
                ' representative takes the first match. A line matching none of the three falls
                ' through to Cood 3.
                If Math.Abs(EachLine(i).LineAng - Ang1) < 0.01 Or Math.Abs(EachLine(i).LineAng - (Ang1 + PI)) < 0.01 Or Math.Abs(EachLine(i).LineAng - (Ang1 - PI)) < 0.01 Then
                    EachLine(i).Cood = 0
                    DsBSXA(w1) = EachLine(i).DsdFrmBS
                    w1 = w1 + 1
                ElseIf Math.Abs(EachLine(i).LineAng - Ang2) < 0.01 Or Math.Abs(EachLine(i).LineAng - (Ang2 + PI)) < 0.01 Or Math.Abs(EachLine(i).LineAng - (Ang2 - PI)) < 0.01 Then
                    EachLine(i).Cood = 1
                    DsBSYA(w2) = EachLine(i).DsdFrmBS
                    w2 = w2 + 1
                ElseIf Math.Abs(EachLine(i).LineAng - Ang3) < 0.01 Or Math.Abs(EachLine(i).LineAng - (Ang3 + PI)) < 0.01 Or Math.Abs(EachLine(i).LineAng - (Ang3 - PI)) < 0.01 Then
                    EachLine(i).Cood = 2
                    DsBSWA(w3) = EachLine(i).DsdFrmBS
                    w3 = w3 + 1
                Else
                    EachLine(i).Cood = 3
                End If
            Next
        ElseIf MyCal.RadToDeg(Ang2) >= 60 And MyCal.RadToDeg(Ang2) <= 120 Or MyCal.RadToDeg(Ang2) >= 240 And MyCal.RadToDeg(Ang2) <= 300 Or MyCal.RadToDeg(Ang2) >= -120 And MyCal.RadToDeg(Ang2) <= -60 Or MyCal.RadToDeg(Ang2) >= -300 And MyCal.RadToDeg(Ang2) <= -240 Then

            ' Ang2 is vertical and Ang1 is not, so the two swap. Ang2 fills Cood 0 and DsBSXA, the
            ' largest group Ang1 becomes Cood 1, and Ang3 stays at Cood 2.
            For i = 0 To u
                If Math.Abs(EachLine(i).LineAng - Ang1) < 0.01 Or Math.Abs(EachLine(i).LineAng - (Ang1 + PI)) < 0.01 Or Math.Abs(EachLine(i).LineAng - (Ang1 - PI)) < 0.01 Then
                    EachLine(i).Cood = 1
                    DsBSYA(w2) = EachLine(i).DsdFrmBS
                    w2 = w2 + 1
                ElseIf Math.Abs(EachLine(i).LineAng - Ang2) < 0.01 Or Math.Abs(EachLine(i).LineAng - (Ang2 + PI)) < 0.01 Or Math.Abs(EachLine(i).LineAng - (Ang2 - PI)) < 0.01 Then
                    EachLine(i).Cood = 0
                    DsBSXA(w1) = EachLine(i).DsdFrmBS
                    w1 = w1 + 1

                ElseIf Math.Abs(EachLine(i).LineAng - Ang3) < 0.01 Or Math.Abs(EachLine(i).LineAng - (Ang3 + PI)) < 0.01 Or Math.Abs(EachLine(i).LineAng - (Ang3 - PI)) < 0.01 Then
                    EachLine(i).Cood = 2
                    DsBSWA(w3) = EachLine(i).DsdFrmBS
                    w3 = w3 + 1
                Else
                    EachLine(i).Cood = 3
                End If
            Next
        ElseIf MyCal.RadToDeg(Ang3) >= 60 And MyCal.RadToDeg(Ang3) <= 120 Or MyCal.RadToDeg(Ang3) >= 240 And MyCal.RadToDeg(Ang3) <= 300 Or MyCal.RadToDeg(Ang3) >= -120 And MyCal.RadToDeg(Ang3) <= -60 Or MyCal.RadToDeg(Ang3) >= -300 And MyCal.RadToDeg(Ang3) <= -240 Then

            ' Only Ang3 is vertical. It becomes Cood 0, Ang1 moves to Cood 1 and Ang2 moves to
            ' Cood 2.
            For i = 0 To u
                If Math.Abs(EachLine(i).LineAng - Ang1) < 0.01 Or Math.Abs(EachLine(i).LineAng - (Ang1 + PI)) < 0.01 Or Math.Abs(EachLine(i).LineAng - (Ang1 - PI)) < 0.01 Then
                    EachLine(i).Cood = 1
                    DsBSYA(w2) = EachLine(i).DsdFrmBS
                    w2 = w2 + 1
                ElseIf Math.Abs(EachLine(i).LineAng - Ang2) < 0.01 Or Math.Abs(EachLine(i).LineAng - (Ang2 + PI)) < 0.01 Or Math.Abs(EachLine(i).LineAng - (Ang2 - PI)) < 0.01 Then
                    EachLine(i).Cood = 2
                    DsBSWA(w3) = EachLine(i).DsdFrmBS
                    w3 = w3 + 1
                ElseIf Math.Abs(EachLine(i).LineAng - Ang3) < 0.01 Or Math.Abs(EachLine(i).LineAng - (Ang3 + PI)) < 0.01 Or Math.Abs(EachLine(i).LineAng - (Ang3 - PI)) < 0.01 Then
                    EachLine(i).Cood = 0
                    DsBSXA(w1) = EachLine(i).DsdFrmBS
                    w1 = w1 + 1
                Else
                    EachLine(i).Cood = 3
                End If
            Next
        Else
            ' None of the three representatives falls in the vertical ranges, so rank order is
            ' kept: Ang1 goes to Cood 0, Ang2 to Cood 1 and Ang3 to Cood 2.
            For i = 0 To u
                If Math.Abs(EachLine(i).LineAng - Ang1) < 0.01 Or Math.Abs(EachLine(i).LineAng - (Ang1 + PI)) < 0.01 Or Math.Abs(EachLine(i).LineAng - (Ang1 - PI)) < 0.01 Then
                    EachLine(i).Cood = 0
                    DsBSXA(w1) = EachLine(i).DsdFrmBS
                    w1 = w1 + 1
                ElseIf Math.Abs(EachLine(i).LineAng - Ang2) < 0.01 Or Math.Abs(EachLine(i).LineAng - (Ang2 + PI)) < 0.01 Or Math.Abs(EachLine(i).LineAng - (Ang2 - PI)) < 0.01 Then
                    EachLine(i).Cood = 1
                    DsBSYA(w2) = EachLine(i).DsdFrmBS
                    w2 = w2 + 1
                ElseIf Math.Abs(EachLine(i).LineAng - Ang3) < 0.01 Or Math.Abs(EachLine(i).LineAng - (Ang3 + PI)) < 0.01 Or Math.Abs(EachLine(i).LineAng - (Ang3 - PI)) < 0.01 Then
                    EachLine(i).Cood = 2
                    DsBSWA(w3) = EachLine(i).DsdFrmBS
                    w3 = w3 + 1
                Else
                    EachLine(i).Cood = 3
                End If
            Next
        End If

        ' Trimming to the counts leaves each array holding only its own group's values. A group
        ' with no lines gives an empty array, and RowCangeLine returns that as empty.
        ReDim Preserve DsBSXA(w1 - 1)
        ReDim Preserve DsBSYA(w2 - 1)
        ReDim Preserve DsBSWA(w3 - 1)


        XAxisNum = w1
        YAxisNum = w2
        WAxisNum = w3
        ' XAxis, YAxis and WAxis get one slot per group member, indexed by the rank assigned
        ' below. They are written only when SunpoFlag is True.
        ReDim XAxis(w1 - 1)
        ReDim YAxis(w2 - 1)
        ReDim WAxis(w3 - 1)

        ' Counts the lines that fall in none of the three groups. With LineSum + 1 lines in total,
        ' 12 lines split 5, 4 and 2 give NAxisNum = 1.
        NAxisNum = LineSum + 1 - w1 - w2 - w3

        ' After sorting, position e in each array is rank e by distance value. The numbering loop
        ' below turns that position into each line's Number.
        DsBSXA = RowCangeLine(DsBSXA)
        DsBSYA = RowCangeLine(DsBSYA)
        DsBSWA = RowCangeLine(DsBSWA)

        u = UBound(EachLine)
        t = 0

        For i = 0 To u
            If EachLine(i).Cood = 0 Then

                ' Ang3 is reused as a scratch variable. The third family angle is no longer needed
                ' at this point.
                Ang3 = EachLine(i).DsdFrmBS
                Flag = 0
                ' A line takes the first rank whose sorted value is within 0.01 of its own and is
                ' not yet taken (ListNum3); Flag then blocks any further match. Equal values
                ' therefore get consecutive ranks in EachLine order. For example, values 30, 10
                ' and 30 sort to 10, 30, 30, and the three lines receive Numbers 1, 0 and 2.
                For e = 0 To UBound(DsBSXA)
                    If Flag = 0 And Math.Abs(Ang3 - DsBSXA(e)) < 0.01 And (ListNum3.Contains(e) = False) Then
                        EachLine(i).Number = e
                        ListNum3.Add(e)
                        Flag = 1
                        ' With SunpoFlag set, the line's own end points are copied into XAxis at
                        ' its rank, so XAxis ends up ordered by rank rather than by EachLine
                        ' order.
                        If SunpoFlag = True Then
                            XAxis(e).StPoint.ptX = EachLine(i).ItWall.StPoint.ptX
                            XAxis(e).StPoint.ptY = EachLine(i).ItWall.StPoint.ptY
                            XAxis(e).EnPoint.ptX = EachLine(i).ItWall.EnPoint.ptX
                            XAxis(e).EnPoint.ptY = EachLine(i).ItWall.EnPoint.ptY
                        End If
                    End If
                Next

            ElseIf EachLine(i).Cood = 1 Then
                ' Same ranking as the Cood 0 branch, against DsBSYA, with ListNum4 recording taken
                ' ranks. YAxis is filled by rank when SunpoFlag is set.
                kaku3 = EachLine(i).DsdFrmBS
                Flag = 0
                For e = 0 To UBound(DsBSYA)
                    If Flag = 0 And Math.Abs(kaku3 - DsBSYA(e)) < 0.01 And (ListNum4.Contains(e) = False) Then
                        EachLine(i).Number = e
                        ListNum4.Add(e)
                        Flag = 1
                        If SunpoFlag = True Then
                            YAxis(e).StPoint.ptX = EachLine(i).ItWall.StPoint.ptX
                            YAxis(e).StPoint.ptY = EachLine(i).ItWall.StPoint.ptY
                            YAxis(e).EnPoint.ptX = EachLine(i).ItWall.EnPoint.ptX
                            YAxis(e).EnPoint.ptY = EachLine(i).ItWall.EnPoint.ptY
                        End If
                    End If
                Next
            ElseIf EachLine(i).Cood = 2 Then
                ' Same ranking against DsBSWA, with ListNum5 recording taken ranks. WAxis is
                ' filled by rank when SunpoFlag is set.
                kaku2 = EachLine(i).DsdFrmBS
                Flag = 0
                For e = 0 To UBound(DsBSWA)
                    If Flag = 0 And Math.Abs(kaku2 - DsBSWA(e)) < 0.01 And (ListNum5.Contains(e) = False) Then
                        EachLine(i).Number = e
                        ListNum5.Add(e)
                        Flag = 1
                        If SunpoFlag = True Then
                            WAxis(e).StPoint.ptX = EachLine(i).ItWall.StPoint.ptX
                            WAxis(e).StPoint.ptY = EachLine(i).ItWall.StPoint.ptY
                            WAxis(e).EnPoint.ptX = EachLine(i).ItWall.EnPoint.ptX
                            WAxis(e).EnPoint.ptY = EachLine(i).ItWall.EnPoint.ptY
                        End If
                    End If
                Next
            Else
                ' Lines outside the three groups are numbered 0, 1, 2 and so on in EachLine order,
                ' with no sorting.
                EachLine(i).Number = t
                t = t + 1
            End If
        Next

    End Sub

    ''' <summary>
    ''' Builds the two faces of each wall segment in stWalls. MyCal.VecParaMoveLeft and
    ''' MyCal.VecParaMoveRight are each called with w / 2 and yield four values. These are read in
    ''' order as start x, start y, end x and end y, so a 200-wide wall passes 100 to each call.
    ''' Segments are visited in the same axis-then-segment order as LineMaxVector, so stWalls(k) and
    ''' EachLine(k) refer to the same segment, which HoulakuInteglate relies on.
    ''' </summary>
    Public Sub WallMake1D()
        Dim u, y, i, k As Integer
        Dim x1, y1, x2, y2, w As Double
        Dim intval(3) As Double
        Dim intval2(3) As Double

        u = UBound(stAxis)
        ' One slot per segment, LineSum + 1 in total. k advances across all axes, not per axis.
        ReDim stWalls(LineSum)


        k = 0

        For i = 0 To u
            ' An axis with no segments stops the program: an error box is shown and
            ' Application.Exit is called before returning from this method.
            If stAxis(i).ItWall Is Nothing Then
                MessageBox.Show("壁厚が0か構成要素がありません。壁の作成を中止します。" _
                                , "エラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Application.Exit()
                Exit Sub
            End If


            y = UBound(stAxis(i).ItWall)
            w = stAxis(i).WallWide


            For j = 0 To y

                x1 = stAxis(i).ItWall(j).StPoint.ptX
                y1 = stAxis(i).ItWall(j).StPoint.ptY
                x2 = stAxis(i).ItWall(j).EnPoint.ptX
                y2 = stAxis(i).ItWall(j).EnPoint.ptY

                Dim y2i As Integer = 0
                ' intval is shared by both faces. Each call overwrites its four slots before they
                ' are copied into the face.
                For Each d In MyCal.VecParaMoveLeft(x1, y1, x2, y2, w / 2)
                    intval(y2i) = d
                    y2i += 1
                Next
                stWalls(k).ItWallL.StPoint.ptX = intval(0)
                stWalls(k).ItWallL.StPoint.ptY = intval(1)
                stWalls(k).ItWallL.EnPoint.ptX = intval(2)
                stWalls(k).ItWallL.EnPoint.ptY = intval(3)

                y2i = 0
                For Each d In MyCal.VecParaMoveRight(x1, y1, x2, y2, w / 2)
                    intval(y2i) = d
                    y2i += 1
                Next
                stWalls(k).ItWallR.StPoint.ptX = intval(0)
                stWalls(k).ItWallR.StPoint.ptY = intval(1)
                stWalls(k).ItWallR.EnPoint.ptX = intval(2)
                stWalls(k).ItWallR.EnPoint.ptY = intval(3)

                k += 1

            Next
        Next

    End Sub
    ''' <summary>
    ''' For each wall y, cuts the wall's left face and then its right face at the points where faces
    ''' of other walls cross it. The pieces chosen by the gap rules below are stored in
    ''' stWallSegs(y). The same scan remembers neighbour faces that cross on one side only, and
    ''' those are used to add short edge lines at free face ends in stAddEdgLines(y). A wall end
    ''' that is free on both faces can also be closed across in stAddTrmLines(y). This method reads
    ''' EachLine and stWalls, so LineMaxVector and WallMake1D must run first.
    ''' </summary>
    Public Sub HoulakuInteglate()
        Dim g, u, ww, uu, j, zz, vv, zz2, vv2, k1, y, t, v, p, f, x, Flag1, Flag2, Flag3, Flag4 As Integer
        Dim ur, aa, q, a, b, c, d, e As Double
        Dim lx1, ly1, lx2, ly2, lx3, ly3, lx4, ly4, ItWall1, ItWall2, ItWall3, Dz2, Dz3 As Double
        Dim rx1, ry1, rx2, ry2 As Double
        Dim m1x1, m1y1, m1x2, m1y2, m2x1, m2y1, m2x2, m2y2 As Double
        Dim m3x1, m3y1, m3x2, m3y2, m4x1, m4y1, m4x2, m4y2 As Double

        Dim WallLL1, WallMax As Double

        Dim st As Single

        Dim intval(3) As Double
        Dim intval2(3) As Double

        u = UBound(EachLine)
        ' All three output arrays get one entry per EachLine segment and are recreated on every
        ' call.
        ReDim stWallSegs(u)
        ReDim stAddEdgLines(u)
        ReDim stAddTrmLines(u)

        ' A For loop's bound is evaluated once when the loop starts, so reassigning u inside the
        ' body (to the crossing count and back) does not change how many walls are visited.
        For y = 0 To u

            u = UBound(EachLine)
            ' Twice the last index leaves room for two crossings from each other wall. With 6
            ' walls, u = 5 gives 11 slots for at most 10 points.
            ReDim LineIntSec(u * 2)
            g = 0
            ' m1 and m2 collect, for this wall's left face, one face of a neighbour whose other
            ' face alone crossed the left face. They are read only later, by the right-face end
            ' checks that run under Flag3 and Flag4.
            m1x1 = 0
            m1y1 = 0
            m1x2 = 0
            m1y2 = 0
            m2x1 = 0
            m2y1 = 0
            m2x2 = 0
            m2y2 = 0
            lx1 = stWalls(y).ItWallL.StPoint.ptX
            ly1 = stWalls(y).ItWallL.StPoint.ptY
            lx2 = stWalls(y).ItWallL.EnPoint.ptX
            ly2 = stWalls(y).ItWallL.EnPoint.ptY
            ' WallMax is this wall's own width. In the width-aware path it is compared with each
            ' neighbour's WallLL1 to decide whether and how that neighbour cuts this face.
            WallMax = EachLine(y).WallWide
            ' k1 steers where a one-sided neighbour face is stored. A left face goes to m1 unless
            ' k1 is already 1, in which case it goes to m2. A right face goes to m2 unless k1 is
            ' already 2, in which case it goes to m1. k1 restarts at 0 for each face pass.
            k1 = 0

            For t = 0 To u
                zz = 0
                vv = 0

                If y <> t Then
                    ur = stWalls(t).ItWallL.StPoint.ptX
                    aa = stWalls(t).ItWallL.StPoint.ptY
                    q = stWalls(t).ItWallL.EnPoint.ptX
                    a = stWalls(t).ItWallL.EnPoint.ptY
                    b = stWalls(t).ItWallR.StPoint.ptX
                    c = stWalls(t).ItWallR.StPoint.ptY
                    d = stWalls(t).ItWallR.EnPoint.ptX
                    e = stWalls(t).ItWallR.EnPoint.ptY
                    WallLL1 = EachLine(t).WallWide
                    ' HoulakuType 0 cuts the face with every other wall's left and right faces
                    ' regardless of width. Any other value takes the width-aware path in the Else
                    ' branch.
                    If HoulakuType = 0 Then
                        'L同士,R同士,L/R交わる
                        If MyCal.JdgLineIntSec2(lx1, ly1, lx2, ly2, ur, aa, q, a) = True Then
                            'LとL
                            v = 0

                            ' The first two values from LineIntSec are taken as the crossing
                            ' point. g counts the points stored so far and is the next free slot.
                            For Each s In MyCal.LineIntSec(lx1, ly1, lx2, ly2, ur, aa, q, a)
                                intval(v) = s
                                v += 1
                            Next

                            LineIntSec(g).ptX = intval(0)
                            LineIntSec(g).ptY = intval(1)
                            g = g + 1
                            zz = 1
                        End If
                        If MyCal.JdgLineIntSec2(lx1, ly1, lx2, ly2, b, c, d, e) = True Then
                            'LとR
                            v = 0

                            For Each s In MyCal.LineIntSec(lx1, ly1, lx2, ly2, b, c, d, e)
                                intval(v) = s
                                v += 1
                            Next

                            LineIntSec(g).ptX = intval(0)
                            LineIntSec(g).ptY = intval(1)
                            g = g + 1
                            vv = 1
                        End If
                        ' zz and vv record which faces of wall t crossed this face. When exactly
                        ' one did, the other face of t is remembered in m1 or m2 as set out for
                        ' k1. When both faces crossed, or neither did, nothing is remembered.
                        If zz = 0 And vv = 1 Then
                            If k1 <> 1 Then
                                m1x1 = ur
                                m1y1 = aa
                                m1x2 = q
                                m1y2 = a
                                k1 = 1
                            Else
                                m2x1 = ur
                                m2y1 = aa
                                m2x2 = q
                                m2y2 = a
                            End If
                        ElseIf zz = 1 And vv = 0 Then
                            If k1 <> 2 Then
                                m2x1 = b
                                m2y1 = c
                                m2x2 = d
                                m2y2 = e
                                k1 = 2
                            Else
                                m1x1 = b
                                m1y1 = c
                                m1x2 = d
                                m1y2 = e
                            End If
                        End If
                    Else

                        ' The width-aware path cuts this face only with walls at least as thick as
                        ' itself. A thinner wall t (WallMax > WallLL1) runs neither branch, adds
                        ' no crossing, and leaves zz and vv at 0.
                        If WallMax < WallLL1 Then

                            ' x becomes 1 when the start of t's right face, (b, c), lies within
                            ' 1.1 times t's width, in both x and y, of an end of either face of
                            ' another wall with exactly t's width. For WallLL1 = 150 that window
                            ' is 165 on each axis. j applies the same test to the end of t's right
                            ' face, (d, e).
                            x = 0
                            For Z = 0 To u
                                If (Math.Abs(b - stWalls(Z).ItWallR.StPoint.ptX) < WallLL1 * 1.1 And Math.Abs(c - stWalls(Z).ItWallR.StPoint.ptY) < WallLL1 * 1.1) Or (Math.Abs(b - stWalls(Z).ItWallR.EnPoint.ptX) < WallLL1 * 1.1 And Math.Abs(c - stWalls(Z).ItWallR.EnPoint.ptY) < WallLL1 * 1.1) Or (Math.Abs(b - stWalls(Z).ItWallL.StPoint.ptX) < WallLL1 * 1.1 And Math.Abs(c - stWalls(Z).ItWallL.StPoint.ptY) < WallLL1 * 1.1) Or (Math.Abs(b - stWalls(Z).ItWallL.EnPoint.ptX) < WallLL1 * 1.1 And Math.Abs(c - stWalls(Z).ItWallL.EnPoint.ptY) < WallLL1 * 1.1) Then
                                    If t <> Z And WallLL1 = EachLine(Z).WallWide Then
                                        x = 1
                                    End If
                                End If
                            Next

                            j = 0
                            For Z = 0 To u
                                If (Math.Abs(d - stWalls(Z).ItWallR.StPoint.ptX) < WallLL1 * 1.1 And Math.Abs(e - stWalls(Z).ItWallR.StPoint.ptY) < WallLL1 * 1.1) Or (Math.Abs(d - stWalls(Z).ItWallR.EnPoint.ptX) < WallLL1 * 1.1 And Math.Abs(e - stWalls(Z).ItWallR.EnPoint.ptY) < WallLL1 * 1.1) Or (Math.Abs(d - stWalls(Z).ItWallL.StPoint.ptX) < WallLL1 * 1.1 And Math.Abs(e - stWalls(Z).ItWallL.StPoint.ptY) < WallLL1 * 1.1) Or (Math.Abs(d - stWalls(Z).ItWallL.EnPoint.ptX) < WallLL1 * 1.1 And Math.Abs(e - stWalls(Z).ItWallL.EnPoint.ptY) < WallLL1 * 1.1) Then
                                    If t <> Z And WallLL1 = EachLine(Z).WallWide Then
                                        j = 1
                                    End If
                                End If
                            Next

                            ' When x is 1, t's left face start is replaced by the first two values
                            ' from LineSegExtend, which is called with (WallMax + WallLL1) / 2,
                            ' for example 125 for widths 100 and 150. Otherwise the start stays at
                            ' (ur, aa). The end point is handled the same way using j.
                            If x = 1 Then
                                v = 0
                                For Each s In MyCal.LineSegExtend(q, a, ur, aa, (WallMax + WallLL1) / 2)
                                    intval2(v) = s
                                    v += 1
                                Next
                            Else

                                intval2(0) = ur
                                intval2(1) = aa

                            End If
                            If j = 1 Then
                                v = 0
                                For Each s In MyCal.LineSegExtend(ur, aa, q, a, (WallMax + WallLL1) / 2)
                                    intval(v) = s
                                    v += 1
                                Next
                            Else
                                intval(0) = q
                                intval(1) = a
                            End If

                            ' The crossing test uses the possibly stretched left face of t. intval
                            ' is reused, so the stretched end point is overwritten by the crossing
                            ' point.
                            If MyCal.JdgLineIntSec2(lx1, ly1, lx2, ly2, intval2(0), intval2(1), intval(0), intval(1)) = True Then
                                'LとL
                                v = 0

                                For Each s In MyCal.LineIntSec(lx1, ly1, lx2, ly2, intval2(0), intval2(1), intval(0), intval(1))
                                    intval(v) = s
                                    v += 1
                                Next

                                LineIntSec(g).ptX = intval(0)
                                LineIntSec(g).ptY = intval(1)
                                g = g + 1
                                zz = 1
                            End If
                        ElseIf WallMax = WallLL1 Then
                            If MyCal.JdgLineIntSec2(lx1, ly1, lx2, ly2, ur, aa, q, a) = True Then
                                'LとL
                                v = 0

                                For Each s In MyCal.LineIntSec(lx1, ly1, lx2, ly2, ur, aa, q, a)
                                    intval(v) = s
                                    v += 1
                                Next

                                LineIntSec(g).ptX = intval(0)
                                LineIntSec(g).ptY = intval(1)
                                g = g + 1
                                zz = 1
                            End If
                        End If

                        ' Same steps for t's right face, except that the neighbour tests here look
                        ' at the ends of t's left face, (ur, aa) and (q, a).
                        If WallMax < WallLL1 Then
                            x = 0
                            For Z = 0 To u
                                If (Math.Abs(ur - stWalls(Z).ItWallR.StPoint.ptX) < WallLL1 * 1.1 And Math.Abs(aa - stWalls(Z).ItWallR.StPoint.ptY) < WallLL1 * 1.1) Or (Math.Abs(ur - stWalls(Z).ItWallR.EnPoint.ptX) < WallLL1 * 1.1 And Math.Abs(aa - stWalls(Z).ItWallR.EnPoint.ptY) < WallLL1 * 1.1) Or (Math.Abs(ur - stWalls(Z).ItWallL.StPoint.ptX) < WallLL1 * 1.1 And Math.Abs(aa - stWalls(Z).ItWallL.StPoint.ptY) < WallLL1 * 1.1) Or (Math.Abs(ur - stWalls(Z).ItWallL.EnPoint.ptX) < WallLL1 * 1.1 And Math.Abs(aa - stWalls(Z).ItWallL.EnPoint.ptY) < WallLL1 * 1.1) Then
                                    If t <> Z And WallLL1 = EachLine(Z).WallWide Then
                                        x = 1
                                    End If
                                End If
                            Next

                            j = 0
                            For Z = 0 To u
                                If (Math.Abs(q - stWalls(Z).ItWallR.StPoint.ptX) < WallLL1 * 1.1 And Math.Abs(a - stWalls(Z).ItWallR.StPoint.ptY) < WallLL1 * 1.1) Or (Math.Abs(q - stWalls(Z).ItWallR.EnPoint.ptX) < WallLL1 * 1.1 And Math.Abs(a - stWalls(Z).ItWallR.EnPoint.ptY) < WallLL1 * 1.1) Or (Math.Abs(q - stWalls(Z).ItWallL.StPoint.ptX) < WallLL1 * 1.1 And Math.Abs(a - stWalls(Z).ItWallL.StPoint.ptY) < WallLL1 * 1.1) Or (Math.Abs(q - stWalls(Z).ItWallL.EnPoint.ptX) < WallLL1 * 1.1 And Math.Abs(a - stWalls(Z).ItWallL.EnPoint.ptY) < WallLL1 * 1.1) Then
                                    If t <> Z And WallLL1 = EachLine(Z).WallWide Then
                                        j = 1
                                    End If
                                End If
                            Next


                            If x = 1 Then
                                v = 0
                                For Each s In MyCal.LineSegExtend(d, e, b, c, (WallMax + WallLL1) / 2)
                                    intval2(v) = s
                                    v += 1
                                Next
                            Else
                                intval2(0) = b
                                intval2(1) = c
                            End If
                            If j = 1 Then
                                v = 0
                                For Each s In MyCal.LineSegExtend(b, c, d, e, (WallMax + WallLL1) / 2)
                                    intval(v) = s
                                    v += 1
                                Next
                            Else
                                intval(0) = d
                                intval(1) = e
                            End If

                            If MyCal.JdgLineIntSec2(lx1, ly1, lx2, ly2, intval2(0), intval2(1), intval(0), intval(1)) = True Then
                                'LとR
                                v = 0

                                For Each s In MyCal.LineIntSec(lx1, ly1, lx2, ly2, intval2(0), intval2(1), intval(0), intval(1))
                                    intval(v) = s
                                    v += 1
                                Next

                                LineIntSec(g).ptX = intval(0)
                                LineIntSec(g).ptY = intval(1)
                                g = g + 1
                                vv = 1
                            End If

                        ElseIf WallMax = WallLL1 Then

                            If MyCal.JdgLineIntSec2(lx1, ly1, lx2, ly2, b, c, d, e) = True Then
                                'LとR
                                v = 0

                                For Each s In MyCal.LineIntSec(lx1, ly1, lx2, ly2, b, c, d, e)
                                    intval(v) = s
                                    v += 1
                                Next

                                LineIntSec(g).ptX = intval(0)
                                LineIntSec(g).ptY = intval(1)
                                g = g + 1
                                vv = 1
                            End If
                        End If
                        ' Same one-sided bookkeeping into m1 and m2 as in the HoulakuType 0
                        ' branch.
                        If zz = 0 And vv = 1 Then
                            If k1 <> 1 Then
                                m1x1 = ur
                                m1y1 = aa
                                m1x2 = q
                                m1y2 = a
                                k1 = 1
                            Else
                                m2x1 = ur
                                m2y1 = aa
                                m2x2 = q
                                m2y2 = a
                            End If
                        ElseIf zz = 1 And vv = 0 Then
                            If k1 <> 2 Then
                                m2x1 = b
                                m2y1 = c
                                m2x2 = d
                                m2y2 = e
                                k1 = 2
                            Else
                                m1x1 = b
                                m1y1 = c
                                m1x2 = d
                                m1y2 = e
                            End If
                        End If
                    End If
                End If
            Next
            ' u becomes the index of the last crossing found, or -1 when there was none. The cases
            ' below choose which pieces to keep based on that count.
            u = g - 1
            ReDim Preserve LineIntSec(u)
            ReDim LineIntSec2(u)
            ' Sorting by distance from (lx1, ly1) puts the crossings in order from the face's
            ' start point, so consecutive entries are consecutive crossings.
            LineIntSec2 = RowCangePnt(LineIntSec, lx1, ly1)

            Flag1 = 0
            Flag2 = 0
            ' With no crossing, the whole face is kept and both ends are marked free: Flag1 for
            ' the start and Flag2 for the end. This enables the edge and end-closing lines at both
            ' ends later.
            If u = -1 Then
                ReDim stWallSegs(y).ItWallLClm.b(0)
                stWallSegs(y).ItWallLClm.b(0).StPoint.ptX = lx1
                stWallSegs(y).ItWallLClm.b(0).StPoint.ptY = ly1
                stWallSegs(y).ItWallLClm.b(0).EnPoint.ptX = lx2
                stWallSegs(y).ItWallLClm.b(0).EnPoint.ptY = ly2
                Flag1 = 1
                Flag2 = 1
            ElseIf u = 0 Then
                ReDim stWallSegs(y).ItWallLClm.b(0)
                Dz2 = Math.Sqrt(Math.Pow(lx1 - LineIntSec2(0).ptX, 2) + Math.Pow(ly1 - LineIntSec2(0).ptY, 2))
                Dz3 = Math.Sqrt(Math.Pow(lx2 - LineIntSec2(0).ptX, 2) + Math.Pow(ly2 - LineIntSec2(0).ptY, 2))
                If Dz2 > Dz3 Then
                    stWallSegs(y).ItWallLClm.b(0).StPoint.ptX = LineIntSec2(0).ptX
                    stWallSegs(y).ItWallLClm.b(0).StPoint.ptY = LineIntSec2(0).ptY
                    stWallSegs(y).ItWallLClm.b(0).EnPoint.ptX = lx1
                    stWallSegs(y).ItWallLClm.b(0).EnPoint.ptY = ly1
                    Flag1 = 1
                Else
                    stWallSegs(y).ItWallLClm.b(0).StPoint.ptX = LineIntSec2(0).ptX
                    stWallSegs(y).ItWallLClm.b(0).StPoint.ptY = LineIntSec2(0).ptY
                    stWallSegs(y).ItWallLClm.b(0).EnPoint.ptX = lx2
                    stWallSegs(y).ItWallLClm.b(0).EnPoint.ptY = ly2
                    Flag2 = 1
                End If
            ElseIf u = 1 Then
                ItWall1 = 0
                ItWall2 = 0
                ItWall3 = 0

                ItWall1 = Math.Sqrt(Math.Pow(lx1 - LineIntSec2(0).ptX, 2) + Math.Pow(ly1 - LineIntSec2(0).ptY, 2))
                ItWall2 = Math.Sqrt(Math.Pow(LineIntSec2(1).ptX - LineIntSec2(0).ptX, 2) + Math.Pow(LineIntSec2(1).ptY - LineIntSec2(0).ptY, 2))
                ItWall3 = Math.Sqrt(Math.Pow(LineIntSec2(1).ptX - lx2, 2) + Math.Pow(LineIntSec2(1).ptY - ly2, 2))
                If ItWall2 < ItWall1 And ItWall2 < ItWall3 Then
                    ReDim stWallSegs(y).ItWallLClm.b(1)
                    stWallSegs(y).ItWallLClm.b(0).StPoint.ptX = lx1
                    stWallSegs(y).ItWallLClm.b(0).StPoint.ptY = ly1
                    stWallSegs(y).ItWallLClm.b(0).EnPoint.ptX = LineIntSec2(0).ptX
                    stWallSegs(y).ItWallLClm.b(0).EnPoint.ptY = LineIntSec2(0).ptY

                    stWallSegs(y).ItWallLClm.b(1).StPoint.ptX = LineIntSec2(1).ptX
                    stWallSegs(y).ItWallLClm.b(1).StPoint.ptY = LineIntSec2(1).ptY
                    stWallSegs(y).ItWallLClm.b(1).EnPoint.ptX = lx2
                    stWallSegs(y).ItWallLClm.b(1).EnPoint.ptY = ly2

                    Flag1 = 1
                    Flag2 = 1
                Else
                    ReDim stWallSegs(y).ItWallLClm.b(0)
                    stWallSegs(y).ItWallLClm.b(0).StPoint.ptX = LineIntSec2(0).ptX
                    stWallSegs(y).ItWallLClm.b(0).StPoint.ptY = LineIntSec2(0).ptY
                    stWallSegs(y).ItWallLClm.b(0).EnPoint.ptX = LineIntSec2(1).ptX
                    stWallSegs(y).ItWallLClm.b(0).EnPoint.ptY = LineIntSec2(1).ptY
                End If
            ElseIf u > 1 Then
                Flag1 = 0
                p = 0
                ItWall1 = 0
                ItWall2 = 0
                ItWall3 = 0


                ' The start is open (p = 1 and Flag1) when the first gap, p0 to p1, is shorter
                ' than the next gap, p1 to p2, and also shorter than the distance from the start
                ' to p1. With crossings at 2, 3 and 7 from the start, the gaps are 1 and 4 and the
                ' start-to-p1 distance is 3, so the start is open.
                ItWall1 = Math.Sqrt(Math.Pow(LineIntSec2(1).ptX - LineIntSec2(2).ptX, 2) + Math.Pow(LineIntSec2(1).ptY - LineIntSec2(2).ptY, 2))
                ItWall2 = Math.Sqrt(Math.Pow(LineIntSec2(0).ptX - LineIntSec2(1).ptX, 2) + Math.Pow(LineIntSec2(0).ptY - LineIntSec2(1).ptY, 2))
                ItWall3 = Math.Sqrt(Math.Pow(lx1 - LineIntSec2(1).ptX, 2) + Math.Pow(ly1 - LineIntSec2(1).ptY, 2))
                If ItWall2 < ItWall1 And ItWall3 > ItWall2 Then
                    p = 1
                    Flag1 = 1
                End If

                Flag2 = 0
                f = 0
                ItWall1 = 0
                ItWall2 = 0
                ItWall3 = 0

                ' The same test, mirrored at the far end using the last three crossings. f = 1 and
                ' Flag2 mark an open end.
                ItWall1 = Math.Sqrt(Math.Pow(LineIntSec2(u - 1).ptX - LineIntSec2(u - 2).ptX, 2) + Math.Pow(LineIntSec2(u - 1).ptY - LineIntSec2(u - 2).ptY, 2))
                ItWall2 = Math.Sqrt(Math.Pow(LineIntSec2(u).ptX - LineIntSec2(u - 1).ptX, 2) + Math.Pow(LineIntSec2(u).ptY - LineIntSec2(u - 1).ptY, 2))
                ItWall3 = Math.Sqrt(Math.Pow(lx2 - LineIntSec2(u - 1).ptX, 2) + Math.Pow(ly2 - LineIntSec2(u - 1).ptY, 2))
                If ItWall2 < ItWall1 And ItWall3 > ItWall2 Then
                    f = 1
                    Flag2 = 1
                End If

                ' ww is Ceiling((u - 1) / 2), the number of point pairs after the first. For
                ' example, u = 2 gives 1, u = 3 gives 1, u = 4 gives 2 and u = 5 gives 2. The
                ' segment array gets ww + 1 entries, the pieces that the branches below fill, and
                ' one more when both ends are open.
                ww = Math.Ceiling(((u + 3) / 2) - 2)

                ReDim stWallSegs(y).ItWallLClm.b(ww + p * f)
                uu = UBound(LineIntSec2)
                If p = 0 And f = 0 Then
                    ' Neither end is open. With an even number of crossings, the pieces run p0-p1,
                    ' p2-p3 and so on. With an odd number, the array is replaced by a single piece
                    ' from the first crossing to the last.
                    If ((uu + 1) Mod 2) = 0 Then
                        For j = 0 To ww
                            stWallSegs(y).ItWallLClm.b(j).StPoint.ptX = LineIntSec2(j * 2).ptX
                            stWallSegs(y).ItWallLClm.b(j).StPoint.ptY = LineIntSec2(j * 2).ptY
                            stWallSegs(y).ItWallLClm.b(j).EnPoint.ptX = LineIntSec2(j * 2 + 1).ptX
                            stWallSegs(y).ItWallLClm.b(j).EnPoint.ptY = LineIntSec2(j * 2 + 1).ptY
                        Next
                    Else
                        ReDim stWallSegs(y).ItWallLClm.b(0)
                        stWallSegs(y).ItWallLClm.b(0).StPoint.ptX = LineIntSec2(0).ptX
                        stWallSegs(y).ItWallLClm.b(0).StPoint.ptY = LineIntSec2(0).ptY
                        stWallSegs(y).ItWallLClm.b(0).EnPoint.ptX = LineIntSec2(uu).ptX
                        stWallSegs(y).ItWallLClm.b(0).EnPoint.ptY = LineIntSec2(uu).ptY
                    End If
                ElseIf p = 1 And f = 0 Then
                    ' Open start only: the first piece runs from the face start to p0, and the
                    ' rest pair p1-p2, p3-p4 and so on. With 3 crossings, ww = 1 and the pieces
                    ' are start-p0 and p1-p2.
                    stWallSegs(y).ItWallLClm.b(0).StPoint.ptX = lx1
                    stWallSegs(y).ItWallLClm.b(0).StPoint.ptY = ly1
                    stWallSegs(y).ItWallLClm.b(0).EnPoint.ptX = LineIntSec2(0).ptX
                    stWallSegs(y).ItWallLClm.b(0).EnPoint.ptY = LineIntSec2(0).ptY
                    For j = 1 To ww
                        stWallSegs(y).ItWallLClm.b(j).StPoint.ptX = LineIntSec2(j * 2 - 1).ptX
                        stWallSegs(y).ItWallLClm.b(j).StPoint.ptY = LineIntSec2(j * 2 - 1).ptY
                        stWallSegs(y).ItWallLClm.b(j).EnPoint.ptX = LineIntSec2(j * 2).ptX
                        stWallSegs(y).ItWallLClm.b(j).EnPoint.ptY = LineIntSec2(j * 2).ptY
                    Next
                ElseIf p = 0 And f = 1 Then
                    ' Open end only: the pairs p0-p1, p2-p3 and so on fill slots 0 to ww - 1, and
                    ' slot ww runs from the last crossing to the face end. With 3 crossings this
                    ' gives p0-p1 and p2-end.
                    stWallSegs(y).ItWallLClm.b(ww).StPoint.ptX = LineIntSec2(u).ptX
                    stWallSegs(y).ItWallLClm.b(ww).StPoint.ptY = LineIntSec2(u).ptY
                    stWallSegs(y).ItWallLClm.b(ww).EnPoint.ptX = lx2
                    stWallSegs(y).ItWallLClm.b(ww).EnPoint.ptY = ly2
                    For j = 0 To (ww - 1)
                        stWallSegs(y).ItWallLClm.b(j).StPoint.ptX = LineIntSec2(j * 2).ptX
                        stWallSegs(y).ItWallLClm.b(j).StPoint.ptY = LineIntSec2(j * 2).ptY
                        stWallSegs(y).ItWallLClm.b(j).EnPoint.ptX = LineIntSec2(j * 2 + 1).ptX
                        stWallSegs(y).ItWallLClm.b(j).EnPoint.ptY = LineIntSec2(j * 2 + 1).ptY
                    Next
                Else
                    ' Both ends open: start-p0 comes first, then the pairs from p1, then the last
                    ' crossing to the end in the extra slot ww + 1. With 4 crossings, ww = 1 and
                    ' the pieces are start-p0, p1-p2 and p3-end.
                    stWallSegs(y).ItWallLClm.b(0).StPoint.ptX = lx1
                    stWallSegs(y).ItWallLClm.b(0).StPoint.ptY = ly1
                    stWallSegs(y).ItWallLClm.b(0).EnPoint.ptX = LineIntSec2(0).ptX
                    stWallSegs(y).ItWallLClm.b(0).EnPoint.ptY = LineIntSec2(0).ptY
                    For j = 1 To ww
                        stWallSegs(y).ItWallLClm.b(j).StPoint.ptX = LineIntSec2(j * 2 - 1).ptX
                        stWallSegs(y).ItWallLClm.b(j).StPoint.ptY = LineIntSec2(j * 2 - 1).ptY
                        stWallSegs(y).ItWallLClm.b(j).EnPoint.ptX = LineIntSec2(j * 2).ptX
                        stWallSegs(y).ItWallLClm.b(j).EnPoint.ptY = LineIntSec2(j * 2).ptY
                    Next
                    stWallSegs(y).ItWallLClm.b(ww + 1).StPoint.ptX = LineIntSec2(u).ptX
                    stWallSegs(y).ItWallLClm.b(ww + 1).StPoint.ptY = LineIntSec2(u).ptY
                    stWallSegs(y).ItWallLClm.b(ww + 1).EnPoint.ptX = lx2
                    stWallSegs(y).ItWallLClm.b(ww + 1).EnPoint.ptY = ly2
                End If

            End If


            ''''''''''''''''''''''''''''''''''''''''''''
            u = UBound(EachLine)
            ' The right face is cut by the same rules, starting from a fresh crossing list. m3 and
            ' m4 take the role that m1 and m2 had, and they are read by the left-face end checks
            ' that run under Flag1 and Flag2.
            ReDim LineIntSec(u * 2)
            ItWall1 = 0
            ItWall2 = 0
            ItWall3 = 0
            m3x1 = 0
            m3y1 = 0
            m3x2 = 0
            m3y2 = 0
            m4x1 = 0
            m4y1 = 0
            m4x2 = 0
            m4y2 = 0
            rx1 = stWalls(y).ItWallR.StPoint.ptX
            ry1 = stWalls(y).ItWallR.StPoint.ptY
            rx2 = stWalls(y).ItWallR.EnPoint.ptX
            ry2 = stWalls(y).ItWallR.EnPoint.ptY
            WallMax = EachLine(y).WallWide

            g = 0
            k1 = 0


            For t = 0 To u
                zz2 = 0
                vv2 = 0
                If y <> t Then
                    ur = stWalls(t).ItWallL.StPoint.ptX
                    aa = stWalls(t).ItWallL.StPoint.ptY
                    q = stWalls(t).ItWallL.EnPoint.ptX
                    a = stWalls(t).ItWallL.EnPoint.ptY
                    b = stWalls(t).ItWallR.StPoint.ptX
                    c = stWalls(t).ItWallR.StPoint.ptY
                    d = stWalls(t).ItWallR.EnPoint.ptX
                    e = stWalls(t).ItWallR.EnPoint.ptY
                    WallLL1 = EachLine(t).WallWide

                    If HoulakuType = 0 Then
                        'L同士,R同士,L/R交わる

                        'Rの計算
                        If MyCal.JdgLineIntSec2(rx1, ry1, rx2, ry2, ur, aa, q, a) = True Then
                            'RとL
                            v = 0
                            ' Crossings with t's left face set zz2 and crossings with its right
                            ' face set vv2. The two tests run in that order, mirroring the
                            ' left-face pass.
                            For Each s In MyCal.LineIntSec(rx1, ry1, rx2, ry2, ur, aa, q, a)
                                intval(v) = s
                                v += 1
                            Next

                            LineIntSec(g).ptX = intval(0)
                            LineIntSec(g).ptY = intval(1)
                            g = g + 1
                            zz2 = 1
                        End If
                        If MyCal.JdgLineIntSec2(rx1, ry1, rx2, ry2, b, c, d, e) = True Then
                            'RとR
                            v = 0
                            For Each s In MyCal.LineIntSec(rx1, ry1, rx2, ry2, b, c, d, e)
                                intval(v) = s
                                v += 1
                            Next

                            LineIntSec(g).ptX = intval(0)
                            LineIntSec(g).ptY = intval(1)
                            g = g + 1
                            vv2 = 1
                        End If

                        If zz2 = 0 And vv2 = 1 Then
                            If k1 <> 1 Then
                                m3x1 = ur
                                m3y1 = aa
                                m3x2 = q
                                m3y2 = a
                                k1 = 1
                            Else
                                m4x1 = ur
                                m4y1 = aa
                                m4x2 = q
                                m4y2 = a
                            End If
                        ElseIf zz2 = 1 And vv2 = 0 Then
                            If k1 <> 2 Then
                                m4x1 = b
                                m4y1 = c
                                m4x2 = d
                                m4y2 = e
                                k1 = 2
                            Else
                                m3x1 = b
                                m3y1 = c
                                m3x2 = d
                                m3y2 = e
                            End If
                        End If


                    Else

                        ' As in the left pass, only walls at least as thick as this one cut the
                        ' right face. Their faces are stretched at any end that comes near a wall
                        ' of the same width.
                        If WallMax < WallLL1 Then

                            x = 0
                            For Z = 0 To u

                                If (Math.Abs(b - stWalls(Z).ItWallR.StPoint.ptX) < WallLL1 * 1.1 And Math.Abs(c - stWalls(Z).ItWallR.StPoint.ptY) < WallLL1 * 1.1) Or (Math.Abs(b - stWalls(Z).ItWallR.EnPoint.ptX) < WallLL1 * 1.1 And Math.Abs(c - stWalls(Z).ItWallR.EnPoint.ptY) < WallLL1 * 1.1) Or (Math.Abs(b - stWalls(Z).ItWallL.StPoint.ptX) < WallLL1 * 1.1 And Math.Abs(c - stWalls(Z).ItWallL.StPoint.ptY) < WallLL1 * 1.1) Or (Math.Abs(b - stWalls(Z).ItWallL.EnPoint.ptX) < WallLL1 * 1.1 And Math.Abs(c - stWalls(Z).ItWallL.EnPoint.ptY) < WallLL1 * 1.1) Then
                                    If t <> Z And WallLL1 = EachLine(Z).WallWide Then
                                        x = 1
                                    End If
                                End If
                            Next


                            j = 0
                            For Z = 0 To u
                                If (Math.Abs(d - stWalls(Z).ItWallR.StPoint.ptX) < WallLL1 * 1.1 And Math.Abs(e - stWalls(Z).ItWallR.StPoint.ptY) < WallLL1 * 1.1) Or (Math.Abs(d - stWalls(Z).ItWallR.EnPoint.ptX) < WallLL1 * 1.1 And Math.Abs(e - stWalls(Z).ItWallR.EnPoint.ptY) < WallLL1 * 1.1) Or (Math.Abs(d - stWalls(Z).ItWallL.StPoint.ptX) < WallLL1 * 1.1 And Math.Abs(e - stWalls(Z).ItWallL.StPoint.ptY) < WallLL1 * 1.1) Or (Math.Abs(d - stWalls(Z).ItWallL.EnPoint.ptX) < WallLL1 * 1.1 And Math.Abs(e - stWalls(Z).ItWallL.EnPoint.ptY) < WallLL1 * 1.1) Then
                                    If t <> Z And WallLL1 = EachLine(Z).WallWide Then
                                        j = 1
                                    End If
                                End If
                            Next
                            If x = 1 Then
                                v = 0
                                For Each s In MyCal.LineSegExtend(q, a, ur, aa, (WallMax + WallLL1) / 2)
                                    intval2(v) = s
                                    v += 1
                                Next
                            Else
                                intval2(0) = ur
                                intval2(1) = aa
                            End If

                            If j = 1 Then
                                v = 0
                                For Each s In MyCal.LineSegExtend(ur, aa, q, a, (WallMax + WallLL1) / 2)
                                    intval(v) = s
                                    v += 1
                                Next
                            Else
                                intval(0) = q
                                intval(1) = a
                            End If

                            If MyCal.JdgLineIntSec2(rx1, ry1, rx2, ry2, intval2(0), intval2(1), intval(0), intval(1)) = True Then
                                'RとL
                                v = 0
                                For Each s In MyCal.LineIntSec(rx1, ry1, rx2, ry2, intval2(0), intval2(1), intval(0), intval(1))
                                    intval(v) = s
                                    v += 1
                                Next

                                LineIntSec(g).ptX = intval(0)
                                LineIntSec(g).ptY = intval(1)
                                g = g + 1
                                zz2 = 1
                            End If

                        ElseIf WallMax = WallLL1 Then

                            If MyCal.JdgLineIntSec2(rx1, ry1, rx2, ry2, ur, aa, q, a) = True Then
                                'RとL
                                v = 0
                                For Each s In MyCal.LineIntSec(rx1, ry1, rx2, ry2, ur, aa, q, a)
                                    intval(v) = s
                                    v += 1
                                Next

                                LineIntSec(g).ptX = intval(0)
                                LineIntSec(g).ptY = intval(1)
                                g = g + 1
                                zz2 = 1
                            End If

                        End If
                        If WallMax < WallLL1 Then
                            x = 0
                            For Z = 0 To u
                                If (Math.Abs(ur - stWalls(Z).ItWallR.StPoint.ptX) < WallLL1 * 1.1 And Math.Abs(aa - stWalls(Z).ItWallR.StPoint.ptY) < WallLL1 * 1.1) Or (Math.Abs(ur - stWalls(Z).ItWallR.EnPoint.ptX) < WallLL1 * 1.1 And Math.Abs(aa - stWalls(Z).ItWallR.EnPoint.ptY) < WallLL1 * 1.1) Or (Math.Abs(ur - stWalls(Z).ItWallL.StPoint.ptX) < WallLL1 * 1.1 And Math.Abs(aa - stWalls(Z).ItWallL.StPoint.ptY) < WallLL1 * 1.1) Or (Math.Abs(ur - stWalls(Z).ItWallL.EnPoint.ptX) < WallLL1 * 1.1 And Math.Abs(aa - stWalls(Z).ItWallL.EnPoint.ptY) < WallLL1 * 1.1) Then
                                    If t <> Z And WallLL1 = EachLine(Z).WallWide Then
                                        x = 1
                                    End If
                                End If
                            Next


                            j = 0
                            For Z = 0 To u
                                If (Math.Abs(q - stWalls(Z).ItWallR.StPoint.ptX) < WallLL1 * 1.1 And Math.Abs(a - stWalls(Z).ItWallR.StPoint.ptY) < WallLL1 * 1.1) Or (Math.Abs(q - stWalls(Z).ItWallR.EnPoint.ptX) < WallLL1 * 1.1 And Math.Abs(a - stWalls(Z).ItWallR.EnPoint.ptY) < WallLL1 * 1.1) Or (Math.Abs(q - stWalls(Z).ItWallL.StPoint.ptX) < WallLL1 * 1.1 And Math.Abs(a - stWalls(Z).ItWallL.StPoint.ptY) < WallLL1 * 1.1) Or (Math.Abs(q - stWalls(Z).ItWallL.EnPoint.ptX) < WallLL1 * 1.1 And Math.Abs(a - stWalls(Z).ItWallL.EnPoint.ptY) < WallLL1 * 1.1) Then
                                    If t <> Z And WallLL1 = EachLine(Z).WallWide Then
                                        j = 1
                                    End If
                                End If
                            Next
                            If x = 1 Then
                                v = 0
                                For Each s In MyCal.LineSegExtend(d, e, b, c, (WallMax + WallLL1) / 2)
                                    intval2(v) = s
                                    v += 1
                                Next
                            Else
                                intval2(0) = b
                                intval2(1) = c
                            End If
                            If j = 1 Then
                                v = 0
                                For Each s In MyCal.LineSegExtend(b, c, d, e, (WallMax + WallLL1) / 2)
                                    intval(v) = s
                                    v += 1
                                Next
                            Else
                                intval(0) = d
                                intval(1) = e
                            End If

                            If MyCal.JdgLineIntSec2(rx1, ry1, rx2, ry2, intval2(0), intval2(1), intval(0), intval(1)) = True Then
                                'RとR
                                v = 0
                                For Each s In MyCal.LineIntSec(rx1, ry1, rx2, ry2, intval2(0), intval2(1), intval(0), intval(1))
                                    intval(v) = s
                                    v += 1
                                Next

                                LineIntSec(g).ptX = intval(0)
                                LineIntSec(g).ptY = intval(1)
                                g = g + 1
                                vv2 = 1
                            End If
                        ElseIf WallMax = WallLL1 Then

                            If MyCal.JdgLineIntSec2(rx1, ry1, rx2, ry2, b, c, d, e) = True Then
                                'RとR
                                v = 0
                                For Each s In MyCal.LineIntSec(rx1, ry1, rx2, ry2, b, c, d, e)
                                    intval(v) = s
                                    v += 1
                                Next

                                LineIntSec(g).ptX = intval(0)
                                LineIntSec(g).ptY = intval(1)
                                g = g + 1
                                vv2 = 1
                            End If
                        End If
                        If zz2 = 0 And vv2 = 1 Then
                            If k1 <> 1 Then
                                m3x1 = ur
                                m3y1 = aa
                                m3x2 = q
                                m3y2 = a
                                k1 = 1
                            Else
                                m4x1 = ur
                                m4y1 = aa
                                m4x2 = q
                                m4y2 = a
                            End If
                        ElseIf zz2 = 1 And vv2 = 0 Then
                            If k1 <> 2 Then
                                m4x1 = b
                                m4y1 = c
                                m4x2 = d
                                m4y2 = e
                                k1 = 2
                            Else
                                m3x1 = b
                                m3y1 = c
                                m3x2 = d
                                m3y2 = e
                            End If
                        End If
                    End If
                End If
            Next

            ' Same piece selection as for the left face, measured from the right face's start
            ' point (rx1, ry1).
            u = g - 1
            ReDim Preserve LineIntSec(u)
            ReDim LineIntSec2(u)
            LineIntSec2 = RowCangePnt(LineIntSec, rx1, ry1)
            Flag3 = 0
            Flag4 = 0

            If u = -1 Then
                ReDim stWallSegs(y).ItWallRClm.b(0)
                stWallSegs(y).ItWallRClm.b(0).StPoint.ptX = rx1
                stWallSegs(y).ItWallRClm.b(0).StPoint.ptY = ry1
                stWallSegs(y).ItWallRClm.b(0).EnPoint.ptX = rx2
                stWallSegs(y).ItWallRClm.b(0).EnPoint.ptY = ry2
                Flag3 = 1
                Flag4 = 1
            ElseIf u = 0 Then
                ReDim stWallSegs(y).ItWallRClm.b(0)
                Dz2 = Math.Sqrt(Math.Pow(rx1 - LineIntSec2(0).ptX, 2) + Math.Pow(ry1 - LineIntSec2(0).ptY, 2))
                Dz3 = Math.Sqrt(Math.Pow(rx2 - LineIntSec2(0).ptX, 2) + Math.Pow(ry2 - LineIntSec2(0).ptY, 2))
                If Dz2 > Dz3 Then
                    stWallSegs(y).ItWallRClm.b(0).StPoint.ptX = LineIntSec2(0).ptX
                    stWallSegs(y).ItWallRClm.b(0).StPoint.ptY = LineIntSec2(0).ptY
                    stWallSegs(y).ItWallRClm.b(0).EnPoint.ptX = rx1
                    stWallSegs(y).ItWallRClm.b(0).EnPoint.ptY = ry1
                    Flag3 = 1
                Else
                    stWallSegs(y).ItWallRClm.b(0).StPoint.ptX = LineIntSec2(0).ptX
                    stWallSegs(y).ItWallRClm.b(0).StPoint.ptY = LineIntSec2(0).ptY
                    stWallSegs(y).ItWallRClm.b(0).EnPoint.ptX = rx2
                    stWallSegs(y).ItWallRClm.b(0).EnPoint.ptY = ry2
                    Flag4 = 1
                End If
            ElseIf u = 1 Then
                ItWall1 = 0
                ItWall2 = 0
                ItWall3 = 0

                ItWall1 = Math.Sqrt(Math.Pow(rx1 - LineIntSec2(0).ptX, 2) + Math.Pow(ry1 - LineIntSec2(0).ptY, 2))
                ItWall2 = Math.Sqrt(Math.Pow(LineIntSec2(1).ptX - LineIntSec2(0).ptX, 2) + Math.Pow(LineIntSec2(1).ptY - LineIntSec2(0).ptY, 2))
                ItWall3 = Math.Sqrt(Math.Pow(LineIntSec2(1).ptX - rx2, 2) + Math.Pow(LineIntSec2(1).ptY - ry2, 2))
                If ItWall2 < ItWall1 And ItWall2 < ItWall3 Then
                    ReDim stWallSegs(y).ItWallRClm.b(1)
                    stWallSegs(y).ItWallRClm.b(0).StPoint.ptX = rx1
                    stWallSegs(y).ItWallRClm.b(0).StPoint.ptY = ry1
                    stWallSegs(y).ItWallRClm.b(0).EnPoint.ptX = LineIntSec2(0).ptX
                    stWallSegs(y).ItWallRClm.b(0).EnPoint.ptY = LineIntSec2(0).ptY

                    stWallSegs(y).ItWallRClm.b(1).StPoint.ptX = LineIntSec2(1).ptX
                    stWallSegs(y).ItWallRClm.b(1).StPoint.ptY = LineIntSec2(1).ptY
                    stWallSegs(y).ItWallRClm.b(1).EnPoint.ptX = rx2
                    stWallSegs(y).ItWallRClm.b(1).EnPoint.ptY = ry2

                    Flag3 = 1
                    Flag4 = 1
                Else
                    ReDim stWallSegs(y).ItWallRClm.b(0)
                    stWallSegs(y).ItWallRClm.b(0).StPoint.ptX = LineIntSec2(0).ptX
                    stWallSegs(y).ItWallRClm.b(0).StPoint.ptY = LineIntSec2(0).ptY
                    stWallSegs(y).ItWallRClm.b(0).EnPoint.ptX = LineIntSec2(1).ptX
                    stWallSegs(y).ItWallRClm.b(0).EnPoint.ptY = LineIntSec2(1).ptY
                End If
            ElseIf u > 1 Then
                ' In this pass f marks an open start (Flag3) and p marks an open end (Flag4), the
                ' reverse of the left pass. The array size ww + f * p is the same either way.
                f = 0
                Flag3 = 0
                ItWall1 = 0
                ItWall2 = 0
                ItWall3 = 0


                ItWall1 = Math.Sqrt(Math.Pow(LineIntSec2(1).ptX - LineIntSec2(2).ptX, 2) + Math.Pow(LineIntSec2(1).ptY - LineIntSec2(2).ptY, 2))
                ItWall2 = Math.Sqrt(Math.Pow(LineIntSec2(0).ptX - LineIntSec2(1).ptX, 2) + Math.Pow(LineIntSec2(0).ptY - LineIntSec2(1).ptY, 2))
                ItWall3 = Math.Sqrt(Math.Pow(rx1 - LineIntSec2(1).ptX, 2) + Math.Pow(ry1 - LineIntSec2(1).ptY, 2))
                If ItWall2 < ItWall1 And ItWall3 > ItWall2 Then
                    f = 1
                    Flag3 = 1
                End If

                p = 0
                Flag4 = 0
                ItWall1 = 0
                ItWall2 = 0
                ItWall3 = 0

                ItWall1 = Math.Sqrt(Math.Pow(LineIntSec2(u - 1).ptX - LineIntSec2(u - 2).ptX, 2) + Math.Pow(LineIntSec2(u - 1).ptY - LineIntSec2(u - 2).ptY, 2))
                ItWall2 = Math.Sqrt(Math.Pow(LineIntSec2(u).ptX - LineIntSec2(u - 1).ptX, 2) + Math.Pow(LineIntSec2(u).ptY - LineIntSec2(u - 1).ptY, 2))
                ItWall3 = Math.Sqrt(Math.Pow(rx2 - LineIntSec2(u - 1).ptX, 2) + Math.Pow(ry2 - LineIntSec2(u - 1).ptY, 2))
                If ItWall2 < ItWall1 And ItWall3 > ItWall2 Then
                    p = 1
                    Flag4 = 1
                End If

                ww = Math.Ceiling(((u + 3) / 2) - 2)

                ReDim stWallSegs(y).ItWallRClm.b(ww + f * p)
                uu = UBound(LineIntSec2)
                If f = 0 And p = 0 Then
                    If ((uu + 1) Mod 2) = 0 Then
                        For j = 0 To ww
                            stWallSegs(y).ItWallRClm.b(j).StPoint.ptX = LineIntSec2(j * 2).ptX
                            stWallSegs(y).ItWallRClm.b(j).StPoint.ptY = LineIntSec2(j * 2).ptY
                            stWallSegs(y).ItWallRClm.b(j).EnPoint.ptX = LineIntSec2(j * 2 + 1).ptX
                            stWallSegs(y).ItWallRClm.b(j).EnPoint.ptY = LineIntSec2(j * 2 + 1).ptY
                        Next
                    Else
                        ReDim stWallSegs(y).ItWallRClm.b(0)
                        stWallSegs(y).ItWallRClm.b(0).StPoint.ptX = LineIntSec2(0).ptX
                        stWallSegs(y).ItWallRClm.b(0).StPoint.ptY = LineIntSec2(0).ptY
                        stWallSegs(y).ItWallRClm.b(0).EnPoint.ptX = LineIntSec2(uu).ptX
                        stWallSegs(y).ItWallRClm.b(0).EnPoint.ptY = LineIntSec2(uu).ptY
                    End If
                ElseIf f = 1 And p = 0 Then
                    stWallSegs(y).ItWallRClm.b(0).StPoint.ptX = rx1
                    stWallSegs(y).ItWallRClm.b(0).StPoint.ptY = ry1
                    stWallSegs(y).ItWallRClm.b(0).EnPoint.ptX = LineIntSec2(0).ptX
                    stWallSegs(y).ItWallRClm.b(0).EnPoint.ptY = LineIntSec2(0).ptY
                    For j = 1 To ww
                        stWallSegs(y).ItWallRClm.b(j).StPoint.ptX = LineIntSec2(j * 2 - 1).ptX
                        stWallSegs(y).ItWallRClm.b(j).StPoint.ptY = LineIntSec2(j * 2 - 1).ptY
                        stWallSegs(y).ItWallRClm.b(j).EnPoint.ptX = LineIntSec2(j * 2).ptX
                        stWallSegs(y).ItWallRClm.b(j).EnPoint.ptY = LineIntSec2(j * 2).ptY
                    Next
                ElseIf f = 0 And p = 1 Then
                    stWallSegs(y).ItWallRClm.b(ww).StPoint.ptX = LineIntSec2(u).ptX
                    stWallSegs(y).ItWallRClm.b(ww).StPoint.ptY = LineIntSec2(u).ptY
                    stWallSegs(y).ItWallRClm.b(ww).EnPoint.ptX = rx2
                    stWallSegs(y).ItWallRClm.b(ww).EnPoint.ptY = ry2
                    For j = 0 To (ww - 1)
                        stWallSegs(y).ItWallRClm.b(j).StPoint.ptX = LineIntSec2(j * 2).ptX
                        stWallSegs(y).ItWallRClm.b(j).StPoint.ptY = LineIntSec2(j * 2).ptY
                        stWallSegs(y).ItWallRClm.b(j).EnPoint.ptX = LineIntSec2(j * 2 + 1).ptX
                        stWallSegs(y).ItWallRClm.b(j).EnPoint.ptY = LineIntSec2(j * 2 + 1).ptY
                    Next
                Else
                    stWallSegs(y).ItWallRClm.b(0).StPoint.ptX = rx1
                    stWallSegs(y).ItWallRClm.b(0).StPoint.ptY = ry1
                    stWallSegs(y).ItWallRClm.b(0).EnPoint.ptX = LineIntSec2(0).ptX
                    stWallSegs(y).ItWallRClm.b(0).EnPoint.ptY = LineIntSec2(0).ptY
                    For j = 1 To ww
                        stWallSegs(y).ItWallRClm.b(j).StPoint.ptX = LineIntSec2(j * 2 - 1).ptX
                        stWallSegs(y).ItWallRClm.b(j).StPoint.ptY = LineIntSec2(j * 2 - 1).ptY
                        stWallSegs(y).ItWallRClm.b(j).EnPoint.ptX = LineIntSec2(j * 2).ptX
                        stWallSegs(y).ItWallRClm.b(j).EnPoint.ptY = LineIntSec2(j * 2).ptY
                    Next
                    stWallSegs(y).ItWallRClm.b(ww + 1).StPoint.ptX = LineIntSec2(u).ptX
                    stWallSegs(y).ItWallRClm.b(ww + 1).StPoint.ptY = LineIntSec2(u).ptY
                    stWallSegs(y).ItWallRClm.b(ww + 1).EnPoint.ptX = rx2
                    stWallSegs(y).ItWallRClm.b(ww + 1).EnPoint.ptY = ry2
                End If

            End If

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            st = WallMax * 3
            ' st, three times the wall's width, is the longest edge line accepted: for a 100-wide
            ' wall, a neighbour face must cross this face's line within 300 of the free end. Each
            ' face gets two slots, 0 for the start and 1 for the far end. A slot whose tests fail
            ' keeps the value ReDim gave it.
            ReDim stAddEdgLines(y).ItWallLClm.b(1)
            ReDim stAddEdgLines(y).ItWallRClm.b(1)

            ' For a free left-face start, the neighbour faces remembered during the right pass
            ' (m4, then m3) are each crossed with the left face's line. The chosen crossing
            ' becomes the end point of an edge line drawn from the face start.
            If Flag1 = 1 Then
                '左上のチェック
                lx3 = m4x1
                ly3 = m4y1
                lx4 = m4x2
                ly4 = m4y2

                ItWall1 = 0
                v = 0
                For Each s In MyCal.LineIntSec(lx1, ly1, lx2, ly2, lx3, ly3, lx4, ly4)
                    intval(v) = s
                    v += 1
                Next

                ItWall1 = Math.Sqrt(Math.Pow(lx1 - intval(0), 2) + Math.Pow(ly1 - intval(1), 2))
                ItWall2 = 0
                lx3 = m3x1
                ly3 = m3y1
                lx4 = m3x2
                ly4 = m3y2


                v = 0
                For Each s In MyCal.LineIntSec(lx1, ly1, lx2, ly2, lx3, ly3, lx4, ly4)
                    intval2(v) = s
                    v += 1
                Next
                ItWall2 = Math.Sqrt(Math.Pow(lx1 - intval2(0), 2) + Math.Pow(ly1 - intval2(1), 2))

                ' ItWall1 is taken when it is smaller than ItWall2, or when ItWall2 is 0, provided
                ' ItWall1 is non-zero and under st. Otherwise ItWall2 is taken if it is non-zero
                ' and under st. With st = 300, distances 120 and 80 choose the second crossing, at
                ' 80.
                If (ItWall1 < ItWall2 Or ItWall2 = 0) And ItWall1 < st And ItWall1 <> 0 Then

                    stAddEdgLines(y).ItWallLClm.b(0).EnPoint.ptX = intval(0)
                    stAddEdgLines(y).ItWallLClm.b(0).EnPoint.ptY = intval(1)
                    stAddEdgLines(y).ItWallLClm.b(0).StPoint.ptX = lx1
                    stAddEdgLines(y).ItWallLClm.b(0).StPoint.ptY = ly1
                ElseIf ItWall2 < st And ItWall2 <> 0 Then
                    stAddEdgLines(y).ItWallLClm.b(0).EnPoint.ptX = intval2(0)
                    stAddEdgLines(y).ItWallLClm.b(0).EnPoint.ptY = intval2(1)
                    stAddEdgLines(y).ItWallLClm.b(0).StPoint.ptX = lx1
                    stAddEdgLines(y).ItWallLClm.b(0).StPoint.ptY = ly1


                End If
            End If
            ' Far end of the left face: the same choice, measured from (lx2, ly2). The edge line
            ' runs from the crossing to the face end and is stored in slot 1.
            If Flag2 = 1 Then
                '左下のチェック
                lx3 = m4x1
                ly3 = m4y1
                lx4 = m4x2
                ly4 = m4y2

                ItWall1 = 0
                v = 0
                For Each s In MyCal.LineIntSec(lx1, ly1, lx2, ly2, lx3, ly3, lx4, ly4)
                    intval(v) = s
                    v += 1
                Next

                ItWall1 = Math.Sqrt(Math.Pow(lx2 - intval(0), 2) + Math.Pow(ly2 - intval(1), 2))
                ItWall2 = 0
                lx3 = m3x1
                ly3 = m3y1
                lx4 = m3x2
                ly4 = m3y2


                v = 0
                For Each s In MyCal.LineIntSec(lx1, ly1, lx2, ly2, lx3, ly3, lx4, ly4)
                    intval2(v) = s
                    v += 1
                Next
                ItWall2 = Math.Sqrt(Math.Pow(lx2 - intval2(0), 2) + Math.Pow(ly2 - intval2(1), 2))

                If (ItWall1 < ItWall2 Or ItWall2 = 0) And ItWall1 < st And ItWall1 <> 0 Then
                    stAddEdgLines(y).ItWallLClm.b(1).StPoint.ptX = intval(0)
                    stAddEdgLines(y).ItWallLClm.b(1).StPoint.ptY = intval(1)
                    stAddEdgLines(y).ItWallLClm.b(1).EnPoint.ptX = lx2
                    stAddEdgLines(y).ItWallLClm.b(1).EnPoint.ptY = ly2
                ElseIf ItWall2 < st And ItWall2 <> 0 Then
                    stAddEdgLines(y).ItWallLClm.b(1).StPoint.ptX = intval2(0)
                    stAddEdgLines(y).ItWallLClm.b(1).StPoint.ptY = intval2(1)
                    stAddEdgLines(y).ItWallLClm.b(1).EnPoint.ptX = lx2
                    stAddEdgLines(y).ItWallLClm.b(1).EnPoint.ptY = ly2

                End If
            End If
            ' Right-face start: the neighbour faces remembered during the left-face pass (m1, then
            ' m2) are tried against the right face's line, using the same nearest-within-st rule.
            If Flag3 = 1 Then
                '右上のチェック
                lx3 = m1x1
                ly3 = m1y1
                lx4 = m1x2
                ly4 = m1y2

                ItWall1 = 0
                v = 0
                For Each s In MyCal.LineIntSec(rx1, ry1, rx2, ry2, lx3, ly3, lx4, ly4)
                    intval(v) = s
                    v += 1
                Next

                ItWall1 = Math.Sqrt(Math.Pow(rx1 - intval(0), 2) + Math.Pow(ry1 - intval(1), 2))
                ItWall2 = 0
                lx3 = m2x1
                ly3 = m2y1
                lx4 = m2x2
                ly4 = m2y2

                v = 0
                For Each s In MyCal.LineIntSec(rx1, ry1, rx2, ry2, lx3, ly3, lx4, ly4)
                    intval2(v) = s
                    v += 1
                Next
                ItWall2 = Math.Sqrt(Math.Pow(rx1 - intval2(0), 2) + Math.Pow(ry1 - intval2(1), 2))

                If (ItWall1 < ItWall2 Or ItWall2 = 0) And ItWall1 < st And ItWall1 <> 0 Then

                    stAddEdgLines(y).ItWallRClm.b(0).EnPoint.ptX = intval(0)
                    stAddEdgLines(y).ItWallRClm.b(0).EnPoint.ptY = intval(1)
                    stAddEdgLines(y).ItWallRClm.b(0).StPoint.ptX = rx1
                    stAddEdgLines(y).ItWallRClm.b(0).StPoint.ptY = ry1
                ElseIf ItWall2 < st And ItWall2 <> 0 Then
                    stAddEdgLines(y).ItWallRClm.b(0).EnPoint.ptX = intval2(0)
                    stAddEdgLines(y).ItWallRClm.b(0).EnPoint.ptY = intval2(1)
                    stAddEdgLines(y).ItWallRClm.b(0).StPoint.ptX = rx1
                    stAddEdgLines(y).ItWallRClm.b(0).StPoint.ptY = ry1
                End If
            End If
            ' Right-face far end: m2 is tried first and m1 second, the reverse of the order used
            ' at the right-face start.
            If Flag4 = 1 Then
                '右下のチェック
                lx3 = m2x1
                ly3 = m2y1
                lx4 = m2x2
                ly4 = m2y2

                ItWall1 = 0
                v = 0
                For Each s In MyCal.LineIntSec(rx1, ry1, rx2, ry2, lx3, ly3, lx4, ly4)
                    intval(v) = s
                    v += 1
                Next

                ItWall1 = Math.Sqrt(Math.Pow(rx2 - intval(0), 2) + Math.Pow(ry2 - intval(1), 2))
                ItWall2 = 0
                lx3 = m1x1
                ly3 = m1y1
                lx4 = m1x2
                ly4 = m1y2

                v = 0
                For Each s In MyCal.LineIntSec(rx1, ry1, rx2, ry2, lx3, ly3, lx4, ly4)
                    intval2(v) = s
                    v += 1
                Next
                ItWall2 = Math.Sqrt(Math.Pow(rx2 - intval2(0), 2) + Math.Pow(ry2 - intval2(1), 2))

                If (ItWall1 < ItWall2 Or ItWall2 = 0) And ItWall1 < st And ItWall1 <> 0 Then

                    stAddEdgLines(y).ItWallRClm.b(1).StPoint.ptX = intval(0)
                    stAddEdgLines(y).ItWallRClm.b(1).StPoint.ptY = intval(1)
                    stAddEdgLines(y).ItWallRClm.b(1).EnPoint.ptX = rx2
                    stAddEdgLines(y).ItWallRClm.b(1).EnPoint.ptY = ry2
                ElseIf ItWall2 < st And ItWall2 <> 0 Then
                    stAddEdgLines(y).ItWallRClm.b(1).StPoint.ptX = intval2(0)
                    stAddEdgLines(y).ItWallRClm.b(1).StPoint.ptY = intval2(1)
                    stAddEdgLines(y).ItWallRClm.b(1).EnPoint.ptX = rx2
                    stAddEdgLines(y).ItWallRClm.b(1).EnPoint.ptY = ry2

                End If
            End If
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ReDim stAddTrmLines(y).ItWallClm.b(1)
            ' When both faces are free at the start, a closing line is drawn from the right start
            ' to the left start, but only if the distance between them is within 1 of the wall
            ' width. For WallMax = 100, a gap of 100.4 qualifies and 102 does not. Slot 0 holds
            ' the start end and slot 1 the far end, and any unwritten slot keeps its ReDim value.
            If Flag1 = 1 And Flag3 = 1 Then
                If Math.Abs(Math.Sqrt(Math.Pow(lx1 - rx1, 2) + Math.Pow(ly1 - ry1, 2)) - WallMax) < 1 Then
                    stAddTrmLines(y).ItWallClm.b(0).EnPoint.ptX = lx1
                    stAddTrmLines(y).ItWallClm.b(0).EnPoint.ptY = ly1
                    stAddTrmLines(y).ItWallClm.b(0).StPoint.ptX = rx1
                    stAddTrmLines(y).ItWallClm.b(0).StPoint.ptY = ry1
                End If
            End If
            ' Same test at the far ends, using (lx2, ly2) and (rx2, ry2).
            If Flag2 = 1 And Flag4 = 1 Then
                If Math.Abs(Math.Sqrt(Math.Pow(lx2 - rx2, 2) + Math.Pow(ly2 - ry2, 2)) - WallMax) < 1 Then
                    stAddTrmLines(y).ItWallClm.b(1).EnPoint.ptX = lx2
                    stAddTrmLines(y).ItWallClm.b(1).EnPoint.ptY = ly2
                    stAddTrmLines(y).ItWallClm.b(1).StPoint.ptX = rx2
                    stAddTrmLines(y).ItWallClm.b(1).StPoint.ptY = ry2
                End If
            End If

        Next
    End Sub
End Class
