' Keeps a wall file and a matching openings file as text. Both are split into numbered blocks.
' DataIn parses the wall file into stAxis and sets ReadNum, and DataIn2 then parses the openings
' file into stKaiko using that same ReadNum, so DataIn must run first. Each array gets one slot
' per block plus a spare slot at ReadNum + 1. GetAxis fills the spare slot from the lines in
' iLine, and DataOut and DataOut2 append it to the loaded text and rewrite each whole file.
' DataCheck warns when neighbouring blocks start with the same wall.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Drawing.Pen
Imports System.Drawing.SystemBrushes
Imports ClassLibraryThings.MyCalculate
Imports System.IO
Imports System.IO.StreamReader
Imports System.Text
Imports Microsoft
Imports ClassLibraryThings.MyMath

''' <summary>
''' The methods share no fields of their own; they talk to each other only through ReadNum, LineSum,
''' stAxis, stKaiko, sArrayD, sArrayD3 and iLine, so the order in which they are called decides what
''' each one sees.
''' </summary>
Public Class DataWork

    ''' <summary>
    ''' Only stores the path; nothing is read until DataIn loads the file at sFilePathD, and DataOut
    ''' later overwrites that same file.
    ''' </summary>
    Public Sub ReplaceFilePathD(str As String)
        sFilePathD = str

    End Sub
    ''' <summary>
    ''' With the default of -1, GetAxis keeps the opening blocks that DataIn2 loaded and only
    ''' rebuilds the spare slot at ReadNum + 1.
    ''' </summary>
    Public Property DummyNum As Integer = -1
    ''' <summary>
    ''' GetAxis reads this: 2 sets the short-line limit to 10 even when KaikoFlag or MadoFlag is
    ''' set; any other value lets those flags choose 1500.
    ''' </summary>
    Public Property KaikMode As Integer

    ''' <summary>
    ''' Parses the wall file into stAxis. Index 0 holds ReadNum, the index of the last block. Each
    ''' block is a line starting with "#", then a width line kept as text in WallWide, then one wall
    ''' per line: start X, start Y, end X, end Y. When ReadNum is above 0, blocks are located by the
    ''' positions of the "#" lines, so the file must hold ReadNum + 1 of them. LineSum ends as the
    ''' number of wall lines read across all blocks.
    ''' </summary>
    Sub DataIn()

        Dim i, j, k, n, us, iLen, iRow, iLine, iSum As Integer
        ' Sized to the file's line count before the scan below, so any number of markers fits.
        Dim iEndNum() As Double
        Dim sLine As String
        Dim ptPos(3) As Double
        Dim iLin As Integer
        Dim iPos(3) As Integer
        Dim sWork(4) As String


        ' Reads with the same Encoding.Default that DataOut writes with, so text round-trips
        ' through the same code page.
        sArrayD = IO.File.ReadAllLines(sFilePathD, System.Text.Encoding.Default)

        ' n is the last index, so the file has n + 1 lines.
        n = UBound(sArrayD)
        ' Fewer than three lines cannot hold a count, a marker and a width. ReadNum -1 makes
        ' ReadNum + 1 equal 0, so GetAxis and DataOut build and write the first block in
        ' stAxis(0), which is why one slot is enough here.
        If n < 2 Then
            ReadNum = -1
            LineSum = -1
            ReDim stAxis(0)
            Exit Sub
        End If

        ' CInt throws if the first line is not a number, before any block is touched.
        ReadNum = CInt(sArrayD(0))

        us = 0
        n = UBound(sArrayD)
        ReDim iEndNum(n)
        For i = 0 To n
            sLine = sArrayD(i)
            ' Binary comparison is explicit, so the test does not depend on Option Compare Text.
            ' iEndNum(b) ends as the index of block b's marker; for example, markers at indexes 1,
            ' 5 and 8 give 1, 5 and 8.
            If StrComp(Left(sLine, 1), "#", CompareMethod.Binary) = 0 Then
                iEndNum(us) = i
                us = us + 1
            End If
        Next
        ' Trims the array to the marker count plus one unused trailing slot.
        ReDim Preserve iEndNum(us)
        '☆☆２．軸の数だけ座標を求めていく。
        ReDim stAxis(ReadNum + 1)
        ' stAxis now has slots 0 to ReadNum + 1, and the last one stays empty until GetAxis fills
        ' it. With a single block no marker positions are needed, because the walls simply run
        ' from index 3 to the end.
        If ReadNum = 0 Then
            sLine = sArrayD(2)
            iLin = Len(sLine)
            ' Mid from position 1 over the full length copies the line unchanged, so the width
            ' stays text.
            stAxis(0).WallWide = Mid(sLine, 1, iLin)
            us = 0
            ' An upper bound of n - 3 gives n - 2 entries, one for each line from index 3 to n.
            ReDim stAxis(0).ItWall(n - 3)
            LineSum = 0
            For i = 3 To n
                sLine = sArrayD(i)
                iLen = Len(sLine)
                ' DataOut writes each wall with a leading space, so the first space is at position
                ' 1 and sWork(0) is just that space. For " 10 20 30 40" the spaces sit at 1, 4, 7
                ' and 10. sWork(1) to sWork(3) become "10 ", "20 " and "30 " with a trailing
                ' space, which Val ignores. sWork(4) takes the 2 characters after position 10,
                ' giving "40".
                iPos(0) = InStr(1, sLine, " ")
                For j = 1 To 3
                    iPos(j) = InStr(iPos(j - 1) + 1, sLine, " ")
                Next
                sWork(0) = Left(sLine, iPos(0))
                For j = 1 To 3
                    sWork(j) = Mid(sLine, iPos(j - 1) + 1, iPos(j) - iPos(j - 1))
                Next
                j = 4
                sWork(4) = Right(sLine, iLen - iPos(j - 1))
                stAxis(0).ItWall(us).StPoint.ptX = Val(sWork(1))
                stAxis(0).ItWall(us).StPoint.ptY = Val(sWork(2))
                stAxis(0).ItWall(us).EnPoint.ptX = Val(sWork(3))
                stAxis(0).ItWall(us).EnPoint.ptY = Val(sWork(4))
                us = us + 1
            Next
            LineSum = us
            Exit Sub
        ElseIf ReadNum = 1 Then
            Dim ks As Integer, ke As Integer
            i = 0
            sLine = sArrayD(2)
            iLin = Len(sLine)
            stAxis(0).WallWide = Mid(sLine, 1, iLin)
            us = 0
            ' Block 0 holds indexes 3 to iEndNum(1) - 1, which is iEndNum(1) - 3 walls; with the
            ' second marker at 6 that is indexes 3 to 5 and an upper bound of 2.
            ReDim stAxis(0).ItWall(iEndNum(1) - 1 - 3)
            LineSum = 0
            iLine = 0
            ks = iEndNum(1) - 1
            For iRow = 3 To ks
                sLine = sArrayD(iRow)
                iLen = Len(sLine)
                iPos(0) = InStr(1, sLine, " ")
                For j = 1 To 3
                    iPos(j) = InStr(iPos(j - 1) + 1, sLine, " ")
                Next
                sWork(0) = Left(sLine, iPos(0))
                For j = 1 To 3
                    sWork(j) = Mid(sLine, iPos(j - 1) + 1, iPos(j) - iPos(j - 1))
                Next
                j = 4
                sWork(4) = Right(sLine, iLen - iPos(j - 1))
                stAxis(0).ItWall(us).StPoint.ptX = Val(sWork(1))
                stAxis(0).ItWall(us).StPoint.ptY = Val(sWork(2))
                stAxis(0).ItWall(us).EnPoint.ptX = Val(sWork(3))
                stAxis(0).ItWall(us).EnPoint.ptY = Val(sWork(4))
                us = us + 1
            Next
            ' Here iLine is the local count declared above, not the line array that GetAxis reads;
            ' it keeps block 0's count because us is reused for block 1.
            iLine = us
            ke = ReadNum
            ' Runs once, for block 1. Its width sits at iEndNum(1) + 1 and its walls run from
            ' iEndNum(1) + 2 to n, which matches the upper bound n - iEndNum(1) - 2 set below.
            For i = 1 To ke
                sLine = sArrayD(iEndNum(1) + 1)
                iLin = Len(sLine)
                stAxis(i).WallWide = Mid(sLine, 1, iLin)
                us = 0
                k = 0
                ReDim stAxis(i).ItWall(n - iEndNum(1) - 2)
                For iRow = iEndNum(i) + 2 To n
                    sLine = sArrayD(iRow)
                    iLen = Len(sLine)
                    iPos(0) = InStr(1, sLine, " ")
                    For j = 1 To 3
                        iPos(j) = InStr(iPos(j - 1) + 1, sLine, " ")
                    Next
                    sWork(0) = Left(sLine, iPos(0))
                    For j = 1 To 3
                        sWork(j) = Mid(sLine, iPos(j - 1) + 1, iPos(j) - iPos(j - 1))
                    Next
                    j = 4
                    sWork(4) = Right(sLine, iLen - iPos(j - 1))
                    stAxis(1).ItWall(us).StPoint.ptX = Val(sWork(1))
                    stAxis(1).ItWall(us).StPoint.ptY = Val(sWork(2))
                    stAxis(1).ItWall(us).EnPoint.ptX = Val(sWork(3))
                    stAxis(1).ItWall(us).EnPoint.ptY = Val(sWork(4))
                    us = us + 1
                Next
                k = us
            Next
            ' k holds block 1's wall count from the single pass above.
            LineSum = iLine + k
            Exit Sub
        Else
            ' ReadNum of 2 or more: block 0 is read first, then the last block, then the blocks in
            ' between, each bounded by the markers on either side of it.
            i = 0


            '始めにePlusファイルの場合のstAxis(0)の座標を求める。
            sLine = sArrayD(2)
            iLin = Len(sLine)
            stAxis(0).WallWide = Mid(sLine, 1, iLin)
            us = 0
            iLine = 0
            ReDim stAxis(0).ItWall(iEndNum(1) - 1 - 3)
            For iRow = 3 To iEndNum(1) - 1
                sLine = sArrayD(iRow)
                iLen = Len(sLine)
                iPos(0) = InStr(1, sLine, " ")
                For j = 1 To 3
                    iPos(j) = InStr(iPos(j - 1) + 1, sLine, " ")
                Next
                sWork(0) = Left(sLine, iPos(0))
                For j = 1 To 3
                    sWork(j) = Mid(sLine, iPos(j - 1) + 1, iPos(j) - iPos(j - 1))
                Next
                j = 4
                sWork(4) = Right(sLine, iLen - iPos(j - 1))
                stAxis(0).ItWall(us).StPoint.ptX = Val(sWork(1))
                stAxis(0).ItWall(us).StPoint.ptY = Val(sWork(2))
                stAxis(0).ItWall(us).EnPoint.ptX = Val(sWork(3))
                stAxis(0).ItWall(us).EnPoint.ptY = Val(sWork(4))
                us = us + 1
            Next
            iLine = us

            '次にePlusファイルの場合の2-stAxis(ReadNum)の座標を求める。
            i = ReadNum

            '始めにePlusファイルの場合のstAxis(ReadNum)を求める。
            sLine = sArrayD(iEndNum(ReadNum) + 1)
            iLin = Len(sLine)
            stAxis(ReadNum).WallWide = Mid(sLine, 1, iLin)
            us = 0
            k = 0
            ' The last block has no marker after it, so its walls run to index n.
            ReDim stAxis(ReadNum).ItWall(n - iEndNum(ReadNum) - 2)
            For iRow = iEndNum(i) + 2 To n
                sLine = sArrayD(iRow)
                iLen = Len(sLine)
                iPos(0) = InStr(1, sLine, " ")
                For j = 1 To 3
                    iPos(j) = InStr(iPos(j - 1) + 1, sLine, " ")
                Next
                sWork(0) = Left(sLine, iPos(0))
                For j = 1 To 3
                    sWork(j) = Mid(sLine, iPos(j - 1) + 1, iPos(j) - iPos(j - 1))
                Next
                j = 4
                sWork(4) = Right(sLine, iLen - iPos(j - 1))
                stAxis(ReadNum).ItWall(us).StPoint.ptX = Val(sWork(1))
                stAxis(ReadNum).ItWall(us).StPoint.ptY = Val(sWork(2))
                stAxis(ReadNum).ItWall(us).EnPoint.ptX = Val(sWork(3))
                stAxis(ReadNum).ItWall(us).EnPoint.ptY = Val(sWork(4))
                us = us + 1
            Next
            k = us

            '次にePlusファイルの場合のstAxis(1)～stAxis(ReadNum-1)の座標を求める。
            iSum = 0
            ' Middle block i sits between markers iEndNum(i) and iEndNum(i + 1): one width line,
            ' then iEndNum(i + 1) - iEndNum(i) - 2 walls. Example with markers at 1, 5 and 8 and n
            ' = 11: block 0 has walls 3 and 4, block 1 has wall 7, and block 2 has walls 10 and
            ' 11. That gives LineSum 5.
            For i = 1 To ReadNum - 1

                sLine = sArrayD(iEndNum(i) + 1)
                iLin = Len(sLine)
                stAxis(i).WallWide = Mid(sLine, 1, iLin)
                us = 0
                ReDim stAxis(i).ItWall(iEndNum(i + 1) - iEndNum(i) - 3)
                For iRow = iEndNum(i) + 2 To iEndNum(i + 1) - 1
                    sLine = sArrayD(iRow)
                    iLen = Len(sLine)
                    iPos(0) = InStr(1, sLine, " ")
                    For j = 1 To 3
                        iPos(j) = InStr(iPos(j - 1) + 1, sLine, " ")
                    Next
                    sWork(0) = Left(sLine, iPos(0))
                    For j = 1 To 3
                        sWork(j) = Mid(sLine, iPos(j - 1) + 1, iPos(j) - iPos(j - 1))
                    Next
                    j = 4
                    sWork(4) = Right(sLine, iLen - iPos(j - 1))
                    stAxis(i).ItWall(us).StPoint.ptX = Val(sWork(1))
                    stAxis(i).ItWall(us).StPoint.ptY = Val(sWork(2))
                    stAxis(i).ItWall(us).EnPoint.ptX = Val(sWork(3))
                    stAxis(i).ItWall(us).EnPoint.ptY = Val(sWork(4))
                    us = us + 1
                Next
                iSum = iSum + us
            Next
            LineSum = iLine + k + iSum
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Parses the openings file into stKaiko using the same marker and width layout as the wall
    ''' file. Each block's data is nCenter segment lines (start X, start Y, end X, end Y) followed
    ''' by the same number of point lines (X, Y), and nCenter is half the block's data lines.
    ''' ReadNum is not read from this file; iEndNum(ReadNum) is indexed here, so this file must have
    ''' as many markers as the wall file.
    ''' </summary>
    Sub DataIn2()

        Dim i, j, k, us, iLen As Integer
        Dim iEndNum() As Double
        Dim sLine As String
        Dim ptPos(3) As Double
        Dim iLin As Integer
        Dim iPos(3) As Integer
        Dim sWork(4) As String
        Dim N3 As Integer
        Dim nLine As Integer
        Dim nCenter As Integer
        Dim n As Integer


        sArrayD3 = IO.File.ReadAllLines(sFilePathD3, System.Text.Encoding.Default)

        N3 = UBound(sArrayD3)
        If N3 < 2 Then
            ' A short file holds no openings. stKaiko gets one empty slot a wall set and one for the
            ' new set, and sArrayD3 an empty block a wall set, so DataOut2 keeps the two files in
            ' step. ReadNum stays as DataIn set it.
            ReDim stKaiko(ReadNum + 1)
            ' With ReadNum at -1 from DataIn, sArrayD3 is left as it was read, and DataOut2 builds
            ' the first block from it.
            If ReadNum >= 0 Then
                ' Two lines per block follow the count line. For ReadNum 1 that is count, "#1",
                ' width, "#2", width, giving an upper bound of 4. Because + binds before &, each
                ' marker is "#" followed by the sum i + 1.
                ReDim sArrayD3(2 * ReadNum + 2)
                sArrayD3(0) = ReadNum
                For i = 0 To ReadNum
                    sArrayD3(2 * i + 1) = "#" & i + 1
                    sArrayD3(2 * i + 2) = stAxis(i).WallWide
                Next
            End If
            Exit Sub
        End If

        us = 0
        N3 = UBound(sArrayD3)
        ReDim iEndNum(N3)
        For i = 0 To N3
            sLine = sArrayD3(i)
            If StrComp(Left(sLine, 1), "#", CompareMethod.Binary) = 0 Then
                iEndNum(us) = i
                us = us + 1
            End If
        Next
        ReDim Preserve iEndNum(us)
        '☆☆２．軸の数だけ座標を求めていく。
        ReDim stKaiko(ReadNum + 1)
        If ReadNum = 0 Then
            '始めにePlusファイルの場合のstAxis(0)の座標を求める。
            sLine = sArrayD3(2)
            iLin = Len(sLine)
            ' Only this single-block branch copies the width into stAxis(0).WallWide, replacing
            ' the width DataIn read from the wall file.
            stAxis(0).WallWide = Mid(sLine, 1, iLin)

            '壁芯データの数を求める
            ReDim stKaiko(0).Center((N3 - 2) / 2 - 1)
            ' Indexes 3 to N3 hold N3 - 2 data lines, half of them segments and half points, as
            ' DataOut2 writes them. For N3 = 6 that is two of each, giving an upper bound of 1.
            ReDim stKaiko(0).Axis((N3 - 2) / 2 - 1)
            j = 0
            ' N3 - (N3 - 2) / 2 is the last segment index; for N3 = 6 that is 4, and the points
            ' follow at 5 and 6.
            For i = 3 To N3 - (N3 - 2) / 2
                sLine = sArrayD3(i)
                iLen = Len(sLine)
                iPos(0) = InStr(1, sLine, " ")
                For k = 1 To 3
                    iPos(k) = InStr(iPos(k - 1) + 1, sLine, " ")
                Next
                sWork(0) = Left(sLine, iPos(0))
                For k = 1 To 3
                    sWork(k) = Mid(sLine, iPos(k - 1) + 1, iPos(k) - iPos(k - 1))
                Next
                k = 4
                sWork(4) = Right(sLine, iLen - iPos(k - 1))
                stKaiko(0).Center(j).StPoint.ptX = Val(sWork(1))
                stKaiko(0).Center(j).StPoint.ptY = Val(sWork(2))
                stKaiko(0).Center(j).EnPoint.ptX = Val(sWork(3))
                stKaiko(0).Center(j).EnPoint.ptY = Val(sWork(4))
                j = j + 1
            Next
            j = 0
            For i = N3 - (N3 - 2) / 2 + 1 To N3
                sLine = sArrayD3(i)
                iLen = Len(sLine)
                iPos(0) = InStr(1, sLine, " ")
                ' Point lines carry two numbers after the leading space. For " 5 7" the spaces are
                ' at 1 and 3, so sWork(1) is "5 " and sWork(2) is the single character after
                ' position 3, "7".
                iPos(1) = InStr(iPos(0) + 1, sLine, " ")
                sWork(1) = Mid(sLine, iPos(0) + 1, iPos(1) - iPos(0))
                sWork(2) = Right(sLine, iLen - iPos(1))
                stKaiko(0).Axis(j).ptX = Val(sWork(1))
                stKaiko(0).Axis(j).ptY = Val(sWork(2))
                j = j + 1
            Next
            Exit Sub
        ElseIf ReadNum = 1 Then
            Dim ks As Integer, ke As Integer

            i = 0

            '始めにePlusファイルの場合のstAxis(0)の座標を求める。
            '壁芯データの数を求める
            nLine = iEndNum(1) - 3
            ' Block 0's data runs from index 3 to iEndNum(1) - 1, nLine lines in all. With the
            ' second marker at 9, nLine is 6: three segments at 3 to 5 and three points at 6 to 8.
            ReDim stKaiko(0).Center(nLine / 2 - 1)
            ReDim stKaiko(0).Axis(nLine / 2 - 1)
            nCenter = nLine / 2

            j = 0
            ks = 3 + nCenter - 1
            For i = 3 To ks
                sLine = sArrayD3(i)
                iLen = Len(sLine)
                iPos(0) = InStr(1, sLine, " ")
                For k = 1 To 3
                    iPos(k) = InStr(iPos(k - 1) + 1, sLine, " ")
                Next
                sWork(0) = Left(sLine, iPos(0))
                For k = 1 To 3
                    sWork(k) = Mid(sLine, iPos(k - 1) + 1, iPos(k) - iPos(k - 1))
                Next
                k = 4
                sWork(4) = Right(sLine, iLen - iPos(k - 1))
                stKaiko(0).Center(j).StPoint.ptX = Val(sWork(1))
                stKaiko(0).Center(j).StPoint.ptY = Val(sWork(2))
                stKaiko(0).Center(j).EnPoint.ptX = Val(sWork(3))
                stKaiko(0).Center(j).EnPoint.ptY = Val(sWork(4))
                j = j + 1
            Next

            j = 0
            ke = 3 + nCenter
            For i = ke To iEndNum(1) - 1
                sLine = sArrayD3(i)
                iLen = Len(sLine)
                iPos(0) = InStr(1, sLine, " ")
                iPos(1) = InStr(iPos(0) + 1, sLine, " ")
                sWork(1) = Mid(sLine, iPos(0) + 1, iPos(1) - iPos(0))
                sWork(2) = Right(sLine, iLen - iPos(1))
                stKaiko(0).Axis(j).ptX = Val(sWork(1))
                stKaiko(0).Axis(j).ptY = Val(sWork(2))
                j = j + 1
            Next

            '隣のstAxis(i)の座標を求める。
            j = 0
            ke = ReadNum
            For i = 1 To ke

                '壁芯データの数を求める
                nLine = N3 - iEndNum(1)
                ' For the last block, nLine counts everything after its marker including the width
                ' line, so there are nLine - 1 data lines. With the marker at 9 and N3 = 14 that
                ' is 4 lines: segments at 11 and 12, points at 13 and 14.
                ReDim stKaiko(i).Center(((nLine - 1) / 2) - 1)
                ReDim stKaiko(i).Axis(((nLine - 1) / 2) - 1)
                nCenter = (nLine - 1) / 2
                j = 0

                ' ks is the first point index and ke the last segment index of block 1. The writes
                ' use stKaiko(1) directly because this loop only runs for i = 1.
                ks = iEndNum(i) + 2 + nCenter
                ke = iEndNum(i) + 2 + nCenter - 1
                For n = iEndNum(i) + 2 To ke
                    sLine = sArrayD3(n)
                    iLen = Len(sLine)
                    iPos(0) = InStr(1, sLine, " ")
                    For k = 1 To 3
                        iPos(k) = InStr(iPos(k - 1) + 1, sLine, " ")
                    Next
                    sWork(0) = Left(sLine, iPos(0))
                    For k = 1 To 3
                        sWork(k) = Mid(sLine, iPos(k - 1) + 1, iPos(k) - iPos(k - 1))
                    Next
                    k = 4
                    sWork(4) = Right(sLine, iLen - iPos(k - 1))
                    stKaiko(1).Center(j).StPoint.ptX = Val(sWork(1))
                    stKaiko(1).Center(j).StPoint.ptY = Val(sWork(2))
                    stKaiko(1).Center(j).EnPoint.ptX = Val(sWork(3))
                    stKaiko(1).Center(j).EnPoint.ptY = Val(sWork(4))
                    j = j + 1
                Next

                j = 0
                For n = ks To N3
                    sLine = sArrayD3(n)
                    iLen = Len(sLine)
                    iPos(0) = InStr(1, sLine, " ")
                    iPos(1) = InStr(iPos(0) + 1, sLine, " ")
                    sWork(1) = Mid(sLine, iPos(0) + 1, iPos(1) - iPos(0))
                    sWork(2) = Right(sLine, iLen - iPos(1))
                    stKaiko(1).Axis(j).ptX = Val(sWork(1))
                    stKaiko(1).Axis(j).ptY = Val(sWork(2))
                    j = j + 1
                Next
            Next
            Exit Sub
        Else
            i = 0

            '壁芯データの数を求める
            nLine = iEndNum(1) - 3
            ReDim stKaiko(0).Center(nLine / 2 - 1)
            ReDim stKaiko(0).Axis(nLine / 2 - 1)
            nCenter = nLine / 2

            j = 0
            For i = 3 To 3 + nCenter - 1
                sLine = sArrayD3(i)
                iLen = Len(sLine)
                iPos(0) = InStr(1, sLine, " ")
                For k = 1 To 3
                    iPos(k) = InStr(iPos(k - 1) + 1, sLine, " ")
                Next
                sWork(0) = Left(sLine, iPos(0))
                For k = 1 To 3
                    sWork(k) = Mid(sLine, iPos(k - 1) + 1, iPos(k) - iPos(k - 1))
                Next
                k = 4
                sWork(4) = Right(sLine, iLen - iPos(k - 1))
                stKaiko(0).Center(j).StPoint.ptX = Val(sWork(1))
                stKaiko(0).Center(j).StPoint.ptY = Val(sWork(2))
                stKaiko(0).Center(j).EnPoint.ptX = Val(sWork(3))
                stKaiko(0).Center(j).EnPoint.ptY = Val(sWork(4))
                j = j + 1
            Next

            j = 0
            For i = 3 + nCenter To iEndNum(1) - 1
                sLine = sArrayD3(i)
                iLen = Len(sLine)
                iPos(0) = InStr(1, sLine, " ")
                iPos(1) = InStr(iPos(0) + 1, sLine, " ")
                sWork(1) = Mid(sLine, iPos(0) + 1, iPos(1) - iPos(0))
                sWork(2) = Right(sLine, iLen - iPos(1))
                stKaiko(0).Axis(j).ptX = Val(sWork(1))
                stKaiko(0).Axis(j).ptY = Val(sWork(2))
                j = j + 1
            Next

            '次にePlusファイルの場合の2-stAxis(ReadNum)の座標を求める。
            i = ReadNum

            '始めにePlusファイルの場合のstAxis(ReadNum)を求める。
            '壁芯データの数を求める
            nLine = N3 - iEndNum(ReadNum)
            ' Same split as for block 1 above, applied to block ReadNum, which ends at the last
            ' line of the file.
            ReDim stKaiko(ReadNum).Center(((nLine - 1) / 2) - 1)
            ReDim stKaiko(ReadNum).Axis(((nLine - 1) / 2) - 1)
            nCenter = (nLine - 1) / 2

            j = 0
            For n = iEndNum(i) + 2 To iEndNum(i) + 2 + nCenter - 1
                sLine = sArrayD3(n)
                iLen = Len(sLine)
                iPos(0) = InStr(1, sLine, " ")
                For k = 1 To 3
                    iPos(k) = InStr(iPos(k - 1) + 1, sLine, " ")
                Next
                sWork(0) = Left(sLine, iPos(0))
                For k = 1 To 3
                    sWork(k) = Mid(sLine, iPos(k - 1) + 1, iPos(k) - iPos(k - 1))
                Next
                k = 4
                sWork(4) = Right(sLine, iLen - iPos(k - 1))
                stKaiko(ReadNum).Center(j).StPoint.ptX = Val(sWork(1))
                stKaiko(ReadNum).Center(j).StPoint.ptY = Val(sWork(2))
                stKaiko(ReadNum).Center(j).EnPoint.ptX = Val(sWork(3))
                stKaiko(ReadNum).Center(j).EnPoint.ptY = Val(sWork(4))
                j = j + 1
            Next

            j = 0
            For n = iEndNum(i) + 2 + nCenter To N3
                sLine = sArrayD3(n)
                iLen = Len(sLine)
                iPos(0) = InStr(1, sLine, " ")
                iPos(1) = InStr(iPos(0) + 1, sLine, " ")
                sWork(1) = Mid(sLine, iPos(0) + 1, iPos(1) - iPos(0))
                sWork(2) = Right(sLine, iLen - iPos(1))
                stKaiko(ReadNum).Axis(j).ptX = Val(sWork(1))
                stKaiko(ReadNum).Axis(j).ptY = Val(sWork(2))
                j = j + 1
            Next

            For i = 1 To ReadNum - 1

                '壁芯データの数を求める
                nLine = iEndNum(i + 1) - iEndNum(i)
                ' nLine spans marker to marker, so it includes this block's marker and width line.
                ' For markers at 9 and 15 there are 4 data lines: segments at 11 and 12, points at
                ' 13 and 14. A block holding only a marker and a width, as written when there are
                ' no openings, gives an upper bound of -1, a zero-length array and loops that run
                ' zero times.
                ReDim stKaiko(i).Center(((nLine - 2) / 2) - 1)
                ReDim stKaiko(i).Axis(((nLine - 2) / 2) - 1)
                nCenter = (nLine - 2) / 2

                '      ２－１軸芯データ
                j = 0
                For n = iEndNum(i) + 2 To iEndNum(i) + 2 + nCenter - 1
                    sLine = sArrayD3(n)
                    iLen = Len(sLine)
                    iPos(0) = InStr(1, sLine, " ")
                    For k = 1 To 3
                        iPos(k) = InStr(iPos(k - 1) + 1, sLine, " ")
                    Next
                    sWork(0) = Left(sLine, iPos(0))
                    For k = 1 To 3
                        sWork(k) = Mid(sLine, iPos(k - 1) + 1, iPos(k) - iPos(k - 1))
                    Next
                    k = 4
                    sWork(4) = Right(sLine, iLen - iPos(k - 1))
                    stKaiko(i).Center(j).StPoint.ptX = Val(sWork(1))
                    stKaiko(i).Center(j).StPoint.ptY = Val(sWork(2))
                    stKaiko(i).Center(j).EnPoint.ptX = Val(sWork(3))
                    stKaiko(i).Center(j).EnPoint.ptY = Val(sWork(4))
                    j = j + 1
                Next

                j = 0
                For n = iEndNum(i) + 2 + nCenter To iEndNum(i + 1) - 1
                    sLine = sArrayD3(n)
                    iLen = Len(sLine)
                    iPos(0) = InStr(1, sLine, " ")
                    iPos(1) = InStr(iPos(0) + 1, sLine, " ")
                    sWork(1) = Mid(sLine, iPos(0) + 1, iPos(1) - iPos(0))
                    sWork(2) = Right(sLine, iLen - iPos(1))
                    stKaiko(i).Axis(j).ptX = Val(sWork(1))
                    stKaiko(i).Axis(j).ptY = Val(sWork(2))
                    j = j + 1
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Appends the block GetAxis built in stAxis(ReadNum + 1) to the lines DataIn loaded and
    ''' rewrites the whole file, so sArrayD must still hold that file. The count line becomes
    ''' ReadNum + 1, so the next DataIn sees one more block.
    ''' </summary>
    Sub DataOut()
        Dim i As Integer
        Dim n, j As Integer

        '結果データの上方修正
        i = UBound(sArrayD)
        ' A file of at most one line is rebuilt from scratch: count 0, the marker, and
        ' stAxis(0).WallWide. With ReadNum at -1 from DataIn, stAxis(0) is also the slot GetAxis
        ' filled, and the marker comes out as "#1".
        If i < 1 Then
            ReDim sArrayD(3)
            sArrayD(0) = 0
        Else
            i = UBound(sArrayD)
            ' Adds three entries: the marker at i + 1, the width at i + 2, and an empty slot at i
            ' + 3 for the first wall.
            ReDim Preserve sArrayD(i + 3)
            sArrayD(0) = ReadNum + 1
        End If
        If i < 1 Then
            sArrayD(1) = "#" & CStr(ReadNum + 2)
        Else
            ' + binds tighter than &, so this appends the sum; for example, ReadNum 1 gives "#3".
            sArrayD(i + 1) = "#" & ReadNum + 2
        End If
        If i < 1 Then
            sArrayD(2) = stAxis(0).WallWide
        Else
            sArrayD(i + 2) = stAxis(ReadNum + 1).WallWide
        End If

        Dim ptXStart As Double
        Dim ptYStart As Double
        Dim ptXEnd As Double
        Dim ptYEnd As Double
        ' Each pass writes into the last slot and then grows the array by one, so one spare slot
        ' always trails the loop. With an upper bound of 10 and two walls, slots 11 to 13 are
        ' added, the walls go to 13 and 14, and the array grows to 15. The trim below brings it
        ' back to 14. With no walls, the trim removes slot i + 3 and leaves only the marker and
        ' the width.
        For i = 0 To UBound(stAxis(ReadNum + 1).ItWall)
            ptXStart = stAxis(ReadNum + 1).ItWall(i).StPoint.ptX
            ptYStart = stAxis(ReadNum + 1).ItWall(i).StPoint.ptY
            ptXEnd = stAxis(ReadNum + 1).ItWall(i).EnPoint.ptX
            ptYEnd = stAxis(ReadNum + 1).ItWall(i).EnPoint.ptY
            n = UBound(sArrayD)
            ' The leading space is the empty field that the DataIn parser expects before the first
            ' number.
            sArrayD(n) =
                     " " & ptXStart & " " & ptYStart & " " &
                     ptXEnd & " " & ptYEnd
            ReDim Preserve sArrayD(n + 1)

        Next
        j = UBound(sArrayD)
        ReDim Preserve sArrayD(j - 1)

        ' The whole file is overwritten, not appended to.
        File.WriteAllLines(sFilePathD, sArrayD, System.Text.Encoding.Default)

    End Sub

    ''' <summary>
    ''' Mirrors DataOut for the openings file. It appends stKaiko(ReadNum + 1) under a marker with
    ''' the same number, writing all segments first and then all points. That is the order, and the
    ''' equal counts, by which DataIn2 splits a block.
    ''' </summary>
    Sub DataOut2()
        Dim i As Integer
        Dim n, j As Integer

        '結果データの上方修正
        i = UBound(sArrayD3)
        If i < 1 Then
            ReDim sArrayD3(3)
            sArrayD3(0) = 0
        Else
            i = UBound(sArrayD3)
            ReDim Preserve sArrayD3(i + 3)
            sArrayD3(0) = ReadNum + 1
        End If
        If i < 1 Then
            sArrayD3(1) = "#" & CStr(ReadNum + 2)
        Else
            sArrayD3(i + 1) = "#" & ReadNum + 2
        End If
        If i < 1 Then
            ' When the file is rebuilt, the width comes from stAxis(0), as in DataOut.
            sArrayD3(2) = stAxis(0).WallWide
        Else
            sArrayD3(i + 2) = stAxis(ReadNum + 1).WallWide
        End If

        Dim ptXStart As Double
        Dim ptYStart As Double
        Dim ptXEnd As Double
        Dim ptYEnd As Double

        ' A slot that was resized but never filled is Nothing here. The block is then written as
        ' marker and width only, because the trailing spare slot is trimmed below.
        If stKaiko(ReadNum + 1).Center IsNot Nothing Then
            For i = 0 To UBound(stKaiko(ReadNum + 1).Center)
                ptXStart = stKaiko(ReadNum + 1).Center(i).StPoint.ptX
                ptYStart = stKaiko(ReadNum + 1).Center(i).StPoint.ptY
                ptXEnd = stKaiko(ReadNum + 1).Center(i).EnPoint.ptX
                ptYEnd = stKaiko(ReadNum + 1).Center(i).EnPoint.ptY
                n = UBound(sArrayD3)
                sArrayD3(n) =
                         " " & ptXStart & " " & ptYStart & " " &
                         ptXEnd & " " & ptYEnd
                ReDim Preserve sArrayD3(n + 1)
            Next i
        End If
        If stKaiko(ReadNum + 1).Axis IsNot Nothing Then
            ' Points are written as two numbers, matching the two-field parse in DataIn2.
            For i = 0 To UBound(stKaiko(ReadNum + 1).Axis)
                ptXStart = stKaiko(ReadNum + 1).Axis(i).ptX
                ptYStart = stKaiko(ReadNum + 1).Axis(i).ptY
                n = UBound(sArrayD3)
                sArrayD3(n) =
                         " " & ptXStart & " " & ptYStart
                ReDim Preserve sArrayD3(n + 1)
            Next i
        End If

        j = UBound(sArrayD3)
        ReDim Preserve sArrayD3(j - 1)

        File.WriteAllLines(sFilePathD3, sArrayD3, System.Text.Encoding.Default)
    End Sub

    ''' <summary>
    ''' Compares only the first wall of each pair of neighbouring blocks in stAxis, using exact
    ''' equality on all four coordinates. It shows a message and returns; nothing tells the caller
    ''' that a duplicate was found.
    ''' </summary>
    Sub DataCheck()
        Dim i, n As Integer
        Dim ptXS1, ptYS1, ptXE1, ptYE1, ptXS2, ptYS2, ptXE2, ptYE2 As Double

        '重複データの確認
        n = UBound(stAxis)
        ' Needs at least two slots. The newest block sits at ReadNum + 1, the last index, so the
        ' last pair compares it with the block before it.
        If n > 0 Then
            For i = 0 To n - 1
                ' The spare slot at ReadNum + 1 has no walls until GetAxis fills it, and a set
                ' whose lines all became openings has none. The check stops at the first block
                ' without walls, so pairs after it are not compared.
                If stAxis(i).ItWall Is Nothing OrElse stAxis(i + 1).ItWall Is Nothing Then Exit Sub
                If stAxis(i).ItWall.Length = 0 OrElse stAxis(i + 1).ItWall.Length = 0 Then Exit Sub
                ptXS1 = stAxis(i).ItWall(0).StPoint.ptX
                ptYS1 = stAxis(i).ItWall(0).StPoint.ptY
                ptXE1 = stAxis(i).ItWall(0).EnPoint.ptX
                ptYE1 = stAxis(i).ItWall(0).EnPoint.ptY
                ptXS2 = stAxis(i + 1).ItWall(0).StPoint.ptX
                ptYS2 = stAxis(i + 1).ItWall(0).StPoint.ptY
                ptXE2 = stAxis(i + 1).ItWall(0).EnPoint.ptX
                ptYE2 = stAxis(i + 1).ItWall(0).EnPoint.ptY
                ' And evaluates all four tests. Exact equality means coordinates that differ by
                ' any rounding do not count as duplicates.
                If ptXS1 = ptXS2 And ptYS1 = ptYS2 And ptXE1 = ptXE2 And
                   ptYE1 = ptYE2 Then
                    ' The warning asks the user to try again, and the first duplicate ends the
                    ' check.
                    MessageBox.Show("重複したデータ（以前のデータ）があります。再度試して下さい。", "注意")
                    Exit Sub
                End If
            Next i
            i = n
            If stAxis(i - 1).ItWall Is Nothing OrElse stAxis(i).ItWall Is Nothing Then Exit Sub
            If stAxis(i - 1).ItWall.Length = 0 OrElse stAxis(i).ItWall.Length = 0 Then Exit Sub
            ptXS1 = stAxis(i - 1).ItWall(0).StPoint.ptX
            ptYS1 = stAxis(i - 1).ItWall(0).StPoint.ptY
            ptXE1 = stAxis(i - 1).ItWall(0).EnPoint.ptX
            ptYE1 = stAxis(i - 1).ItWall(0).EnPoint.ptY
            ptXS2 = stAxis(i).ItWall(0).StPoint.ptX
            ptYS2 = stAxis(i).ItWall(0).StPoint.ptY
            ptXE2 = stAxis(i).ItWall(0).EnPoint.ptX
            ptYE2 = stAxis(i).ItWall(0).EnPoint.ptY
            If ptXS1 = ptXS2 And ptYS1 = ptYS2 And ptXE1 = ptXE2 And
               ptYE1 = ptYE2 Then
                MessageBox.Show("重複したデータ（以前のデータ）があります。再度試して下さい。", "注意")
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the block at ReadNum + 1 from the lines in iLine in two passes. The first pass merges
    ''' each line with every other line that MyCal.JdgLineIncruding accepts for the pair, keeping
    ''' the segment between their two farthest endpoints and dropping the absorbed lines. The second
    ''' pass sends a remaining line to stKaiko as an opening when it is no longer than a limit and
    ''' MyCal.JdgLineIntSec accepts it with another line; every other line becomes a wall. iLine
    ''' itself is modified along the way.
    ''' </summary>
    Sub GetAxis()

        Dim i As Integer, k As Integer, j As Integer, m As Integer
        Dim iPos(5) As Integer
        Dim Form2 As New Form2
        Dim n As Integer
        Dim iSum As Integer
        Dim us As Integer
        Dim iStart As Single
        Dim ptX1 As Double,
            ptX2 As Double,
            ptY1 As Double,
            ptY2 As Double
        Dim ptXS1 As Double,
            ptXS2 As Double,
            ptYS1 As Double,
            ptYS2 As Double
        Dim dHigh As Double
        Dim iRefS As New List(Of Integer)
        Dim dpt(3) As Double

        ' iSum is the upper bound of iLine, one less than its line count.
        iSum = UBound(iLine)
        ' DummyNum 0 drops every loaded opening block before the new one is built; the slots stay.
        If DummyNum = 0 Then
            ReDim stKaiko(ReadNum + 1)
        End If
        ' Sized for the worst case before any line is merged or classified, then trimmed to the
        ' real counts at the end.
        ReDim stAxis(ReadNum + 1).ItWall(iSum)
        ReDim stKaiko(ReadNum + 1).Axis(iSum * 2)
        ReDim stKaiko(ReadNum + 1).Center(iSum * 2)
        'データの前処理
        Dim iLine1() As Line
        ' Arrays are reference types, so iLine1 and iLine are the same array until the ReDim
        ' Preserve below replaces iLine1. The compaction therefore overwrites iLine in place,
        ' which works because the write index m never passes the read index i.
        iLine1 = iLine
        '①他の軸と比較して接触関係にある場合
        For i = 0 To iSum
            ' A line already absorbed into an earlier one is not used as the base of a further
            ' merge.
            If iRefS.Contains(i) = False Or i = 0 Then
                '他の壁芯との距離を求める
                For k = 0 To iSum
                    ' Line i's endpoints are re-read for each k, so a line widened by one merge is
                    ' the base for the next comparison.
                    ptX1 = iLine(i).StPoint.ptX
                    ptY1 = iLine(i).StPoint.ptY
                    ptX2 = iLine(i).EnPoint.ptX
                    ptY2 = iLine(i).EnPoint.ptY
                    ptXS1 = iLine(k).StPoint.ptX
                    ptYS1 = iLine(k).StPoint.ptY
                    ptXS2 = iLine(k).EnPoint.ptX
                    ptYS2 = iLine(k).EnPoint.ptY
                    If i <> k And
                       MyCal.JdgLineIncruding(
                    ptX1, ptY1, ptX2, ptY2, ptXS1, ptYS1, ptXS2, ptYS2) = True Then
                        ' Six distances: i's start to k's start and end, i's end to k's start and
                        ' end, then i's own length and k's own length. They go into an Integer
                        ' array, so each one is rounded to a whole number.
                        iPos(0) = Math.Sqrt((ptXS1 - ptX1) ^ 2 +
                                        (ptYS1 - ptY1) ^ 2)
                        iPos(1) = Math.Sqrt((ptXS2 - ptX1) ^ 2 +
                                        (ptYS2 - ptY1) ^ 2)
                        iPos(2) = Math.Sqrt((ptXS1 - ptX2) ^ 2 +
                                        (ptYS1 - ptY2) ^ 2)
                        iPos(3) = Math.Sqrt((ptXS2 - ptX2) ^ 2 +
                                        (ptYS2 - ptY2) ^ 2)
                        iPos(4) = Math.Sqrt((ptX1 - ptX2) ^ 2 +
                                        (ptY1 - ptY2) ^ 2)
                        iPos(5) = Math.Sqrt((ptXS1 - ptXS2) ^ 2 +
                                        (ptYS1 - ptYS2) ^ 2)
                        Dim iMostLong As Integer = 0
                        Dim iMostNum As Integer = 0
                        ' Strict > keeps the first of equal distances. For example, i from (0,0)
                        ' to (100,0) and k from (50,0) to (200,0) give 50, 200, 50, 100, 100 and
                        ' 150. Index 1 wins, so line i becomes (0,0) to (200,0), covering both
                        ' lines.
                        For j = 0 To 5
                            If iPos(j) > iMostLong Then
                                iMostLong = iPos(j)
                                iMostNum = j
                            End If
                        Next
                        If iMostNum = 0 Then
                            iLine(i).StPoint.ptX = ptX1
                            iLine(i).StPoint.ptY = ptY1
                            iLine(i).EnPoint.ptX = ptXS1
                            iLine(i).EnPoint.ptY = ptYS1
                        ElseIf iMostNum = 1 Then
                            iLine(i).StPoint.ptX = ptX1
                            iLine(i).StPoint.ptY = ptY1
                            iLine(i).EnPoint.ptX = ptXS2
                            iLine(i).EnPoint.ptY = ptYS2
                        ElseIf iMostNum = 2 Then
                            iLine(i).StPoint.ptX = ptX2
                            iLine(i).StPoint.ptY = ptY2
                            iLine(i).EnPoint.ptX = ptXS1
                            iLine(i).EnPoint.ptY = ptYS1
                        ElseIf iMostNum = 3 Then
                            iLine(i).StPoint.ptX = ptX2
                            iLine(i).StPoint.ptY = ptY2
                            iLine(i).EnPoint.ptX = ptXS2
                            iLine(i).EnPoint.ptY = ptYS2
                        ElseIf iMostNum = 4 Then
                            iLine(i).StPoint.ptX = ptX1
                            iLine(i).StPoint.ptY = ptY1
                            iLine(i).EnPoint.ptX = ptX2
                            iLine(i).EnPoint.ptY = ptY2
                        ElseIf iMostNum = 5 Then
                            iLine(i).StPoint.ptX = ptXS1
                            iLine(i).StPoint.ptY = ptYS1
                            iLine(i).EnPoint.ptX = ptXS2
                            iLine(i).EnPoint.ptY = ptYS2
                        End If
                        ' k is marked as absorbed even when line i keeps its own ends (index 4),
                        ' so a line lying within i disappears. Adding k more than once does not
                        ' change Contains.
                        iRefS.Add(k)
                    End If
                Next
            End If

        Next

        '重複記録の整理
        iSum = UBound(iLine)
        m = 0
        n = 0
        ' n counts dropped lines and m counts kept lines.
        For i = 0 To iSum
            If iRefS.Contains(i) Then
                n = n + 1
                Continue For
            End If
            iLine1(m).StPoint.ptX = iLine(i).StPoint.ptX
            iLine1(m).StPoint.ptY = iLine(i).StPoint.ptY
            iLine1(m).EnPoint.ptX = iLine(i).EnPoint.ptX
            iLine1(m).EnPoint.ptY = iLine(i).EnPoint.ptY
            m = m + 1
        Next
        If n > 0 Then
            ' The new upper bound, iSum - n, leaves exactly m entries. When nothing was dropped,
            ' iLine1 is still the same array as iLine.
            ReDim Preserve iLine1(iSum - n)
        End If
        ' Cleared because only the merge pass uses it.
        iRefS.Clear()

        '②全ての壁に対し距離が一定以内にある場合
        '始点にある壁のデータ数
        iSum = UBound(iLine1)
        m = 0
        ' iStart is the longest line that can still become an opening: 1500 when KaikoFlag or
        ' MadoFlag is set and KaikMode is not 2, otherwise 10.
        If KaikMode = 2 Then
            iStart = 10
        ElseIf KaikoFlag = True Or MadoFlag = True Then
            '開口を求めるモードの場合
            iStart = 1500
        Else
            iStart = 10
        End If


        For i = 0 To iSum
            ptX1 = iLine1(i).StPoint.ptX
            ptY1 = iLine1(i).StPoint.ptY
            ptX2 = iLine1(i).EnPoint.ptX
            ptY2 = iLine1(i).EnPoint.ptY
            dHigh = Math.Sqrt((ptX2 - ptX1) ^ 2 + (ptY2 - ptY1) ^ 2)
            ' k restarts at 0 so each enumeration fills dpt from the first slot.
            k = 0
            For Each d In MyCal.AdjustLineSegCnt(
                        ptX1, ptY1, ptX2, ptY2, dHigh / 2)
                dpt(k) = d
                k = k + 1
            Next
            Dim ptX0S1 As Double = dpt(0)
            Dim ptY0S1 As Double = dpt(1)
            Dim ptXE1 As Double = dpt(2)
            Dim ptYE1 As Double = dpt(3)
            n = 0
            ' Only lines no longer than iStart are tested; a longer line always becomes a wall.
            ' The search stops at the first other line j that MyCal.JdgLineIntSec accepts, and dpt
            ' is overwritten with what MyCal.LineIntSec yields for that pair.
            If dHigh <= iStart Then
                For j = 0 To iSum
                    ptXS1 = iLine1(j).StPoint.ptX
                    ptYS1 = iLine1(j).StPoint.ptY
                    ptXS2 = iLine1(j).EnPoint.ptX
                    ptYS2 = iLine1(j).EnPoint.ptY
                    If i <> j And
                    MyCal.JdgLineIntSec(
                     ptX1, ptY1, ptX2, ptY2, ptXS1, ptYS1, ptXS2, ptYS2) = True Then
                        k = 0
                        For Each d In MyCal.LineIntSec(
                            ptX1, ptY1, ptX2, ptY2, ptXS1, ptYS1, ptXS2, ptYS2)
                            dpt(k) = d
                            k = k + 1
                        Next
                        n = 1
                        Exit For
                    End If
                Next
            End If

            ' n = 1 marks an opening. The segment goes to Center(m) and the first two values from
            ' LineIntSec go to Axis(m), so both arrays grow in step and DataOut2 writes equal
            ' counts. Otherwise the line becomes wall number us, which starts at 0 as an
            ' uninitialised local.
            If n = 1 Then
                stKaiko(ReadNum + 1).Center(m).StPoint.ptX = ptX1
                stKaiko(ReadNum + 1).Center(m).StPoint.ptY = ptY1
                stKaiko(ReadNum + 1).Center(m).EnPoint.ptX = ptX2
                stKaiko(ReadNum + 1).Center(m).EnPoint.ptY = ptY2
                stKaiko(ReadNum + 1).Axis(m).ptX = dpt(0)
                stKaiko(ReadNum + 1).Axis(m).ptY = dpt(1)
                m = m + 1
            Else
                stAxis(ReadNum + 1).ItWall(us).StPoint.ptX = ptX1
                stAxis(ReadNum + 1).ItWall(us).StPoint.ptY = ptY1
                stAxis(ReadNum + 1).ItWall(us).EnPoint.ptX = ptX2
                stAxis(ReadNum + 1).ItWall(us).EnPoint.ptY = ptY2
                us = us + 1
            End If
        Next

        ' With no openings, m - 1 is -1 and the ReDim leaves a zero-length array, which DataOut2
        ' and DataIn2 treat as an empty block. The same holds for the walls when us is 0.
        ReDim Preserve stKaiko(ReadNum + 1).Center(m - 1)
        ReDim Preserve stKaiko(ReadNum + 1).Axis(m - 1)
        ReDim Preserve stAxis(ReadNum + 1).ItWall(us - 1)


        If LineSum < 0 Then LineSum = 0
        ' DataIn leaves LineSum at -1 for an empty file, so it is clamped first. For example, 12
        ' and 4 give 15.
        LineSum = LineSum + us - 1
    End Sub

End Class
