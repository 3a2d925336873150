' Lists every room in Hairetsu.stSitsu with its area, lets the user exclude or restore selected
' rooms, and sums what remains. An area is excluded by making its Square negative, so the
' magnitude survives and restoring only flips the sign back. Num holds the text for each row at
' the same index as stSitsu, and the list box is always rebuilt from it. After each change the
' PictureBox is redrawn through NewPictureBoxDraw. The totalling button writes the sum of
' non-negative areas into Hairetsu.TotalSq before closing.
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports ClassLibraryThings

Public Class Form13
    ''' <summary>
    ''' Shared drawer bound to PictureBox1; RdctnMode is set once at load and LineWrite is called
    ''' again after every exclude or restore.
    ''' </summary>
    Public NewPictureBoxDraw As New PictureBoxDraw
    Public Property Cancelflg As Integer        'キャンセルフラグ

    Private Num() As String


    Private Sub Form13_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim Cnt As Integer = 0


        Dim stUBound As Integer = UBound(Hairetsu.stSitsu)
        ' Sized to match stSitsu so that list index, Num index and room index stay identical.
        ReDim Num(stUBound)
        For Cnt = 0 To stUBound
            '1: 15㎡ の形
            Num(Cnt) = (Cnt + 1).ToString + " : " + Format(Hairetsu.stSitsu(Cnt).Square / 1000000, "#,##0.0") + "㎡"
        Next

        ListBox1.Items.Clear()
        For Each comment As String In Num
            ListBox1.Items.Add(comment)
        Next

        ''リスト名称を描く。

        NewPictureBoxDraw.RdctnMode = 2
        NewPictureBoxDraw.MyPictureBox = PictureBox1
        NewPictureBoxDraw.LineWrite()
    End Sub

    '選択した項目を除外
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim Dt As Integer, ListCnt As Integer, stUBound As Integer

        stUBound = UBound(Hairetsu.stSitsu)

        If ListBox1.SelectedItem <> Nothing Then
            '複数選択に対応
            For ListCnt = 0 To ListBox1.SelectedItems.Count - 1
                ' The list is rebuilt in stSitsu order, so a selected list index is also the room
                ' index.
                Dt = ListBox1.SelectedIndices(ListCnt)            'Hairetsuの室の数
                If Hairetsu.stSitsu(Dt).Square > 0 Then
                    ' Only positive areas are negated, so excluding an already excluded room
                    ' cannot flip it back; zero stays zero.
                    Hairetsu.stSitsu(Dt).Square = Hairetsu.stSitsu(Dt).Square * -1              '2:マイナスにする。
                End If
                Num(Dt) = (Dt + 1).ToString + " : " + "0㎡"
            Next

            ' Rebuilding the items clears the selection.
            ListBox1.Items.Clear()
            For Each comment As String In Num
                ListBox1.Items.Add(comment)
            Next

        ElseIf ListBox1.SelectedItem = Nothing Then
            MessageBox.Show("リストを選択して下さい。", "注意")
            ActiveControl = ListBox1
        End If

        NewPictureBoxDraw.MyPictureBox = PictureBox1
        NewPictureBoxDraw.LineWrite()
    End Sub

    '選択した項目を戻す。
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Dim i As Integer, ListCnt As Integer, stUBound As Integer

        stUBound = UBound(Hairetsu.stSitsu)

        If ListBox1.SelectedItem <> Nothing Then
            For ListCnt = 0 To ListBox1.SelectedItems.Count - 1
                i = ListBox1.SelectedIndices(ListCnt)
                ' Only negative (excluded) areas are restored, so selecting an active room leaves
                ' it and its text unchanged.
                If Hairetsu.stSitsu(i).Square < 0 Then
                    Hairetsu.stSitsu(i).Square = Hairetsu.stSitsu(i).Square * -1
                    Num(i) = (i + 1).ToString + " : " + Format(Hairetsu.stSitsu(i).Square / 1000000, "#,##0.0") + "㎡"
                End If
            Next

            ListBox1.Items.Clear()
            For Each comment As String In Num
                ListBox1.Items.Add(comment)
            Next
        ElseIf ListBox1.SelectedItem = Nothing Then
            MessageBox.Show("リストを選択して下さい。", "注意")
            ActiveControl = ListBox1
        End If

        NewPictureBoxDraw.MyPictureBox = PictureBox1
        NewPictureBoxDraw.LineWrite()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim i As Integer, stUBound As Integer
        Dim TempS As Double, StrText As String

        stUBound = UBound(Hairetsu.stSitsu)

        TempS = 0
        Hairetsu.TotalSq = 0
        For i = 0 To stUBound
            If Hairetsu.stSitsu(i).Square < 0 Then      'マイナス第二段階
                ' Excluded rooms add nothing to the total.
                TempS = 0
            Else
                TempS = Hairetsu.stSitsu(i).Square
            End If
            Hairetsu.TotalSq = Hairetsu.TotalSq + TempS
        Next

        StrText = Format(Hairetsu.TotalSq / 1000000, "#,##0.##")
        ' The message appears only when the formatted total is not zero.
        If StrText <> 0 Then
            MessageBox.Show("室面積の合計は " + StrText + "㎡です。")
        End If

        Me.Close()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' Closes without touching TotalSq.
        MessageBox.Show("面積の書き出しは完了しています。", "通知")
        Me.Close()
    End Sub
End Class
