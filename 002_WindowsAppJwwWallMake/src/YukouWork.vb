''' <summary>
''' Turns wall and perimeter segments into closed polygons with areas. MakeAllLine must run first:
''' it flattens the segments belonging to each EachLine index, drawn from stWallSegs, stAddEdgLines
''' and stAddTrmLines, into the shared stAllLine array. YukouSquare then chains stAllLine segments
''' whose endpoints meet within 0.1 until a chain returns to its first segment, and stores each
''' closed chain as a polygon in stYukou. Finally it keeps only the polygons whose SquareWork area
''' does not exceed SqrSum, each with a focus point.
''' </summary>
Public Class YukouWork

    Dim NewSquareWork As New SquareWork
    Dim PI As Double = Math.PI

    Public Sub MakeAllLine()
        'Pointオブジェクトの生成
        Dim LnPnt(3) As Double
        'Listオブジェクトの生成
        Dim L_beta As New List(Of Integer)
        '始終点データ格納配列の再定義
        ReDim stAllLine((LineSum ^ 2) * 20)

        Dim I As Integer
        Dim J As Integer
        Dim wStx As Double
        Dim wSty As Double
        Dim wEnx As Double
        Dim wEny As Double
        ' Next free slot; after the loop it equals the number of segments copied.
        Dim cnt As Integer = 0

        For I = 0 To UBound(EachLine)
            '---- 外壁
            For J = 0 To UBound(stWallSegs(I).ItWallLClm.b)
                wStx = stWallSegs(I).ItWallLClm.b(J).StPoint.ptX
                wSty = stWallSegs(I).ItWallLClm.b(J).StPoint.ptY
                wEnx = stWallSegs(I).ItWallLClm.b(J).EnPoint.ptX
                wEny = stWallSegs(I).ItWallLClm.b(J).EnPoint.ptY

                stAllLine(cnt).StPoint.ptX = wStx
                stAllLine(cnt).StPoint.ptY = wSty
                stAllLine(cnt).EnPoint.ptX = wEnx
                stAllLine(cnt).EnPoint.ptY = wEny
                cnt = cnt + 1
            Next J

            For J = 0 To UBound(stWallSegs(I).ItWallRClm.b)
                wStx = stWallSegs(I).ItWallRClm.b(J).StPoint.ptX
                wSty = stWallSegs(I).ItWallRClm.b(J).StPoint.ptY
                wEnx = stWallSegs(I).ItWallRClm.b(J).EnPoint.ptX
                wEny = stWallSegs(I).ItWallRClm.b(J).EnPoint.ptY

                stAllLine(cnt).StPoint.ptX = wStx
                stAllLine(cnt).StPoint.ptY = wSty
                stAllLine(cnt).EnPoint.ptX = wEnx
                stAllLine(cnt).EnPoint.ptY = wEny
                cnt = cnt + 1
            Next J

            '---- 外周
            '-- 上辺
            wStx = stAddEdgLines(I).ItWallLClm.b(0).StPoint.ptX
            wSty = stAddEdgLines(I).ItWallLClm.b(0).StPoint.ptY
            wEnx = stAddEdgLines(I).ItWallLClm.b(0).EnPoint.ptX
            wEny = stAddEdgLines(I).ItWallLClm.b(0).EnPoint.ptY

            stAllLine(cnt).StPoint.ptX = wStx
            stAllLine(cnt).StPoint.ptY = wSty
            stAllLine(cnt).EnPoint.ptX = wEnx
            stAllLine(cnt).EnPoint.ptY = wEny
            cnt = cnt + 1

            wStx = stAddEdgLines(I).ItWallLClm.b(1).StPoint.ptX
            wSty = stAddEdgLines(I).ItWallLClm.b(1).StPoint.ptY
            wEnx = stAddEdgLines(I).ItWallLClm.b(1).EnPoint.ptX
            wEny = stAddEdgLines(I).ItWallLClm.b(1).EnPoint.ptY

            stAllLine(cnt).StPoint.ptX = wStx
            stAllLine(cnt).StPoint.ptY = wSty
            stAllLine(cnt).EnPoint.ptX = wEnx
            stAllLine(cnt).EnPoint.ptY = wEny
            cnt = cnt + 1

            '-- 左右辺
            wStx = stAddEdgLines(I).ItWallRClm.b(0).StPoint.ptX
            wSty = stAddEdgLines(I).ItWallRClm.b(0).StPoint.ptY
            wEnx = stAddEdgLines(I).ItWallRClm.b(0).EnPoint.ptX
            wEny = stAddEdgLines(I).ItWallRClm.b(0).EnPoint.ptY

            stAllLine(cnt).StPoint.ptX = wStx
            stAllLine(cnt).StPoint.ptY = wSty
            stAllLine(cnt).EnPoint.ptX = wEnx
            stAllLine(cnt).EnPoint.ptY = wEny
            cnt = cnt + 1

            wStx = stAddEdgLines(I).ItWallRClm.b(1).StPoint.ptX
            wSty = stAddEdgLines(I).ItWallRClm.b(1).StPoint.ptY
            wEnx = stAddEdgLines(I).ItWallRClm.b(1).EnPoint.ptX
            wEny = stAddEdgLines(I).ItWallRClm.b(1).EnPoint.ptY

            stAllLine(cnt).StPoint.ptX = wStx
            stAllLine(cnt).StPoint.ptY = wSty
            stAllLine(cnt).EnPoint.ptX = wEnx
            stAllLine(cnt).EnPoint.ptY = wEny
            cnt = cnt + 1
            '-- 上下辺
            wStx = stAddTrmLines(I).ItWallClm.b(0).StPoint.ptX
            wSty = stAddTrmLines(I).ItWallClm.b(0).StPoint.ptY
            wEnx = stAddTrmLines(I).ItWallClm.b(0).EnPoint.ptX
            wEny = stAddTrmLines(I).ItWallClm.b(0).EnPoint.ptY

            stAllLine(cnt).StPoint.ptX = wStx
            stAllLine(cnt).StPoint.ptY = wSty
            stAllLine(cnt).EnPoint.ptX = wEnx
            stAllLine(cnt).EnPoint.ptY = wEny
            cnt = cnt + 1

            wStx = stAddTrmLines(I).ItWallClm.b(1).StPoint.ptX
            wSty = stAddTrmLines(I).ItWallClm.b(1).StPoint.ptY
            wEnx = stAddTrmLines(I).ItWallClm.b(1).EnPoint.ptX
            wEny = stAddTrmLines(I).ItWallClm.b(1).EnPoint.ptY

            stAllLine(cnt).StPoint.ptX = wStx
            stAllLine(cnt).StPoint.ptY = wSty
            stAllLine(cnt).EnPoint.ptX = wEnx
            stAllLine(cnt).EnPoint.ptY = wEny
            cnt = cnt + 1

        Next I
        ' Trims to the used count; with no EachLine entries cnt is 0 and stAllLine becomes empty.
        ReDim Preserve stAllLine(cnt - 1)

    End Sub

    ''' <summary>
    ''' Each segment not yet reached by an earlier chain is probed along its normal. If the probe
    ''' crosses any segment, a chain is traced from that segment's end point, and closed chains
    ''' become stYukou polygons that are then filtered by area.
    ''' </summary>
    Public Sub YukouSquare()
        Dim RchPnt(3) As Double
        Dim I As Integer
        Dim J As Integer
        Dim UB As Integer
        Dim UB2 As Integer
        Dim wStx As Double
        Dim wSty As Double
        Dim wEnx As Double
        Dim wEny As Double
        Dim wStx2 As Double
        Dim wSty2 As Double
        Dim wEnx2 As Double
        Dim wEny2 As Double
        Dim xytuuka As Integer
        Dim StEn As Integer
        Dim cnt As Integer
        Dim PCnt As Integer
        Dim Vec As Vector
        Dim SeikiVectNo As Integer
        Dim Cha As Integer

        '交点する線分番号のリスト
        Dim XSecLinList As New List(Of Integer)
        '閉鎖空間データ格納配列の再定義
        '面積の計算結果
        Dim wSquare As Double

        ' Room for LineSum² + 1 closed chains; finding more throws.
        ReDim stYukou(LineSum ^ 2)

        UB = UBound(stAllLine)
        cnt = 0

        For I = 0 To UB

            ' Segments reached by any earlier trace, including failed ones, start no new trace, so
            ' a loop already found is not traced again from another of its segments.
            If I <> 0 And XSecLinList.Contains(I) Then Continue For

            xytuuka = 0
            wStx = stAllLine(I).StPoint.ptX
            wSty = stAllLine(I).StPoint.ptY
            wEnx = stAllLine(I).EnPoint.ptX
            wEny = stAllLine(I).EnPoint.ptY

            ' The probe runs from the midpoint along the MyCal.NormalVectorRC vector scaled by
            ' 100. It counts as crossing if JdgLineIntSec reports a crossing with any segment,
            ' including the segment itself.
            Vec.X = MyCal.NormalVectorRC(MyCal.AxisToVectorC(wStx, wSty, wEnx, wEny)).amtX
            Vec.Y = MyCal.NormalVectorRC(MyCal.AxisToVectorC(wStx, wSty, wEnx, wEny)).amtY
            '法線ベクトルの始終点を計算
            RchPnt(0) = (wStx + wEnx) / 2
            RchPnt(1) = (wSty + wEny) / 2
            RchPnt(2) = ((wStx + wEnx) / 2) + (Vec.X * 100)
            RchPnt(3) = ((wSty + wEny) / 2) + (Vec.Y * 100)

            '法線ベクトルと交わる外壁を計算
            For J = 0 To UB
                wStx2 = stAllLine(J).StPoint.ptX
                wSty2 = stAllLine(J).StPoint.ptY
                wEnx2 = stAllLine(J).EnPoint.ptX
                wEny2 = stAllLine(J).EnPoint.ptY
                If MyCal.JdgLineIntSec(RchPnt(0), RchPnt(1), RchPnt(2), RchPnt(3), wStx2, wSty2, wEnx2, wEny2) Then

                    '交点がある場合
                    xytuuka = 1

                End If

            Next J

            If xytuuka = 1 Then

                StEn = I
                SeikiVectNo = 0
                PCnt = 0
                ReDim stYukou(cnt).PolyLine(UB)
                ' Cha 1 means the chain leaves the current segment by its end point and Cha 2 by
                ' its start point, so segments join in either direction.
                Cha = 1
                ' One step a line at most, so PolyLine(UB) holds every point of a trace.
                While SeikiVectNo = 0 And PCnt <= UB

                    If Cha = 1 Then
                        wEnx = stAllLine(StEn).EnPoint.ptX
                        wEny = stAllLine(StEn).EnPoint.ptY

                    ElseIf Cha = 2 Then
                        wEnx = stAllLine(StEn).StPoint.ptX
                        wEny = stAllLine(StEn).StPoint.ptY

                    End If
                    '結合する線を探す
                    For J = 0 To UB
                        wStx2 = stAllLine(J).StPoint.ptX
                        wSty2 = stAllLine(J).StPoint.ptY
                        wEnx2 = stAllLine(J).EnPoint.ptX
                        wEny2 = stAllLine(J).EnPoint.ptY

                        ' Takes the first segment in index order whose start or end lies within
                        ' 0.1 of the current point on both axes. Example: with 0:(0,0)-(1000,0),
                        ' 1:(1000,0)-(1000,1000), 2:(1000,1000)-(0,1000) and 3:(0,1000)-(0,0),
                        ' tracing from I = 0 records (1000,0), (1000,1000), (0,1000) and (0,0).
                        ' The match on segment 0 then closes the chain with PCnt 4.
                        If StEn <> J And Math.Abs(wEnx - wStx2) < 0.1 And Math.Abs(wEny - wSty2) < 0.1 Then

                            stYukou(cnt).PolyLine(PCnt).ptX = wEnx
                            stYukou(cnt).PolyLine(PCnt).ptY = wEny

                            StEn = J
                            Cha = 1
                            XSecLinList.Add(J)
                            Exit For

                        ElseIf StEn <> J And Math.Abs(wEnx - wEnx2) < 0.1 And Math.Abs(wEny - wEny2) < 0.1 Then
                            stYukou(cnt).PolyLine(PCnt).ptX = wEnx
                            stYukou(cnt).PolyLine(PCnt).ptY = wEny

                            StEn = J
                            Cha = 2
                            XSecLinList.Add(J)
                            Exit For
                        End If


                    Next J

                    ' Closure is judged by a match that brings StEn back to I; J <= UB only when
                    ' the search found one. If the first step finds none, StEn is still I but the
                    ' trace is not closed. A failed search retries the same point until the step
                    ' limit.
                    If StEn = I And J <= UB Then SeikiVectNo = 1

                    PCnt = PCnt + 1

                End While


                ' A trace that hits the step limit is no room: cnt does not advance, so the next
                ' trace or the final cut drops its slot.
                If SeikiVectNo = 0 Then
                    ReDim stYukou(cnt).PolyLine(0)
                    Continue For

                Else
                    ReDim Preserve stYukou(cnt).PolyLine(PCnt - 1)

                End If

                cnt = cnt + 1

                '↑始点と終点がつながっていれば閉鎖空間を構成している

            End If

        Next I
        XSecLinList.Clear()

        '面積の計算
        ReDim Preserve stYukou(cnt - 1)
        UB = UBound(stYukou)
        cnt = 0

        For I = 0 To UB
            wSquare = NewSquareWork.AreaCal(stYukou(I).PolyLine)

            '不適当な面積の記録を削除 面積上限値
            If wSquare <= SqrSum Then
                stYukou(cnt).Square = wSquare
                stYukou(cnt).PolyLine = stYukou(I).PolyLine

                stYukou(cnt).FocusPnt = NewSquareWork.PolyAveragePnt(stYukou(cnt).PolyLine)

                cnt = cnt + 1

            End If

        Next


        '測定できた面積数を記録
        ReDim Preserve stYukou(cnt - 1)

    End Sub
End Class
