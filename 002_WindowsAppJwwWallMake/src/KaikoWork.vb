''' <summary>
''' Turns the opening table and the outer polyline into door and window frames, then cuts the wall
''' face lines wherever those frames cross them. KaikoMake reads stKaiko and can first snap each
''' opening onto the first axis segment its center line crosses, using KaikoModify. It then writes
''' one stTategu frame per opening: a Left and a Right line across the wall, a Sikiri line and the
''' center line. GaisyuMake calls MadoMake for each wall line, and MadoMake places at most one
''' window per stWholeSum.PolyLine edge into stMado, tracked in MadoList and counted by MadoCnt. The
''' second pass of KaikoMake splits each stWallSegs face segment at its crossings with the Left and
''' Right lines of stTategu and stMado, so windows are cut only if stMado is already filled when it
''' runs.
''' </summary>
Public Class KaikoWork

    ''' <summary>
    ''' Its RowCangePnt orders the crossing points of one wall face segment before KaikoMake pairs
    ''' them into pieces.
    ''' </summary>
    Public NewWLineWork As New WLineWork
    ''' <summary>
    ''' Scratch buffer for the crossings of the current face segment: for each frame hit it holds
    ''' the Left crossing and then the Right crossing, so its count KX is always even.
    ''' </summary>
    Private LineIntSec() As Point
    ''' <summary>
    ''' Receives the reordered crossings from RowCangePnt; index pairs (2k-1, 2k) bound the wall
    ''' pieces between frames.
    ''' </summary>
    Private LineIntSec2() As Point
    ''' <summary>
    ''' Next free slot in stMado; MadoMake raises it by one per window across all its calls on this
    ''' instance, and GaisyuMake trims stMado to it.
    ''' </summary>
    Private MadoCnt As Integer = 0
    ''' <summary>
    ''' Polyline edge indexes that already have a window: 0 is the closing edge from the last vertex
    ''' back to vertex 0, and n is the edge from vertex n-1 to vertex n. It stops later MadoMake
    ''' calls from putting a second window on the same edge.
    ''' </summary>
    Private MadoList As New List(Of Integer)

    ''' <summary>
    ''' Snaps the point (X0,Y0) along the axis segment (X3,Y3)-(X4,Y4), but only when
    ''' MyCal.JdgLineIntSec finds that the center line (X1,Y1)-(X2,Y2) crosses that segment;
    ''' otherwise it returns (0,0), which KaikoMake reads as no match. KaikModEFlag enables end
    ''' snapping and KaikModMFlag enables middle snapping; with neither set, a crossing point comes
    ''' back unchanged.
    ''' </summary>
    Public Function KaikoModify(ByVal X0 As Double, ByVal Y0 As Double, ByVal X1 As Double, ByVal Y1 As Double,
                                ByVal X2 As Double, ByVal Y2 As Double, ByVal X3 As Double, ByVal Y3 As Double,
                                ByVal X4 As Double, ByVal Y4 As Double) As Point

        Dim C As Point
        Dim IX As Integer
        Dim CX, CY, DX As Double
        Dim Dif(3) As Double
        ' The end snap zone is a sixth of the segment length: for DX = 6000, a point closer than
        ' 1000 to either end is moved.
        Dim EjttingNo As Integer = 6
        ' The middle snap zone is an eighth of the length: for DX = 6000, a point within 750 of
        ' the midpoint goes to the midpoint.
        Dim SplitNo As Integer = 8
        Dim OffsetLng As Double

        '壁一列の壁座標最終から発生する壁長さを計測
        DX = Math.Sqrt((X3 - X4) ^ 2 + (Y3 - Y4) ^ 2)
        ' Distance handed to AdjustLineSegEdg, the frame end gap plus half the opening width; for
        ' KaikFrmEndDst 100 and KaikoWidth 800 it is 500.
        OffsetLng = KaikFrmEndDst + KaikoWidth / 2
        If MyCal.JdgLineIntSec(X1, Y1, X2, Y2, X3, Y3, X4, Y4) = True Then
            If KaikModEFlag = True Then
                If Math.Sqrt((X3 - X0) ^ 2 + (Y3 - Y0) ^ 2) < DX / EjttingNo Then
                    IX = 0
                    ' The first two values returned by AdjustLineSegEdg, measured from the X3 end,
                    ' become the new point; Dif has room for four values.
                    For Each F As Double In MyCal.AdjustLineSegEdg(X3, Y3, X4, Y4, OffsetLng)
                        Dif(IX) = F
                        IX = IX + 1
                    Next
                    X0 = Dif(0)
                    Y0 = Dif(1)
                End If

                ' This test uses X0 as the previous block may have moved it, so on a very short
                ' segment a point near both ends can be moved twice.
                If Math.Sqrt((X4 - X0) ^ 2 + (Y4 - Y0) ^ 2) < DX / EjttingNo Then
                    IX = 0
                    ' Same as the block above, but measured from the X4 end toward X3.
                    For Each F As Double In MyCal.AdjustLineSegEdg(X4, Y4, X3, Y3, OffsetLng)
                        Dif(IX) = F
                        IX = IX + 1
                    Next
                    X0 = Dif(0)
                    Y0 = Dif(1)
                End If
            End If

            If KaikModMFlag = True Then
                '座標が交点から中点へ寄せる
                CX = (X3 + X4) / 2
                CY = (Y3 + Y4) / 2
                ' Runs after the end checks, so an end-snapped point that lands within DX / 8 of
                ' the midpoint is moved again, to the midpoint.
                If Math.Sqrt((CX - X0) ^ 2 + (CY - Y0) ^ 2) < DX / SplitNo Then
                    X0 = CX
                    Y0 = CY
                End If
            End If

            C.ptX = X0
            C.ptY = Y0
            KaikoModify = C
        Else
            ' (0,0) marks that the center line does not cross this segment, so a snapped point
            ' lying exactly at the origin reads the same as no match.
            C.ptX = 0
            C.ptY = 0
            KaikoModify = C
        End If


    End Function


    '開口テーブルを読み
    '開口テーブルを矩形キャラクタ情報に変換保存
    Public Sub KaikoMake()
        ' Works in two passes. The first builds stTategu from stKaiko, one frame per opening
        ' center line. The second rewrites every stWallSegs left and right face segment list with
        ' the wall pieces left between frames. Nothing happens when stKaiko is Nothing, and
        ' stWallSegs is indexed by every EachLine index.
        Dim TK, LK, RK, NK As Integer
        Dim kx1, ky1, kx2, ky2, dK1, dK2 As Double
        Dim w1x1, w1y1, w1x2, w1y2 As Double
        Dim IX, PairCnt As Integer
        Dim Lngx, Lngy, PolyNo2, knt, JX, KX, NX As Integer
        Dim WW, W2 As Double
        Dim LX, LY, RX, RY, n1x1, n1y1, n1x2, n1y2 As Double
        Dim Dif(3) As Double
        Dim Dif2(3) As Double
        Dim KijunSen(1) As Double

        '壁作成
        If stKaiko IsNot Nothing Then
            ' stKaiko and stAxis share the index LK; each opening TK of group LK has an Axis point
            ' and a Center line.
            PolyNo2 = UBound(stKaiko)
            WW = KaikoWidth
            ' Up to 1001 frames fit before the trim at the end of the first pass.
            ReDim stTategu(1000)
            knt = 0
            For LK = 0 To PolyNo2
                ' Wall thickness of group LK, which sets the length of the frame's cross line.
                W2 = stAxis(LK).WallWide
                If stKaiko(LK).Center IsNot Nothing Then
                    Lngx = UBound(stKaiko(LK).Center)
                    For TK = 0 To Lngx
                        kx1 = stKaiko(LK).Axis(TK).ptX
                        ky1 = stKaiko(LK).Axis(TK).ptY
                        kx2 = stKaiko(LK).Center(TK).StPoint.ptX
                        ky2 = stKaiko(LK).Center(TK).StPoint.ptY
                        dK1 = stKaiko(LK).Center(TK).EnPoint.ptX
                        dK2 = stKaiko(LK).Center(TK).EnPoint.ptY
                        Lngy = 0
                        ' Snapping is tried when any of the three flags is set. Lngy becomes 1 at
                        ' the first segment, searched in X, Y, W, then N order, whose KaikoModify
                        ' result is not (0,0); the loops stop there, so w1x1..w1y2 still hold that
                        ' segment.
                        If KaikModMFlag = True Or KaikModEFlag = True Or MadoFlag = True Then

                            'X軸上にあるKaikoModify
                            For NK = 0 To UBound(XAxisSeg)
                                w1x1 = XAxisSeg(NK).StPoint.ptX
                                w1y1 = XAxisSeg(NK).StPoint.ptY
                                w1x2 = XAxisSeg(NK).EnPoint.ptX
                                w1y2 = XAxisSeg(NK).EnPoint.ptY
                                ' KaikoModify is called once per coordinate with the same inputs,
                                ' so both values come from the same snap.
                                KijunSen(0) = KaikoModify(kx1, ky1, kx2, ky2, dK1, dK2, w1x1, w1y1, w1x2, w1y2).ptX
                                KijunSen(1) = KaikoModify(kx1, ky1, kx2, ky2, dK1, dK2, w1x1, w1y1, w1x2, w1y2).ptY
                                If Not (KijunSen(0) = 0 And KijunSen(1) = 0) Then
                                    Lngy = 1
                                    Exit For
                                End If
                            Next NK

                            'Y軸上にあるKaikoModify
                            If Lngy = 0 Then
                                For NK = 0 To UBound(YAxisSeg)
                                    w1x1 = YAxisSeg(NK).StPoint.ptX
                                    w1y1 = YAxisSeg(NK).StPoint.ptY
                                    w1x2 = YAxisSeg(NK).EnPoint.ptX
                                    w1y2 = YAxisSeg(NK).EnPoint.ptY
                                    KijunSen(0) = KaikoModify(kx1, ky1, kx2, ky2, dK1, dK2, w1x1, w1y1, w1x2, w1y2).ptX
                                    KijunSen(1) = KaikoModify(kx1, ky1, kx2, ky2, dK1, dK2, w1x1, w1y1, w1x2, w1y2).ptY
                                    If Not (KijunSen(0) = 0 And KijunSen(1) = 0) Then
                                        Lngy = 1
                                        Exit For
                                    End If
                                Next NK
                            End If

                            'W軸上にあるKaikoModify
                            If Lngy = 0 Then
                                For NK = 0 To UBound(WAxisSeg)
                                    w1x1 = WAxisSeg(NK).StPoint.ptX
                                    w1y1 = WAxisSeg(NK).StPoint.ptY
                                    w1x2 = WAxisSeg(NK).EnPoint.ptX
                                    w1y2 = WAxisSeg(NK).EnPoint.ptY
                                    KijunSen(0) = KaikoModify(kx1, ky1, kx2, ky2, dK1, dK2, w1x1, w1y1, w1x2, w1y2).ptX
                                    KijunSen(1) = KaikoModify(kx1, ky1, kx2, ky2, dK1, dK2, w1x1, w1y1, w1x2, w1y2).ptY
                                    If Not (KijunSen(0) = 0 And KijunSen(1) = 0) Then
                                        Lngy = 1
                                        Exit For
                                    End If
                                Next NK
                            End If

                            'N軸上にあるKaikoModify
                            If Lngy = 0 Then
                                For NK = 0 To UBound(NAxisSeg)
                                    w1x1 = NAxisSeg(NK).StPoint.ptX
                                    w1y1 = NAxisSeg(NK).StPoint.ptY
                                    w1x2 = NAxisSeg(NK).EnPoint.ptX
                                    w1y2 = NAxisSeg(NK).EnPoint.ptY
                                    KijunSen(0) = KaikoModify(kx1, ky1, kx2, ky2, dK1, dK2, w1x1, w1y1, w1x2, w1y2).ptX
                                    KijunSen(1) = KaikoModify(kx1, ky1, kx2, ky2, dK1, dK2, w1x1, w1y1, w1x2, w1y2).ptY
                                    If Not (KijunSen(0) = 0 And KijunSen(1) = 0) Then
                                        Lngy = 1
                                        Exit For
                                    End If
                                Next NK
                            End If

                            ' Rebuilds the center line through the snapped point, perpendicular to
                            ' the matched segment, with CntrLng / 2 to each side. With no segment
                            ' matched, the stored axis point and center line stay as they are.
                            If Lngy = 1 Then
                                kx1 = KijunSen(0)
                                ky1 = KijunSen(1)
                                ' The center start takes the left normal and the center end takes
                                ' the right normal, so the order of the matched segment's
                                ' endpoints decides which end is which.
                                kx2 = kx1 + MyCal.NormalVectorLC(
                                    MyCal.VectorToUnitC(
                                    MyCal.AxisToVectorC(w1x1, w1y1, w1x2, w1y2))).amtX * CntrLng / 2
                                ky2 = ky1 + MyCal.NormalVectorLC(
                                    MyCal.VectorToUnitC(
                                    MyCal.AxisToVectorC(w1x1, w1y1, w1x2, w1y2))).amtY * CntrLng / 2
                                dK1 = kx1 + MyCal.NormalVectorRC(
                                    MyCal.VectorToUnitC(
                                    MyCal.AxisToVectorC(w1x1, w1y1, w1x2, w1y2))).amtX * CntrLng / 2
                                dK2 = ky1 + MyCal.NormalVectorRC(
                                    MyCal.VectorToUnitC(
                                    MyCal.AxisToVectorC(w1x1, w1y1, w1x2, w1y2))).amtY * CntrLng / 2
                            End If
                        End If
                        ' L and R are the axis point moved half the wall thickness toward the
                        ' center start and toward the center end. This gives a cross line of
                        ' length W2 centered on the axis point; with W2 = 200, each end is 100
                        ' away.
                        LX = kx1 + MyCal.VectorToUnitC(MyCal.AxisToVectorC(kx1, ky1, kx2, ky2)).amtX * W2 / 2
                        LY = ky1 + MyCal.VectorToUnitC(MyCal.AxisToVectorC(kx1, ky1, kx2, ky2)).amtY * W2 / 2
                        RX = kx1 + MyCal.VectorToUnitC(MyCal.AxisToVectorC(kx1, ky1, dK1, dK2)).amtX * W2 / 2
                        RY = ky1 + MyCal.VectorToUnitC(MyCal.AxisToVectorC(kx1, ky1, dK1, dK2)).amtY * W2 / 2
                        IX = 0
                        ' Shifting the cross line sideways by half the opening width gives the
                        ' Left line; with KaikoWidth 800 it sits 400 to one side, and the Right
                        ' line below sits 400 to the other side.
                        For Each F As Double In MyCal.VecParaMoveLeft(LX, LY, RX, RY, WW / 2)
                            Dif(IX) = F
                            IX = IX + 1
                        Next
                        stTategu(knt).Left.StPoint.ptX = Dif(0)
                        stTategu(knt).Left.StPoint.ptY = Dif(1)
                        stTategu(knt).Left.EnPoint.ptX = Dif(2)
                        stTategu(knt).Left.EnPoint.ptY = Dif(3)
                        IX = 0
                        For Each F As Double In MyCal.VecParaMoveRight(LX, LY, RX, RY, WW / 2)
                            Dif2(IX) = F
                            IX = IX + 1
                        Next
                        stTategu(knt).Right.StPoint.ptX = Dif2(0)
                        stTategu(knt).Right.StPoint.ptY = Dif2(1)
                        stTategu(knt).Right.EnPoint.ptX = Dif2(2)
                        stTategu(knt).Right.EnPoint.ptY = Dif2(3)

                        ' Sikiri joins the midpoints of the Left and Right lines, so it spans the
                        ' opening width.
                        stTategu(knt).Sikiri.StPoint.ptX = (Dif(0) + Dif(2)) / 2
                        stTategu(knt).Sikiri.StPoint.ptY = (Dif(1) + Dif(3)) / 2
                        stTategu(knt).Sikiri.EnPoint.ptX = (Dif2(0) + Dif2(2)) / 2
                        stTategu(knt).Sikiri.EnPoint.ptY = (Dif2(1) + Dif2(3)) / 2

                        ' Center keeps the possibly snapped center line, not the cross line.
                        stTategu(knt).Center.StPoint.ptX = kx2
                        stTategu(knt).Center.StPoint.ptY = ky2
                        stTategu(knt).Center.EnPoint.ptX = dK1
                        stTategu(knt).Center.EnPoint.ptY = dK2
                        knt = knt + 1
                    Next TK
                End If
            Next LK
            ' Trims to the frames actually written; with none, stTategu becomes empty and the
            ' frame loops below run zero times.
            ReDim Preserve stTategu(knt - 1)

            '建具リストと武具座標を交差でリストする
            For LK = 0 To UBound(EachLine)
                ' Holds up to 101 pieces for one face side of one wall line; the pieces of all its
                ' segments are appended at ListCnt.
                Dim List(100) As Line
                Dim ListCnt As Integer = 0
                For TK = 0 To UBound(stWallSegs(LK).ItWallLClm.b)
                    kx2 = stWallSegs(LK).ItWallLClm.b(TK).StPoint.ptX
                    ky2 = stWallSegs(LK).ItWallLClm.b(TK).StPoint.ptY
                    dK1 = stWallSegs(LK).ItWallLClm.b(TK).EnPoint.ptX
                    dK2 = stWallSegs(LK).ItWallLClm.b(TK).EnPoint.ptY
                    ' Room for 31 points, that is 15 frames crossing one segment; the buffer is
                    ' reallocated for every segment.
                    ReDim LineIntSec(30)
                    KX = 0
                    For JX = 0 To UBound(stTategu)
                        LX = stTategu(JX).Left.StPoint.ptX
                        LY = stTategu(JX).Left.StPoint.ptY
                        RX = stTategu(JX).Left.EnPoint.ptX
                        RY = stTategu(JX).Left.EnPoint.ptY
                        n1x1 = stTategu(JX).Right.StPoint.ptX
                        n1y1 = stTategu(JX).Right.StPoint.ptY
                        n1x2 = stTategu(JX).Right.EnPoint.ptX
                        n1y2 = stTategu(JX).Right.EnPoint.ptY
                        ' Only the Left line is tested for a crossing; when it crosses, the Left
                        ' and Right crossing points both go in as a pair, Left first.
                        If MyCal.JdgLineIntSec2(kx2, ky2, dK1, dK2, LX, LY, RX, RY) = True Then
                            IX = 0
                            For Each F As Double In MyCal.LineIntSec(kx2, ky2, dK1, dK2, LX, LY, RX, RY)
                                Dif(IX) = F
                                IX = IX + 1
                            Next
                            LineIntSec(KX).ptX = Dif(0)
                            LineIntSec(KX).ptY = Dif(1)

                            IX = 0
                            For Each F As Double In MyCal.LineIntSec(kx2, ky2, dK1, dK2, n1x1, n1y1, n1x2, n1y2)
                                Dif2(IX) = F
                                IX = IX + 1
                            Next
                            LineIntSec(KX + 1).ptX = Dif2(0)
                            LineIntSec(KX + 1).ptY = Dif2(1)
                            KX = KX + 2
                        End If
                    Next JX

                    ' Windows from GaisyuMake cut the face the same way as frames, and their
                    ' crossings are appended after the frame crossings.
                    If stMado IsNot Nothing Then
                        NX = UBound(stMado)
                        For JX = 0 To NX
                            LX = stMado(JX).Left.StPoint.ptX
                            LY = stMado(JX).Left.StPoint.ptY
                            RX = stMado(JX).Left.EnPoint.ptX
                            RY = stMado(JX).Left.EnPoint.ptY
                            n1x1 = stMado(JX).Right.StPoint.ptX
                            n1y1 = stMado(JX).Right.StPoint.ptY
                            n1x2 = stMado(JX).Right.EnPoint.ptX
                            n1y2 = stMado(JX).Right.EnPoint.ptY
                            If MyCal.JdgLineIntSec2(kx2, ky2, dK1, dK2, LX, LY, RX, RY) = True Then
                                IX = 0
                                For Each F As Double In MyCal.LineIntSec(kx2, ky2, dK1, dK2, LX, LY, RX, RY)
                                    Dif(IX) = F
                                    IX = IX + 1
                                Next
                                LineIntSec(KX).ptX = Dif(0)
                                LineIntSec(KX).ptY = Dif(1)
                                IX = 0
                                For Each F As Double In MyCal.LineIntSec(kx2, ky2, dK1, dK2, n1x1, n1y1, n1x2, n1y2)
                                    Dif2(IX) = F
                                    IX = IX + 1
                                Next
                                LineIntSec(KX + 1).ptX = Dif2(0)
                                LineIntSec(KX + 1).ptY = Dif2(1)

                                KX = KX + 2
                            End If
                        Next JX
                    End If

                    ' This keeps the KX points filled in, so no unused (0,0) entry is sorted in.
                    ReDim Preserve LineIntSec(KX - 1)
                    ' This allocation is replaced on the next line by the array that RowCangePnt
                    ' returns.
                    ReDim LineIntSec2(KX)
                    LineIntSec2 = NewWLineWork.RowCangePnt(LineIntSec, kx2, ky2)

                    ' KX is always even, so PairCnt is exact; a segment crossed by n frames yields
                    ' n + 1 pieces.
                    PairCnt = KX / 2
                    If PairCnt > 0 Then
                        RK = PairCnt - 1
                        ' With two frames, KX = 4 and the crossings are p0..p3. JX 0 gives start
                        ' to p0, JX 1 gives p1 to p2 (stored with StPoint p2 and EnPoint p1), and
                        ' JX 2 gives p3 to the segment end. The spans inside each frame, p0-p1 and
                        ' p2-p3, are left out.
                        For JX = 0 To RK + 1
                            If JX = 0 Then
                                List(0 + ListCnt).StPoint.ptX = kx2
                                List(0 + ListCnt).StPoint.ptY = ky2
                                List(0 + ListCnt).EnPoint.ptX = LineIntSec2(0).ptX
                                List(0 + ListCnt).EnPoint.ptY = LineIntSec2(0).ptY
                            ElseIf JX = RK + 1 Then
                                List(JX + ListCnt).StPoint.ptX = LineIntSec2(KX - 1).ptX
                                List(JX + ListCnt).StPoint.ptY = LineIntSec2(KX - 1).ptY
                                List(JX + ListCnt).EnPoint.ptX = dK1
                                List(JX + ListCnt).EnPoint.ptY = dK2
                            Else
                                List(JX + ListCnt).EnPoint.ptX = LineIntSec2(JX * 2 - 1).ptX
                                List(JX + ListCnt).EnPoint.ptY = LineIntSec2(JX * 2 - 1).ptY
                                List(JX + ListCnt).StPoint.ptX = LineIntSec2(JX * 2).ptX
                                List(JX + ListCnt).StPoint.ptY = LineIntSec2(JX * 2).ptY
                            End If
                        Next JX
                    Else
                        ' With no crossing, the segment is copied whole.
                        List(0 + ListCnt).StPoint.ptX = kx2
                        List(0 + ListCnt).StPoint.ptY = ky2
                        List(0 + ListCnt).EnPoint.ptX = dK1
                        List(0 + ListCnt).EnPoint.ptY = dK2
                    End If

                    ' Advances past the pieces just written, so the next segment's pieces follow
                    ' them.
                    ListCnt = ListCnt + PairCnt + 1

                Next TK

                ReDim Preserve List(ListCnt - 1)
                ' The resize is followed by assigning List, so the field ends up holding the
                ' trimmed List.
                ReDim Preserve stWallSegs(LK).ItWallLClm.b(ListCnt - 1)

                stWallSegs(LK).ItWallLClm.b = List

                ' Fresh buffer for the right face, which is processed exactly like the left face
                ' above.
                ReDim List(100)
                ListCnt = 0
                For TK = 0 To UBound(stWallSegs(LK).ItWallRClm.b)
                    kx2 = stWallSegs(LK).ItWallRClm.b(TK).StPoint.ptX
                    ky2 = stWallSegs(LK).ItWallRClm.b(TK).StPoint.ptY
                    dK1 = stWallSegs(LK).ItWallRClm.b(TK).EnPoint.ptX
                    dK2 = stWallSegs(LK).ItWallRClm.b(TK).EnPoint.ptY
                    ReDim LineIntSec(30)
                    KX = 0
                    For JX = 0 To UBound(stTategu)
                        LX = stTategu(JX).Left.StPoint.ptX
                        LY = stTategu(JX).Left.StPoint.ptY
                        RX = stTategu(JX).Left.EnPoint.ptX
                        RY = stTategu(JX).Left.EnPoint.ptY
                        n1x1 = stTategu(JX).Right.StPoint.ptX
                        n1y1 = stTategu(JX).Right.StPoint.ptY
                        n1x2 = stTategu(JX).Right.EnPoint.ptX
                        n1y2 = stTategu(JX).Right.EnPoint.ptY
                        ' Same Left-only test and Left-then-Right pair as on the left face.
                        If MyCal.JdgLineIntSec2(kx2, ky2, dK1, dK2, LX, LY, RX, RY) = True Then
                            IX = 0
                            For Each F As Double In MyCal.LineIntSec(kx2, ky2, dK1, dK2, LX, LY, RX, RY)
                                Dif(IX) = F
                                IX = IX + 1
                            Next
                            LineIntSec(KX).ptX = Dif(0)
                            LineIntSec(KX).ptY = Dif(1)

                            IX = 0
                            For Each F As Double In MyCal.LineIntSec(kx2, ky2, dK1, dK2, n1x1, n1y1, n1x2, n1y2)
                                Dif2(IX) = F
                                IX = IX + 1
                            Next
                            LineIntSec(KX + 1).ptX = Dif2(0)
                            LineIntSec(KX + 1).ptY = Dif2(1)

                            KX = KX + 2
                        End If
                    Next JX

                    If stMado IsNot Nothing Then
                        NX = UBound(stMado)
                        For JX = 0 To NX
                            LX = stMado(JX).Left.StPoint.ptX
                            LY = stMado(JX).Left.StPoint.ptY
                            RX = stMado(JX).Left.EnPoint.ptX
                            RY = stMado(JX).Left.EnPoint.ptY
                            n1x1 = stMado(JX).Right.StPoint.ptX
                            n1y1 = stMado(JX).Right.StPoint.ptY
                            n1x2 = stMado(JX).Right.EnPoint.ptX
                            n1y2 = stMado(JX).Right.EnPoint.ptY
                            If MyCal.JdgLineIntSec2(kx2, ky2, dK1, dK2, LX, LY, RX, RY) = True Then
                                IX = 0
                                For Each F As Double In MyCal.LineIntSec(kx2, ky2, dK1, dK2, LX, LY, RX, RY)
                                    Dif(IX) = F
                                    IX = IX + 1
                                Next
                                LineIntSec(KX).ptX = Dif(0)
                                LineIntSec(KX).ptY = Dif(1)
                                IX = 0
                                For Each F As Double In MyCal.LineIntSec(kx2, ky2, dK1, dK2, n1x1, n1y1, n1x2, n1y2)
                                    Dif2(IX) = F
                                    IX = IX + 1
                                Next
                                LineIntSec(KX + 1).ptX = Dif2(0)
                                LineIntSec(KX + 1).ptY = Dif2(1)

                                KX = KX + 2
                            End If
                        Next JX
                    End If

                    ReDim Preserve LineIntSec(KX - 1)
                    ReDim LineIntSec2(KX)

                    LineIntSec2 = NewWLineWork.RowCangePnt(LineIntSec, kx2, ky2)

                    PairCnt = KX / 2
                    If PairCnt > 0 Then
                        RK = PairCnt - 1
                        For JX = 0 To RK + 1
                            If JX = 0 Then
                                List(0 + ListCnt).StPoint.ptX = kx2
                                List(0 + ListCnt).StPoint.ptY = ky2
                                List(0 + ListCnt).EnPoint.ptX = LineIntSec2(0).ptX
                                List(0 + ListCnt).EnPoint.ptY = LineIntSec2(0).ptY
                            ElseIf JX = RK + 1 Then
                                List(JX + ListCnt).StPoint.ptX = LineIntSec2(KX - 1).ptX
                                List(JX + ListCnt).StPoint.ptY = LineIntSec2(KX - 1).ptY
                                List(JX + ListCnt).EnPoint.ptX = dK1
                                List(JX + ListCnt).EnPoint.ptY = dK2
                            Else
                                List(JX + ListCnt).EnPoint.ptX = LineIntSec2(JX * 2 - 1).ptX
                                List(JX + ListCnt).EnPoint.ptY = LineIntSec2(JX * 2 - 1).ptY
                                List(JX + ListCnt).StPoint.ptX = LineIntSec2(JX * 2).ptX
                                List(JX + ListCnt).StPoint.ptY = LineIntSec2(JX * 2).ptY
                            End If
                        Next JX
                    Else
                        List(0 + ListCnt).StPoint.ptX = kx2
                        List(0 + ListCnt).StPoint.ptY = ky2
                        List(0 + ListCnt).EnPoint.ptX = dK1
                        List(0 + ListCnt).EnPoint.ptY = dK2
                    End If

                    ListCnt = ListCnt + PairCnt + 1

                Next TK

                ReDim Preserve List(ListCnt - 1)
                ReDim Preserve stWallSegs(LK).ItWallRClm.b(ListCnt - 1)
                ' The right face segments are replaced the same way as the left ones.
                stWallSegs(LK).ItWallRClm.b = List

            Next LK

        End If

    End Sub

    Public Sub GaisyuMake()

        ' Allocates stMado, asks MadoMake for windows against each wall line's ItWall and
        ' thickness, then trims stMado to the MadoCnt windows written; when none is written,
        ' stMado becomes empty.
        Dim LineCnt As Integer = UBound(EachLine)
        Dim IX As Integer
        Dim C1x, C1y, C2x, C2y, WW As Double

        ' Room for 4 x UBound(EachLine) + 1 windows, for example 9 for three wall lines.
        ReDim stMado(LineCnt * 2 * 2)
        For IX = 0 To LineCnt
            C1x = EachLine(IX).ItWall.StPoint.ptX
            C1y = EachLine(IX).ItWall.StPoint.ptY
            C2x = EachLine(IX).ItWall.EnPoint.ptX
            C2y = EachLine(IX).ItWall.EnPoint.ptY
            WW = EachLine(IX).WallWide
            Call MadoMake(C1x, C1y, C2x, C2y, WW)
        Next

        ReDim Preserve stMado(MadoCnt - 1)


    End Sub

    Public Sub MadoMake(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal WW As Double)
        ' Walks every edge of stWholeSum.PolyLine, closing edge first. It places a window on an
        ' edge only when no opening center line crosses it, MadoList shows no window on it yet,
        ' MyCal.JdgLineHolizon accepts it against the wall line (X1,Y1)-(X2,Y2), and it is at
        ' least 1000 long. stKaiko must be set before this runs, since its UBound is taken
        ' directly.
        Dim IX2, JX, KX, NX As Integer
        Dim kx1, ky1, kx2, ky2, dK1, dK2, dK3, dK4 As Double
        Dim Lng As Double
        Dim KjnSen(1) As Double
        ' Share of the edge length the window takes; the rest is split equally between the two
        ' ends.
        Dim nn As Single = 0.6F
        Dim MadoJdg As Integer
        Dim ZenkanCnt As Integer
        Dim PolyCnt As Integer
        Dim EndCnt As Integer

        '開始点が壁中心線上にあるか
        PolyCnt = UBound(stWholeSum.PolyLine)
        ZenkanCnt = 0
        ' The closing edge, from the last vertex back to vertex 0, is handled first and recorded
        ' as index 0.
        kx1 = stWholeSum.PolyLine(PolyCnt).ptX
        ky1 = stWholeSum.PolyLine(PolyCnt).ptY
        kx2 = stWholeSum.PolyLine(0).ptX
        ky2 = stWholeSum.PolyLine(0).ptY
        Lng = Math.Sqrt((kx1 - kx2) ^ 2 + (ky1 - ky2) ^ 2)
        MadoJdg = 0
        EndCnt = UBound(stKaiko)
        ' Any opening center line that crosses the edge blocks a window on it.
        For JX = 0 To EndCnt
            If stKaiko(JX).Center IsNot Nothing Then
                NX = UBound(stKaiko(JX).Center)
                For KX = 0 To NX
                    dK1 = stKaiko(JX).Center(KX).StPoint.ptX
                    dK2 = stKaiko(JX).Center(KX).StPoint.ptY
                    dK3 = stKaiko(JX).Center(KX).EnPoint.ptX
                    dK4 = stKaiko(JX).Center(KX).EnPoint.ptY
                    If MyCal.JdgLineIntSec(kx1, ky1, kx2, ky2, dK1, dK2, dK3, dK4) = True Then
                        MadoJdg = 1
                    End If
                Next KX
            End If
        Next JX

        If MadoList.Contains(0) Then
            MadoJdg = 1
        End If

        If MadoJdg = 0 Then
            If MyCal.JdgLineHolizon(X1, Y1, X2, Y2, kx1, ky1, kx2, ky2) = True Then
                If Lng >= 1000 Then
                    ' On the closing edge the 0.7 share applies only for lengths between 1500 and
                    ' 3000, both excluded; otherwise nn keeps its initial 0.6. For Lng 2000, each
                    ' end gap is 0.15 x 2000 = 300, leaving a 1400 window.
                    If Lng < 3000 And Lng > 1500 Then
                        nn = 0.7F
                    End If
                    IX2 = 0
                    ' The Sikiri start is the first two values of AdjustLineSegEdg, measured from
                    ' the kx1 end by the end gap.
                    For Each F As Double In MyCal.AdjustLineSegEdg(kx1, ky1, kx2, ky2, (1 - nn) / 2 * Lng)
                        KjnSen(IX2) = F
                        IX2 = IX2 + 1
                    Next
                    stMado(MadoCnt).Sikiri.StPoint.ptX = KjnSen(0)
                    stMado(MadoCnt).Sikiri.StPoint.ptY = KjnSen(1)

                    ' The Left line crosses the wall at the window start, running from the left
                    ' normal side to the right normal side, WW / 2 along each normal.
                    stMado(MadoCnt).Left.StPoint.ptX = KjnSen(0) + MyCal.NormalVectorLC(
                        MyCal.VectorToUnitC(
                        MyCal.AxisToVectorC(kx1, ky1, kx2, ky2))).amtX * WW / 2
                    stMado(MadoCnt).Left.StPoint.ptY = KjnSen(1) + MyCal.NormalVectorLC(
                        MyCal.VectorToUnitC(
                        MyCal.AxisToVectorC(kx1, ky1, kx2, ky2))).amtY * WW / 2
                    stMado(MadoCnt).Left.EnPoint.ptX = KjnSen(0) + MyCal.NormalVectorRC(
                        MyCal.VectorToUnitC(
                        MyCal.AxisToVectorC(kx1, ky1, kx2, ky2))).amtX * WW / 2
                    stMado(MadoCnt).Left.EnPoint.ptY = KjnSen(1) + MyCal.NormalVectorRC(
                        MyCal.VectorToUnitC(
                        MyCal.AxisToVectorC(kx1, ky1, kx2, ky2))).amtY * WW / 2

                    IX2 = 0
                    ' Measured from the kx2 end, this gives the window end; the Right line crosses
                    ' the wall there in the same way.
                    For Each F As Double In MyCal.AdjustLineSegEdg(kx2, ky2, kx1, ky1, (1 - nn) / 2 * Lng)
                        KjnSen(IX2) = F
                        IX2 = IX2 + 1
                    Next
                    stMado(MadoCnt).Sikiri.EnPoint.ptX = KjnSen(0)
                    stMado(MadoCnt).Sikiri.EnPoint.ptY = KjnSen(1)

                    stMado(MadoCnt).Right.StPoint.ptX = KjnSen(0) + MyCal.NormalVectorLC(
                        MyCal.VectorToUnitC(
                        MyCal.AxisToVectorC(kx1, ky1, kx2, ky2))).amtX * WW / 2
                    stMado(MadoCnt).Right.StPoint.ptY = KjnSen(1) + MyCal.NormalVectorLC(
                        MyCal.VectorToUnitC(
                        MyCal.AxisToVectorC(kx1, ky1, kx2, ky2))).amtY * WW / 2
                    stMado(MadoCnt).Right.EnPoint.ptX = KjnSen(0) + MyCal.NormalVectorRC(
                        MyCal.VectorToUnitC(
                        MyCal.AxisToVectorC(kx1, ky1, kx2, ky2))).amtX * WW / 2
                    stMado(MadoCnt).Right.EnPoint.ptY = KjnSen(1) + MyCal.NormalVectorRC(
                        MyCal.VectorToUnitC(
                        MyCal.AxisToVectorC(kx1, ky1, kx2, ky2))).amtY * WW / 2
                    ' Records the edge so that later calls for other wall lines skip it.
                    MadoCnt += 1
                    MadoList.Add(0)
                End If
            End If
        End If


        ' The remaining edges run from vertex n-1 to vertex n and are recorded as n.
        For ZenkanCnt = 1 To PolyCnt
            kx1 = stWholeSum.PolyLine(ZenkanCnt - 1).ptX
            ky1 = stWholeSum.PolyLine(ZenkanCnt - 1).ptY
            kx2 = stWholeSum.PolyLine(ZenkanCnt).ptX
            ky2 = stWholeSum.PolyLine(ZenkanCnt).ptY

            MadoJdg = 0

            For JX = 0 To EndCnt
                If stKaiko(JX).Center IsNot Nothing Then
                    NX = UBound(stKaiko(JX).Center)
                    For KX = 0 To NX
                        dK1 = stKaiko(JX).Center(KX).StPoint.ptX
                        dK2 = stKaiko(JX).Center(KX).StPoint.ptY
                        dK3 = stKaiko(JX).Center(KX).EnPoint.ptX
                        dK4 = stKaiko(JX).Center(KX).EnPoint.ptY
                        If MyCal.JdgLineIntSec(kx1, ky1, kx2, ky2, dK1, dK2, dK3, dK4) = True Then
                            MadoJdg = 1
                        End If
                    Next KX
                End If
            Next JX

            'マデを作成されている場合は作成しない
            If MadoList.Contains(ZenkanCnt) Then
                MadoJdg = 1
            End If

            If MadoJdg = 0 Then

                If MyCal.JdgLineHolizon(X1, Y1, X2, Y2, kx1, ky1, kx2, ky2) = True Then
                    Lng = Math.Sqrt((kx1 - kx2) ^ 2 + (ky1 - ky2) ^ 2)
                    If Lng >= 1000 Then
                        ' For these edges the 0.7 band runs from 1500 to 4000, both ends excluded.
                        ' Each edge starts from 0.6.
                        nn = 0.6F
                        ' For example, Lng 3500 gives nn 0.7 and end gaps of 525, leaving a 2450
                        ' window; the closing edge would use 0.6 and gaps of 700 for the same
                        ' length.
                        If Lng < 4000 And Lng > 1500 Then
                            nn = 0.7F
                        End If
                        IX2 = 0
                        For Each F As Double In MyCal.AdjustLineSegEdg(kx1, ky1, kx2, ky2, (1 - nn) / 2 * Lng)
                            KjnSen(IX2) = F
                            IX2 = IX2 + 1
                        Next
                        stMado(MadoCnt).Sikiri.StPoint.ptX = KjnSen(0)
                        stMado(MadoCnt).Sikiri.StPoint.ptY = KjnSen(1)

                        stMado(MadoCnt).Left.StPoint.ptX = KjnSen(0) + MyCal.NormalVectorLC(
                            MyCal.VectorToUnitC(
                            MyCal.AxisToVectorC(kx1, ky1, kx2, ky2))).amtX * WW / 2
                        stMado(MadoCnt).Left.StPoint.ptY = KjnSen(1) + MyCal.NormalVectorLC(
                            MyCal.VectorToUnitC(
                            MyCal.AxisToVectorC(kx1, ky1, kx2, ky2))).amtY * WW / 2
                        stMado(MadoCnt).Left.EnPoint.ptX = KjnSen(0) + MyCal.NormalVectorRC(
                            MyCal.VectorToUnitC(
                            MyCal.AxisToVectorC(kx1, ky1, kx2, ky2))).amtX * WW / 2
                        stMado(MadoCnt).Left.EnPoint.ptY = KjnSen(1) + MyCal.NormalVectorRC(
                            MyCal.VectorToUnitC(
                            MyCal.AxisToVectorC(kx1, ky1, kx2, ky2))).amtY * WW / 2

                        IX2 = 0
                        For Each F As Double In MyCal.AdjustLineSegEdg(kx2, ky2, kx1, ky1, (1 - nn) / 2 * Lng)
                            KjnSen(IX2) = F
                            IX2 = IX2 + 1
                        Next
                        stMado(MadoCnt).Sikiri.EnPoint.ptX = KjnSen(0)
                        stMado(MadoCnt).Sikiri.EnPoint.ptY = KjnSen(1)


                        stMado(MadoCnt).Right.StPoint.ptX = KjnSen(0) + MyCal.NormalVectorLC(
                            MyCal.VectorToUnitC(
                            MyCal.AxisToVectorC(kx1, ky1, kx2, ky2))).amtX * WW / 2
                        stMado(MadoCnt).Right.StPoint.ptY = KjnSen(1) + MyCal.NormalVectorLC(
                            MyCal.VectorToUnitC(
                            MyCal.AxisToVectorC(kx1, ky1, kx2, ky2))).amtY * WW / 2
                        stMado(MadoCnt).Right.EnPoint.ptX = KjnSen(0) + MyCal.NormalVectorRC(
                            MyCal.VectorToUnitC(
                            MyCal.AxisToVectorC(kx1, ky1, kx2, ky2))).amtX * WW / 2
                        stMado(MadoCnt).Right.EnPoint.ptY = KjnSen(1) + MyCal.NormalVectorRC(
                            MyCal.VectorToUnitC(
                            MyCal.AxisToVectorC(kx1, ky1, kx2, ky2))).amtY * WW / 2
                        MadoCnt += 1
                        ' Records the edge index so that MadoList.Contains blocks it on later
                        ' calls.
                        MadoList.Add(ZenkanCnt)
                    End If
                End If
            End If
        Next ZenkanCnt

    End Sub

End Class
