''' <summary>
''' Gates the program behind a license check or trial period, then collects output options and runs
''' a drawing-processing sequence from the WindowsAppJwwWallMake library. On load, the first line of
''' the license file is compared with a fixed key. If it does not match, IntputDate rebuilds a
''' recorded date from three files, and a gap of more than 14 days since that date sends the user
''' through the Form2 and Form3 dialogs to quit or enter a code. After the check, saved settings
''' from sArrayD2 fill the text boxes and check boxes. Button1 validates and saves those settings,
''' calls the TextWork, DataWork, WLineWork and SquareWork objects in a fixed order, shows optional
''' dialogs and writes output. State is shared through the Hairetsu arrays and file paths, which
''' Purge resets before the form closes.
''' </summary>
Public Class Form1
    Inherits Form
    ''' <summary>
    ''' The worker objects and dialogs are created once with the form, so flags set on them during
    ''' one Button1 click stay in place for every dialog shown in that click.
    ''' </summary>
    Public MyTextWork As New WindowsAppJwwWallMake.TextWork(True)
    Public MyDataWork As New WindowsAppJwwWallMake.DataWork
    Public MyWLineWork As New WindowsAppJwwWallMake.WLineWork
    Public MySquareWork As New WindowsAppJwwWallMake.SquareWork
    Public MyPictureBoxDraw As New WindowsAppJwwWallMake.PictureBoxDraw
    Public MyForm As New WindowsAppJwwWallMake.Form1
    Public MyForm6 As New WindowsAppJwwWallMake.Form6
    Public MyForm11 As New WindowsAppJwwWallMake.Form11
    Public MyForm13 As New WindowsAppJwwWallMake.Form13
    ''' <summary>
    ''' Form2 and Form3 are used only as modal dialogs; Form1_Load reads their JdgFlg values after
    ''' ShowDialog returns to choose the next step.
    ''' </summary>
    Public MyForm2 As New Form2
    Public MyForm3 As New Form3

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' ReadAllLines throws if the file is missing, and nothing here catches it. ReDim Preserve
        ' keeps only the first line; on an empty file it creates a single Nothing entry, which
        ' VB's = treats as equal to "".
        Hairetsu.sArrayL = System.IO.File.ReadAllLines(Hairetsu.sFilePathL, System.Text.Encoding.Default)
        ReDim Preserve Hairetsu.sArrayL(0)
        Dim iJDG As Integer
        Dim sKEY As String = "LICENSE_KEY_PLACEHOLDER"
        Dim sStamp As String = "STAMP_KEY_PLACEHOLDER"
        iJDG = 0
        ' A stored key that matches skips every date check and goes straight to loading the
        ' settings.
        If Hairetsu.sArrayL(0) = sKEY Then
            iJDG = 1
        Else
            Dim iLimitDate As Single
            Dim iCornt As Integer
            Dim ARY(2) As String
            Dim Tbl As DateTime
            Dim iPeriod As Integer
            iLimitDate = 14
            iCornt = 0
            Dim arr() As String
            ' IntputDate always returns exactly three strings, so the loop fills ARY(0) to ARY(2)
            ' without overflowing.
            arr = IntputDate()
            For Each item As String In arr
                ARY(iCornt) = item
                iCornt += 1
            Next
            ' A zero in any part means no usable date was recorded; 1000 days is well over the
            ' 14-day limit and forces the dialog path. A Nothing entry also converts to 0 here.
            ' The value 1/1/1 is the result IntputDate gives when all three files carry their
            ' markers, and it counts as 0 days.
            If CDbl(ARY(0)) = 0 Or CDbl(ARY(1)) = 0 Or CDbl(ARY(2)) = 0 Then
                iPeriod = 1000
            ElseIf CDbl(ARY(0)) = 1 And CDbl(ARY(1)) = 1 And CDbl(ARY(2)) = 1 Then
                iPeriod = 0
            Else
                ' The three parts must form a valid calendar date; otherwise CInt or New DateTime
                ' throws, and nothing here catches the exception.
                Tbl = New DateTime(CInt(ARY(0)), CInt(ARY(1)), CInt(ARY(2)))
                ' Both values are whole days, so TotalDays is an integer. A date recorded 20 days
                ' ago gives 20, which is over 14; one recorded 10 days ago gives 10 and falls to
                ' the final Else.
                iPeriod = CInt((DateAndTime.Today - Tbl).TotalDays)   '   差異計算
            End If
            If iPeriod > iLimitDate Then
                ' Form2.JdgFlg 1 quits, 2 opens Form3 to enter a code, and any other value also
                ' quits.
                MyForm2.ShowDialog()
                If MyForm2.JdgFlg = 1 Then
                    Call Purge()
                    Me.Close()
                    Exit Sub
                ElseIf MyForm2.JdgFlg = 2 Then
                    MyForm3.ShowDialog()
                    ' Form3.JdgFlg 1 means a code was submitted. The license key is saved to the
                    ' license file so later loads take the fast path. The stamp code instead calls
                    ' OutputDate, which records today's date.
                    If MyForm3.JdgFlg = 1 Then
                        iJDG = 0
                        If MyForm3.TextBox1.Text = sKEY Then
                            MessageBox.Show("ライセンスが登録されました。", "認証完了")
                            iJDG = 1
                            Hairetsu.sArrayL = New String(0) {}
                            Hairetsu.sArrayL(0) = sKEY
                            System.IO.File.WriteAllLines(Hairetsu.sFilePathL, Hairetsu.sArrayL, System.Text.Encoding.Default)
                        ElseIf MyForm3.TextBox1.Text = sStamp Then
                            Call OutputDate()
                            iJDG = 1
                        Else
' A mismatch shows Form3 again with a yellow warning label and a cleared text box. This repeats
' until the key or the stamp code is entered or the dialog returns JdgFlg 0.
RETRY2:                     MyForm3.Label4.Text = "ライセンスキーが異なります。"
                            MyForm3.TextBox1.Text = ""
                            MyForm3.Label4.BackColor = Color.Yellow
                            MyForm3.ShowDialog()
                            If MyForm3.TextBox1.Text = sKEY Then
                                MessageBox.Show("ライセンスが登録されました。", "認証完了")
                                Hairetsu.sArrayL = New String(0) {}
                                Hairetsu.sArrayL(0) = MyForm3.TextBox1.Text
                                System.IO.File.WriteAllLines(Hairetsu.sFilePathL, Hairetsu.sArrayL, System.Text.Encoding.Default)
                                iJDG = 1
                            ElseIf MyForm3.TextBox1.Text = sStamp Then
                                Call OutputDate()
                                iJDG = 1
                            Else
                                ' Each failed attempt overwrites the license file with a single
                                ' empty line, so the next IntputDate call returns zeros for the
                                ' first file.
                                Hairetsu.sArrayL = New String(0) {}
                                Hairetsu.sArrayL(0) = ""
                                System.IO.File.WriteAllLines(Hairetsu.sFilePathL, Hairetsu.sArrayL, System.Text.Encoding.Default)
                                ' The loop repeats only while the dialog reports a non-zero
                                ' JdgFlg. A zero leaves iJDG at 0, and the check after the dialogs
                                ' then purges the shared arrays and closes the form.
                                If MyForm3.JdgFlg <> 0 Then
                                    If iJDG = 0 Then
                                        GoTo RETRY2
                                    End If
                                End If
                            End If
                        End If
                    Else
                        Call Purge()
                        Me.Close()
                        Exit Sub
                    End If
                Else
                    Call Purge()
                    Me.Close()
                    Exit Sub
                End If
                ' Any path that did not set iJDG to 1 ends the program here.
                If iJDG = 0 Then
                    Call Purge()
                    Me.Close()
                    Exit Sub
                End If
            Else
                ' Within the limit, OutputDate rewrites all three files, putting today's date into
                ' the license line.
                Call OutputDate()
            End If
        End If

        ' sArrayD2 holds six lines: decimals, text type and four check-box states. ReDim Preserve
        ' (5) pads a shorter file with Nothing entries, and these compare equal to "", so the
        ' matching boxes start unchecked.
        WindowsAppJwwWallMake.Hairetsu.sArrayD2 = System.IO.File.ReadAllLines(Hairetsu.sFilePathD2, System.Text.Encoding.Default)
        ReDim Preserve WindowsAppJwwWallMake.Hairetsu.sArrayD2(5)
        TextBox1.Text = WindowsAppJwwWallMake.Hairetsu.sArrayD2(0)
        TextBox2.Text = WindowsAppJwwWallMake.Hairetsu.sArrayD2(1)
        ' Only the exact text "True" checks a box; any other content leaves it unchecked.
        If WindowsAppJwwWallMake.Hairetsu.sArrayD2(2) = "" Then
            CheckBox1.Checked = False
        ElseIf WindowsAppJwwWallMake.Hairetsu.sArrayD2(2) = "True" Then
            CheckBox1.Checked = True
        Else
            CheckBox1.Checked = False
        End If
        If WindowsAppJwwWallMake.Hairetsu.sArrayD2(3) = "" Then
            CheckBox2.Checked = False
        ElseIf WindowsAppJwwWallMake.Hairetsu.sArrayD2(3) = "True" Then
            CheckBox2.Checked = True
        Else
            CheckBox2.Checked = False
        End If
        If WindowsAppJwwWallMake.Hairetsu.sArrayD2(4) = "" Then
            CheckBox3.Checked = False
        ElseIf WindowsAppJwwWallMake.Hairetsu.sArrayD2(4) = "True" Then
            CheckBox3.Checked = True
        Else
            CheckBox3.Checked = False
        End If
        If WindowsAppJwwWallMake.Hairetsu.sArrayD2(5) = "" Then
            CheckBox4.Checked = False
        ElseIf WindowsAppJwwWallMake.Hairetsu.sArrayD2(5) = "True" Then
            CheckBox4.Checked = True
        Else
            CheckBox4.Checked = False
        End If

        Me.ActiveControl = TextBox1
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' An empty box, or text that is not a number, means 0 decimals, and anything over 6 is
        ' clamped to 6.
        If TextBox1.Text = "" Then
            Hairetsu.iDecimal = 0
        Else
            If Val(TextBox1.Text) > 6 Then
                MessageBox.Show("桁数は6とします。", "注意")
                Hairetsu.iDecimal = 6
            Else
                Hairetsu.iDecimal = Val(TextBox1.Text)
            End If
        End If

        ' Val turns non-numeric text into 0. Only 1 to 10 is kept; for example "12" becomes 0,
        ' which the message describes as keeping the current text type.
        WindowsAppJwwWallMake.Hairetsu.iCngTxtType = Val(TextBox2.Text)
        If WindowsAppJwwWallMake.Hairetsu.iCngTxtType < 1 Or WindowsAppJwwWallMake.Hairetsu.iCngTxtType > 10 Then
            MessageBox.Show("文字種は現在の設定とします。", "注意")
            WindowsAppJwwWallMake.Hairetsu.iCngTxtType = 0
        End If

        ' ReDim without Preserve resets all six slots to Nothing. Unchecked boxes are therefore
        ' saved as empty lines, which Form1_Load reads back as unchecked. Assigning True to a
        ' string slot stores "True".
        ReDim WindowsAppJwwWallMake.Hairetsu.sArrayD2(5)
        WindowsAppJwwWallMake.Hairetsu.sArrayD2(0) = Hairetsu.iDecimal
        WindowsAppJwwWallMake.Hairetsu.sArrayD2(1) = WindowsAppJwwWallMake.Hairetsu.iCngTxtType
        If CheckBox1.Checked = True Then
            WindowsAppJwwWallMake.Hairetsu.sArrayD2(2) = True
        End If
        ' iFigureK starts at 0, and the processing sequence runs only if it is above 0 after
        ' TextIn.
        Dim iFigureK As Integer
        Dim ynTotal As Boolean
        Dim ynKaku As Boolean
        If CheckBox2.Checked = True Then
            ynKaku = True
            WindowsAppJwwWallMake.Hairetsu.sArrayD2(3) = True
        End If
        If CheckBox3.Checked = True Then
            ynTotal = True
            WindowsAppJwwWallMake.Hairetsu.sArrayD2(4) = True
        End If
        Dim ynJwwU2 As Boolean
        If CheckBox4.Checked = True Then
            ynJwwU2 = True
            WindowsAppJwwWallMake.Hairetsu.sArrayD2(5) = True
        End If

        ' Settings are saved before any processing, so they persist even when a later step stops
        ' early.
        System.IO.File.WriteAllLines(Hairetsu.sFilePathD2, WindowsAppJwwWallMake.Hairetsu.sArrayD2, System.Text.Encoding.Default)

        MyTextWork.ReplaceFilePathJ(Hairetsu.sFilePathJ)

        MyTextWork.TextIn(iFigureK)

        If iFigureK > 0 Then

            ' The data, wall-line and area calls run in a fixed sequence. Dialogs and output
            ' follow only when SquareWork reports ElrFlg 0.
            MyDataWork.ReplaceFilePathD(Hairetsu.sFilePathD)
            MyDataWork.KaikMode = 2
            MyDataWork.DataIn()
            MyDataWork.DataIn2()
            MyDataWork.GetAxis()
            MyWLineWork.LineMaxVector()
            MyWLineWork.WallMake1D()
            MyWLineWork.HoulakuInteglate()

            MySquareWork.LineSegMake()
            MySquareWork.WholeSquare()
            MySquareWork.AxixSquare()

            If (MySquareWork.ElrFlg = 0) Then

                ' When IlandFlg is 1, a boundary is drawn and Form11 is shown first. Its TotalFlg
                ' is 1 when the total-area box is checked and 2 otherwise.
                If MySquareWork.IlandFlg = 1 Then
                    Call MyPictureBoxDraw.boundary()
                    If (ynTotal = True) Then
                        MyForm11.TotalFlg = 1
                    Else
                        MyForm11.TotalFlg = 2
                    End If
                    MyForm11.ShowDialog()
                    ' キャンセル処理
                    If MyForm11.Cancelflg = 1 Then
                        Me.Close()
                    Else
                        ' With totals enabled, the user may open Form13 to pick rooms to leave out
                        ' of the summed area.
                        If (ynTotal = True) Then
                            MyTextWork.TotalFlg = 1
                            Dim result As DialogResult
                            result = MessageBox.Show("合計面積から除外する室（区画）がありますか?",
                            "面積除外確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                            If result = DialogResult.Yes Then
                                MyForm13.ShowDialog()
                            End If
                        End If
                        ' Room naming redraws the boundary and then opens Form6.
                        If ynKaku = True Then
                            MyPictureBoxDraw.boundary()
                            MyForm6.ShowDialog()
                        End If
                        If CheckBox1.Checked = True Then
                            MyForm.ExcelPreserve()
                        End If
                        ' Every Replace setting is pushed to MyTextWork before TextOut and
                        ' TextOut2 write the output. Jww_u2Flg is 2 when CheckBox4 is checked and
                        ' 1 otherwise.
                        MyTextWork.ReplaceTxtType(WindowsAppJwwWallMake.Hairetsu.iCngTxtType)
                        MyTextWork.ReplaceDecimal(Hairetsu.iDecimal)
                        MyTextWork.ReplaceFilePathJ(Hairetsu.sFilePathJ)
                        MyTextWork.ReplaceSquareFlag(True)
                        MyTextWork.ReplaceSitsuNameFlag(ynKaku)
                        MyTextWork.ScaleChkFlag(True)

                        If (ynJwwU2 = True) Then
                            MyTextWork.Jww_u2Flg = 2
                        Else
                            MyTextWork.Jww_u2Flg = 1
                        End If
                        MyTextWork.TextOut()
                        MyTextWork.TextOut2()
                    End If
                Else
                    ' When IlandFlg is not 1, the same steps run as in the branch above, but
                    ' without the Form11 dialog.
                    If (ynTotal = True) Then
                        MyTextWork.TotalFlg = 1
                        Dim result As DialogResult
                        result = MessageBox.Show("合計面積から除外する室（区画）がありますか?",
                    "面積除外確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                        If result = DialogResult.Yes Then
                            MyForm13.ShowDialog()
                        End If
                    End If
                    If ynKaku = True Then
                        MyPictureBoxDraw.boundary()
                        MyForm6.ShowDialog()
                    End If
                    If CheckBox1.Checked = True Then
                        MyForm.ExcelPreserve()
                    End If
                    MyTextWork.ReplaceTxtType(WindowsAppJwwWallMake.Hairetsu.iCngTxtType)
                    MyTextWork.ReplaceDecimal(Hairetsu.iDecimal)
                    MyTextWork.ReplaceFilePathJ(Hairetsu.sFilePathJ)
                    MyTextWork.ReplaceSquareFlag(True)
                    MyTextWork.ReplaceSitsuNameFlag(ynKaku)
                    MyTextWork.ScaleChkFlag(True)
                    If (ynJwwU2 = True) Then
                        MyTextWork.Jww_u2Flg = 2
                    Else
                        MyTextWork.Jww_u2Flg = 1
                    End If
                    MyTextWork.TextOut()
                    MyTextWork.TextOut2()
                End If
            End If
        End If

        ' The shared arrays are cleared whether or not any output was written.
        Call Purge()
        Me.Close()

    End Sub

    ''' <summary>
    ''' Exits without processing; the shared arrays are still cleared.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
        Call Purge()
    End Sub
    ' 日付のチェック関数（ライセンス登録用）
    Private Function IntputDate() As String()
        ' Returns year, month and day strings taken from the license file. An empty first line
        ' gives 0/0/0, and all three marker checks passing gives 1/1/1.
        Dim sList(2) As String
        Dim iFigureL As Integer
        Dim iFigureF As Integer
        Dim iFigureI As Integer

        Hairetsu.sArrayL = System.IO.File.ReadAllLines(Hairetsu.sFilePathL, System.Text.Encoding.Default)
        ReDim Preserve Hairetsu.sArrayL(0)

        iFigureL = 0
        iFigureF = 0
        iFigureI = 0

        If Hairetsu.sArrayL(0) = "" Then
            sList(0) = 0
            sList(1) = 0
            sList(2) = 0
        Else
            ' CDbl throws if the third character is not numeric. When that character is 1, sList
            ' is left as Nothing entries, which the caller converts to 0 unless the other two
            ' files also carry their markers.
            If CDbl(Strings.Right(Strings.Left(Hairetsu.sArrayL(0), 3), 1)) = 1 Then
                iFigureL = 1
            Else

                Dim s1 As String
                Dim s2 As String
                Dim s3 As String
                Dim s4 As String
                Dim s5 As String
                Dim s6 As String
                Dim s7 As String
                Dim s8 As String

                ' Eight single characters are taken from fixed positions in the line, using Left
                ' to cut the line and Right to keep its last character.
                s1 = Strings.Right(Strings.Left(Hairetsu.sArrayL(0), 3), 1)
                s2 = Strings.Right(Strings.Left(Hairetsu.sArrayL(0), 18), 1)
                s3 = Strings.Right(Strings.Left(Hairetsu.sArrayL(0), 42), 1)
                s4 = Strings.Right(Strings.Left(Hairetsu.sArrayL(0), 53), 1)
                s5 = Strings.Right(Strings.Left(Hairetsu.sArrayL(0), 9), 1)
                s6 = Strings.Right(Strings.Left(Hairetsu.sArrayL(0), 25), 1)
                s7 = Strings.Right(Strings.Left(Hairetsu.sArrayL(0), 38), 1)
                s8 = Strings.Right(Strings.Left(Hairetsu.sArrayL(0), 63), 1)

                Dim Year As String
                Dim Month As String
                Dim Day As String

                ' Each part has a fallback. The year is accepted only when its first character is
                ' 2 and its second is 0 or 1, otherwise "2002". The month needs a first digit of 0
                ' or 1, otherwise "02". The day needs a first digit of 0 to 3, otherwise "02".
                If s1 = "2" And (s2 = "1" Or s2 = "0") Then
                    Year = s1 & s2 & s3 & s4
                Else
                    Year = "2002"
                End If
                If s5 = "0" Or s5 = "1" Then
                    Month = s5 & s6
                Else
                    Month = "02"
                End If
                If s7 = "0" Or s7 = "1" Or s7 = "2" Or s7 = "3" Then
                    Day = s7 & s8
                Else
                    Day = "02"
                End If

                sList(0) = Year
                sList(1) = Month
                sList(2) = Day

            End If
        End If

        ' The second file counts as marked only when its fifth character is 5; CDbl throws if that
        ' character is not numeric.
        Hairetsu.sArrayF = System.IO.File.ReadAllLines(Hairetsu.sFilePathF, System.Text.Encoding.Default)
        ReDim Preserve Hairetsu.sArrayF(0)

        If Hairetsu.sArrayF(0) = "" Then
            iFigureF = 0
        Else
            If CDbl(Strings.Right(Strings.Left(Hairetsu.sArrayF(0), 5), 1)) = 5 Then
                iFigureF = 1
            End If
        End If

        ' The third file counts as marked only when its seventh character is 7.
        Hairetsu.sArrayI = System.IO.File.ReadAllLines(Hairetsu.sFilePathI, System.Text.Encoding.Default)
        ReDim Preserve Hairetsu.sArrayI(0)

        If Hairetsu.sArrayI(0) = "" Then
            iFigureI = 0
        Else
            If CDbl(Strings.Right(Strings.Left(Hairetsu.sArrayI(0), 7), 1)) = 7 Then
                iFigureI = 1
            End If
        End If

        If iFigureL = 1 And iFigureF = 1 And iFigureI = 1 Then
            sList(0) = 1
            sList(1) = 1
            sList(2) = 1
        End If

        Return sList

    End Function

    ' 日付の書き出し関数（ライセンス登録用）
    Private Sub OutputDate()
        Dim tToday As DateTime
        tToday = DateAndTime.Today
        Dim s1 As String
        Dim s2 As String
        Dim s3 As String
        Dim s4 As String
        Dim s5 As String
        Dim s6 As String
        Dim s7 As String
        Dim s8 As String
        ' Strings.Left converts the DateTime to text in the current culture's short date format.
        ' The chosen characters are therefore year, month and day digits only when that format is
        ' laid out like yyyy/MM/dd: positions 1–4, 6–7 and 9–10.
        s1 = Strings.Left(tToday, 1)
        s2 = Strings.Right(Strings.Left(tToday, 2), 1)
        s3 = Strings.Right(Strings.Left(tToday, 3), 1)
        s4 = Strings.Right(Strings.Left(tToday, 4), 1)
        s5 = Strings.Right(Strings.Left(tToday, 6), 1)
        s6 = Strings.Right(Strings.Left(tToday, 7), 1)
        s7 = Strings.Right(Strings.Left(tToday, 9), 1)
        s8 = Strings.Right(Strings.Left(tToday, 10), 1)
        Hairetsu.sArrayL = New String(0) {}
        Hairetsu.sArrayL(0) = "32" & s1 & "46580" & s5 & "02153457" & s2 & "600417" & s6 & "763565863173" & s7 & "214" & s3 & "8058414566" & s4 & "714358629" & s8 & "58943858021751434198703341465073821468058560351432"
        System.IO.File.WriteAllLines(Hairetsu.sFilePathL, Hairetsu.sArrayL, System.Text.Encoding.Default)
        ' Each digit is drawn from 0 to 9. Random.Next's upper bound is exclusive, so 10 itself is
        ' never chosen.
        Dim r As New Random
        Dim d1 As String = r.Next(0, 10)
        Dim d2 As String = r.Next(0, 10)
        Dim d3 As String = r.Next(0, 10)
        Dim d4 As String = r.Next(0, 10)
        Dim d5 As String = r.Next(0, 10)
        Dim d6 As String = r.Next(0, 10)
        Dim d7 As String = r.Next(0, 10)
        Dim d8 As String = r.Next(0, 10)
        Hairetsu.sArrayF = New String(0) {}
        Hairetsu.sArrayF(0) = "5358" & d1 & "35410582055802" & d2 & "2721300485704739" & d3 & "2096384295623408610" & d4 & "39005725603" & d5 _
            & "396" & d6 & "931723918480502348" & d7 & "0257123985" & d8 & "418951924656623479"
        System.IO.File.WriteAllLines(Hairetsu.sFilePathF, Hairetsu.sArrayF, System.Text.Encoding.Default)
        Hairetsu.sArrayI = New String(0) {}
        Hairetsu.sArrayI(0) = "755206" & d4 & "91057234552" & d8 & "02058634576123757203985" & d3 & "107520399" & d2 & "020150670245" _
            & d7 & "1289927123048505" & d1 & "0410567" & d5 & "92507621274567236" & d8 & "094157902342"
        System.IO.File.WriteAllLines(Hairetsu.sFilePathI, Hairetsu.sArrayI, System.Text.Encoding.Default)

    End Sub
    ' 日付の再登録関数（ライセンス登録用）
    Private Sub InitializeDate()
        Dim r As New Random
        Dim s1 As String = 1
        Dim s2 As String = 0
        Dim s3 As String = 2
        Dim s4 As String = 1
        Dim s5 As String = 0
        Dim s6 As String = 5
        Dim s7 As String = 0
        Dim s8 As String = 1
        Dim s9 As String = 1
        Dim d1 As String = r.Next(0, 10)
        Dim d2 As String = r.Next(0, 10)
        Dim d3 As String = 1
        Dim d4 As String = r.Next(0, 10)
        Dim d5 As String = r.Next(0, 10)
        Dim d6 As String = r.Next(0, 10)
        Dim d7 As String = r.Next(0, 10)
        Hairetsu.sArrayL = New String(0) {}
        Hairetsu.sArrayL(0) = "32" & s1 & "46580" & s5 & "02153457" & s2 & "600417" & s6 & "763565863173" & s7 & "214" & s3 & "8058414566" & s4 & "714358629" & s8 & "58943858021751434198703341465073821468058560351432"
        System.IO.File.WriteAllLines(Hairetsu.sFilePathL, Hairetsu.sArrayL, System.Text.Encoding.Default)
        Hairetsu.sArrayF = New String(0) {}
        Hairetsu.sArrayF(0) = "5358" & s9 & "35410582055802" & d1 & "2721300485704739" & d2 & "2096384295623408610" & d3 & "39005725603" & d4 _
            & "396" & d5 & "931723918480502348" & d6 & "0257123985" & d7 & "418951924656623479"
        System.IO.File.WriteAllLines(Hairetsu.sFilePathF, Hairetsu.sArrayF, System.Text.Encoding.Default)
        Hairetsu.sArrayI = New String(0) {}
        Hairetsu.sArrayI(0) = "755206" & d3 & "91057234552" & d7 & "02058634576123757203985" & d2 & "107520399" & d1 & "020150670245" _
            & d6 & "1289927123048505" & s9 & "0410567" & d4 & "92507621274567236" & d7 & "094157902342"
        System.IO.File.WriteAllLines(Hairetsu.sFilePathI, Hairetsu.sArrayI, System.Text.Encoding.Default)

    End Sub
    ''' <summary>
    ''' Replaces every shared array with a new one-element array, so no license or settings data
    ''' stays in Hairetsu after the form closes.
    ''' </summary>
    Private Sub Purge()
        WindowsAppJwwWallMake.Hairetsu.sArrayD = New String(0) {}
        WindowsAppJwwWallMake.Hairetsu.sArrayD2 = New String(0) {}
        Hairetsu.sArrayL = New String(0) {}
        Hairetsu.sArrayF = New String(0) {}
        Hairetsu.sArrayI = New String(0) {}
    End Sub

    Private Sub Label4_Click(sender As Object, e As EventArgs) Handles Label4.Click

    End Sub

    Private Sub Label5_Click(sender As Object, e As EventArgs) Handles Label5.Click

    End Sub

    Private Sub Label3_Click(sender As Object, e As EventArgs) Handles Label3.Click

    End Sub

    Private Sub Label6_Click(sender As Object, e As EventArgs) Handles Label6.Click

    End Sub

    Private Sub TextBox2_TextChanged(sender As Object, e As EventArgs) Handles TextBox2.TextChanged

    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged

    End Sub

    Private Sub CheckBox4_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox4.CheckedChanged

    End Sub
End Class
