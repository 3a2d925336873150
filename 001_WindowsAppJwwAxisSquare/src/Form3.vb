''' <summary>
''' Licence key entry. JdgFlg is 1 only after 登録; キャンセル or closing the window leaves 0. Form1
''' sets Label4 and TextBox1 before each retry and reads TextBox1 afterwards, so they are not reset
''' here.
''' </summary>
Public Class Form3
    Public Property JdgFlg As Integer        '判定フラグ

    Private Sub Form3_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ActiveControl = TextBox1
    End Sub

    Private Registered As Boolean

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Registered = True
        Me.Close()
    End Sub

    ' Each showing ends here, with 1 only when 登録 closed it.
    Private Sub Form3_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Registered Then JdgFlg = 1 Else JdgFlg = 0
        Registered = False
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub
End Class
