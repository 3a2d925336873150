''' <summary>
''' Three-choice dialog: each button stores 1, 2 or 3 in BtnFlg and closes, so the caller reads
''' BtnFlg afterwards to learn the choice.
''' </summary>
Public Class Form2
    Public Property BtnFlg As Integer        'ボタンフラグ

    Private Sub Form2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The second button gets the initial focus.
        ActiveControl = Button2
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        BtnFlg = 1
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        BtnFlg = 2
        Me.Close()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        BtnFlg = 3
        Me.Close()
    End Sub
End Class
