''' <summary>
''' The notice shown when the trial has ended. JdgFlg: 1 = end the program, 2 = enter a licence
''' key; closing the window leaves 0, which also ends it.
''' </summary>
Public Class Form2
    Public Property JdgFlg As Integer        '判定フラグ

    Private Sub Form2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        JdgFlg = 0
        ActiveControl = Button2
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        JdgFlg = 1
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        JdgFlg = 2
        Me.Close()
    End Sub
End Class
