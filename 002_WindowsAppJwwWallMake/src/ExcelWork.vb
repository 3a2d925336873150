' Writes a table of room areas into an Excel workbook through Office COM interop, using shared
' data from Hairetsu: room areas, optional room names, optional effective areas, a start cell and
' a sheet name. ExcelOpen writes into the existing workbook at sPath and saves it in place.
' ExcelNew writes into a new workbook and saves it only where the user picks a file in Form1's
' save dialog. Both methods parse the start cell in the same way, write to the sheet named by
' Hairetsu.sSheetName or add a sheet with that name, and then release the COM objects and quit
' Excel.
Imports System.Runtime.InteropServices

''' <summary>
''' Holds the workbook path for ExcelOpen; every other input is read from Hairetsu at call time, so
''' Hairetsu must be filled before either method is called.
''' </summary>
Public Class ExcelWork

    ''' <summary>
    ''' Full path of the existing workbook that ExcelOpen opens and saves over; ExcelNew never reads
    ''' it.
    ''' </summary>
    Public Property sPath As String

    '''<summary>
    ''' 既存のバックアップファイルをExcelに自動入力
    '''</summary>

    Public Sub ExcelOpen()

        ' Each COM object is kept in its own variable so it can be passed to
        ' Marshal.ReleaseComObject at the end; the Excel process may stay alive while references
        ' are held.
        Dim oXLApp As Microsoft.Office.Interop.Excel.Application = Nothing
        Dim oXLBooks As Microsoft.Office.Interop.Excel.Workbooks = Nothing
        Dim oXLBook As Microsoft.Office.Interop.Excel.Workbook = Nothing
        Dim oXLSheets As Microsoft.Office.Interop.Excel.Sheets = Nothing
        Dim oXLSheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim oXLRange As Microsoft.Office.Interop.Excel.Range = Nothing

        Dim nIntY As Integer
        Dim nSitsu As Integer
        Dim nExistSheet As Integer = 0
        Dim nLoop As Integer
        Dim nLoop2 As Integer
        Dim nKyoyou As Integer

        Dim oXLSheet_ As Microsoft.Office.Interop.Excel.Worksheet

        ' InStr with CompareMethod.Text finds a letter here case-insensitively and gives its
        ' 1-based position (a or A is 1, z is 26), or 0 when the character is not a letter of this
        ' string.
        Dim sAlphabet As String = "abcdefghijklmnopqrstuvwxyz"
        Dim sStartCellName As String
        Dim sCellName As String
        Dim sCellName_Two As String
        Dim sCellName_Int As String

        Dim nAlphabetX As Integer
        Dim nBangoY As Integer

        ' The start cell is an A1-style address such as "B3" or "AB12", with one or two column
        ' letters followed by a row number.
        sStartCellName = Hairetsu.sStartCellName

        ' When the start cell is empty, nothing happens at all: Excel is not started and no
        ' message is shown.
        If sStartCellName <> "" Then

            sCellName_Two = Left(sStartCellName, 2)
            sCellName_Int = Right(sCellName_Two, 1)
            ' The second character decides the column form: a digit means a one-letter column
            ' ("B3"), a letter means a two-letter column ("AB12").
            If Char.IsLetter(sCellName_Int) = False Then
                Dim length = Len(sStartCellName)

                '縦に広げる
                sCellName = Left(sCellName_Two, 1)
                ' For "B3", the column letter "B" gives column 2.
                nAlphabetX = InStr(1, sAlphabet, sCellName, CompareMethod.Text)

                ' Everything after the first character is converted implicitly to Integer, so "B3"
                ' gives row 3 and "B12" gives row 12; that remainder must be all digits.
                nBangoY = Right(sStartCellName, length - 1)

                nExistSheet = 1

            ElseIf Char.IsLetter(sCellName_Int) = True Then
                Dim length = Len(sStartCellName)

                '縦に広げる
                sCellName = Left(sCellName_Two, 1)
                sCellName_Int = Right(sCellName_Two, 1)

                Dim nX1 As Integer
                Dim nX2 As Integer

                ' Only the first two characters are read as column letters, so columns with three
                ' letters cannot be given.
                nX1 = InStr(1, sAlphabet, sCellName, CompareMethod.Text)
                nX2 = InStr(1, sAlphabet, sCellName_Int, CompareMethod.Text)

                ' Base-26 column number: for "AB12", nX1 = 1 and nX2 = 2, so the column is 1*26+2
                ' = 28, which is column AB.
                nAlphabetX = nX1 * 26 + nX2

                ' After the two column letters the rest is the row, so "AB12" gives row 12.
                nBangoY = Right(sStartCellName, length - 2)

                nExistSheet = 1

            End If

            '''EXCELファイルを開く
            oXLApp = New Microsoft.Office.Interop.Excel.Application
            ' Everything from opening the workbook to releasing the sheet objects sits in this
            ' Try, so a failing call reaches the Catch that closes the book and quits Excel.
            Try
                oXLApp.DisplayAlerts = True
                oXLBooks = oXLApp.Workbooks
                ' Every optional argument of Workbooks.Open is passed as Type.Missing, so Excel
                ' uses its own defaults for them.
                oXLBook = oXLBooks.Open(sPath,
                         Type.Missing,
                         Type.Missing,
                         Type.Missing,
                         Type.Missing,
                         Type.Missing,
                         Type.Missing,
                         Type.Missing,
                         Type.Missing,
                         Type.Missing,
                         Type.Missing,
                         Type.Missing,
                         Type.Missing,
                         Type.Missing,
                         Type.Missing)

                '開いたファイル内の全シートを取得
                oXLSheets = oXLBook.Sheets
                ' Resetting the flag here means that from now on it tells only whether a sheet
                ' with the wanted name was found; the values set while parsing are not read
                ' afterwards.
                nExistSheet = 0

                '存在するすべてのシートの数だけ繰り返し
                For Each oXLSheet_ In oXLSheets
                    '開いたシートの名前を取得
                    '名前が指定した名称と一致するシートがあるとき
                    If oXLSheet_.Name = Hairetsu.sSheetName Then
                        '対象シートのセルを取得
                        oXLRange = CType(oXLSheets(Hairetsu.sSheetName), Microsoft.Office.Interop.Excel.Worksheet).Cells
                        nExistSheet = 1

                        With oXLRange

                            ' nKyoyou is the column offset for the area column: 0 when there are
                            ' no room names, 1 when the names take the first column.
                            nKyoyou = 0

                            ' With no rooms, no cells are written, but the completion message and
                            ' the Save below still run.
                            If Hairetsu.stSitsu Is Nothing = False Then
                                ' UBound+1 is the room count. The formatted block runs from row
                                ' nBangoY to nBangoY+nSitsu: one header row, then one row for each
                                ' room.
                                nSitsu = UBound(Hairetsu.stSitsu) + 1
                                If Hairetsu.stSitsuName Is Nothing = True Then
                                    ' Without room names the table starts with the area column, so
                                    ' only that single column is left-aligned and indented.
                                    .Range(.Cells(nBangoY, nAlphabetX), .Cells(nBangoY + nSitsu, nAlphabetX)).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                                    .Range(.Cells(nBangoY, nAlphabetX), .Cells(nBangoY + nSitsu, nAlphabetX)).IndentLevel = 1
                                    ' Only column nAlphabetX is widened to 15 here; the wider
                                    ' layouts below widen two or three columns.
                                    .Range(.Cells.Columns(nAlphabetX), .Cells(nAlphabetX).Columns(1)).EntireColumn.ColumnWidth = 15

                                Else
                                    .Range(.Cells(nBangoY, nAlphabetX), .Cells(nBangoY + nSitsu, nAlphabetX + 1)).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                                    .Range(.Cells(nBangoY, nAlphabetX), .Cells(nBangoY + nSitsu, nAlphabetX + 1)).IndentLevel = 1
                                    .Range(.Cells.Columns(nAlphabetX), .Cells(nAlphabetX + 1).Columns(1)).EntireColumn.ColumnWidth = 15
                                    ' Room names are read by the same index as the areas, so
                                    ' stSitsuName must have at least as many entries as stSitsu.
                                    .Cells(nBangoY, nAlphabetX) = "室　名"

                                    For nLoop = 0 To nSitsu - 1
                                        .Cells(nBangoY + nLoop + 1, nAlphabetX) = Hairetsu.stSitsuName(nLoop).Name
                                    Next

                                    ' The names now fill the start column, so the area header and
                                    ' values move one column to the right.
                                    nKyoyou = 1

                                End If

                                ' Example: start "B3", three rooms and names present gives names
                                ' in B4:B6 under B3, areas in C4:C6 under C3 and, when present,
                                ' effective areas in D4:D6 under D3.
                                .Cells(nBangoY, nAlphabetX + nKyoyou) = "面　積（㎡）"

                                For nLoop = 0 To nSitsu - 1
                                    ' A negative room area is written as 0 rather than as its
                                    ' value.
                                    If Hairetsu.stSitsu(nLoop).Square < 0 Then
                                        .Cells(nBangoY + nLoop + 1, nAlphabetX + nKyoyou) = 0
                                    Else
                                        ' Division by 1,000,000 scales the stored area for the ㎡
                                        ' header; for example 12,500,000 becomes 12.5.
                                        .Cells(nBangoY + nLoop + 1, nAlphabetX + nKyoyou) = Hairetsu.stSitsu(nLoop).Square / 1000000
                                    End If
                                Next

                                If Hairetsu.stYukou Is Nothing = False Then

                                    ' Formatting here always spans three columns from the start
                                    ' column, whether or not a name column is present.
                                    .Range(.Cells(nBangoY, nAlphabetX), .Cells(nBangoY + nSitsu, nAlphabetX + 2)).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                                    .Range(.Cells(nBangoY, nAlphabetX), .Cells(nBangoY + nSitsu, nAlphabetX + 2)).IndentLevel = 1
                                    .Range(.Cells.Columns(nAlphabetX), .Cells(nAlphabetX + 2).Columns(1)).EntireColumn.ColumnWidth = 15
                                    .Cells(nBangoY, nAlphabetX + nKyoyou + 1) = "有効面積（㎡）"
                                    .Cells(nBangoY, nAlphabetX + nKyoyou + 1).IndentLevel = 1

                                    ' For each room, the first effective-area entry found is used
                                    ' when its focus point lies strictly within 500 of the room's
                                    ' focus point in both X and Y.
                                    For nLoop = 0 To nSitsu - 1

                                        nLoop2 = 0

                                        For nIntY = 0 To UBound(Hairetsu.stYukou)
                                            ' Example: room focus (10000, 20000) and entry focus
                                            ' (10300, 19600) differ by 300 and 400, both under
                                            ' 500, so they match; a difference of exactly 500 does
                                            ' not.
                                            If Math.Abs((Hairetsu.stSitsu(nLoop).FocusPnt.ptX - Hairetsu.stYukou(nIntY).FocusPnt.ptX)) < 500 And
                                          Math.Abs((Hairetsu.stSitsu(nLoop).FocusPnt.ptY - Hairetsu.stYukou(nIntY).FocusPnt.ptY)) < 500 Then

                                                .Cells(nBangoY + nLoop + 1, nAlphabetX + nKyoyou + 1) = Hairetsu.stYukou(nIntY).Square / 1000000
                                                nLoop2 = 1
                                                Exit For

                                            End If
                                        Next

                                        ' A room with no matching entry keeps a blank
                                        ' effective-area cell, and a warning box appears for each
                                        ' such room, so several unmatched rooms bring up several
                                        ' boxes in a row.
                                        If nLoop2 = 0 Then
                                            MessageBox.Show("一部の不整形な室は有効面積をExcelに書き出せません。" + vbCrLf _
                                                            + "（図面への書き出しは完了しています。）", "注意")
                                        End If

                                    Next
                                End If

                            End If

                        End With

                        ' The message box blocks until it is closed, so the workbook is saved only
                        ' after the user dismisses it; Save writes back to sPath.
                        MessageBox.Show("書き出しが完了しました。", "確認")
                        oXLBook.Save()

                    End If

                Next

                '・対象シートが存在しない場合
                If nExistSheet = 0 Then

                    ' No sheet had the wanted name, so a new sheet is added and given that name;
                    ' the same table is then written into it.
                    oXLSheet = oXLSheets.Add()
                    oXLSheet.Name = Hairetsu.sSheetName
                    oXLRange = oXLSheet.Cells

                    With oXLRange

                        ' This branch writes the same layout as the matching-sheet branch above,
                        ' with the same rules for names, negative areas and focus-point matching.
                        nKyoyou = 0

                        If Hairetsu.stSitsu Is Nothing = False Then
                            ' Room count and block height are worked out as above: one header row
                            ' at nBangoY plus nSitsu data rows.
                            nSitsu = UBound(Hairetsu.stSitsu) + 1
                            If Hairetsu.stSitsuName Is Nothing = True Then
                                .Range(.Cells(nBangoY, nAlphabetX), .Cells(nBangoY + nSitsu, nAlphabetX)).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                                .Range(.Cells(nBangoY, nAlphabetX), .Cells(nBangoY + nSitsu, nAlphabetX)).IndentLevel = 1
                                .Range(.Cells.Columns(nAlphabetX), .Cells(nAlphabetX).Columns(1)).EntireColumn.ColumnWidth = 15

                            Else
                                .Range(.Cells(nBangoY, nAlphabetX), .Cells(nBangoY + nSitsu, nAlphabetX + 1)).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                                .Range(.Cells(nBangoY, nAlphabetX), .Cells(nBangoY + nSitsu, nAlphabetX + 1)).IndentLevel = 1
                                .Range(.Cells.Columns(nAlphabetX), .Cells(nAlphabetX + 1).Columns(1)).EntireColumn.ColumnWidth = 15
                                .Cells(nBangoY, nAlphabetX) = "室　名"

                                For nLoop = 0 To nSitsu - 1
                                    .Cells(nBangoY + nLoop + 1, nAlphabetX) = Hairetsu.stSitsuName(nLoop).Name
                                Next

                                nKyoyou = 1

                            End If

                            ' The area column sits at nAlphabetX when there are no names and at
                            ' nAlphabetX+1 when there are.
                            .Cells(nBangoY, nAlphabetX + nKyoyou) = "面　積（㎡）"

                            For nLoop = 0 To nSitsu - 1
                                If Hairetsu.stSitsu(nLoop).Square < 0 Then
                                    .Cells(nBangoY + nLoop + 1, nAlphabetX + nKyoyou) = 0
                                Else
                                    .Cells(nBangoY + nLoop + 1, nAlphabetX + nKyoyou) = Hairetsu.stSitsu(nLoop).Square / 1000000
                                End If
                            Next

                            If Hairetsu.stYukou Is Nothing = False Then

                                .Range(.Cells(nBangoY, nAlphabetX), .Cells(nBangoY + nSitsu, nAlphabetX + 2)).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                                .Range(.Cells(nBangoY, nAlphabetX), .Cells(nBangoY + nSitsu, nAlphabetX + 2)).IndentLevel = 1
                                .Range(.Cells.Columns(nAlphabetX), .Cells(nAlphabetX + 2).Columns(1)).EntireColumn.ColumnWidth = 15
                                .Cells(nBangoY, nAlphabetX + nKyoyou + 1) = "有効面積（㎡）"
                                .Cells(nBangoY, nAlphabetX + nKyoyou + 1).IndentLevel = 1

                                For nLoop = 0 To nSitsu - 1

                                    nLoop2 = 0

                                    For nIntY = 0 To UBound(Hairetsu.stYukou)
                                        ' The first entry within 500 on both axes wins; later
                                        ' entries that would also match are not looked at.
                                        If Math.Abs((Hairetsu.stSitsu(nLoop).FocusPnt.ptX - Hairetsu.stYukou(nIntY).FocusPnt.ptX)) < 500 And
                                              Math.Abs((Hairetsu.stSitsu(nLoop).FocusPnt.ptY - Hairetsu.stYukou(nIntY).FocusPnt.ptY)) < 500 Then

                                            .Cells(nBangoY + nLoop + 1, nAlphabetX + nKyoyou + 1) = Hairetsu.stYukou(nIntY).Square / 1000000
                                            nLoop2 = 1
                                            Exit For

                                        End If
                                    Next

                                    ' Unmatched rooms give one warning each and leave their
                                    ' effective-area cell empty.
                                    If nLoop2 = 0 Then
                                        MessageBox.Show("一部の不整形な室は有効面積をExcelに書き出せません。" + vbCrLf _
                                                        + "（図面への書き出しは完了しています。）", "注意")
                                    End If

                                Next
                            End If

                        End If

                    End With

                    MessageBox.Show("書き出しが完了しました。", "確認")
                    ' Saved in place at sPath, as in the matching-sheet branch.
                    oXLBook.Save()

                End If

                'COMオブジェクトを開放する<oXLRangeセル1>
                Marshal.ReleaseComObject(oXLRange)

                'COMオブジェクトを開放する<oXLSheetシート1>
                If nExistSheet = 0 Then
                    ' oXLSheet is assigned only when a sheet was added, so it is released only in
                    ' that case; both branches release the Sheets collection.
                    Marshal.ReleaseComObject(oXLSheet)

                    'COMオブジェクトを開放する<oXLSheets全シート>
                    Marshal.ReleaseComObject(oXLSheets)
                Else
                    'COMオブジェクトを開放する<oXLSheets全シート>
                    Marshal.ReleaseComObject(oXLSheets)
                End If
            Catch
                ' A failing Excel call still closes the book unsaved and quits Excel, so no hidden
                ' Excel process is left running; the error then goes on.
                If oXLBook IsNot Nothing Then oXLBook.Close(False)
                oXLApp.Quit()
                Throw
            End Try

            'ブックを閉じる
            oXLBook.Close(False)

            'COMオブジェクトを開放する<oXLBook>
            Marshal.ReleaseComObject(oXLBook)
            'COMオブジェクトを開放する<oXLBooks>
            Marshal.ReleaseComObject(oXLBooks)
            'Excelを終了する
            oXLApp.Quit()
            'COMオブジェクトを開放する<oXLApp>
            Marshal.ReleaseComObject(oXLApp)

        End If

    End Sub

    '''<summary>
    ''' 新規にExcelシートを開いて出力する
    '''</summary>

    Public Sub ExcelNew()

        ' Same parsing and table writing as ExcelOpen, but into a new workbook, which is kept only
        ' if the user picks a file in the save dialog.
        Dim oXLApp As Microsoft.Office.Interop.Excel.Application = Nothing
        Dim oXLBooks As Microsoft.Office.Interop.Excel.Workbooks = Nothing
        Dim oXLBook As Microsoft.Office.Interop.Excel.Workbook
        Dim oXLSheets As Microsoft.Office.Interop.Excel.Sheets = Nothing
        Dim oXLSheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim oXLRange As Microsoft.Office.Interop.Excel.Range = Nothing

        Dim nIntY As Integer
        Dim nSitsu As Integer
        Dim nExistSheet As Integer = 0
        Dim nLoop As Integer
        Dim nLoop2 As Integer
        Dim nKyoyou As Integer

        Dim sAlphabet As String = "abcdefghijklmnopqrstuvwxyz"
        Dim sStartCellName As String
        Dim sCellName As String
        Dim sCellName_Two As String
        Dim sCellName_Int As String

        Dim nAlphabetX As Integer
        Dim nBangoY As Integer

        ' The start cell is parsed exactly as in ExcelOpen; an empty value ends the method before
        ' Excel is started.
        sStartCellName = Hairetsu.sStartCellName

        If sStartCellName <> "" Then

            sCellName_Two = Left(sStartCellName, 2)
            sCellName_Int = Right(sCellName_Two, 1)
            If Char.IsLetter(sCellName_Int) = False Then
                Dim length = Len(sStartCellName)

                '縦に広げる
                sCellName = Left(sCellName_Two, 1)
                ' One-letter column, for example "B3" gives column 2 and row 3.
                nAlphabetX = InStr(1, sAlphabet, sCellName, CompareMethod.Text)

                nBangoY = Right(sStartCellName, length - 1)

                nExistSheet = 1

            ElseIf Char.IsLetter(sCellName_Int) = True Then
                Dim length = Len(sStartCellName)

                '縦に広げる
                sCellName = Left(sCellName_Two, 1)
                sCellName_Int = Right(sCellName_Two, 1)

                Dim nX1 As Integer
                Dim nX2 As Integer

                nX1 = InStr(1, sAlphabet, sCellName, CompareMethod.Text)
                nX2 = InStr(1, sAlphabet, sCellName_Int, CompareMethod.Text)

                ' Two-letter column, for example "AB12" gives (1*26)+2 = 28 and row 12.
                nAlphabetX = nX1 * 26 + nX2

                nBangoY = Right(sStartCellName, length - 2)

                nExistSheet = 1

            End If

            '''EXCELファイルを開く
            oXLApp = New Microsoft.Office.Interop.Excel.Application
            Try
                oXLApp.DisplayAlerts = True
                oXLBooks = oXLApp.Workbooks
                ' Workbooks.Add creates a blank workbook, so a name match below happens only when
                ' sSheetName equals one of the new workbook's default sheet names.
                oXLBook = oXLBooks.Add()

                oXLSheets = oXLBook.Sheets
                ' From here the flag means only whether a sheet with the wanted name exists in the
                ' new workbook.
                nExistSheet = 0

                '開いたファイル内の全シートを取得
                For Each oXLSheet_ As Microsoft.Office.Interop.Excel.Worksheet In oXLSheets

                    '開いたシートの名前を取得
                    '名前が指定した名称と一致するシートがあるとき
                    If oXLSheet_.Name = Hairetsu.sSheetName Then
                        '対象シートのセルを取得
                        oXLRange = oXLSheet_.Cells
                        nExistSheet = 1

                        ' The With block targets the worksheet itself; .Range and .Cells on a
                        ' worksheet address cells from A1 just as the Cells range does in
                        ' ExcelOpen.
                        With oXLSheet_

                            nKyoyou = 0

                            If Hairetsu.stSitsu Is Nothing = False Then
                                nSitsu = UBound(Hairetsu.stSitsu) + 1
                                If Hairetsu.stSitsuName Is Nothing = True Then
                                    .Range(.Cells(nBangoY, nAlphabetX), .Cells(nBangoY + nSitsu, nAlphabetX)).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                                    .Range(.Cells(nBangoY, nAlphabetX), .Cells(nBangoY + nSitsu, nAlphabetX)).IndentLevel = 1
                                    .Range(.Cells.Columns(nAlphabetX), .Cells(nAlphabetX).Columns(1)).EntireColumn.ColumnWidth = 15

                                Else
                                    .Range(.Cells(nBangoY, nAlphabetX), .Cells(nBangoY + nSitsu, nAlphabetX + 1)).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                                    .Range(.Cells(nBangoY, nAlphabetX), .Cells(nBangoY + nSitsu, nAlphabetX + 1)).IndentLevel = 1
                                    .Range(.Cells.Columns(nAlphabetX), .Cells(nAlphabetX + 1).Columns(1)).EntireColumn.ColumnWidth = 15
                                    .Cells(nBangoY, nAlphabetX) = "室　名"

                                    For nLoop = 0 To nSitsu - 1
                                        .Cells(nBangoY + nLoop + 1, nAlphabetX) = Hairetsu.stSitsuName(nLoop).Name
                                    Next

                                    nKyoyou = 1

                                End If

                                ' Example with start "B3" and names: header in C3, areas in C4
                                ' onward; without names the header goes in B3.
                                .Cells(nBangoY, nAlphabetX + nKyoyou) = "面　積（㎡）"

                                For nLoop = 0 To nSitsu - 1
                                    If Hairetsu.stSitsu(nLoop).Square < 0 Then
                                        .Cells(nBangoY + nLoop + 1, nAlphabetX + nKyoyou) = 0
                                    Else
                                        ' Areas are scaled by 1,000,000 for the ㎡ column, and
                                        ' negative areas are written as 0, as in ExcelOpen.
                                        .Cells(nBangoY + nLoop + 1, nAlphabetX + nKyoyou) = Hairetsu.stSitsu(nLoop).Square / 1000000
                                    End If
                                Next

                                If Hairetsu.stYukou Is Nothing = False Then

                                    .Range(.Cells(nBangoY, nAlphabetX), .Cells(nBangoY + nSitsu, nAlphabetX + 2)).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                                    .Range(.Cells(nBangoY, nAlphabetX), .Cells(nBangoY + nSitsu, nAlphabetX + 2)).IndentLevel = 1
                                    .Range(.Cells.Columns(nAlphabetX), .Cells(nAlphabetX + 2).Columns(1)).EntireColumn.ColumnWidth = 15
                                    .Cells(nBangoY, nAlphabetX + nKyoyou + 1) = "有効面積（㎡）"
                                    .Cells(nBangoY, nAlphabetX + nKyoyou + 1).IndentLevel = 1

                                    For nLoop = 0 To nSitsu - 1

                                        nLoop2 = 0

                                        For nIntY = 0 To UBound(Hairetsu.stYukou)
                                            ' Matching rule as in ExcelOpen: both coordinate
                                            ' differences strictly under 500, first match taken.
                                            If Math.Abs((Hairetsu.stSitsu(nLoop).FocusPnt.ptX - Hairetsu.stYukou(nIntY).FocusPnt.ptX)) < 500 And
                                                  Math.Abs((Hairetsu.stSitsu(nLoop).FocusPnt.ptY - Hairetsu.stYukou(nIntY).FocusPnt.ptY)) < 500 Then

                                                .Cells(nBangoY + nLoop + 1, nAlphabetX + nKyoyou + 1) = Hairetsu.stYukou(nIntY).Square / 1000000
                                                nLoop2 = 1
                                                Exit For

                                            End If
                                        Next

                                        If nLoop2 = 0 Then
                                            ' In this branch the warning has only the first line
                                            ' of the text used elsewhere, with no note about the
                                            ' drawing.
                                            MessageBox.Show("不整形な室は有効面積をExcelに書き出せません。", "注意")
                                        End If

                                    Next
                                End If

                            End If

                        End With

                        MessageBox.Show("書き出しが完了しました。", "確認")

                        'COMオブジェクトを開放する<oXLRangeセル1>
                        Marshal.ReleaseComObject(oXLRange)

                    End If

                Next

                '・対象シートが存在しない場合
                If nExistSheet = 0 Then

                    ' Adds and names the target sheet in the new workbook when no default sheet
                    ' has the wanted name.
                    oXLSheet = oXLSheets.Add()
                    oXLSheet.Name = Hairetsu.sSheetName
                    oXLRange = oXLSheet.Cells

                    With oXLSheet

                        nKyoyou = 0

                        If Hairetsu.stSitsu Is Nothing = False Then
                            ' Room count and row layout are the same as in every other branch:
                            ' header at nBangoY, rooms from nBangoY+1.
                            nSitsu = UBound(Hairetsu.stSitsu) + 1
                            If Hairetsu.stSitsuName Is Nothing = True Then
                                .Range(.Cells(nBangoY, nAlphabetX), .Cells(nBangoY + nSitsu, nAlphabetX)).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                                .Range(.Cells(nBangoY, nAlphabetX), .Cells(nBangoY + nSitsu, nAlphabetX)).IndentLevel = 1
                                .Range(.Cells.Columns(nAlphabetX), .Cells(nAlphabetX).Columns(1)).EntireColumn.ColumnWidth = 15

                            Else
                                .Range(.Cells(nBangoY, nAlphabetX), .Cells(nBangoY + nSitsu, nAlphabetX + 1)).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                                .Range(.Cells(nBangoY, nAlphabetX), .Cells(nBangoY + nSitsu, nAlphabetX + 1)).IndentLevel = 1
                                .Range(.Cells.Columns(nAlphabetX), .Cells(nAlphabetX + 1).Columns(1)).EntireColumn.ColumnWidth = 15
                                .Cells(nBangoY, nAlphabetX) = "室　名"

                                For nLoop = 0 To nSitsu - 1
                                    .Cells(nBangoY + nLoop + 1, nAlphabetX) = Hairetsu.stSitsuName(nLoop).Name
                                Next

                                nKyoyou = 1

                            End If

                            .Cells(nBangoY, nAlphabetX + nKyoyou) = "面　積（㎡）"

                            For nLoop = 0 To nSitsu - 1
                                If Hairetsu.stSitsu(nLoop).Square < 0 Then
                                    .Cells(nBangoY + nLoop + 1, nAlphabetX + nKyoyou) = 0
                                Else
                                    .Cells(nBangoY + nLoop + 1, nAlphabetX + nKyoyou) = Hairetsu.stSitsu(nLoop).Square / 1000000
                                End If
                            Next

                            If Hairetsu.stYukou Is Nothing = False Then

                                .Range(.Cells(nBangoY, nAlphabetX), .Cells(nBangoY + nSitsu, nAlphabetX + 2)).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                                .Range(.Cells(nBangoY, nAlphabetX), .Cells(nBangoY + nSitsu, nAlphabetX + 2)).IndentLevel = 1
                                .Range(.Cells.Columns(nAlphabetX), .Cells(nAlphabetX + 2).Columns(1)).EntireColumn.ColumnWidth = 15
                                .Cells(nBangoY, nAlphabetX + nKyoyou + 1) = "有効面積（㎡）"
                                .Cells(nBangoY, nAlphabetX + nKyoyou + 1).IndentLevel = 1

                                For nLoop = 0 To nSitsu - 1

                                    nLoop2 = 0

                                    For nIntY = 0 To UBound(Hairetsu.stYukou)
                                        If Math.Abs((Hairetsu.stSitsu(nLoop).FocusPnt.ptX - Hairetsu.stYukou(nIntY).FocusPnt.ptX)) < 500 And
                                              Math.Abs((Hairetsu.stSitsu(nLoop).FocusPnt.ptY - Hairetsu.stYukou(nIntY).FocusPnt.ptY)) < 500 Then

                                            .Cells(nBangoY + nLoop + 1, nAlphabetX + nKyoyou + 1) = Hairetsu.stYukou(nIntY).Square / 1000000
                                            nLoop2 = 1
                                            Exit For

                                        End If
                                    Next

                                    ' One warning box appears for each room that has no
                                    ' effective-area entry within 500 on both axes.
                                    If nLoop2 = 0 Then
                                        MessageBox.Show("一部の不整形な室は有効面積をExcelに書き出せません。" + vbCrLf _
                                                        + "（図面への書き出しは完了しています。）", "注意")
                                    End If
                                Next
                            End If

                        End If

                    End With

                    ' The completion message comes before the save dialog, so it appears even if
                    ' the user then cancels saving.
                    MessageBox.Show("書き出しが完了しました。", "確認")

                    'COMオブジェクトを開放する<oXLRangeセル1>
                    Marshal.ReleaseComObject(oXLRange)

                    'COMオブジェクトを開放する<oXLSheetシート1>
                    Marshal.ReleaseComObject(oXLSheet)

                End If

                'COMオブジェクトを開放する<oXLSheets全シート>
                Marshal.ReleaseComObject(oXLSheets)

                ' Only an OK result saves the book, under the chosen file name; on cancel nothing
                ' is saved, and the book is closed unsaved below, so the written table is lost.
                If Form1.SaveFileDialog1.ShowDialog() = DialogResult.OK Then
                    oXLBook.SaveAs(Form1.SaveFileDialog1.FileName)
                End If
            Catch
                ' A failing Excel call still closes the book unsaved and quits Excel, so no hidden
                ' Excel process is left running; the error then goes on.
                If oXLBook IsNot Nothing Then oXLBook.Close(False)
                oXLApp.Quit()
                Throw
            End Try

            'ブックを閉じる
            oXLBook.Close(False)

            'COMオブジェクトを開放する<oXLBook>
            Marshal.ReleaseComObject(oXLBook)
            'COMオブジェクトを開放する<oXLBooks>
            Marshal.ReleaseComObject(oXLBooks)
            'Excelを終了する
            oXLApp.Quit()
            'COMオブジェクトを開放する<oXLApp>
            Marshal.ReleaseComObject(oXLApp)

        End If

    End Sub

End Class
