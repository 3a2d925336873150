''' <summary>
''' Reads a line-based drawing text file at sFilePathJ, learns its layer-group scales, text size
''' tables and coordinate lines, then rebuilds it with generated wall, opening, window, area,
''' room-name and dimension records. The three working methods share state through module-level
''' arrays and flags. TextIn loads sArrayJ, the current group, the line type, iLyrNm and iScale.
''' TextOut uses that state, cuts sArrayJ at its first '#' line and appends line records; TextOut2
''' appends text and dimension records and writes sArrayJ back to the same path, so they must run in
''' that order. Each record is written into the array's last slot, which then grows by one, so a
''' spare slot stays at the end until a closing '#' fills it.
''' </summary>
Public Class TextWork

    ''' <summary>
    ''' Scale of the target layer group, 1 divided by its iLyrNm entry; set in TextOut and only
    ''' compared there with iScale to decide whether to show the scale warning.
    ''' </summary>
    Private iCngScale As Double
    ''' <summary>
    ''' Both text sizes are set by TextOut from the hch and hcw tables, or the type 0/8 defaults of
    ''' width 0 and height 1, and read by TextOut2, which divides them by iScale to get drawing
    ''' sizes.
    ''' </summary>
    Private siTxtTypeH As Single    'TextTypeの高さ
    Private siTxtTypeW As Single    'TextTypeの幅

    ''' <summary>
    ''' Sixteen scale values from the file's hs line, indexed by layer group number 0 to 15, with
    ''' letters a to f mapping to 10 to 15. TextIn fills it through LayerSep and TextOut reads the
    ''' target group's entry, so TextIn must run first; a non-numeric token becomes 0 through Val.
    ''' </summary>
    Private iLyrNm(15) As Double
    ''' <summary>
    ''' When True, TextOut writes neither the lg/ly switch to the target layer nor any wall line, so
    ''' the opening lines that follow get no lg/ly line of their own before them.
    ''' </summary>
    Private _Intercept As Boolean = False
    ''' <summary>
    ''' The flag is fixed here; no other member of the class changes it.
    ''' </summary>
    Sub New(Intercept As Boolean)
        _Intercept = Intercept
    End Sub

    ''' <summary>
    ''' Chooses how TextOut writes walls: 1 writes one left and one right line per wall from
    ''' stWalls, 2 (the default) writes every segment from stWallSegs plus the optional edge and
    ''' trim lines, and any other value writes no wall lines.
    ''' </summary>
    Private _WorkMode As Integer = 2
    Public Property WorkMode As Integer
        Get
            ' クラス内プロパティの値を返す
            Return _WorkMode
        End Get
        Set(ByVal Value As Integer)
            ' クラス内プロパティの値を設定
            _WorkMode = Value
        End Set
    End Property
    ''' <summary>
    ''' TextOut2 writes the total floor area only when this equals 1 and TotalSq is nonzero; it
    ''' starts at 0, so the total stays off until a caller sets it.
    ''' </summary>
    Private _TotalFlg As Integer
    Public Property TotalFlg As Integer
        Get
            ' クラス内プロパティの値を返す
            Return _TotalFlg
        End Get
        Set(ByVal Value As Integer)
            ' クラス内プロパティの値を設定
            _TotalFlg = Value
        End Set
    End Property
    ''' <summary>
    ''' Unit suffix for room and total area text in TextOut2: 2 appends the caret form 'ｍ^u2', any
    ''' other value (default 1) appends the single ㎡ character. Effective-area text ignores this and
    ''' always uses ㎡.
    ''' </summary>
    Private _Jww_u2Flg As Integer = 1
    Public Property Jww_u2Flg As Integer
        Get
            ' クラス内プロパティの値を返す
            Return _Jww_u2Flg
        End Get
        Set(ByVal Value As Integer)
            ' クラス内プロパティの値を設定
            _Jww_u2Flg = Value
        End Set
    End Property

    ''' <summary>
    ''' Sets the shared iDecimal, which TextOut2 maps to 0 to 6 decimal places for every area
    ''' figure; a value outside 0 to 6 falls back to six places.
    ''' </summary>
    Sub ReplaceDecimal(num As Integer)
        iDecimal = num
    End Sub
    ''' <summary>
    ''' Sets the shared iCngTxtType: 0 keeps the text type of the file's last cn line, while any
    ''' other number replaces that cn line in TextOut and selects entry number minus 1 of the hcw
    ''' and hch tables.
    ''' </summary>
    Sub ReplaceTxtType(num As Integer)
        iCngTxtType = num
    End Sub
    ''' <summary>
    ''' Sets sFilePathJ, which TextIn reads and TextOut2 overwrites, so one file is both input and
    ''' output.
    ''' </summary>
    Sub ReplaceFilePathJ(str As String)
        sFilePathJ = str
    End Sub
    ''' <summary>
    ''' Sets SquareFlag, which turns on room area text in TextOut2 and also pushes effective-area
    ''' text 1.1 text heights further down.
    ''' </summary>
    Sub ReplaceSquareFlag(flg As Boolean)
        SquareFlag = flg
    End Sub
    ''' <summary>
    ''' Sets SitsuNameFlag; besides enabling room names, when effective areas are off it turns on
    ''' the offset that moves room area and name text down by 0.55 text heights.
    ''' </summary>
    Sub ReplaceSitsuNameFlag(flg As Boolean)
        SitsuNameFlag = flg
    End Sub
    ''' <summary>
    ''' Sets ScaleChkFlg; when True, TextOut skips the warning shown when the target group's scale
    ''' differs from the current group's scale.
    ''' </summary>
    Sub ScaleChkFlag(flg As Boolean)
        ScaleChkFlg = flg
    End Sub

    ''' <summary>
    ''' Splits an hs line into its 16 values. The first separator is searched from index 2, right
    ''' after the two-letter prefix, and each next space after the previous one; token i lies
    ''' between spaces i and i+1. The line must hold at least 16 space-separated values after the
    ''' prefix, since a missing space makes IndexOf return -1 and the later Substring offsets then
    ''' no longer match tokens.
    ''' </summary>
    Function LayerSep(ByVal sLayerScale As String) As String()
        Dim LayerLen As Integer
        Dim i As Integer

        Dim iSpace(15) As Integer
        ' A local array sharing the class field's name; it holds string tokens here and leaves the
        ' Double field unchanged.
        Dim iLyrNm(15) As String    'レイヤグループ番号

        LayerLen = sLayerScale.Length

        i = 0
        ' Uses 0-based IndexOf and Substring, unlike the 1-based InStr and Mid parsing in TextIn.
        iSpace(0) = sLayerScale.IndexOf(" ", 2)
        For i = 1 To 15
            iSpace(i) = sLayerScale.IndexOf(" ", iSpace(i - 1) + 1)
        Next

        For i = 0 To 14
            iLyrNm(i) = sLayerScale.Substring(iSpace(i) + 1, iSpace(i + 1) - iSpace(i) - 1)
        Next
        i = 15
        ' No +1 here, so the last token keeps its leading space; with the default line it is ' 1',
        ' which Val still reads as 1, while tokens 0 to 14 are each '100'.
        iLyrNm(i) = sLayerScale.Substring(iSpace(i))

        ' Returns all 16 tokens in group order, so callers can index the result by group number.
        LayerSep = iLyrNm
    End Function

    ''' <summary>
    ''' Loads the file into the shared sArrayJ and extracts what later steps need: sLayerG and
    ''' sLayerY from the last lg and ly lines, BscWght from the last lc line, every singly indented
    ''' coordinate line into iLine, and the hs scales into iLyrNm with iScale = 1 / scale of the
    ''' current group. It exits at once when CndMode_Text is -1. num returns UBound(iLine), which is
    ''' 0 both for one coordinate line and for none.
    ''' </summary>
    Sub TextIn(ByRef num As Integer)
        If CndMode_Text = -1 Then Exit Sub

        ' Any runtime error jumps to L0 and ends the sub silently, leaving num and whatever shared
        ' state was already set as they were.
        On Error GoTo L0        'Jwwファイルに所屋シフト線がなければ終了。

        Dim DataX(3) As Double    'シフトした点座標
        Dim DataY(3) As Double
        Dim i As Integer        '配列のカウント用
        Dim j As Integer        '構文中で示す
        Dim k As Integer        'シフトの点座標がある配列を入れる
        Dim p As Integer        'シフトがある回数
        Dim q As Integer        'ストリングの文字列長さ
        Dim cnt As Integer            '行指定カウンター
        Dim sTargetLine As String            '親画面リストボックスの行を知る
        Dim st As Integer            'スターティングレイヤーグループ番号
        Dim iBtwSp(3) As Integer            'スペースの位置を示す変数
        Dim r(4) As String                'シフト点座標の文字列
        Dim WinffLen As Integer            'winffファイルの行数   
        Dim Line_Start As Integer            '線始点座標
        Dim Line_End As Integer            '線終点座標
        Dim sTarget As String
        ' Read with Encoding.Default, the same encoding TextOut2 uses to write the file back, so
        ' non-ASCII text keeps one encoding across the round trip.
        sArrayJ = System.IO.File.ReadAllLines(sFilePathJ, System.Text.Encoding.Default)

        WinffLen = UBound(sArrayJ)

        k = 0

        WinffLen = UBound(sArrayJ)
        ' Only the last lg line counts and only its final character is kept, so the group must be
        ' one character; with no lg line sLayerG keeps whatever value it had.
        For i = 0 To WinffLen
            sTarget = sArrayJ(i)

            If Left(sTarget, 2) = "lg" Then
                sLayerG = Right(sTarget, 1)
            End If
        Next

        WinffLen = UBound(sArrayJ)
        For i = 0 To WinffLen
            sTarget = sArrayJ(i)

            If Left(sTarget, 2) = "ly" Then
                sLayerY = Right(sTarget, 1)
            End If
        Next

        WinffLen = UBound(sArrayJ)
        p = 0
        For i = 0 To WinffLen
            sTarget = sArrayJ(i)
            ' This first pass only counts singly indented lines to size iLine; lines indented by
            ' two or more spaces are not coordinate records.
            If Left(sTarget, 1) = " " And Left(sTarget, 2) <> "  " Then   '１文字目が半角スペースで、２文字目がスペースでない npara
                p = p + 1   'シフト座標のシフトがある行を数える
            End If
        Next

        ' With no coordinate lines iLine still gets one empty slot, so UBound below returns 0
        ' exactly as for a single line.
        If p <> 0 Then
            ReDim iLine(p - 1)
        Else
            ReDim iLine(0)
        End If

        k = 0
        For i = 0 To WinffLen
            sTarget = sArrayJ(i)
            If Left(sTarget, 1) = " " And Left(sTarget, 2) <> "  " Then   '１文字目が半角スペースで、２文字目がスペースでない npara
                q = Len(sTarget)    '文字数をカウント
                ' For a line such as ' 10 20 30 40' the four spaces found by 1-based InStr are at
                ' positions 1, 4, 7 and 10, the first being the leading space.
                j = 0    'シフトに使われる最後の点の座標を除く座標はシフト座標の後に半角スペースがある。
                '後ろに現れる半角スペースの４個を順に検索
                iBtwSp(0) = InStr(1, sTarget, " ", CompareMethod.Text) 'スペースの位置を示す変数を設定
                For j = 1 To 3
                    iBtwSp(j) = InStr(iBtwSp(j - 1) + 1, sTarget, " ", CompareMethod.Text)
                Next

                j = 0
                ' r(0) is just the leading space; r(1) to r(3) run from after one space up to and
                ' including the next, so for the example they are '10 ', '20 ' and '30 ', and Val
                ' ignores the trailing space.
                r(0) = Left(sTarget, iBtwSp(0))    'シフトレイヤーの名前を取得
                For j = 1 To 3
                    r(j) = Mid(sTarget, iBtwSp(j - 1) + 1, iBtwSp(j) - iBtwSp(j - 1))
                Next

                j = 4
                ' The last coordinate is the q - iBtwSp(3) characters after the fourth space: 12 -
                ' 10 = 2 characters, '40', in the example.
                r(4) = Right(sTarget, q - iBtwSp(j - 1))
                ' Stores start x, start y, end x and end y; a token that is not a number yields 0
                ' through Val.
                iLine(k).StPoint.ptX = Val(r(1))
                iLine(k).StPoint.ptY = Val(r(2))
                iLine(k).EnPoint.ptX = Val(r(3))
                iLine(k).EnPoint.ptY = Val(r(4))
                k = k + 1
            End If
            ' The last lc line's final character becomes BscWght, the line type TextOut switches
            ' back to before writing window side lines.
            If Left(sTarget, 2) = "lc" Then
                BscWght = Right(sTarget, 1)
            End If
        Next
        Dim c As Integer
        ' Maps the one-character group to an index 0 to 15: a to f in either case give 10 to 15
        ' like a hex digit, anything else goes through Val, so a non-numeric character gives 0.
        If sLayerG = "a" Or sLayerG = "A" Then
            c = 10
        ElseIf sLayerG = "b" Or sLayerG = "B" Then
            c = 11
        ElseIf sLayerG = "c" Or sLayerG = "C" Then
            c = 12
        ElseIf sLayerG = "d" Or sLayerG = "D" Then
            c = 13
        ElseIf sLayerG = "e" Or sLayerG = "E" Then
            c = 14
        ElseIf sLayerG = "f" Or sLayerG = "F" Then
            c = 15
        Else
            c = Val(sLayerG)
        End If

        Dim sLayerScale As String    'レイヤグループ縮尺
        ' Fallback used when the file has no hs line; when several exist, the last one wins.
        sLayerScale = "hs 100 100 100 100 100 100 100 100 100 100 100 100 100 100 100 1"
        For i = 0 To WinffLen
            sTarget = sArrayJ(i)
            If Left(sTarget, 2) = "hs" Then     ' レイヤグループ情報があることを示す "h" + 1文字目から2文字を区切りと認識して読みだす
                sLayerScale = sTarget
            End If
        Next

        k = 0
        Dim LayerScale() As String    'レイヤグループ縮尺
        Dim Scalei

        LayerScale = LayerSep(sLayerScale)

        ' Copies the 16 tokens into the class field iLyrNm as numbers; k starts at 0 so entry k
        ' matches group index k.
        For Each Scalei In LayerScale
            iLyrNm(k) = Val(Scalei)
            k = k + 1
        Next
        ' Example: group 3 with scale 100 gives iScale = 0.01, and TextOut2 divides text sizes by
        ' it, so a size of 3 becomes 300 in drawing coordinates.
        iScale = 1 / iLyrNm(c)

        ' Reports the upper bound, one less than the number of coordinate lines found.
        num = UBound(iLine)
L0:
    End Sub
    ''' <summary>
    ''' Prepares the line records in sArrayJ: checks the target group scale, reads the text size
    ''' tables, rewrites the cn line, cuts the array at its first '#' line and appends wall, opening
    ''' and window lines, then puts '#' in the spare slot. It needs TextIn to have run for sArrayJ,
    ''' iLyrNm and BscWght, and leaves siTxtTypeW and siTxtTypeH for TextOut2. It does not save the
    ''' file; TextOut2 does.
    ''' </summary>
    Sub TextOut()
        Dim DataX_N(15) As Double        'シフトした点座標
        Dim DataX(3) As Double        'シフトした点座標
        Dim DataY(3) As Double
        Dim i As Integer        '配列のカウント用
        Dim k As Integer        'シフトの点座標がある配列を入れる
        Dim j As Integer        '構文中で示す
        Dim p As Integer        'シフトがある回数
        Dim CurrnL2 As Integer            '既存ファイルの最終行を知る
        Dim WinffLen As Integer            'winffファイルの行数
        Dim sCurrnStr As String            'レイヤーバーの名称を種類別に表らす "hsa" 方眼レイヤーバー
        Dim CngingLno As Integer        '変更するスカラーレイヤー番号
        Dim CngLno As Integer            '変更するスカラーレイヤー番号はレイヤーグループで自由に操作可能な番号
        Dim CngingLGr As Integer        '変更する既存レイヤーグループ番号
        Dim KzLno As Integer            '既存ファイルのスカラーレイヤー番号
        Dim LayerNo As Integer            'レイヤーグループの番号
        Dim Jigo_Layr As Integer            '自動レイヤーグループ① -------- この通り書けばＯＫ
        Dim Jigo_Layr_2nd As Integer            '自動レイヤーグループ②
        Dim Zw_SCALE As Double            '用紙縮尺
        Dim Zw_SCALE_2nd As Double            '用紙縮尺
        Dim SCALE_TTL As Double            'スケールテーブル計算用
        Dim SCALE_2nd As Double
        Dim LineV(3) As String            'テキスト文字列に
        Dim TxtWgt As Integer            'カレントスタイルの線種を示す数字1-10
        Dim CngLine As String

        Dim CnStTyp As String
        Dim LinePrt(9) As String
        Dim LinePrt_2nd(9) As String
        Dim Srtnppn(9) As Integer    'スペースの位置
        Dim CngingLGrp As Integer    '変更する既存レイヤーグループ番号
        Dim NestLno As Integer        'ネストしているレイヤー番号
        Dim CurrnLY As Integer            '既存レイヤーY=1の番号を返す
        Dim sTarget As String

        CurrnL2 = UBound(sArrayJ)


        Dim d As Double

        ' Same character-to-index rule as in TextIn, applied to the target group sCngLayerG.
        If sCngLayerG = "a" Or sCngLayerG = "A" Then
            CngingLGrp = 10
        ElseIf sCngLayerG = "b" Or sCngLayerG = "B" Then
            CngingLGrp = 11
        ElseIf sCngLayerG = "c" Or sCngLayerG = "C" Then
            CngingLGrp = 12
        ElseIf sCngLayerG = "d" Or sCngLayerG = "D" Then
            CngingLGrp = 13
        ElseIf sCngLayerG = "e" Or sCngLayerG = "E" Then
            CngingLGrp = 14
        ElseIf sCngLayerG = "f" Or sCngLayerG = "F" Then
            CngingLGrp = 15
        Else
            CngingLGrp = Val(sCngLayerG)
        End If

        ' Example: target scale 50 gives iCngScale 0.02; if the current group has 100 (iScale
        ' 0.01) and ScaleChkFlg is False, the warning is shown, but the method still goes on and
        ' writes the records.
        iCngScale = 1 / iLyrNm(CngingLGrp)
        If ScaleChkFlg = False And iCngScale <> iScale Then
            MessageBox.Show("レイヤグループの縮尺が異なるため正しく描画できません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

        WinffLen = UBound(sArrayJ)
        ' iTxtType takes the final character of the last cn line, so only a single-digit type is
        ' read.
        For i = 0 To WinffLen
            sTarget = sArrayJ(i)

            If Left(sTarget, 2) = "cn" Then
                iTxtType = Right(sTarget, 1)
            End If
        Next

        WinffLen = UBound(sArrayJ)
        For i = 0 To WinffLen
            sTarget = sArrayJ(i)
            ' Parses the hcw line into ten per-type widths: the search starts at index 3, the
            ' space after the prefix, entries 0 to 8 lie between consecutive spaces, and entry 9
            ' runs to the end with its leading space. The hch loop below reads heights the same
            ' way.
            If Left(sTarget, 3) = "hcw" Then     ' レイヤーバーの目印
                p = sTarget.Length
                j = 0
                Srtnppn(0) = sTarget.IndexOf(" ", 3)
                For j = 1 To 9
                    Srtnppn(j) = sTarget.IndexOf(" ", Srtnppn(j - 1) + 1)
                Next
                j = 0
                For j = 1 To 9
                    LinePrt(j - 1) = sTarget.Substring(Srtnppn(j - 1) + 1, Srtnppn(j) - Srtnppn(j - 1) - 1)
                Next
                j = 10
                LinePrt(9) = sTarget.Substring(Srtnppn(j - 1))
            End If
        Next
        WinffLen = UBound(sArrayJ)
        For i = 0 To WinffLen
            sTarget = sArrayJ(i)
            If Left(sTarget, 3) = "hch" Then     ' レイヤーバーの目印
                p = sTarget.Length
                j = 0
                Srtnppn(0) = sTarget.IndexOf(" ", 3)
                For j = 1 To 9
                    Srtnppn(j) = sTarget.IndexOf(" ", Srtnppn(j - 1) + 1)
                Next
                j = 0
                For j = 1 To 9
                    LinePrt_2nd(j - 1) = sTarget.Substring(Srtnppn(j - 1) + 1, Srtnppn(j) - Srtnppn(j - 1) - 1)
                Next
                j = 10
                LinePrt_2nd(9) = sTarget.Substring(Srtnppn(j - 1))
            End If
        Next

        'スケーリングのため、iTxtTypeW X iTxtTypeH は　1 　で作成する場合が指定になっている
        If iCngTxtType = 0 Then
            ' Type n reads entry n - 1, so types 1 to 10 use indices 0 to 9. Only when the file's
            ' own type is used do types 0 and 8 skip the tables and give width 0 and height 1; a
            ' chosen iCngTxtType always reads the tables. The string entry converts to Single on
            ' assignment.
            If iTxtType = 0 Or iTxtType = 8 Then
                siTxtTypeW = 0
            Else
                siTxtTypeW = LinePrt(iTxtType - 1)
            End If
        Else
            siTxtTypeW = LinePrt(iCngTxtType - 1)
        End If

        If iCngTxtType = 0 Then
            If iTxtType = 0 Or iTxtType = 8 Then
                siTxtTypeH = 1
            Else
                siTxtTypeH = LinePrt_2nd(iTxtType - 1)
            End If
        Else
            siTxtTypeH = LinePrt_2nd(iCngTxtType - 1)
        End If
        ReDim Preserve sArrayD(4)           '追記用に外部ファイルをコピー
        sArrayD = System.IO.File.ReadAllLines(sFilePathD, System.Text.Encoding.Default)

        ' Shifting every line up one place and then shrinking by one drops the file's first line.
        ' The file needs at least two lines: a one-line file leaves an empty array, and the cn
        ' assignment below then throws for a chosen type.
        For i = 0 To CurrnL2 - 1   '文字列を横にシフトして、TextTypeに関する行を再定義
            sArrayJ(i) = sArrayJ(i + 1)                       'シフトしたテキスト文字列を新Jwwファイルに書くことで、
        Next      '文字タイプを変更する。
        ReDim Preserve sArrayJ(CurrnL2 - 1)
        CurrnL2 = UBound(sArrayJ)
        CurrnLY = 0

        ' CurrnLY ends at the last cn line of the shifted array, the line the chosen text type
        ' overwrites.
        For i = 0 To CurrnL2
            sTarget = sArrayJ(i)
            If Left(sTarget, 2) = "cn" Then
                CurrnLY = i                ' "cn"が出てくる行数
            End If
        Next
        ' Type 0 keeps the file's own cn line.
        If iCngTxtType <> 0 Then sArrayJ(CurrnLY) = "cn" & iCngTxtType

        CurrnLY = 0
        CurrnL2 = UBound(sArrayJ)
        ' Exit For stops at the first '#', so the ReDim below drops everything after it; if no
        ' line starts with '#', CurrnLY stays 0 and only the first line survives.
        For i = 0 To CurrnL2
            sTarget = sArrayJ(i)
            If Left(sTarget, 1) = "#" Then                ' "#"が行頭に有る場合はスキップ
                CurrnLY = i                ' "#"が出てくる行数
                Exit For
            End If

        Next
        ' From here each record goes into the last slot and the array then grows by one, so the
        ' '#' slot becomes the first write position and a blank slot is always left at the end.
        ReDim Preserve sArrayJ(CurrnLY)

        If _Intercept = False Then
            CurrnL2 = UBound(sArrayJ)
            ' Switches to the target group and layer before any wall line, so all wall lines
            ' follow this lg/ly pair.
            sArrayJ(CurrnL2) = "lg" & sCngLayerG    'ニュー　新しいレイヤグループ名
            ReDim Preserve sArrayJ(CurrnL2 + 1)

            CurrnL2 = UBound(sArrayJ)
            sArrayJ(CurrnL2) = "ly" & sCngLayerY    'シフト中は ly = 0 表示
            ReDim Preserve sArrayJ(CurrnL2 + 1)

            ' The loop count comes from EachLine while the data comes from stWalls or stWallSegs
            ' and the add-on arrays at the same index, so those must have at least as many
            ' entries. CurrnL2 is reused inside as the array end, which does not change the
            ' iteration count because VB evaluates a For limit once on entry.
            If CndMode_WLine = 0 Then
                CurrnL2 = UBound(EachLine)
                For i = 0 To CurrnL2
                    If WorkMode = 1 Then
                        DataX(0) = stWalls(i).ItWallL.StPoint.ptX : DataY(0) = stWalls(i).ItWallL.StPoint.ptY
                        DataX(1) = stWalls(i).ItWallL.EnPoint.ptX : DataY(1) = stWalls(i).ItWallL.EnPoint.ptY
                        CurrnL2 = UBound(sArrayJ)
                        ' A line record is four space-separated numbers, start x, start y, end x,
                        ' end y, each turned to text by CStr in the current culture.
                        sArrayJ(CurrnL2) = CStr(DataX(0)) & " " & CStr(DataY(0)) & " " &
                        CStr(DataX(1)) & " " & CStr(DataY(1))
                        ReDim Preserve sArrayJ(CurrnL2 + 1)

                        DataX(0) = stWalls(i).ItWallR.StPoint.ptX : DataY(0) = stWalls(i).ItWallR.StPoint.ptY
                        DataX(1) = stWalls(i).ItWallR.EnPoint.ptX : DataY(1) = stWalls(i).ItWallR.EnPoint.ptY
                        CurrnL2 = UBound(sArrayJ)
                        sArrayJ(CurrnL2) = CStr(DataX(0)) & " " & CStr(DataY(0)) & " " &
                        CStr(DataX(1)) & " " & CStr(DataY(1))
                        ReDim Preserve sArrayJ(CurrnL2 + 1)
                    ElseIf WorkMode = 2 Then
                        ' Every segment of the left and then the right column list is written; a
                        ' zero-length list writes nothing.
                        For ii As Integer = 0 To UBound(stWallSegs(i).ItWallLClm.b)
                            DataX(0) = stWallSegs(i).ItWallLClm.b(ii).StPoint.ptX : DataY(0) = stWallSegs(i).ItWallLClm.b(ii).StPoint.ptY
                            DataX(1) = stWallSegs(i).ItWallLClm.b(ii).EnPoint.ptX : DataY(1) = stWallSegs(i).ItWallLClm.b(ii).EnPoint.ptY
                            CurrnL2 = UBound(sArrayJ)
                            sArrayJ(CurrnL2) = CStr(DataX(0)) & " " & CStr(DataY(0)) & " " &
                            CStr(DataX(1)) & " " & CStr(DataY(1))
                            ReDim Preserve sArrayJ(CurrnL2 + 1)
                        Next
                        For ii As Integer = 0 To UBound(stWallSegs(i).ItWallRClm.b)

                            DataX(0) = stWallSegs(i).ItWallRClm.b(ii).StPoint.ptX : DataY(0) = stWallSegs(i).ItWallRClm.b(ii).StPoint.ptY
                            DataX(1) = stWallSegs(i).ItWallRClm.b(ii).EnPoint.ptX : DataY(1) = stWallSegs(i).ItWallRClm.b(ii).EnPoint.ptY
                            CurrnL2 = UBound(sArrayJ)
                            sArrayJ(CurrnL2) = CStr(DataX(0)) & " " & CStr(DataY(0)) & " " &
                            CStr(DataX(1)) & " " & CStr(DataY(1))
                            ReDim Preserve sArrayJ(CurrnL2 + 1)
                        Next
                        ' The two left edge lines, two right edge lines and two trim lines are
                        ' optional: a line whose four coordinates are all 0 counts as absent and
                        ' is not written.
                        DataX(0) = stAddEdgLines(i).ItWallLClm.b(0).StPoint.ptX : DataY(0) = stAddEdgLines(i).ItWallLClm.b(0).StPoint.ptY
                        DataX(1) = stAddEdgLines(i).ItWallLClm.b(0).EnPoint.ptX : DataY(1) = stAddEdgLines(i).ItWallLClm.b(0).EnPoint.ptY
                        If DataX(0) <> 0 Or DataY(0) <> 0 Or DataX(1) <> 0 Or DataY(1) <> 0 Then

                            CurrnL2 = UBound(sArrayJ)
                            sArrayJ(CurrnL2) = CStr(DataX(0)) & " " & CStr(DataY(0)) & " " &
                            CStr(DataX(1)) & " " & CStr(DataY(1))
                            ReDim Preserve sArrayJ(CurrnL2 + 1)
                        End If
                        DataX(0) = stAddEdgLines(i).ItWallLClm.b(1).StPoint.ptX : DataY(0) = stAddEdgLines(i).ItWallLClm.b(1).StPoint.ptY
                        DataX(1) = stAddEdgLines(i).ItWallLClm.b(1).EnPoint.ptX : DataY(1) = stAddEdgLines(i).ItWallLClm.b(1).EnPoint.ptY
                        If DataX(0) <> 0 Or DataY(0) <> 0 Or DataX(1) <> 0 Or DataY(1) <> 0 Then

                            CurrnL2 = UBound(sArrayJ)
                            sArrayJ(CurrnL2) = CStr(DataX(0)) & " " & CStr(DataY(0)) & " " &
                            CStr(DataX(1)) & " " & CStr(DataY(1))
                            ReDim Preserve sArrayJ(CurrnL2 + 1)
                        End If
                        DataX(0) = stAddEdgLines(i).ItWallRClm.b(0).StPoint.ptX : DataY(0) = stAddEdgLines(i).ItWallRClm.b(0).StPoint.ptY
                        DataX(1) = stAddEdgLines(i).ItWallRClm.b(0).EnPoint.ptX : DataY(1) = stAddEdgLines(i).ItWallRClm.b(0).EnPoint.ptY
                        If DataX(0) <> 0 Or DataY(0) <> 0 Or DataX(1) <> 0 Or DataY(1) <> 0 Then

                            CurrnL2 = UBound(sArrayJ)
                            sArrayJ(CurrnL2) = CStr(DataX(0)) & " " & CStr(DataY(0)) & " " &
                            CStr(DataX(1)) & " " & CStr(DataY(1))
                            ReDim Preserve sArrayJ(CurrnL2 + 1)
                        End If
                        DataX(0) = stAddEdgLines(i).ItWallRClm.b(1).StPoint.ptX : DataY(0) = stAddEdgLines(i).ItWallRClm.b(1).StPoint.ptY
                        DataX(1) = stAddEdgLines(i).ItWallRClm.b(1).EnPoint.ptX : DataY(1) = stAddEdgLines(i).ItWallRClm.b(1).EnPoint.ptY
                        If DataX(0) <> 0 Or DataY(0) <> 0 Or DataX(1) <> 0 Or DataY(1) <> 0 Then

                            CurrnL2 = UBound(sArrayJ)
                            sArrayJ(CurrnL2) = CStr(DataX(0)) & " " & CStr(DataY(0)) & " " &
                            CStr(DataX(1)) & " " & CStr(DataY(1))
                            ReDim Preserve sArrayJ(CurrnL2 + 1)
                        End If
                        DataX(0) = stAddTrmLines(i).ItWallClm.b(0).StPoint.ptX : DataY(0) = stAddTrmLines(i).ItWallClm.b(0).StPoint.ptY
                        DataX(1) = stAddTrmLines(i).ItWallClm.b(0).EnPoint.ptX : DataY(1) = stAddTrmLines(i).ItWallClm.b(0).EnPoint.ptY
                        If DataX(0) <> 0 Or DataY(0) <> 0 Or DataX(1) <> 0 Or DataY(1) <> 0 Then

                            CurrnL2 = UBound(sArrayJ)
                            sArrayJ(CurrnL2) = CStr(DataX(0)) & " " & CStr(DataY(0)) & " " &
                            CStr(DataX(1)) & " " & CStr(DataY(1))
                            ReDim Preserve sArrayJ(CurrnL2 + 1)
                        End If
                        DataX(0) = stAddTrmLines(i).ItWallClm.b(1).StPoint.ptX : DataY(0) = stAddTrmLines(i).ItWallClm.b(1).StPoint.ptY
                        DataX(1) = stAddTrmLines(i).ItWallClm.b(1).EnPoint.ptX : DataY(1) = stAddTrmLines(i).ItWallClm.b(1).EnPoint.ptY
                        If DataX(0) <> 0 Or DataY(0) <> 0 Or DataX(1) <> 0 Or DataY(1) <> 0 Then

                            CurrnL2 = UBound(sArrayJ)
                            sArrayJ(CurrnL2) = CStr(DataX(0)) & " " & CStr(DataY(0)) & " " &
                            CStr(DataX(1)) & " " & CStr(DataY(1))
                            ReDim Preserve sArrayJ(CurrnL2 + 1)
                        End If
                    End If
                Next
            End If
        End If

        ' Openings: each unit's Left and Right lines go under the last lg/ly written before them,
        ' then the layer switches to sCngLayerGT/sCngLayerYT with line type iTtgLnType for the
        ' Sikiri lines and, when KaikModMFlag or KaikModEFlag is set, the Center lines.
        If CndMode_Kaiko = 0 Then   '開口の処理
            If KaikoFlag = True Then
                ' Nothing means no openings were built; UBound on it would throw, so the whole
                ' block is skipped.
                If Not stTategu Is Nothing Then
                    CurrnL2 = UBound(stTategu)
                    For i = 0 To CurrnL2
                        DataX(0) = stTategu(i).Left.StPoint.ptX : DataY(0) = stTategu(i).Left.StPoint.ptY
                        DataX(1) = stTategu(i).Left.EnPoint.ptX : DataY(1) = stTategu(i).Left.EnPoint.ptY
                        CurrnL2 = UBound(sArrayJ)
                        sArrayJ(CurrnL2) = CStr(DataX(0)) & " " & CStr(DataY(0)) & " " &
                        CStr(DataX(1)) & " " & CStr(DataY(1))
                        ReDim Preserve sArrayJ(CurrnL2 + 1)

                        DataX(0) = stTategu(i).Right.StPoint.ptX : DataY(0) = stTategu(i).Right.StPoint.ptY
                        DataX(1) = stTategu(i).Right.EnPoint.ptX : DataY(1) = stTategu(i).Right.EnPoint.ptY
                        CurrnL2 = UBound(sArrayJ)
                        sArrayJ(CurrnL2) = CStr(DataX(0)) & " " & CStr(DataY(0)) & " " &
                        CStr(DataX(1)) & " " & CStr(DataY(1))
                        ReDim Preserve sArrayJ(CurrnL2 + 1)

                    Next

                    CurrnL2 = UBound(sArrayJ)
                    sArrayJ(CurrnL2) = "lg" & sCngLayerGT
                    ReDim Preserve sArrayJ(CurrnL2 + 1)

                    CurrnL2 = UBound(sArrayJ)
                    sArrayJ(CurrnL2) = "ly" & sCngLayerYT
                    ReDim Preserve sArrayJ(CurrnL2 + 1)

                    '開口線種設定

                    CurrnL2 = UBound(sArrayJ)
                    sArrayJ(CurrnL2) = "lc" & iTtgLnType
                    ReDim Preserve sArrayJ(CurrnL2 + 1)

                    ' Second pass over all openings, after the layer and line-type switch, so
                    ' every Sikiri and Center line lands on the opening layer.
                    For i = 0 To UBound(stTategu)
                        DataX(0) = stTategu(i).Sikiri.StPoint.ptX : DataY(0) = stTategu(i).Sikiri.StPoint.ptY
                        DataX(1) = stTategu(i).Sikiri.EnPoint.ptX : DataY(1) = stTategu(i).Sikiri.EnPoint.ptY
                        CurrnL2 = UBound(sArrayJ)
                        sArrayJ(CurrnL2) = CStr(DataX(0)) & " " & CStr(DataY(0)) & " " &
                        CStr(DataX(1)) & " " & CStr(DataY(1))
                        ReDim Preserve sArrayJ(CurrnL2 + 1)
                        If KaikModMFlag Or KaikModEFlag Then
                            DataX(0) = stTategu(i).Center.StPoint.ptX : DataY(0) = stTategu(i).Center.StPoint.ptY
                            DataX(1) = stTategu(i).Center.EnPoint.ptX : DataY(1) = stTategu(i).Center.EnPoint.ptY
                            CurrnL2 = UBound(sArrayJ)
                            sArrayJ(CurrnL2) = CStr(DataX(0)) & " " & CStr(DataY(0)) & " " &
                            CStr(DataX(1)) & " " & CStr(DataY(1))
                            ReDim Preserve sArrayJ(CurrnL2 + 1)
                        End If
                    Next
                End If
            End If
        End If

        ' Windows: on the opening layer with iTtgLnType each window gets its Sikiri line and two
        ' lines joining the Left and Right starts and the Left and Right ends; then the layer
        ' returns to sCngLayerG/sCngLayerY with BscWght from TextIn for the Left and Right lines.
        If CndMode_Mado = 0 Then  '窓の処理
            If MadoFlag = True Then
                If Not stMado Is Nothing Then
                    ' p holds the last window index and bounds both passes below.
                    p = UBound(stMado)

                    CurrnL2 = UBound(sArrayJ)
                    sArrayJ(CurrnL2) = "lg" & sCngLayerGT
                    ReDim Preserve sArrayJ(CurrnL2 + 1)

                    CurrnL2 = UBound(sArrayJ)
                    sArrayJ(CurrnL2) = "ly" & sCngLayerYT
                    ReDim Preserve sArrayJ(CurrnL2 + 1)

                    CurrnL2 = UBound(sArrayJ)
                    sArrayJ(CurrnL2) = "lc" & iTtgLnType
                    ReDim Preserve sArrayJ(CurrnL2 + 1)

                    For i = 0 To p
                        DataX(0) = stMado(i).Sikiri.StPoint.ptX : DataY(0) = stMado(i).Sikiri.StPoint.ptY
                        DataX(1) = stMado(i).Sikiri.EnPoint.ptX : DataY(1) = stMado(i).Sikiri.EnPoint.ptY
                        CurrnL2 = UBound(sArrayJ)
                        sArrayJ(CurrnL2) = CStr(DataX(0)) & " " & CStr(DataY(0)) & " " &
                        CStr(DataX(1)) & " " & CStr(DataY(1))
                        ReDim Preserve sArrayJ(CurrnL2 + 1)

                        DataX(0) = stMado(i).Left.StPoint.ptX : DataY(0) = stMado(i).Left.StPoint.ptY
                        DataX(1) = stMado(i).Right.StPoint.ptX : DataY(1) = stMado(i).Right.StPoint.ptY
                        CurrnL2 = UBound(sArrayJ)
                        sArrayJ(CurrnL2) = CStr(DataX(0)) & " " & CStr(DataY(0)) & " " &
                        CStr(DataX(1)) & " " & CStr(DataY(1))
                        ReDim Preserve sArrayJ(CurrnL2 + 1)

                        DataX(0) = stMado(i).Left.EnPoint.ptX : DataY(0) = stMado(i).Left.EnPoint.ptY
                        DataX(1) = stMado(i).Right.EnPoint.ptX : DataY(1) = stMado(i).Right.EnPoint.ptY
                        CurrnL2 = UBound(sArrayJ)
                        sArrayJ(CurrnL2) = CStr(DataX(0)) & " " & CStr(DataY(0)) & " " &
                        CStr(DataX(1)) & " " & CStr(DataY(1))
                        ReDim Preserve sArrayJ(CurrnL2 + 1)

                    Next

                    CurrnL2 = UBound(sArrayJ)
                    sArrayJ(CurrnL2) = "lg" & sCngLayerG
                    ReDim Preserve sArrayJ(CurrnL2 + 1)

                    CurrnL2 = UBound(sArrayJ)
                    sArrayJ(CurrnL2) = "ly" & sCngLayerY
                    ReDim Preserve sArrayJ(CurrnL2 + 1)

                    CurrnL2 = UBound(sArrayJ)
                    sArrayJ(CurrnL2) = "lc" & BscWght
                    ReDim Preserve sArrayJ(CurrnL2 + 1)

                    For i = 0 To p
                        DataX(0) = stMado(i).Left.StPoint.ptX : DataY(0) = stMado(i).Left.StPoint.ptY
                        DataX(1) = stMado(i).Left.EnPoint.ptX : DataY(1) = stMado(i).Left.EnPoint.ptY
                        CurrnL2 = UBound(sArrayJ)
                        sArrayJ(CurrnL2) = CStr(DataX(0)) & " " & CStr(DataY(0)) & " " &
                        CStr(DataX(1)) & " " & CStr(DataY(1))
                        ReDim Preserve sArrayJ(CurrnL2 + 1)

                        DataX(0) = stMado(i).Right.StPoint.ptX : DataY(0) = stMado(i).Right.StPoint.ptY
                        DataX(1) = stMado(i).Right.EnPoint.ptX : DataY(1) = stMado(i).Right.EnPoint.ptY
                        CurrnL2 = UBound(sArrayJ)
                        sArrayJ(CurrnL2) = CStr(DataX(0)) & " " & CStr(DataY(0)) & " " &
                        CStr(DataX(1)) & " " & CStr(DataY(1))
                        ReDim Preserve sArrayJ(CurrnL2 + 1)
                    Next
                End If
            End If
        End If

        ' Fills the spare slot with '#' without growing the array; TextOut2 overwrites this slot
        ' with its first record and writes its own closing '#'.
        CurrnL2 = UBound(sArrayJ)
        sArrayJ(CurrnL2) = "#"

    End Sub
    ''' <summary>
    ''' Appends text records for room areas, the total area, effective areas and room names, plus
    ''' dimension lines, circles and texts, then writes sArrayJ to sFilePathJ. It depends on TextOut
    ''' for siTxtTypeW and siTxtTypeH and on TextIn for iScale; table sizes divided by iScale give
    ''' drawing sizes. Text records take the form 'ch x y dx dy' followed by a double quote and the
    ''' text, with 1 0 as the horizontal direction.
    ''' </summary>
    Sub TextOut2()

        Dim DataX_N(15) As Double        'シフトした点座標
        Dim DataX(3) As Double        'シフトした点座標
        Dim DataY(3) As Double
        Dim DataZ(3) As Double
        Dim a As Double

        Dim i As Integer        '配列のカウント用
        Dim k As Integer        'シフトの点座標がある配列を入れる
        Dim j As Integer        '構文中で示す
        Dim p As Integer        'シフトがある回数
        Dim CurrnL2 As Integer        '既存ファイルの最終行を知る
        Dim CurrnLY As Integer        '既存レイヤーY=1の番号を返す
        Dim CurrntGo As Integer        'レイヤーグループの番号
        Dim iCurrntGroup As String        'レイヤーグループの番号 : ス－ルテーブル設定用
        Dim Fy As Double            '文字列縮尺
        Dim TxtPos_X As Double        'テキスト位置X
        Dim TxtPos_Y As Double        'テキスト位置Y
        Dim LinePrt() As String
        Dim LinePrt_2nd() As String
        Dim CngingLGrp As String        '変更する既存レイヤーグループ文字
        Dim CngingL As Integer        '変更する既存レイヤー番号
        Dim NestLno As Integer        'ネストしているレイヤー番号
        Dim dblSqTxtWrd As Double        '面積文字の幅
        Dim dblSqTxtHgt As Double        '面積文字の高さ
        Dim a10mX As Double            ' 近接判定に使う最大の壁厚
        Dim m As Integer            '既存ファイルの行番号
        Dim nU2 As Integer            '面積文字に平方を追加する変数
        Dim sSquareTxt As String
        Dim dblSquare As Double
        Dim CurrnLS As Integer            '既存ファイルの配列番号を示す
        Dim LayerStr As String
        Dim LayerG As String
        Dim LayerY As String
        Dim sLayerN()
        Dim iLayerN As String

        Dim LineV(3) As String
        Dim dpRate As Single
        Dim dpUSq_Offset As Single


        Dim iWork As Integer
        Dim iWork2 As Integer
        Dim lWork As Double
        Dim lWork2 As Double
        Dim dWork As Double
        Dim dWork2 As Double

        'まず文字の幅と高さをメートルから算出する。

        dpRate = 1.1

        ' dpRate is the line spacing factor. The offset is 1 only when room names are shown and
        ' effective areas are not; it moves room area and room name text down by 0.55 text
        ' heights, e.g. with height 300 the area baseline goes from 150 to 315 below its point and
        ' the name from 180 to 15 above.
        dpUSq_Offset = 0

        If SitsuNameFlag = True And YukouFlag = False Then
            dpUSq_Offset = 1
        End If


        ' 室面積文字を出力する
        If CndMode_Square = 0 Then
            ' Room area text: every room with nonzero Square gets one ch record around its
            ' FocusPnt; rooms with zero area are skipped.
            If SquareFlag = True Then
                k = UBound(stSitsu)
                For i = 0 To k
                    If stSitsu(i).Square <> 0 Then
                        ' Square is divided by 1,000,000 before formatting; with iDecimal 2, a
                        ' Square of 12,345,678 gives 12.345678, shown as '12.35' plus the unit
                        ' suffix.
                        dblSquare = stSitsu(i).Square / 1000000
                        If iDecimal = 0 Then
                            sSquareTxt = Format(dblSquare, "#,##0")    '０位まで
                        ElseIf iDecimal = 1 Then
                            sSquareTxt = Format(dblSquare, "#,##0.0")    '１位まで
                        ElseIf iDecimal = 2 Then
                            sSquareTxt = Format(dblSquare, "#,##0.00")    '２位まで
                        ElseIf iDecimal = 3 Then
                            sSquareTxt = Format(dblSquare, "#,##0.000")    '３位まで
                        ElseIf iDecimal = 4 Then
                            sSquareTxt = Format(dblSquare, "#,##0.0000")    '４位まで
                        ElseIf iDecimal = 5 Then
                            sSquareTxt = Format(dblSquare, "#,##0.00000")    '５位まで
                        ElseIf iDecimal = 6 Then
                            sSquareTxt = Format(dblSquare, "#,##0.000000")    '６位まで
                        Else
                            sSquareTxt = Format(dblSquare, "#,##0.000000")
                        End If

                        ' A negative area is shown as a plain 0 with the unit and no decimals.
                        If dblSquare < 0 Then
                            If Jww_u2Flg = 2 Then
                                sSquareTxt = "0ｍ^u2"
                            Else
                                sSquareTxt = "0㎡"
                            End If
                        Else
                            If Jww_u2Flg = 2 Then
                                sSquareTxt = sSquareTxt + "ｍ^u2"
                            Else
                                sSquareTxt = sSquareTxt + "㎡"
                            End If
                        End If

                        ' Half of the text's width: each character counts as half the type width,
                        ' the sum is divided by iScale and halved. Example: '12.35㎡' has 6
                        ' characters; width 3 and iScale 0.01 give 6 × 3 / 2 / 0.01 / 2 = 450, so
                        ' the text starts 450 left of the point.
                        dblSqTxtWrd = Len(sSquareTxt) * siTxtTypeW / 2 / iScale / 2    'テキスト全体の幅の半値
                        dblSqTxtHgt = siTxtTypeH / iScale / 2 + dpUSq_Offset * (siTxtTypeH / iScale) * dpRate / 2
                        ' Rooms with Iland = 1 move their text down by 1.25 text heights, 375 with
                        ' height 300; room names below use the same rule.
                        If stSitsu(i).Iland = 1 Then
                            TxtPos_X = stSitsu(i).FocusPnt.ptX
                            TxtPos_Y = stSitsu(i).FocusPnt.ptY - siTxtTypeH / iScale * 1.25
                        Else
                            TxtPos_X = stSitsu(i).FocusPnt.ptX
                            TxtPos_Y = stSitsu(i).FocusPnt.ptY
                        End If

                        ' Writes into the spare last slot and then grows the array, keeping one
                        ' blank slot at the end.
                        j = UBound(sArrayJ)
                        sArrayJ(j) = "ch " &
                        CStr(TxtPos_X - dblSqTxtWrd) & " " &
                        CStr(TxtPos_Y - dblSqTxtHgt) & " " &
                        CStr(1) & " " &
                        CStr(0) & " " & """" & sSquareTxt
                        ReDim Preserve sArrayJ(j + 1)
                    End If
                Next

                ' The total uses the same decimal rule, is prefixed '床面積：', has no name offset and
                ' is centred horizontally on stWholeSum.FocusPnt.
                If TotalSq <> 0 Then
                    If TotalFlg = 1 Then
                        dblSquare = TotalSq / 1000000
                        If iDecimal = 0 Then
                            sSquareTxt = Format(dblSquare, "#,##0")    '０位まで
                        ElseIf iDecimal = 1 Then
                            sSquareTxt = Format(dblSquare, "#,##0.0")    '１位まで
                        ElseIf iDecimal = 2 Then
                            sSquareTxt = Format(dblSquare, "#,##0.00")    '２位まで
                        ElseIf iDecimal = 3 Then
                            sSquareTxt = Format(dblSquare, "#,##0.000")    '３位まで
                        ElseIf iDecimal = 4 Then
                            sSquareTxt = Format(dblSquare, "#,##0.0000")    '４位まで
                        ElseIf iDecimal = 5 Then
                            sSquareTxt = Format(dblSquare, "#,##0.00000")    '５位まで
                        ElseIf iDecimal = 6 Then
                            sSquareTxt = Format(dblSquare, "#,##0.000000")    '６位まで
                        Else
                            sSquareTxt = Format(dblSquare, "#,##0.000000")
                        End If

                        If Jww_u2Flg = 2 Then
                            sSquareTxt = "床面積：" + sSquareTxt + "ｍ^u2"
                        Else
                            sSquareTxt = "床面積：" + sSquareTxt + "㎡"
                        End If

                        dblSqTxtWrd = Len(sSquareTxt) * siTxtTypeW / 2 / iScale / 2    'テキスト全体の幅の半値
                        dblSqTxtHgt = siTxtTypeH / iScale / 2

                        ' Raised 2.5 text heights and then lowered half a height by dblSqTxtHgt,
                        ' so its baseline sits 2 text heights above the point.
                        TxtPos_X = stWholeSum.FocusPnt.ptX
                        TxtPos_Y = stWholeSum.FocusPnt.ptY + siTxtTypeH / iScale * 2.5

                        j = UBound(sArrayJ)
                        sArrayJ(j) = "ch " &
                            CStr(TxtPos_X - dblSqTxtWrd) & " " &
                            CStr(TxtPos_Y - dblSqTxtHgt) & " " &
                            CStr(1) & " " &
                            CStr(0) & " " & """" & sSquareTxt
                        ReDim Preserve sArrayJ(j + 1)
                    End If
                End If
            End If
        End If

        ' Effective areas: labels whose points lie close together are thinned out so that only one
        ' label of each close pair is written.
        If CndMode_Yukou = 0 Then
            If YukouFlag = True Then


                ' a10mX becomes the largest WallWide in stAxis and serves as the closeness limit
                ' on x and on y separately.
                a10mX = 0
                k = UBound(stAxis)
                For i = 0 To k
                    If stAxis(i).WallWide > a10mX Then
                        a10mX = stAxis(i).WallWide
                    End If
                Next


                Dim LinkPnt(UBound(stYukou)) As Integer


                Dim ii As Integer

                ' LinkPnt(i) ends as the first other label with nonzero Square whose point is
                ' within a10mX on both axes, or -1. The Else resets it to -1 on each miss, but
                ' Exit For keeps the first hit.
                For i = 0 To UBound(stYukou)
                    TxtPos_X = stYukou(i).FocusPnt.ptX
                    TxtPos_Y = stYukou(i).FocusPnt.ptY
                    For ii = 0 To UBound(stYukou)
                        DataX(0) = stYukou(ii).FocusPnt.ptX
                        DataY(0) = stYukou(ii).FocusPnt.ptY

                        If i <> ii And stYukou(ii).Square <> 0 And Math.Abs(TxtPos_X - DataX(0)) < a10mX And Math.Abs(TxtPos_Y - DataY(0)) < a10mX Then
                            LinkPnt(i) = ii
                            Exit For
                        Else
                            LinkPnt(i) = -1
                        End If
                    Next
                Next

                ' Of two linked labels the larger area is dropped, and this changes stYukou
                ' itself. Example: label 0 with 20,000,000 links to label 1 with 18,000,000 and is
                ' set to 0; when label 1 is checked its link now holds 0, the DataX(1) <> 0 test
                ' fails and label 1 stays.
                For i = 0 To UBound(stYukou)
                    If LinkPnt(i) <> -1 Then
                        DataX(0) = stYukou(i).Square
                        DataX(1) = stYukou(LinkPnt(i)).Square
                        If DataX(1) <> 0 And DataX(0) > DataX(1) Then
                            stYukou(i).Square = 0
                        End If
                    End If
                Next

                For i = 0 To UBound(stYukou)
                    If stYukou(i).Square <> 0 Then
                        dblSquare = stYukou(i).Square / 1000000
                        If iDecimal = 0 Then
                            sSquareTxt = Format(dblSquare, "#,##0")    '０位まで
                        ElseIf iDecimal = 1 Then
                            sSquareTxt = Format(dblSquare, "#,##0.0")    '１位まで
                        ElseIf iDecimal = 2 Then
                            sSquareTxt = Format(dblSquare, "#,##0.00")    '２位まで
                        ElseIf iDecimal = 3 Then
                            sSquareTxt = Format(dblSquare, "#,##0.000")    '３位まで
                        ElseIf iDecimal = 4 Then
                            sSquareTxt = Format(dblSquare, "#,##0.0000")    '４位まで
                        ElseIf iDecimal = 5 Then
                            sSquareTxt = Format(dblSquare, "#,##0.00000")    '５位まで
                        ElseIf iDecimal = 6 Then
                            sSquareTxt = Format(dblSquare, "#,##0.000000")    '６位まで
                        Else
                            sSquareTxt = Format(dblSquare, "#,##0.000000")
                        End If
                        ' Effective areas are wrapped in parentheses and always take the ㎡ suffix,
                        ' whatever Jww_u2Flg holds.
                        sSquareTxt = "(" & sSquareTxt & "㎡)"

                        dblSqTxtWrd = Len(sSquareTxt) * siTxtTypeW / 2 / iScale / 2    'テキスト全体の幅の半値
                        ' A True SquareFlag counts as -1 in this arithmetic, so the subtraction
                        ' adds 1.1 text heights: with height 300 the baseline sits 150 + 330 = 480
                        ' below the point, under the room area text; with SquareFlag False it sits
                        ' 150 below.
                        dblSqTxtHgt = (siTxtTypeH / iScale) / 2 - SquareFlag * (siTxtTypeH / iScale) * dpRate
                        TxtPos_X = stYukou(i).FocusPnt.ptX                  'テキスト挿入点座標
                        TxtPos_Y = stYukou(i).FocusPnt.ptY

                        j = UBound(sArrayJ)
                        sArrayJ(j) = "ch " &
                            CStr(TxtPos_X - dblSqTxtWrd) & " " &
                            CStr(TxtPos_Y - dblSqTxtHgt) & " " &
                            CStr(1) & " " &
                            CStr(0) & " " & """" & sSquareTxt
                        ReDim Preserve sArrayJ(j + 1)
                    End If
                Next
            End If
        End If

        ' 室名文字を出力する
        If CndMode_SitsuName = 0 Then
            ' Room names: each stSitsuName entry gets a ch record around its Position; the width
            ' here counts each character as the full type width, without the extra halving used
            ' for area figures.
            If SitsuNameFlag = True Then    ' 室名称対応
                If Not stSitsuName Is Nothing Then
                    k = UBound(stSitsuName)
                    For i = 0 To k
                        sSquareTxt = stSitsuName(i).Name
                        dblSqTxtWrd = Len(sSquareTxt) * siTxtTypeW / iScale / 2    'テキスト全体の幅の半値
                        ' Relative to Position the baseline drops 0.5 - 1.1 + 0.55 × offset text
                        ' heights, so it sits 0.6 heights above without the offset and 0.05 above
                        ' with it, 180 and 15 for height 300.
                        dblSqTxtHgt = (siTxtTypeH / iScale) / 2 - (siTxtTypeH / iScale) * dpRate + dpUSq_Offset * (siTxtTypeH / iScale) * dpRate / 2
                        ' Iland is read from stSitsu at the name's index, so stSitsu must have at
                        ' least as many entries as stSitsuName.
                        If stSitsu(i).Iland = 1 Then
                            TxtPos_X = stSitsuName(i).Position.ptX
                            TxtPos_Y = stSitsuName(i).Position.ptY - siTxtTypeH / iScale * 1.25
                        Else
                            TxtPos_X = stSitsuName(i).Position.ptX
                            TxtPos_Y = stSitsuName(i).Position.ptY
                        End If

                        j = UBound(sArrayJ)
                        sArrayJ(j) = "ch " &
                            CStr(TxtPos_X - dblSqTxtWrd) & " " &
                            CStr(TxtPos_Y - dblSqTxtHgt) & " " &
                            CStr(1) & " " &
                            CStr(0) & " " & """" & sSquareTxt
                        ReDim Preserve sArrayJ(j + 1)
                    Next
                End If
            End If
        End If

        ' Dimensions: switch to sCngLayerGS/sCngLayerYS with line type iSnpLnType, then for each
        ' of the X, Y and W axis sets that has at least two axes write its two main lines, one
        ' extension line and one circle per point, and the distance texts.
        If SunpoFlag = True Then

            j = UBound(sArrayJ)
            sArrayJ(j) = "lg" & sCngLayerGS
            ReDim Preserve sArrayJ(j + 1)


            j = UBound(sArrayJ)
            sArrayJ(j) = "ly" & sCngLayerYS
            ReDim Preserve sArrayJ(j + 1)

            j = UBound(sArrayJ)
            sArrayJ(j) = "lc" & iSnpLnType
            ReDim Preserve sArrayJ(j + 1)


            ' EdgeCR of the set is the radius of every circle written for it.
            If Not XAxis Is Nothing AndAlso UBound(XAxis) > 0 Then
                dWork = stSunpoX.EdgeCR

                DataX(0) = stSunpoX.Main.StPoint.ptX : DataY(0) = stSunpoX.Main.StPoint.ptY
                DataX(1) = stSunpoX.Main.EnPoint.ptX : DataY(1) = stSunpoX.Main.EnPoint.ptY
                j = UBound(sArrayJ)
                sArrayJ(j) = CStr(DataX(0)) & " " & CStr(DataY(0)) & " " &
                    CStr(DataX(1)) & " " & CStr(DataY(1))
                ReDim Preserve sArrayJ(j + 1)
                DataX(0) = stSunpoX.Main2.StPoint.ptX : DataY(0) = stSunpoX.Main2.StPoint.ptY
                DataX(1) = stSunpoX.Main2.EnPoint.ptX : DataY(1) = stSunpoX.Main2.EnPoint.ptY
                j = UBound(sArrayJ)
                sArrayJ(j) = CStr(DataX(0)) & " " & CStr(DataY(0)) & " " &
                    CStr(DataX(1)) & " " & CStr(DataY(1))
                ReDim Preserve sArrayJ(j + 1)

                For i = 0 To UBound(stSunpoX.EachPnt)
                    DataX(0) = stSunpoX.EachPnt(i).StPoint.ptX : DataY(0) = stSunpoX.EachPnt(i).StPoint.ptY
                    DataX(1) = stSunpoX.EachPnt(i).EnPoint.ptX : DataY(1) = stSunpoX.EachPnt(i).EnPoint.ptY
                    j = UBound(sArrayJ)
                    sArrayJ(j) = CStr(DataX(0)) & " " & CStr(DataY(0)) & " " &
                        CStr(DataX(1)) & " " & CStr(DataY(1))
                    ReDim Preserve sArrayJ(j + 1)

                    j = UBound(sArrayJ)
                    ' Circle record: 'ci', the centre at the extension line's start, radius dWork
                    ' and a span from 0 to 360.
                    sArrayJ(j) = "ci" & " " & CStr(DataX(0)) & " " & CStr(DataY(0)) & " " &
                        CStr(dWork) & " " & CStr(0) & " " & CStr(360)
                    ReDim Preserve sArrayJ(j + 1)

                    ' Point 0 has no previous point, so texts start at i = 1, and the point at
                    ' UBound - 1 is also skipped. Dstns(i) is placed around the midpoint between
                    ' this point's start and the previous point's start.
                    If i > 0 And i <> UBound(stSunpoX.EachPnt) - 1 Then
                        DataX(1) = stSunpoX.EachPnt(i - 1).StPoint.ptX
                        DataY(1) = stSunpoX.EachPnt(i - 1).StPoint.ptY
                        '中間点の座標を算定
                        DataX(2) = (DataX(0) + DataX(1)) / 2
                        DataY(2) = (DataY(0) + DataY(1)) / 2
                        '寸法文字出力
                        sSquareTxt = Format(stSunpoX.Dstns(i), "0")
                        dWork2 = Math.Round(Math.Sqrt((DataX(0) - DataX(1)) ^ 2 + (DataY(0) - DataY(1)) ^ 2), 0)
                        ' The direction runs from the previous start to this one and is flipped,
                        ' with the two AxisToUnitC values, when it points down-left, steeply
                        ' down-right (|dy/dx| > 1) or shallowly up-left (|dy/dx| < 1). Example:
                        ' (200, -1000) has ratio 5 and becomes (-200, 1000); (-1000, -10) becomes
                        ' (1000, 10). A zero dx or dy meets no branch and is kept.
                        DataZ(0) = DataX(0) - DataX(1)
                        DataZ(1) = DataY(0) - DataY(1)
                        DataZ(2) = MyCal.AxisToUnitC(DataX(0), DataY(0), DataX(1), DataY(1)).amtX
                        DataZ(3) = MyCal.AxisToUnitC(DataX(0), DataY(0), DataX(1), DataY(1)).amtY
                        If DataZ(0) < 0 And DataZ(1) < 0 Then
                            DataZ(0) = DataZ(0) * -1
                            DataZ(1) = DataZ(1) * -1
                            DataZ(2) = DataZ(2) * -1
                            DataZ(3) = DataZ(3) * -1
                        ElseIf DataZ(0) > 0 And DataZ(1) < 0 Then
                            If Math.Abs(DataZ(1) / DataZ(0)) > 1 Then
                                DataZ(0) = DataZ(0) * -1
                                DataZ(1) = DataZ(1) * -1
                                DataZ(2) = DataZ(2) * -1
                                DataZ(3) = DataZ(3) * -1
                            End If
                        ElseIf DataZ(0) < 0 And DataZ(1) > 0 Then
                            If Math.Abs(DataZ(1) / DataZ(0)) < 1 Then
                                DataZ(0) = DataZ(0) * -1
                                DataZ(1) = DataZ(1) * -1
                                DataZ(2) = DataZ(2) * -1
                                DataZ(3) = DataZ(3) * -1
                            End If
                        End If

                        ' The midpoint is shifted by the AxisToUnitC values times a quarter of the
                        ' text length: '3600' with width 3 and iScale 0.01 gives 4 × 3 / 0.01 / 2
                        ' / 2 = 300 times those values. The unscaled difference itself becomes the
                        ' ch direction.
                        DataX(2) = DataX(2) + DataZ(2) * (Len(sSquareTxt) * siTxtTypeW / iScale) / 2 / 2
                        DataY(2) = DataY(2) + DataZ(3) * (Len(sSquareTxt) * siTxtTypeW / iScale) / 2 / 2

                        j = UBound(sArrayJ)
                        sArrayJ(j) = "ch " & CStr(DataX(2)) + " " + CStr(DataY(2)) + " " +
                                CStr(DataZ(0)) & " " & CStr(DataZ(1)) & " " & """" & sSquareTxt
                        ReDim Preserve sArrayJ(j + 1)
                    End If

                Next
            End If
            ' The Y set repeats the X steps with stSunpoY, including the direction flips and the
            ' skipped first and second-to-last points.
            If Not YAxis Is Nothing AndAlso UBound(YAxis) > 0 Then
                dWork = stSunpoY.EdgeCR

                DataX(0) = stSunpoY.Main.StPoint.ptX : DataY(0) = stSunpoY.Main.StPoint.ptY
                DataX(1) = stSunpoY.Main.EnPoint.ptX : DataY(1) = stSunpoY.Main.EnPoint.ptY
                j = UBound(sArrayJ)
                sArrayJ(j) = CStr(DataX(0)) & " " & CStr(DataY(0)) & " " &
                    CStr(DataX(1)) & " " & CStr(DataY(1))
                ReDim Preserve sArrayJ(j + 1)
                DataX(0) = stSunpoY.Main2.StPoint.ptX : DataY(0) = stSunpoY.Main2.StPoint.ptY
                DataX(1) = stSunpoY.Main2.EnPoint.ptX : DataY(1) = stSunpoY.Main2.EnPoint.ptY
                j = UBound(sArrayJ)
                sArrayJ(j) = CStr(DataX(0)) & " " & CStr(DataY(0)) & " " &
                    CStr(DataX(1)) & " " & CStr(DataY(1))
                ReDim Preserve sArrayJ(j + 1)

                For i = 0 To UBound(stSunpoY.EachPnt)
                    DataX(0) = stSunpoY.EachPnt(i).StPoint.ptX : DataY(0) = stSunpoY.EachPnt(i).StPoint.ptY
                    DataX(1) = stSunpoY.EachPnt(i).EnPoint.ptX : DataY(1) = stSunpoY.EachPnt(i).EnPoint.ptY
                    j = UBound(sArrayJ)
                    sArrayJ(j) = CStr(DataX(0)) & " " & CStr(DataY(0)) & " " &
                        CStr(DataX(1)) & " " & CStr(DataY(1))
                    ReDim Preserve sArrayJ(j + 1)

                    j = UBound(sArrayJ)
                    sArrayJ(j) = "ci" & " " & CStr(DataX(0)) & " " & CStr(DataY(0)) & " " &
                        CStr(dWork) & " " & CStr(0) & " " & CStr(360)
                    ReDim Preserve sArrayJ(j + 1)

                    If i > 0 And i <> UBound(stSunpoY.EachPnt) - 1 Then
                        DataX(1) = stSunpoY.EachPnt(i - 1).StPoint.ptX
                        DataY(1) = stSunpoY.EachPnt(i - 1).StPoint.ptY
                        '中間点の座標を算定
                        DataX(2) = (DataX(0) + DataX(1)) / 2
                        DataY(2) = (DataY(0) + DataY(1)) / 2
                        '寸法文字出力
                        sSquareTxt = Format(stSunpoY.Dstns(i), "0")
                        dWork2 = Math.Round(Math.Sqrt((DataX(0) - DataX(1)) ^ 2 + (DataY(0) - DataY(1)) ^ 2), 0)
                        DataZ(0) = DataX(0) - DataX(1)
                        DataZ(1) = DataY(0) - DataY(1)
                        DataZ(2) = MyCal.AxisToUnitC(DataX(0), DataY(0), DataX(1), DataY(1)).amtX
                        DataZ(3) = MyCal.AxisToUnitC(DataX(0), DataY(0), DataX(1), DataY(1)).amtY
                        If DataZ(0) < 0 And DataZ(1) < 0 Then
                            DataZ(0) = DataZ(0) * -1
                            DataZ(1) = DataZ(1) * -1
                            DataZ(2) = DataZ(2) * -1
                            DataZ(3) = DataZ(3) * -1
                        ElseIf DataZ(0) > 0 And DataZ(1) < 0 Then
                            If Math.Abs(DataZ(1) / DataZ(0)) > 1 Then
                                DataZ(0) = DataZ(0) * -1
                                DataZ(1) = DataZ(1) * -1
                                DataZ(2) = DataZ(2) * -1
                                DataZ(3) = DataZ(3) * -1
                            End If
                        ElseIf DataZ(0) < 0 And DataZ(1) > 0 Then
                            If Math.Abs(DataZ(1) / DataZ(0)) < 1 Then
                                DataZ(0) = DataZ(0) * -1
                                DataZ(1) = DataZ(1) * -1
                                DataZ(2) = DataZ(2) * -1
                                DataZ(3) = DataZ(3) * -1
                            End If
                        End If

                        DataX(2) = DataX(2) + DataZ(2) * (Len(sSquareTxt) * siTxtTypeW / iScale) / 2 / 2
                        DataY(2) = DataY(2) + DataZ(3) * (Len(sSquareTxt) * siTxtTypeW / iScale) / 2 / 2

                        j = UBound(sArrayJ)
                        sArrayJ(j) = "ch " & CStr(DataX(2)) + " " + CStr(DataY(2)) + " " +
                                CStr(DataZ(0)) & " " & CStr(DataZ(1)) & " " & """" & sSquareTxt
                        ReDim Preserve sArrayJ(j + 1)
                    End If
                Next
            End If
            ' The W set repeats the same steps with stSunpoW.
            If Not WAxis Is Nothing AndAlso UBound(WAxis) > 0 Then
                dWork = stSunpoW.EdgeCR

                DataX(0) = stSunpoW.Main.StPoint.ptX : DataY(0) = stSunpoW.Main.StPoint.ptY
                DataX(1) = stSunpoW.Main.EnPoint.ptX : DataY(1) = stSunpoW.Main.EnPoint.ptY
                j = UBound(sArrayJ)
                sArrayJ(j) = CStr(DataX(0)) & " " & CStr(DataY(0)) & " " &
                    CStr(DataX(1)) & " " & CStr(DataY(1))
                ReDim Preserve sArrayJ(j + 1)
                DataX(0) = stSunpoW.Main2.StPoint.ptX : DataY(0) = stSunpoW.Main2.StPoint.ptY
                DataX(1) = stSunpoW.Main2.EnPoint.ptX : DataY(1) = stSunpoW.Main2.EnPoint.ptY
                j = UBound(sArrayJ)
                sArrayJ(j) = CStr(DataX(0)) & " " & CStr(DataY(0)) & " " &
                    CStr(DataX(1)) & " " & CStr(DataY(1))
                ReDim Preserve sArrayJ(j + 1)

                For i = 0 To UBound(stSunpoW.EachPnt)
                    DataX(0) = stSunpoW.EachPnt(i).StPoint.ptX : DataY(0) = stSunpoW.EachPnt(i).StPoint.ptY
                    DataX(1) = stSunpoW.EachPnt(i).EnPoint.ptX : DataY(1) = stSunpoW.EachPnt(i).EnPoint.ptY
                    j = UBound(sArrayJ)
                    sArrayJ(j) = CStr(DataX(0)) & " " & CStr(DataY(0)) & " " &
                        CStr(DataX(1)) & " " & CStr(DataY(1))
                    ReDim Preserve sArrayJ(j + 1)

                    j = UBound(sArrayJ)
                    sArrayJ(j) = "ci" & " " & CStr(DataX(0)) & " " & CStr(DataY(0)) & " " &
                        CStr(dWork) & " " & CStr(0) & " " & CStr(360)
                    ReDim Preserve sArrayJ(j + 1)

                    If i > 0 And i <> UBound(stSunpoW.EachPnt) - 1 Then
                        DataX(1) = stSunpoW.EachPnt(i - 1).StPoint.ptX
                        DataY(1) = stSunpoW.EachPnt(i - 1).StPoint.ptY
                        '中間点の座標を算定
                        DataX(2) = (DataX(0) + DataX(1)) / 2
                        DataY(2) = (DataY(0) + DataY(1)) / 2
                        '寸法文字出力
                        sSquareTxt = Format(stSunpoW.Dstns(i), "0")
                        dWork2 = Math.Round(Math.Sqrt((DataX(0) - DataX(1)) ^ 2 + (DataY(0) - DataY(1)) ^ 2), 0)
                        DataZ(0) = DataX(0) - DataX(1)
                        DataZ(1) = DataY(0) - DataY(1)
                        DataZ(2) = MyCal.AxisToUnitC(DataX(0), DataY(0), DataX(1), DataY(1)).amtX
                        DataZ(3) = MyCal.AxisToUnitC(DataX(0), DataY(0), DataX(1), DataY(1)).amtY
                        If DataZ(0) < 0 And DataZ(1) < 0 Then
                            DataZ(0) = DataZ(0) * -1
                            DataZ(1) = DataZ(1) * -1
                            DataZ(2) = DataZ(2) * -1
                            DataZ(3) = DataZ(3) * -1
                        ElseIf DataZ(0) > 0 And DataZ(1) < 0 Then
                            If Math.Abs(DataZ(1) / DataZ(0)) > 1 Then
                                DataZ(0) = DataZ(0) * -1
                                DataZ(1) = DataZ(1) * -1
                                DataZ(2) = DataZ(2) * -1
                                DataZ(3) = DataZ(3) * -1
                            End If
                        ElseIf DataZ(0) < 0 And DataZ(1) > 0 Then
                            If Math.Abs(DataZ(1) / DataZ(0)) < 1 Then
                                DataZ(0) = DataZ(0) * -1
                                DataZ(1) = DataZ(1) * -1
                                DataZ(2) = DataZ(2) * -1
                                DataZ(3) = DataZ(3) * -1
                            End If
                        End If

                        DataX(2) = DataX(2) + DataZ(2) * (Len(sSquareTxt) * siTxtTypeW / iScale) / 2 / 2
                        DataY(2) = DataY(2) + DataZ(3) * (Len(sSquareTxt) * siTxtTypeW / iScale) / 2 / 2

                        j = UBound(sArrayJ)
                        sArrayJ(j) = "ch " & CStr(DataX(2)) + " " + CStr(DataY(2)) + " " +
                                CStr(DataZ(0)) & " " & CStr(DataZ(1)) & " " & """" & sSquareTxt
                        ReDim Preserve sArrayJ(j + 1)
                    End If
                Next
            End If
        End If

        ' Closes the records with '#' in the spare slot; the '#' TextOut left there has already
        ' been overwritten by the first record added here, if any, so one closing '#' remains.
        j = UBound(sArrayJ)
        sArrayJ(j) = "#"

        ' Overwrites sFilePathJ, the file TextIn read, with the rebuilt lines in Encoding.Default;
        ' calling TextIn again afterwards reads this output.
        System.IO.File.WriteAllLines(sFilePathJ, sArrayJ, System.Text.Encoding.Default)

    End Sub

End Class
