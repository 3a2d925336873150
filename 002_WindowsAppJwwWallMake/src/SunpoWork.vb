''' <summary>
''' Builds dimension-line geometry for three groups of segments, XAxis, YAxis and WAxis, and stores
''' it in stSunpoX, stSunpoY and stSunpoW. For each group with at least two segments, SunpoMake
''' finds the endpoint nearest a fixed far-off reference point and derives a main line from the
''' first segment's side to the last segment's side. It then lays ticks along that main line at the
''' distances of later segments, and adds an offset line and two connectors. The three groups run
''' the same steps in sequence and share local working variables but write separate results. All
''' drawn lengths are derived from iScale.
''' </summary>
Public Class SunpoWork
    ''' <summary>
    ''' Holds no state; all work is done in SunpoMake.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Handles X, then Y, then W. A group that is Nothing or has only one segment (UBound 0) is
    ''' skipped, and its stSunpo structure keeps whatever it held before. If a group's
    ''' nearest-endpoint search finds no candidate, it reuses the w1Wk, w2Wk, wDst0x and wDst0y left
    ''' by an earlier group.
    ''' </summary>
    Public Sub SunpoMake()
        'XAxis→YAxis→WAxis
        Dim wrt1ModX As Double, wrt1ModY As Double
        Dim w1X0 As Double, w1Y0 As Double
        Dim w2X0 As Double, w2Y0 As Double
        Dim w1Wk As Double, w2Wk As Double
        ' The current group's last segment, which fixes both the search reference and the main
        ' line's end.
        Dim lastX1 As Double, lastY1 As Double, lastX2 As Double, lastY2 As Double

        '雑壁からの距離
        Dim wDst0x As Double, wDst0y As Double
        ' pt1Wk, pt2Wk hold the main line's start; wDst0x, wDst0y hold the far end of the segment
        ' that owns the nearest endpoint.
        Dim pt1Wk As Double, pt2Wk As Double

        ' These lengths shrink as iScale grows. ShortenCR feeds AdjustLineSegEdg2C, uCR is the
        ' tick length and also sets Main2's offset, and edgeCR is only stored in EdgeCR. With
        ' iScale = 100 they are 0.3, 0.1 and 0.005.
        Dim ShortenCR As Single = 30 / iScale
        Dim uCR As Single = 10 / iScale
        Dim edgeCR As Single = 0.5 / iScale

        Dim unitX As Double, unitY As Double
        ' Fixed reference point at (-1000000, -1000000); each group measures its endpoints against
        ' the segment from here to (xCR, yCR).
        Dim kijunX As Single = -1000000.0#
        Dim kijunY As Single = -1000000.0#

        Dim xCR As Single, yCR As Single
        'X軸
        If XAxis Is Nothing = False Then
            ' X block. imax is the last segment index, and the block runs only when there are at
            ' least two segments.
            Dim i, j, imax, jmax As Integer
            Dim dst As Double
            Dim dstwork As Double

            imax = UBound(XAxis)
            If imax > 0 Then
                '寸法の設定
                stSunpoX.EdgeCR = edgeCR
                ' hiDst(i) is the distance from the main line's start to segment i; hiDst(0) is
                ' fixed at 0.
                Dim hiDst(imax) As Double

                ' Sized for one entry per segment here, then resized after the tick loop to the
                ' ticks actually kept plus two.
                ReDim stSunpoX.Dstns(imax)
                ReDim stSunpoX.EachPnt(imax)

                'X軸のﾀﾞｲｱｼｽでの寸法
                lastX1 = XAxis(imax).StPoint.ptX
                ' The last segment gives the reference segment for the search and the end of the
                ' main line.
                lastY1 = XAxis(imax).StPoint.ptY
                lastX2 = XAxis(imax).EnPoint.ptX
                lastY2 = XAxis(imax).EnPoint.ptY

                'X軸での基準点 (Wallごと)
                xCR = MyCal.NormalPntToSegLineC(kijunX, kijunY, _
                                                     lastX1, lastY1, lastX2, lastY2).ptX
                ' (xCR, yCR) is NormalPntToSegLineC's point for the reference point against the
                ' last segment, and it closes the search segment.
                yCR = MyCal.NormalPntToSegLineC(kijunX, kijunY, _
                                    lastX1, lastY1, lastX2, lastY2).ptY

                ' Start value for the minimum search. Only a distance below 1e8 is taken, so if
                ' none qualifies, w1Wk, w2Wk, wDst0x, wDst0y and jmax keep their earlier values.
                dstwork = 100000000.0#

                ' Tests each segment's start, then its end. The strict < keeps the first candidate
                ' on ties. The winner goes to (w1Wk, w2Wk), the other end of its segment to
                ' (wDst0x, wDst0y), and its segment index to jmax.
                For i = 0 To imax
                    w1X0 = XAxis(i).StPoint.ptX
                    w1Y0 = XAxis(i).StPoint.ptY
                    dst = MyCal.LineSegDst(w1X0, w1Y0, kijunX, kijunY, xCR, yCR)
                    If dst < dstwork Then
                        dstwork = dst

                        w1Wk = XAxis(i).StPoint.ptX
                        w2Wk = XAxis(i).StPoint.ptY
                        wDst0x = XAxis(i).EnPoint.ptX
                        wDst0y = XAxis(i).EnPoint.ptY

                        jmax = i
                    End If

                    w2X0 = XAxis(i).EnPoint.ptX
                    w2Y0 = XAxis(i).EnPoint.ptY
                    dst = MyCal.LineSegDst(w2X0, w2Y0, kijunX, kijunY, xCR, yCR)
                    If dst < dstwork Then
                        dstwork = dst

                        w1Wk = XAxis(i).EnPoint.ptX
                        w2Wk = XAxis(i).EnPoint.ptY
                        wDst0x = XAxis(i).StPoint.ptX
                        wDst0y = XAxis(i).StPoint.ptY

                        jmax = i
                    End If
                Next i

                ' Segment 0 is loaded because the main line's start is carried onto it unless the
                ' nearest endpoint already belongs to segment 0.
                w1X0 = XAxis(0).StPoint.ptX
                w1Y0 = XAxis(0).StPoint.ptY
                w2X0 = XAxis(0).EnPoint.ptX
                w2Y0 = XAxis(0).EnPoint.ptY

                ' AdjustLineSegEdg2C is given the nearest segment from far end to nearest end,
                ' with ShortenCR. It is called once per coordinate.
                wrt1ModX = MyCal.AdjustLineSegEdg2C(wDst0x, wDst0y, w1Wk, w2Wk, ShortenCR).ptX
                wrt1ModY = MyCal.AdjustLineSegEdg2C(wDst0x, wDst0y, w1Wk, w2Wk, ShortenCR).ptY

                ' When the nearest endpoint is on segment 0, the adjusted point is used as the
                ' start as is. Otherwise NormalPntToSegLineC maps it onto segment 0.
                If jmax = 0 Then
                    pt1Wk = wrt1ModX
                    pt2Wk = wrt1ModY
                Else
                    pt1Wk = MyCal.NormalPntToSegLineC(wrt1ModX, wrt1ModY, _
                                                        w1X0, w1Y0, w2X0, w2Y0).ptX
                    pt2Wk = MyCal.NormalPntToSegLineC(wrt1ModX, wrt1ModY, _
                                                        w1X0, w1Y0, w2X0, w2Y0).ptY
                End If

                ' From here on, wrt1Mod means the main line's end: NormalPntToSegLineC's point for
                ' the start against the last segment.
                wrt1ModX = MyCal.NormalPntToSegLineC(pt1Wk, pt2Wk, _
                                                    lastX1, lastY1, lastX2, lastY2).ptX
                wrt1ModY = MyCal.NormalPntToSegLineC(pt1Wk, pt2Wk, _
                                                    lastX1, lastY1, lastX2, lastY2).ptY

                ' Main joins segment 0's side to the last segment's side; its length later becomes
                ' the overall dimension in Dstns(j + 1).
                stSunpoX.Main.StPoint.ptX = pt1Wk
                stSunpoX.Main.StPoint.ptY = pt2Wk
                stSunpoX.Main.EnPoint.ptX = wrt1ModX
                stSunpoX.Main.EnPoint.ptY = wrt1ModY

                ' This must stay ahead of the tick loop, which reuses w1Wk,w2Wk for polyline
                ' vertices. The unit vector points from the nearest endpoint toward the far end of
                ' its segment and sets the tick direction.
                unitX = MyCal.AxisToUnitC(w1Wk, w2Wk, wDst0x, wDst0y).amtX
                unitY = MyCal.AxisToUnitC(w1Wk, w2Wk, wDst0x, wDst0y).amtY

                ' Tick 0 sits at the main line's start with zero distance.
                i = 0
                hiDst(0) = 0.0#
                stSunpoX.Dstns(0) = 0.0#

                stSunpoX.EachPnt(0).StPoint.ptX = pt1Wk
                stSunpoX.EachPnt(0).StPoint.ptY = pt2Wk
                stSunpoX.EachPnt(0).EnPoint.ptX = stSunpoX.EachPnt(0).StPoint.ptX + unitX * uCR
                stSunpoX.EachPnt(0).EnPoint.ptY = stSunpoX.EachPnt(0).StPoint.ptY + unitY * uCR

                ' j is the next free tick slot. jmax is reused from here on as the index of the
                ' last segment that got a tick, starting with segment 0.
                j = 1
                jmax = 0

                For i = 1 To imax '次の雑壁始点~終点までを計算
                    w1X0 = XAxis(i).StPoint.ptX
                    w1Y0 = XAxis(i).StPoint.ptY
                    w2X0 = XAxis(i).EnPoint.ptX
                    w2Y0 = XAxis(i).EnPoint.ptY
                    ' Distance from the main line's start to this segment.
                    hiDst(i) = MyCal.LineSegDst(pt1Wk, pt2Wk, w1X0, w1Y0, w2X0, w2Y0)

                    ' kaisu becomes 1 when any vertex of stWholeSum.PolyLine lies within 1.0 of
                    ' this segment. w1Wk and w2Wk serve only as scratch here.
                    Dim kaisu As Integer = 0
                    For i2 As Integer = 0 To UBound(stWholeSum.PolyLine)
                        w1Wk = stWholeSum.PolyLine(i2).ptX
                        w2Wk = stWholeSum.PolyLine(i2).ptY
                        If Math.Abs(MyCal.LineSegDst(w1Wk, w2Wk, w1X0, w1Y0, w2X0, w2Y0)) < 1.0 Then
                            kaisu = 1
                        End If
                    Next i2

                    '寸法として採用するかの判断
                    '異なる寸法値(1[mm])以上なら採用
                    If Not (Math.Abs(hiDst(i) - hiDst(jmax)) < 0.1) AndAlso _
                        (kaisu = 1 Or i = imax) Then

                        ' A segment is kept when its distance differs from the last kept one by at
                        ' least 0.1 and it touches the polyline or is the last segment. Example:
                        ' hiDst = 0, 100, 100.05, 250 with segment 1 touching gives Dstns(1) =
                        ' 100, skips segment 2 (difference 0.05) and gives Dstns(2) = 150, so j
                        ' ends at 3. The stored value is the signed step from the previous tick.
                        stSunpoX.Dstns(j) = hiDst(i) - hiDst(jmax)

                        ' Each tick start is the previous one moved by that step along the unit
                        ' vector from Main's start to its end, so positions accumulate along Main.
                        stSunpoX.EachPnt(j).StPoint.ptX = stSunpoX.EachPnt(j - 1).StPoint.ptX + MyCal.AxisToUnitC(pt1Wk, pt2Wk, wrt1ModX, wrt1ModY).amtX * stSunpoX.Dstns(j)
                        stSunpoX.EachPnt(j).StPoint.ptY = stSunpoX.EachPnt(j - 1).StPoint.ptY + MyCal.AxisToUnitC(pt1Wk, pt2Wk, wrt1ModX, wrt1ModY).amtY * stSunpoX.Dstns(j)
                        ' The tick runs uCR long from its point, in the direction unitX,unitY.
                        stSunpoX.EachPnt(j).EnPoint.ptX = stSunpoX.EachPnt(j).StPoint.ptX + unitX * uCR
                        stSunpoX.EachPnt(j).EnPoint.ptY = stSunpoX.EachPnt(j).StPoint.ptY + unitY * uCR

                        j = j + 1
                        jmax = i
                    End If
                Next i

                ' After the loop, slots 0..j-1 hold ticks. Dstns(j) stays 0 because the fresh
                ' ReDim zeroed it and the loop writes only below j, while Dstns(j + 1) receives
                ' Main's length.
                ReDim Preserve stSunpoX.Dstns(j + 1)
                ReDim Preserve stSunpoX.EachPnt(j + 1)

                ' Main2 runs from tick 0 to the last kept tick, shifted against the tick direction
                ' by 0.8 × uCR (0.08 when uCR = 0.1). When no later tick was kept (j = 1), both
                ' ends coincide.
                stSunpoX.Main2.StPoint.ptX = stSunpoX.EachPnt(0).StPoint.ptX + unitX * uCR * -1.0# * 0.8
                stSunpoX.Main2.StPoint.ptY = stSunpoX.EachPnt(0).StPoint.ptY + unitY * uCR * -1.0# * 0.8
                stSunpoX.Main2.EnPoint.ptX = stSunpoX.EachPnt(j - 1).StPoint.ptX + unitX * uCR * -1.0# * 0.8
                stSunpoX.Main2.EnPoint.ptY = stSunpoX.EachPnt(j - 1).StPoint.ptY + unitY * uCR * -1.0# * 0.8

                ' Main's Euclidean length; a start at (0, 0) and an end at (300, 400) give 500.
                stSunpoX.Dstns(j + 1) = Math.Sqrt((pt1Wk - wrt1ModX) ^ 2 + (pt2Wk - wrt1ModY) ^ 2)
                ' EachPnt(j) joins Main2's start to Main's start.
                stSunpoX.EachPnt(j).StPoint.ptX = stSunpoX.Main2.StPoint.ptX
                stSunpoX.EachPnt(j).StPoint.ptY = stSunpoX.Main2.StPoint.ptY
                stSunpoX.EachPnt(j).EnPoint.ptX = stSunpoX.Main.StPoint.ptX
                stSunpoX.EachPnt(j).EnPoint.ptY = stSunpoX.Main.StPoint.ptY

                ' EachPnt(j + 1) joins Main2's end to Main's end, which lies against the last
                ' segment rather than at the last tick.
                stSunpoX.EachPnt(j + 1).StPoint.ptX = stSunpoX.Main2.EnPoint.ptX
                stSunpoX.EachPnt(j + 1).StPoint.ptY = stSunpoX.Main2.EnPoint.ptY
                stSunpoX.EachPnt(j + 1).EnPoint.ptX = stSunpoX.Main.EnPoint.ptX
                stSunpoX.EachPnt(j + 1).EnPoint.ptY = stSunpoX.Main.EnPoint.ptY

            End If
        End If
        'Y軸
        If YAxis Is Nothing = False Then
            ' Y block: the same steps as X, applied to YAxis and written to stSunpoY.
            Dim i, j, imax, jmax As Integer
            Dim dst As Double
            Dim dstwork As Double

            imax = UBound(YAxis)
            If imax > 0 Then
                '寸法の設定
                stSunpoY.EdgeCR = edgeCR
                Dim hiDst(imax) As Double

                ReDim stSunpoY.Dstns(imax)
                ReDim stSunpoY.EachPnt(imax)

                'Y軸のﾀﾞｲｱｼｽでの寸法
                lastX1 = YAxis(imax).StPoint.ptX
                ' The last Y segment sets the search reference and the main line's end.
                lastY1 = YAxis(imax).StPoint.ptY
                lastX2 = YAxis(imax).EnPoint.ptX
                lastY2 = YAxis(imax).EnPoint.ptY

                'Y軸での基準点 (Wallごと)
                xCR = MyCal.NormalPntToSegLineC(kijunX, kijunY, _
                                                     lastX1, lastY1, lastX2, lastY2).ptX
                ' Y search reference point, taken from the same fixed reference point as X.
                yCR = MyCal.NormalPntToSegLineC(kijunX, kijunY, _
                                    lastX1, lastY1, lastX2, lastY2).ptY

                dstwork = 100000000.0#

                ' Same nearest-endpoint search as for X. jmax again ends up as the nearest
                ' segment's index and is reset before the tick loop.
                For i = 0 To imax
                    w1X0 = YAxis(i).StPoint.ptX
                    w1Y0 = YAxis(i).StPoint.ptY
                    dst = MyCal.LineSegDst(w1X0, w1Y0, kijunX, kijunY, xCR, yCR)
                    If dst < dstwork Then
                        dstwork = dst

                        w1Wk = YAxis(i).StPoint.ptX
                        w2Wk = YAxis(i).StPoint.ptY
                        wDst0x = YAxis(i).EnPoint.ptX
                        wDst0y = YAxis(i).EnPoint.ptY

                        jmax = i
                    End If

                    w2X0 = YAxis(i).EnPoint.ptX
                    w2Y0 = YAxis(i).EnPoint.ptY
                    dst = MyCal.LineSegDst(w2X0, w2Y0, kijunX, kijunY, xCR, yCR)
                    If dst < dstwork Then
                        dstwork = dst

                        w1Wk = YAxis(i).EnPoint.ptX
                        w2Wk = YAxis(i).EnPoint.ptY
                        wDst0x = YAxis(i).StPoint.ptX
                        wDst0y = YAxis(i).StPoint.ptY

                        jmax = i
                    End If
                Next i

                ' The start is carried onto Y segment 0 unless the nearest endpoint is already on
                ' it.
                w1X0 = YAxis(0).StPoint.ptX
                w1Y0 = YAxis(0).StPoint.ptY
                w2X0 = YAxis(0).EnPoint.ptX
                w2Y0 = YAxis(0).EnPoint.ptY

                ' Adjusted point near the nearest Y endpoint, shortened by ShortenCR.
                wrt1ModX = MyCal.AdjustLineSegEdg2C(wDst0x, wDst0y, w1Wk, w2Wk, ShortenCR).ptX
                wrt1ModY = MyCal.AdjustLineSegEdg2C(wDst0x, wDst0y, w1Wk, w2Wk, ShortenCR).ptY

                If jmax = 0 Then
                    pt1Wk = wrt1ModX
                    pt2Wk = wrt1ModY
                Else
                    pt1Wk = MyCal.NormalPntToSegLineC(wrt1ModX, wrt1ModY, _
                                                        w1X0, w1Y0, w2X0, w2Y0).ptX
                    pt2Wk = MyCal.NormalPntToSegLineC(wrt1ModX, wrt1ModY, _
                                                        w1X0, w1Y0, w2X0, w2Y0).ptY
                End If

                ' wrt1Mod now becomes the Y main line's end against the last segment.
                wrt1ModX = MyCal.NormalPntToSegLineC(pt1Wk, pt2Wk, _
                                                    lastX1, lastY1, lastX2, lastY2).ptX
                wrt1ModY = MyCal.NormalPntToSegLineC(pt1Wk, pt2Wk, _
                                                    lastX1, lastY1, lastX2, lastY2).ptY

                stSunpoY.Main.StPoint.ptX = pt1Wk
                stSunpoY.Main.StPoint.ptY = pt2Wk
                stSunpoY.Main.EnPoint.ptX = wrt1ModX
                stSunpoY.Main.EnPoint.ptY = wrt1ModY

                ' As for X, this must come before the loop that overwrites w1Wk,w2Wk.
                unitX = MyCal.AxisToUnitC(w1Wk, w2Wk, wDst0x, wDst0y).amtX
                unitY = MyCal.AxisToUnitC(w1Wk, w2Wk, wDst0x, wDst0y).amtY

                i = 0
                hiDst(0) = 0.0#
                stSunpoY.Dstns(0) = 0.0#

                stSunpoY.EachPnt(0).StPoint.ptX = pt1Wk
                stSunpoY.EachPnt(0).StPoint.ptY = pt2Wk
                stSunpoY.EachPnt(0).EnPoint.ptX = stSunpoY.EachPnt(0).StPoint.ptX + unitX * uCR
                stSunpoY.EachPnt(0).EnPoint.ptY = stSunpoY.EachPnt(0).StPoint.ptY + unitY * uCR

                j = 1
                jmax = 0

                For i = 1 To imax '次の雑壁始点~終点までを計算
                    w1X0 = YAxis(i).StPoint.ptX
                    w1Y0 = YAxis(i).StPoint.ptY
                    w2X0 = YAxis(i).EnPoint.ptX
                    w2Y0 = YAxis(i).EnPoint.ptY
                    ' Distance from the Y main line's start to this segment, compared later
                    ' against the last kept tick.
                    hiDst(i) = MyCal.LineSegDst(pt1Wk, pt2Wk, w1X0, w1Y0, w2X0, w2Y0)

                    ' Polyline contact test, identical to X, with a tolerance of 1.0.
                    Dim kaisu As Integer = 0
                    For i2 As Integer = 0 To UBound(stWholeSum.PolyLine)
                        w1Wk = stWholeSum.PolyLine(i2).ptX
                        w2Wk = stWholeSum.PolyLine(i2).ptY
                        If Math.Abs(MyCal.LineSegDst(w1Wk, w2Wk, w1X0, w1Y0, w2X0, w2Y0)) < 1.0 Then
                            kaisu = 1
                        End If
                    Next i2

                    '寸法として採用するかの判断
                    '異なる寸法値(1[mm])以上なら採用
                    If Not (Math.Abs(hiDst(i) - hiDst(jmax)) < 0.1) AndAlso _
                        (kaisu = 1 Or i = imax) Then

                        ' Signed step from the previous kept Y tick; the same acceptance rule as X
                        ' applies.
                        stSunpoY.Dstns(j) = hiDst(i) - hiDst(jmax)

                        ' The tick advances along Main's direction by the step.
                        stSunpoY.EachPnt(j).StPoint.ptX = stSunpoY.EachPnt(j - 1).StPoint.ptX + MyCal.AxisToUnitC(pt1Wk, pt2Wk, wrt1ModX, wrt1ModY).amtX * stSunpoY.Dstns(j)
                        stSunpoY.EachPnt(j).StPoint.ptY = stSunpoY.EachPnt(j - 1).StPoint.ptY + MyCal.AxisToUnitC(pt1Wk, pt2Wk, wrt1ModX, wrt1ModY).amtY * stSunpoY.Dstns(j)
                        stSunpoY.EachPnt(j).EnPoint.ptX = stSunpoY.EachPnt(j).StPoint.ptX + unitX * uCR
                        stSunpoY.EachPnt(j).EnPoint.ptY = stSunpoY.EachPnt(j).StPoint.ptY + unitY * uCR

                        ' These two updates are ordered differently from X, with the same effect.
                        jmax = i
                        j = j + 1
                    End If
                Next i

                ' Same layout as for X: ticks 0..j-1, then two connector slots.
                ReDim Preserve stSunpoY.Dstns(j + 1)
                ReDim Preserve stSunpoY.EachPnt(j + 1)

                ' Offset line for Y, 0.8 × uCR back from the tick starts, from tick 0 to tick j-1.
                stSunpoY.Main2.StPoint.ptX = stSunpoY.EachPnt(0).StPoint.ptX + unitX * uCR * -1.0# * 0.8
                stSunpoY.Main2.StPoint.ptY = stSunpoY.EachPnt(0).StPoint.ptY + unitY * uCR * -1.0# * 0.8
                stSunpoY.Main2.EnPoint.ptX = stSunpoY.EachPnt(j - 1).StPoint.ptX + unitX * uCR * -1.0# * 0.8
                stSunpoY.Main2.EnPoint.ptY = stSunpoY.EachPnt(j - 1).StPoint.ptY + unitY * uCR * -1.0# * 0.8

                ' Overall Y dimension: Main's full length.
                stSunpoY.Dstns(j + 1) = Math.Sqrt((pt1Wk - wrt1ModX) ^ 2 + (pt2Wk - wrt1ModY) ^ 2)
                ' Connector slots j and j + 1 join Main2's ends to Main's ends.
                stSunpoY.EachPnt(j).StPoint.ptX = stSunpoY.Main2.StPoint.ptX
                stSunpoY.EachPnt(j).StPoint.ptY = stSunpoY.Main2.StPoint.ptY
                stSunpoY.EachPnt(j).EnPoint.ptX = stSunpoY.Main.StPoint.ptX
                stSunpoY.EachPnt(j).EnPoint.ptY = stSunpoY.Main.StPoint.ptY

                stSunpoY.EachPnt(j + 1).StPoint.ptX = stSunpoY.Main2.EnPoint.ptX
                stSunpoY.EachPnt(j + 1).StPoint.ptY = stSunpoY.Main2.EnPoint.ptY
                stSunpoY.EachPnt(j + 1).EnPoint.ptX = stSunpoY.Main.EnPoint.ptX
                stSunpoY.EachPnt(j + 1).EnPoint.ptY = stSunpoY.Main.EnPoint.ptY

            End If
        End If
        ' W block: the same steps again on WAxis, written to stSunpoW and skipped when WAxis has
        ' fewer than two segments.
        If WAxis Is Nothing = False Then
            Dim i, j, imax, jmax As Integer
            Dim dst As Double
            Dim dstwork As Double

            imax = UBound(WAxis)
            If imax > 0 Then
                '寸法の設定
                stSunpoW.EdgeCR = edgeCR
                Dim hiDst(imax) As Double

                ReDim stSunpoW.Dstns(imax)
                ReDim stSunpoW.EachPnt(imax)

                'W軸のﾀﾞｲｱｼｽでの寸法
                lastX1 = WAxis(imax).StPoint.ptX
                ' The last W segment fixes the search reference and the main line's end.
                lastY1 = WAxis(imax).StPoint.ptY
                lastX2 = WAxis(imax).EnPoint.ptX
                lastY2 = WAxis(imax).EnPoint.ptY

                'W軸での基準点 (Wallごと)
                xCR = MyCal.NormalPntToSegLineC(kijunX, kijunY, _
                                                     lastX1, lastY1, lastX2, lastY2).ptX
                ' W search reference point against the last segment.
                yCR = MyCal.NormalPntToSegLineC(kijunX, kijunY, _
                                    lastX1, lastY1, lastX2, lastY2).ptY

                ' Minimum search for W; ties keep the first candidate, and jmax records the
                ' nearest segment's index.
                dstwork = 100000000.0#

                For i = 0 To imax
                    w1X0 = WAxis(i).StPoint.ptX
                    w1Y0 = WAxis(i).StPoint.ptY
                    dst = MyCal.LineSegDst(w1X0, w1Y0, kijunX, kijunY, xCR, yCR)
                    If dst < dstwork Then
                        dstwork = dst

                        w1Wk = WAxis(i).StPoint.ptX
                        w2Wk = WAxis(i).StPoint.ptY
                        wDst0x = WAxis(i).EnPoint.ptX
                        wDst0y = WAxis(i).EnPoint.ptY

                        jmax = i
                    End If

                    w2X0 = WAxis(i).EnPoint.ptX
                    w2Y0 = WAxis(i).EnPoint.ptY
                    dst = MyCal.LineSegDst(w2X0, w2Y0, kijunX, kijunY, xCR, yCR)
                    If dst < dstwork Then
                        dstwork = dst

                        w1Wk = WAxis(i).EnPoint.ptX
                        w2Wk = WAxis(i).EnPoint.ptY
                        wDst0x = WAxis(i).StPoint.ptX
                        wDst0y = WAxis(i).StPoint.ptY

                        jmax = i
                    End If
                Next i

                ' W segment 0, used for the start unless the nearest endpoint is already on it.
                w1X0 = WAxis(0).StPoint.ptX
                w1Y0 = WAxis(0).StPoint.ptY
                w2X0 = WAxis(0).EnPoint.ptX
                w2Y0 = WAxis(0).EnPoint.ptY

                ' Adjusted point near the nearest W endpoint.
                wrt1ModX = MyCal.AdjustLineSegEdg2C(wDst0x, wDst0y, w1Wk, w2Wk, ShortenCR).ptX
                wrt1ModY = MyCal.AdjustLineSegEdg2C(wDst0x, wDst0y, w1Wk, w2Wk, ShortenCR).ptY

                ' The same choice as X between the adjusted point and its mapping onto segment 0.
                If jmax = 0 Then
                    pt1Wk = wrt1ModX
                    pt2Wk = wrt1ModY
                Else
                    pt1Wk = MyCal.NormalPntToSegLineC(wrt1ModX, wrt1ModY, _
                                                        w1X0, w1Y0, w2X0, w2Y0).ptX
                    pt2Wk = MyCal.NormalPntToSegLineC(wrt1ModX, wrt1ModY, _
                                                        w1X0, w1Y0, w2X0, w2Y0).ptY
                End If

                ' wrt1Mod becomes the W main line's end.
                wrt1ModX = MyCal.NormalPntToSegLineC(pt1Wk, pt2Wk, _
                                                    lastX1, lastY1, lastX2, lastY2).ptX
                wrt1ModY = MyCal.NormalPntToSegLineC(pt1Wk, pt2Wk, _
                                                    lastX1, lastY1, lastX2, lastY2).ptY

                ' Main for W, from start to end.
                stSunpoW.Main.StPoint.ptX = pt1Wk
                stSunpoW.Main.StPoint.ptY = pt2Wk
                stSunpoW.Main.EnPoint.ptX = wrt1ModX
                stSunpoW.Main.EnPoint.ptY = wrt1ModY

                ' As for X, this must come before the loop that overwrites w1Wk,w2Wk.
                unitX = MyCal.AxisToUnitC(w1Wk, w2Wk, wDst0x, wDst0y).amtX
                unitY = MyCal.AxisToUnitC(w1Wk, w2Wk, wDst0x, wDst0y).amtY

                i = 0
                hiDst(0) = 0.0#
                stSunpoW.Dstns(0) = 0.0#

                ' Tick 0 for W, at Main's start.
                stSunpoW.EachPnt(0).StPoint.ptX = pt1Wk
                stSunpoW.EachPnt(0).StPoint.ptY = pt2Wk
                stSunpoW.EachPnt(0).EnPoint.ptX = stSunpoW.EachPnt(0).StPoint.ptX + unitX * uCR
                stSunpoW.EachPnt(0).EnPoint.ptY = stSunpoW.EachPnt(0).StPoint.ptY + unitY * uCR

                ' Slot counter and last-kept index reset before the W tick loop.
                j = 1
                jmax = 0

                For i = 1 To imax '次の雑壁始点~終点までを計算
                    w1X0 = WAxis(i).StPoint.ptX
                    w1Y0 = WAxis(i).StPoint.ptY
                    w2X0 = WAxis(i).EnPoint.ptX
                    w2Y0 = WAxis(i).EnPoint.ptY
                    ' Distance from the W main line's start to segment i.
                    hiDst(i) = MyCal.LineSegDst(pt1Wk, pt2Wk, w1X0, w1Y0, w2X0, w2Y0)

                    ' kaisu becomes 1 when any polyline vertex is within 1.0 of this segment.
                    Dim kaisu As Integer = 0
                    For i2 As Integer = 0 To UBound(stWholeSum.PolyLine)
                        w1Wk = stWholeSum.PolyLine(i2).ptX
                        w2Wk = stWholeSum.PolyLine(i2).ptY
                        If Math.Abs(MyCal.LineSegDst(w1Wk, w2Wk, w1X0, w1Y0, w2X0, w2Y0)) < 1.0 Then
                            kaisu = 1
                        End If
                    Next i2

                    '寸法として採用するかの判断
                    '異なる寸法値(1[mm])以上なら採用
                    If Not (Math.Abs(hiDst(i) - hiDst(jmax)) < 0.1) AndAlso _
                        (kaisu = 1 Or i = imax) Then

                        ' Signed step from the last kept W tick.
                        stSunpoW.Dstns(j) = hiDst(i) - hiDst(jmax)

                        ' The tick start accumulates along Main's direction.
                        stSunpoW.EachPnt(j).StPoint.ptX = stSunpoW.EachPnt(j - 1).StPoint.ptX + MyCal.AxisToUnitC(pt1Wk, pt2Wk, wrt1ModX, wrt1ModY).amtX * stSunpoW.Dstns(j)
                        stSunpoW.EachPnt(j).StPoint.ptY = stSunpoW.EachPnt(j - 1).StPoint.ptY + MyCal.AxisToUnitC(pt1Wk, pt2Wk, wrt1ModX, wrt1ModY).amtY * stSunpoW.Dstns(j)
                        stSunpoW.EachPnt(j).EnPoint.ptX = stSunpoW.EachPnt(j).StPoint.ptX + unitX * uCR
                        stSunpoW.EachPnt(j).EnPoint.ptY = stSunpoW.EachPnt(j).StPoint.ptY + unitY * uCR

                        j = j + 1
                        jmax = i
                    End If
                Next i

                ' Same layout as for X: ticks 0..j-1, then two connector slots.
                ReDim Preserve stSunpoW.Dstns(j + 1)
                ' After resizing, the slots hold the W ticks plus two connectors.
                ReDim Preserve stSunpoW.EachPnt(j + 1)

                ' Offset line for W, shifted back by 0.8 × uCR.
                stSunpoW.Main2.StPoint.ptX = stSunpoW.EachPnt(0).StPoint.ptX + unitX * uCR * -1.0# * 0.8
                stSunpoW.Main2.StPoint.ptY = stSunpoW.EachPnt(0).StPoint.ptY + unitY * uCR * -1.0# * 0.8
                stSunpoW.Main2.EnPoint.ptX = stSunpoW.EachPnt(j - 1).StPoint.ptX + unitX * uCR * -1.0# * 0.8
                stSunpoW.Main2.EnPoint.ptY = stSunpoW.EachPnt(j - 1).StPoint.ptY + unitY * uCR * -1.0# * 0.8

                ' Overall W length stored after the ticks.
                stSunpoW.Dstns(j + 1) = Math.Sqrt((pt1Wk - wrt1ModX) ^ 2 + (pt2Wk - wrt1ModY) ^ 2)
                stSunpoW.EachPnt(j).StPoint.ptX = stSunpoW.Main2.StPoint.ptX
                stSunpoW.EachPnt(j).StPoint.ptY = stSunpoW.Main2.StPoint.ptY
                stSunpoW.EachPnt(j).EnPoint.ptX = stSunpoW.Main.StPoint.ptX
                stSunpoW.EachPnt(j).EnPoint.ptY = stSunpoW.Main.StPoint.ptY

                ' The last connector joins Main2's end to Main's end.
                stSunpoW.EachPnt(j + 1).StPoint.ptX = stSunpoW.Main2.EnPoint.ptX
                stSunpoW.EachPnt(j + 1).StPoint.ptY = stSunpoW.Main2.EnPoint.ptY
                stSunpoW.EachPnt(j + 1).EnPoint.ptX = stSunpoW.Main.EnPoint.ptX
                stSunpoW.EachPnt(j + 1).EnPoint.ptY = stSunpoW.Main.EnPoint.ptY

            End If
        End If

    End Sub


End Class
