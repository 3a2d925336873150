''' <summary>
''' Shows the rooms when one lies inside another: outer rooms in blue with their area less the
''' inner ones, inner rooms in red. 確定 lets the caller write the areas; キャンセル or closing the
''' window leaves Cancelflg at 1, and nothing is written.
''' </summary>
Public Class Form11
    Public NewPictureBoxDraw As New PictureBoxDraw
    ''' <summary>
    ''' 1 = the total will be written and is shown here, 2 = not.
    ''' </summary>
    Public Property TotalFlg As Integer
    Public Property Cancelflg As Integer        'キャンセルフラグ

    Private Sub Form11_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim Cnt As Integer
        Cancelflg = 1

        ListBox1.Items.Clear()
        For Cnt = 0 To UBound(Hairetsu.stSitsu)
            ListBox1.Items.Add((Cnt + 1).ToString + " : " + Format(Hairetsu.stSitsu(Cnt).Square / 1000000, "#,##0.0") + "㎡")
        Next

        If TotalFlg = 1 Then
            Dim StrText As String = ""
            Dim MySquareWork As New SquareWork
            MySquareWork.MensekiDny(StrText)
            Label1.Text = "合計面積：" + StrText + "㎡"
        End If

        NewPictureBoxDraw.RdctnMode = 1
        NewPictureBoxDraw.MyPictureBox = PictureBox1
        NewPictureBoxDraw.LineWrite()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Cancelflg = 0
        Me.Close()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Me.Close()
    End Sub
End Class
