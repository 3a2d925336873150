''' <summary>
''' The main window: the settings, kept one a line in sFilePathD2, and O K, which turns the axis
''' lines of JWC_TEMP.TXT into walls, openings, windows, dimensions and area labels.
''' </summary>
Public Class Form1

    ' The settings file in line order: TextBoxes as text, CheckBoxes as "True" or an empty line.
    Private Function Settings() As Control()
        ' The position in this array is the line number in the settings file, so inserting a
        ' control anywhere but at the end shifts every later setting in files already saved.
        Return {TextBox1, TextBox2, CheckBox1, CheckBox2, CheckBox3, CheckBox4, TextBox3, TextBox4, TextBox5,
            TextBox9, TextBox10, TextBox11, TextBox12, TextBox13, TextBox14, CheckBox5, TextBox6, CheckBox6,
            CheckBox7, TextBox7, TextBox8, CheckBox8, CheckBox9, CheckBox11, CheckBox10}
    End Function

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim MySettings() As Control = Settings()
        sArrayD2 = System.IO.File.ReadAllLines(sFilePathD2, System.Text.Encoding.Default)
        ' Pads or trims the lines read to one per control; a short file leaves Nothing in the
        ' extra entries, which loads as unchecked for a CheckBox (Nothing = "True" is False) and
        ' as empty text for a TextBox.
        ReDim Preserve sArrayD2(UBound(MySettings))
        For i As Integer = 0 To UBound(MySettings)
            If TypeOf MySettings(i) Is CheckBox Then
                CType(MySettings(i), CheckBox).Checked = (sArrayD2(i) = "True")
            Else
                MySettings(i).Text = sArrayD2(i)
            End If
        Next
        Me.ActiveControl = TextBox3
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' An empty box gives 0 decimals, and anything above 6 is capped: "8" becomes 6 after the
        ' warning, "3" stays 3.
        If TextBox1.Text = "" Then
            iDecimal = 0
        Else
            If Val(TextBox1.Text) > 6 Then
                MessageBox.Show("桁数は6とします。", "注意")
                iDecimal = 6
            Else
                iDecimal = Val(TextBox1.Text)
            End If
        End If
        ' Val of an empty or non-numeric box is 0, so it also shows the warning; 0 means the
        ' current text type is kept, and "11" gives 0 too.
        iCngTxtType = Val(TextBox2.Text)
        If iCngTxtType < 1 Or iCngTxtType > 10 Then
            MessageBox.Show("文字種は現在の設定とします。", "注意")
            iCngTxtType = 0
        End If

        ' As in AxisSquare, the settings are saved before the drawing is processed.
        Dim MySettings() As Control = Settings()
        ' ReDim without Preserve clears the previous contents, so an unchecked box leaves Nothing
        ' and is written as an empty line.
        ReDim sArrayD2(UBound(MySettings))
        For i As Integer = 0 To UBound(MySettings)
            If TypeOf MySettings(i) Is CheckBox Then
                ' The Boolean True is stored as the string "True", which is what loading compares
                ' against.
                If CType(MySettings(i), CheckBox).Checked Then sArrayD2(i) = True
            Else
                sArrayD2(i) = MySettings(i).Text
            End If
        Next
        ' The first two lines hold the values actually used, so a typed "8" is saved and reloaded
        ' as "6".
        sArrayD2(0) = iDecimal
        sArrayD2(1) = iCngTxtType
        ' Saved before any processing, so the settings persist even when no figure is read or a
        ' later step stops the run.
        System.IO.File.WriteAllLines(sFilePathD2, sArrayD2, System.Text.Encoding.Default)

        sCngLayerG = TextBox4.Text
        sCngLayerY = TextBox5.Text
        sCngLayerGT = TextBox9.Text
        sCngLayerYT = TextBox10.Text
        iTtgLnType = Val(TextBox11.Text)
        sCngLayerGS = TextBox12.Text
        sCngLayerYS = TextBox13.Text
        iSnpLnType = Val(TextBox14.Text)
        KaikoFlag = CheckBox5.Checked
        KaikoWidth = Val(TextBox6.Text)
        KaikModMFlag = CheckBox6.Checked
        KaikModEFlag = CheckBox7.Checked
        KaikFrmEndDst = Val(TextBox7.Text)
        CntrLng = Val(TextBox8.Text)
        MadoFlag = CheckBox8.Checked
        SunpoFlag = CheckBox9.Checked
        YukouFlag = CheckBox11.Checked
        Dim ynSquare As Boolean = CheckBox10.Checked
        Dim ynKaku As Boolean = CheckBox2.Checked
        Dim ynTotal As Boolean = CheckBox3.Checked

        ' Nothing is processed unless TextIn leaves iFigureK above 0; the arrays are still cleared
        ' and the form still closes.
        Dim iFigureK As Integer
        Dim MyTextWork As New TextWork(False)
        MyTextWork.ReplaceFilePathJ(sFilePathJ)
        MyTextWork.TextIn(iFigureK)

        If iFigureK > 0 Then
            Dim MyDataWork As New DataWork
            MyDataWork.ReplaceFilePathD(sFilePathD)
            MyDataWork.DataIn()
            MyDataWork.DataIn2()
            MyDataWork.GetAxis()
            ' The lines just read become the new wall set, with the thickness given here.
            stAxis(ReadNum + 1).WallWide = Val(TextBox3.Text)
            MyDataWork.DataCheck()
            MyDataWork.DataOut()
            MyDataWork.DataOut2()

            Dim MyWLineWork As New WLineWork
            MyWLineWork.LineMaxVector()
            MyWLineWork.WallMake1D()
            ' 1 writes the whole faces without joins; 2 joins every wall, 3 lets only walls at
            ' least as thick cut a face.
            Dim MyForm2 As New Form2
            MyForm2.ShowDialog()
            If MyForm2.BtnFlg = 1 Then
                MyTextWork.WorkMode = 1
            End If
            ' Every other BtnFlg, including a window closed without a choice, sets 0, so the
            ' previous run's value never carries over.
            If MyForm2.BtnFlg = 3 Then
                HoulakuType = 1
            Else
                HoulakuType = 0
            End If
            MyWLineWork.HoulakuInteglate()

            Dim MySquareWork As New SquareWork
            MySquareWork.LineSegMake()
            MySquareWork.WholeSquare()
            ' Room areas are traced only when some output needs them: area labels, room names, the
            ' total or the Excel table.
            If ynSquare Or ynKaku Or ynTotal Or CheckBox1.Checked Then
                MySquareWork.AxixSquare()
            End If

            ' A nonzero ElrFlg skips openings, dimensions and all text output; only the cleanup
            ' below runs.
            If MySquareWork.ElrFlg = 0 Then
                ' Effective areas are traced on the closed wall faces, before openings cut them.
                If YukouFlag Then
                    Dim MyYukouWork As New YukouWork
                    MyYukouWork.MakeAllLine()
                    MyYukouWork.YukouSquare()
                End If
                Dim MyKaikoWork As New KaikoWork
                ' The window step comes first, and KaikoMake serves both openings and windows.
                If MadoFlag Then
                    MyKaikoWork.GaisyuMake()
                End If
                If KaikoFlag Or MadoFlag Then
                    MyKaikoWork.KaikoMake()
                End If
                If SunpoFlag Then
                    Dim MySunpoWork As New SunpoWork
                    MySunpoWork.SunpoMake()
                End If

                Dim MyPictureBoxDraw As New PictureBoxDraw
                Dim ynCancel As Boolean = False
                ' Form11 starts with Cancelflg at 1, so closing its window without 確定 cancels all
                ' output below.
                If MySquareWork.IlandFlg = 1 Then
                    MyPictureBoxDraw.boundary()
                    Dim MyForm11 As New Form11
                    If ynTotal = True Then
                        MyForm11.TotalFlg = 1
                    Else
                        MyForm11.TotalFlg = 2
                    End If
                    MyForm11.ShowDialog()
                    ynCancel = (MyForm11.Cancelflg = 1)
                End If
                ' A cancel skips the exclusions, room names, Excel export and both text writes
                ' together.
                If Not ynCancel Then
                    If ynTotal = True Then
                        MyTextWork.TotalFlg = 1
                        If MessageBox.Show("合計面積から除外する室（区画）がありますか?", "面積除外確認",
                                           MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                            Dim MyForm13 As New Form13
                            MyForm13.ShowDialog()
                        End If
                    End If
                    If ynKaku = True Then
                        ' Form6 relies on boundary() to size stSitsuName and StrChng, so it runs
                        ' again here even when the nested-room view already ran it.
                        MyPictureBoxDraw.boundary()
                        Dim MyForm6 As New Form6
                        MyForm6.ShowDialog()
                    End If
                    If CheckBox1.Checked = True Then
                        ' The Excel table is written before the drawing text, after any exclusions
                        ' and names have been set.
                        ExcelPreserve()
                    End If
                    MyTextWork.ReplaceTxtType(iCngTxtType)
                    MyTextWork.ReplaceDecimal(iDecimal)
                    MyTextWork.ReplaceFilePathJ(sFilePathJ)
                    MyTextWork.ReplaceSquareFlag(ynSquare)
                    MyTextWork.ReplaceSitsuNameFlag(ynKaku)
                    MyTextWork.ScaleChkFlag(False)
                    If CheckBox4.Checked = True Then
                        MyTextWork.Jww_u2Flg = 2
                    Else
                        MyTextWork.Jww_u2Flg = 1
                    End If
                    ' TextOut runs before TextOut2, which writes a label for each stSitsuName
                    ' entry.
                    MyTextWork.TextOut()
                    MyTextWork.TextOut2()
                End If
            End If
        End If

        ' Both arrays end as one empty entry on every path through this click, whether or not a
        ' figure was read.
        sArrayD = New String(0) {}
        sArrayD2 = New String(0) {}
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closing here does not save the settings; only O K writes them.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Writes the room table to Excel. It asks for the sheet and the start cell, then whether to
    ''' fill an existing workbook (chosen with OpenFileDialog1) or a new one, which ExcelNew saves
    ''' where SaveFileDialog1 says. It needs no earlier Load, so AxisSquare calls it on a form it
    ''' never shows.
    ''' </summary>
    Public Sub ExcelPreserve()
        Dim MyExcelWork As New ExcelWork
        ' A cancelled InputBox returns an empty string, which is stored as the sheet or cell name
        ' as it stands.
        sSheetName = InputBox("書き出すシート名を入力して下さい。", "Excel 書き出し", "Sheet1")
        sStartCellName = InputBox("書き出しを始めるセルを入力して下さい。（例：C5、AB12）", "Excel 書き出し", "C5")
        If MessageBox.Show("既存の Excel ファイルに書き出しますか?", "Excel 書き出し",
                           MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            ' Cancelling the file dialog writes nothing and does not fall back to a new workbook.
            If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
                MyExcelWork.sPath = OpenFileDialog1.FileName
                MyExcelWork.ExcelOpen()
            End If
        Else
            MyExcelWork.ExcelNew()
        End If
    End Sub
End Class
