''' <summary>
''' Draws the wall segments in EachLine and the room labels in stSitsu onto a new bitmap, which then
''' replaces the PictureBox image. LineWrite fits the whole drawing into the box: it flips Y,
''' centres the bounding box of all wall endpoints and picks a stepped scale. It then places each
''' label at its room's FocusPnt using the same transform. RdctnMode chooses which labels are drawn
''' and in what colour. In mode 0, or any value other than 1 or 2, strings stored through
''' WarikomiStr replace room numbers, so boundary must size StrChng after stSitsu is filled and
''' before WarikomiStr or LineWrite use it.
''' </summary>
Public Class PictureBoxDraw
    Public Property MyPictureBox As PictureBox
    ''' <summary>
    ''' Mode 1 styles labels by Iland, mode 2 by the sign of Square, and any other value draws every
    ''' room number with StrChng overrides.
    ''' </summary>
    Public Property RdctnMode As Integer = 0   '描画モード（FigVwrからの呼び出し）

    ''' <summary>
    ''' Gives the name and override arrays the same upper bound as stSitsu, which must already be
    ''' allocated. ReDim without Preserve empties them, so strings set earlier by WarikomiStr are
    ''' lost and must be set again afterwards.
    ''' </summary>
    Sub boundary()
        ReDim stSitsuName(UBound(stSitsu))
        ReDim StrChng(UBound(stSitsu))
    End Sub
    ''' <summary>
    ''' Stores an override label for room index i, shown in red in the default mode instead of the
    ''' number i + 1; i must lie within the bound set by boundary.
    ''' </summary>
    Sub WarikomiStr(str As String, i As Integer)
        StrChng(i) = str
    End Sub
    Sub LineWrite()
        Dim i As Integer
        Dim j As Integer

        ' Half the box size in pixels; the centre of the drawing's bounding box is mapped onto
        ' this point.
        Dim winCenterX As Single = MyPictureBox.Width / 2 '画面中央x
        Dim winCenterY As Single = MyPictureBox.Height / 2 '画面中央y

        Dim moveX As Single
        Dim moveY As Single
        Dim zoom As Single
        Dim pnt_x As Single
        Dim pnt_y As Single
        Dim chr As String
        Dim MojiFont As Single
        Dim MojiPit As Single
        Dim Moj_Leng As Double

        ' 描画先とするImageオブジェクトを作成する
        Dim fig As New Bitmap(MyPictureBox.Width, MyPictureBox.Height)

        ' ImageオブジェクトのGraphicsオブジェクトを作成する
        Dim g As Graphics = Graphics.FromImage(fig)

        ' These start values act as minus and plus infinity for the extent search. If EachLine is
        ' empty they survive the loop, the extents come out negative and the zoom falls to the
        ' smallest step of 30.
        Dim PntX_Max As Single = -1000000
        Dim PntY_Max As Single = -1000000
        Dim PntX_Min As Single = 1000000
        Dim PntY_Min As Single = 1000000

        Dim XMax_tmp As Single
        Dim YMax_tmp As Single
        Dim XMin_tmp As Single
        Dim YMin_tmp As Single

        Dim LnPnt(3) As Double

        '全図面上に建物を書くための最大値の算定
        For i = 0 To UBound(EachLine)

            ' Y is negated to flip the drawing for screen coordinates, where Y grows downward;
            ' every later use of a point, FocusPnt included, applies the same flip.
            LnPnt(0) = EachLine(i).ItWall.StPoint.ptX
            LnPnt(1) = EachLine(i).ItWall.StPoint.ptY * -1
            LnPnt(2) = EachLine(i).ItWall.EnPoint.ptX
            LnPnt(3) = EachLine(i).ItWall.EnPoint.ptY * -1

            ' The names are reused: the Max pair holds the start point and the Min pair the end
            ' point, and both points are tested against the running maximum and minimum.
            XMax_tmp = LnPnt(0)
            YMax_tmp = LnPnt(1)
            XMin_tmp = LnPnt(2)
            YMin_tmp = LnPnt(3)

            If PntX_Max < XMax_tmp Then

                PntX_Max = XMax_tmp

            End If
            If PntX_Max < XMin_tmp Then

                PntX_Max = XMin_tmp

            End If
            If PntX_Min > XMax_tmp Then

                PntX_Min = XMax_tmp

            End If
            If PntX_Min > XMin_tmp Then

                PntX_Min = XMin_tmp

            End If

            If PntY_Max < YMax_tmp Then

                PntY_Max = YMax_tmp

            End If
            If PntY_Max < YMin_tmp Then

                PntY_Max = YMin_tmp

            End If
            If PntY_Min > YMax_tmp Then

                PntY_Min = YMax_tmp

            End If
            If PntY_Min > YMin_tmp Then

                PntY_Min = YMin_tmp

            End If

        Next

        moveX = (PntX_Max + PntX_Min) / 2
        moveY = (PntY_Max + PntY_Min) / 2

        ' Drawing units per pixel needed to fit each axis; the larger ratio is taken so that both
        ' axes fit.
        Dim x_length As Single = (PntX_Max - PntX_Min) / (winCenterX * 2)
        Dim y_length As Single = (PntY_Max - PntY_Min) / (winCenterY * 2)

        If x_length > y_length Then
            zoom = x_length 'ズーム倍率
        Else
            zoom = y_length
        End If

        ' Adds a 20% margin, then rounds up to the next fixed step. Example: a 24,000 by 12,000
        ' extent in a 400 by 300 box gives 60 and 40, and 60 × 1.2 = 72 snaps to 75. Any value
        ' from 800 up becomes 1000, the largest scale used.
        zoom = zoom * 1.2

        If zoom < 30 Then
            zoom = 30
        ElseIf zoom < 40 Then
            zoom = 40
        ElseIf zoom < 50 Then
            zoom = 50
        ElseIf zoom < 75 Then
            zoom = 75
        ElseIf zoom < 100 Then
            zoom = 100
        ElseIf zoom < 150 Then
            zoom = 150
        ElseIf zoom < 200 Then
            zoom = 200
        ElseIf zoom < 300 Then
            zoom = 300
        ElseIf zoom < 400 Then
            zoom = 400
        ElseIf zoom < 500 Then
            zoom = 500
        ElseIf zoom < 600 Then
            zoom = 600
        ElseIf zoom < 700 Then
            zoom = 700
        ElseIf zoom < 800 Then
            zoom = 800
        Else
            zoom = 1000
        End If

        Dim moveX_Pic As Single
        Dim moveY_Pic As Single

        ' The offset makes screen = (world - centre) / zoom + winCenter. Example: moveX 12,000,
        ' zoom 75 and winCenterX 200 give -40, so world x 12,000 maps to 160 + 40 = 200.
        moveX_Pic = (moveX / zoom) - winCenterX
        moveY_Pic = (moveY / zoom) - winCenterY

        '独立した建物を個別に書く
        j = UBound(EachLine)
        For i = 0 To j

            LnPnt(0) = EachLine(i).ItWall.StPoint.ptX
            LnPnt(1) = EachLine(i).ItWall.StPoint.ptY * -1
            LnPnt(2) = EachLine(i).ItWall.EnPoint.ptX
            LnPnt(3) = EachLine(i).ItWall.EnPoint.ptY * -1

            pnt_x = LnPnt(0)
            pnt_y = LnPnt(1)

            pnt_x = pnt_x / zoom - moveX_Pic
            pnt_y = pnt_y / zoom - moveY_Pic

            XMax_tmp = LnPnt(2)
            YMax_tmp = LnPnt(3)

            XMax_tmp = XMax_tmp / zoom - moveX_Pic
            YMax_tmp = YMax_tmp / zoom - moveY_Pic

            ' A segment is drawn only when none of its four screen coordinates is exactly 0.
            If pnt_x <> 0 And pnt_y <> 0 And XMax_tmp <> 0 And YMax_tmp <> 0 Then
                Dim p As New System.Drawing.Pen(System.Drawing.Color.Black, 1)
                p.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid

                g.DrawLine(p, pnt_x, pnt_y, XMax_tmp, YMax_tmp)
                p.Dispose()

            End If

        Next

        '室名を書く
        If stSitsu IsNot Nothing Then

            ' MojiFont is the font size and also the width assumed per character when centring.
            ' MojiPit is the row pitch used to stack label rows under a FocusPnt.
            j = UBound(stSitsu)
            MojiFont = 10
            MojiPit = 10

            '--- 描画モード 1

            If RdctnMode = 1 Then

                ' Mode 1 works in passes. Iland 0 rooms get a black number, then Iland 2 rooms a
                ' bold red number with a red area row. After the mode branches, Iland 1 rooms get
                ' blue labels.
                For i = 0 To j

                    If stSitsu(i).Iland = 0 Then

                        Dim Moji_X As Single = stSitsu(i).FocusPnt.ptX
                        Dim Moji_Y As Single = stSitsu(i).FocusPnt.ptY * -1

                        Dim fnt As Font
                        Dim br As SolidBrush
                        Dim intm As Integer

                        fnt = New Font("ＭＳ Ｐゴシック", MojiFont)
                        br = New SolidBrush(Color.Black)

                        ' Labels are 1-based: index i is shown as i + 1.
                        intm = i + 1
                        chr = intm.ToString
                        Moj_Leng = chr.Length

                        ' Centres the text by half its length times MojiFont across and half a
                        ' pitch down. Example: label "12" at screen x 200 starts at 200 - 10 =
                        ' 190.
                        Moji_X = Moji_X / zoom - moveX_Pic - ((MojiFont * Moj_Leng) / 2)
                        Moji_Y = Moji_Y / zoom - moveY_Pic - (MojiPit / 2)

                        g.DrawString(chr, fnt, br, Moji_X, Moji_Y)

                    End If

                Next

                For i = 0 To j

                    If stSitsu(i).Iland = 2 Then

                        Dim Moji_X As Single = stSitsu(i).FocusPnt.ptX
                        Dim Moji_Y As Single = stSitsu(i).FocusPnt.ptY * -1

                        Dim fnt As Font
                        Dim br As SolidBrush
                        Dim intx As Integer

                        fnt = New Font("ＭＳ Ｐゴシック", MojiFont, FontStyle.Bold)
                        br = New SolidBrush(Color.Red)

                        intx = i + 1
                        chr = intx.ToString
                        Moj_Leng = chr.Length

                        Moji_X = Moji_X / zoom - moveX_Pic - ((MojiFont * Moj_Leng) / 2)
                        Moji_Y = Moji_Y / zoom - moveY_Pic - (MojiPit / 2)

                        g.DrawString(chr, fnt, br, Moji_X, Moji_Y)

                    End If

                Next

                For i = 0 To j

                    If stSitsu(i).Iland = 2 Then

                        Dim Moji_X As Single = stSitsu(i).FocusPnt.ptX
                        Dim Moji_Y As Single = stSitsu(i).FocusPnt.ptY * -1

                        Dim fnt As Font
                        Dim br As SolidBrush

                        fnt = New Font("ＭＳ Ｐゴシック", MojiFont)
                        br = New SolidBrush(Color.Red)

                        ' Square is divided by 1,000,000, formatted with thousands separators and
                        ' at most two decimals, then given the ㎡ suffix; 12,345,678 gives
                        ' "12.35㎡". The row sits 1.25 pitches below the number.
                        chr = Format(stSitsu(i).Square / 1000000, "#,##0.##") & "㎡"
                        Moj_Leng = chr.Length

                        Moji_X = Moji_X / zoom - moveX_Pic - ((MojiFont * Moj_Leng) / 2)
                        Moji_Y = Moji_Y / zoom - moveY_Pic - (MojiPit / 2) + (MojiPit * 1.25)

                        g.DrawString(chr, fnt, br, Moji_X, Moji_Y)

                    End If

                Next

            ElseIf RdctnMode = 2 Then

                For i = 0 To j

                    ' Mode 2 styles by the sign of Square: positive gives a black number, negative
                    ' a bold red one, and a room with Square exactly 0 gets no label. Iland 1
                    ' rooms are pushed 2.5 pitches down.
                    If stSitsu(i).Square > 0 Then

                        Dim Moji_X As Single = stSitsu(i).FocusPnt.ptX
                        Dim Moji_Y As Single = stSitsu(i).FocusPnt.ptY * -1

                        Dim fnt As Font
                        Dim br As SolidBrush
                        Dim intv As Integer

                        fnt = New Font("ＭＳ Ｐゴシック", MojiFont)
                        br = New SolidBrush(Color.Black)

                        intv = i + 1
                        chr = intv.ToString
                        Moj_Leng = chr.Length

                        If stSitsu(i).Iland = 1 Then
                            Moji_X = Moji_X / zoom - moveX_Pic - ((MojiFont * Moj_Leng) / 2)
                            Moji_Y = Moji_Y / zoom - moveY_Pic - (MojiPit / 2) + (MojiPit * 2.5)

                        Else
                            Moji_X = Moji_X / zoom - moveX_Pic - ((MojiFont * Moj_Leng) / 2)
                            Moji_Y = Moji_Y / zoom - moveY_Pic - (MojiPit / 2)

                        End If


                        g.DrawString(chr, fnt, br, Moji_X, Moji_Y)

                    ElseIf stSitsu(i).Square < 0 Then
                        Dim Moji_X As Single = stSitsu(i).FocusPnt.ptX
                        Dim Moji_Y As Single = stSitsu(i).FocusPnt.ptY * -1

                        Dim fnt As Font
                        Dim br As SolidBrush
                        Dim intv As Integer

                        fnt = New Font("ＭＳ Ｐゴシック", MojiFont, FontStyle.Bold)
                        br = New SolidBrush(Color.Red)

                        intv = i + 1
                        chr = intv.ToString

                        Moj_Leng = chr.Length

                        If stSitsu(i).Iland = 1 Then
                            Moji_X = Moji_X / zoom - moveX_Pic - ((MojiFont * (Moj_Leng)) / 2)
                            Moji_Y = Moji_Y / zoom - moveY_Pic - (MojiPit / 2) + (MojiPit * 2.5)

                        Else
                            Moji_X = Moji_X / zoom - moveX_Pic - ((MojiFont * (Moj_Leng)) / 2)
                            Moji_Y = Moji_Y / zoom - moveY_Pic - (MojiPit / 2)

                        End If


                        g.DrawString(chr, fnt, br, Moji_X, Moji_Y)

                    End If

                Next

                ' This second pass adds the area row 1.25 pitches under the number; a negative
                ' Square is shown as a red "0㎡" instead of its value.
                For i = 0 To j

                    If stSitsu(i).Square > 0 Then

                        Dim Moji_X As Single = stSitsu(i).FocusPnt.ptX
                        Dim Moji_Y As Single = stSitsu(i).FocusPnt.ptY * -1

                        Dim fnt As Font
                        Dim br As SolidBrush

                        fnt = New Font("ＭＳ Ｐゴシック", MojiFont)
                        br = New SolidBrush(Color.Black)
                        chr = Format(stSitsu(i).Square / 1000000, "#,##0.##") & "㎡"
                        Moj_Leng = chr.Length

                        If stSitsu(i).Iland = 1 Then
                            Moji_X = Moji_X / zoom - moveX_Pic - ((MojiFont * Moj_Leng) / 2)
                            Moji_Y = Moji_Y / zoom - moveY_Pic - (MojiPit / 2) + (MojiPit * 1.25) + (MojiPit * 2.5)

                        Else
                            Moji_X = Moji_X / zoom - moveX_Pic - ((MojiFont * Moj_Leng) / 2)
                            Moji_Y = Moji_Y / zoom - moveY_Pic - (MojiPit / 2) + (MojiPit * 1.25)

                        End If

                        g.DrawString(chr, fnt, br, Moji_X, Moji_Y)

                    ElseIf stSitsu(i).Square < 0 Then

                        Dim Moji_X As Single = stSitsu(i).FocusPnt.ptX
                        Dim Moji_Y As Single = stSitsu(i).FocusPnt.ptY * -1

                        Dim fnt As Font
                        Dim br As SolidBrush

                        fnt = New Font("ＭＳ Ｐゴシック", MojiFont)
                        br = New SolidBrush(Color.Red)
                        chr = "0" & "㎡"
                        Moj_Leng = chr.Length

                        If stSitsu(i).Iland = 1 Then
                            Moji_X = Moji_X / zoom - moveX_Pic - ((MojiFont * Moj_Leng) / 2)
                            Moji_Y = Moji_Y / zoom - moveY_Pic - (MojiPit / 2) + (MojiPit * 1.25) + (MojiPit * 2.5)

                        Else
                            Moji_X = Moji_X / zoom - moveX_Pic - ((MojiFont * Moj_Leng) / 2)
                            Moji_Y = Moji_Y / zoom - moveY_Pic - (MojiPit / 2) + (MojiPit * 1.25)

                        End If

                        g.DrawString(chr, fnt, br, Moji_X, Moji_Y)

                    End If

                Next

            Else

                ' Every room is labelled here, and StrChng is read for each index of stSitsu, so
                ' it must have been sized by boundary.
                For i = 0 To j

                    Dim Moji_X As Single = stSitsu(i).FocusPnt.ptX
                    Dim Moji_Y As Single = stSitsu(i).FocusPnt.ptY * -1
                    Dim fnt As Font
                    Dim br As SolidBrush
                    Dim intn As Integer

                    fnt = New Font("ＭＳ Ｐゴシック", MojiFont)
                    br = New SolidBrush(Color.Black)

                    If StrChng(i) Is Nothing Then
                        intn = i + 1
                        chr = intn.ToString()
                    Else
                        chr = StrChng(i)
                        br = New SolidBrush(Color.Red)
                    End If

                    Moj_Leng = chr.Length

                    If StrChng(i) Is Nothing Then
                        Moji_X = Moji_X / zoom - moveX_Pic - ((MojiFont * Moj_Leng) / 2)
                    Else
                        ' An override is shifted half a character further left than the centred
                        ' position.
                        Moji_X = Moji_X / zoom - moveX_Pic - ((MojiFont * Moj_Leng) / 2) - (MojiFont / 2)
                    End If

                    ' In this mode Iland 1 rooms drop 1.25 pitches, not the 2.5 used in modes 1
                    ' and 2.
                    If stSitsu(i).Iland = 1 Then
                        Moji_Y = Moji_Y / zoom - moveY_Pic - (MojiPit / 2) + (MojiPit * 1.25)
                    Else
                        Moji_Y = Moji_Y / zoom - moveY_Pic - (MojiPit / 2)
                    End If


                    g.DrawString(chr, fnt, br, Moji_X, Moji_Y)
                Next

            End If


            ' This last mode 1 pass runs after the branches, so the blue Iland 1 labels are drawn
            ' over all the other labels of that mode.
            If RdctnMode = 1 Then

                j = UBound(stSitsu)
                MojiFont = 10
                MojiPit = 10

                For i = 0 To j

                    If stSitsu(i).Iland = 1 Then

                        Dim Moji_X As Single = stSitsu(i).FocusPnt.ptX
                        Dim Moji_Y As Single = stSitsu(i).FocusPnt.ptY * -1

                        Dim fnt As Font
                        Dim br As SolidBrush
                        Dim intx As Integer

                        fnt = New Font("ＭＳ Ｐゴシック", MojiFont, FontStyle.Bold)
                        br = New SolidBrush(Color.Blue)

                        intx = i + 1
                        chr = intx.ToString
                        Moj_Leng = chr.Length

                        Moji_X = Moji_X / zoom - moveX_Pic - ((MojiFont * Moj_Leng) / 2)
                        Moji_Y = Moji_Y / zoom - moveY_Pic - (MojiPit / 2) + (MojiPit * 2.5)

                        g.DrawString(chr, fnt, br, Moji_X, Moji_Y)

                    End If

                Next

                For i = 0 To j

                    If stSitsu(i).Iland = 1 Then

                        Dim Moji_X As Single = stSitsu(i).FocusPnt.ptX
                        Dim Moji_Y As Single = stSitsu(i).FocusPnt.ptY * -1

                        Dim fnt As Font
                        Dim br As SolidBrush

                        fnt = New Font("ＭＳ Ｐゴシック", MojiFont)
                        br = New SolidBrush(Color.Blue)
                        ' Builds "total㎡ (P㎡-C㎡)" from Square, Square_P and Square_C, each divided
                        ' by 1,000,000; 30,000,000, 32,000,000 and 2,000,000 give "30㎡ (32㎡-2㎡)".
                        ' The string is shifted two character widths right and sits 1.25 pitches
                        ' below the blue number.
                        chr = Format(stSitsu(i).Square / 1000000, "#,##0.##") & "㎡ " & "(" & Format((stSitsu(i).Square_P / 1000000), "#,##0.##") & "㎡" & "-" & Format((stSitsu(i).Square_C / 1000000), "#,##0.##") & "㎡)"
                        Moj_Leng = chr.Length

                        Moji_X = Moji_X / zoom - moveX_Pic - ((MojiFont * Moj_Leng) / 2) + (MojiFont * 2)
                        Moji_Y = Moji_Y / zoom - moveY_Pic - (MojiPit / 2) + (MojiPit * 1.25) + (MojiPit * 2.5)

                        g.DrawString(chr, fnt, br, Moji_X, Moji_Y)

                    End If

                Next

            End If

        End If

        ' The Graphics is released before the bitmap is handed over; the bitmap stays in use as
        ' the PictureBox image, and the one it replaces is released.
        g.Dispose()
        If MyPictureBox.Image IsNot Nothing Then MyPictureBox.Image.Dispose()
        MyPictureBox.Image = fig
    End Sub

End Class
