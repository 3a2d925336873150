''' <summary>
''' Room names: pick a room by its number and type its name. The name goes to stSitsuName at the
''' room's focus point and is drawn in red in place of the number. Needs PictureBoxDraw.boundary()
''' first, which sizes stSitsuName and StrChng to the rooms.
''' </summary>
Public Class Form6
    Public NewPictureBoxDraw As New PictureBoxDraw

    Private Sub Form6_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' TextOut2 writes a label for every entry, so each one gets its room's position.
        For i As Integer = 0 To UBound(Hairetsu.stSitsuName)
            Hairetsu.stSitsuName(i).Position = Hairetsu.stSitsu(i).FocusPnt
        Next
        ListWrite()
        NewPictureBoxDraw.MyPictureBox = PictureBox1
        NewPictureBoxDraw.LineWrite()
    End Sub

    '1 : 15.0㎡ の形、名前があれば 1 : 居間 の形
    Private Sub ListWrite()
        ListBox1.Items.Clear()
        For Cnt As Integer = 0 To UBound(Hairetsu.stSitsu)
            If Hairetsu.stSitsuName(Cnt).Name = "" Then
                ListBox1.Items.Add((Cnt + 1).ToString + " : " + Format(Hairetsu.stSitsu(Cnt).Square / 1000000, "#,##0.0") + "㎡")
            Else
                ListBox1.Items.Add((Cnt + 1).ToString + " : " + Hairetsu.stSitsuName(Cnt).Name)
            End If
        Next
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim i As Integer = ListBox1.SelectedIndex
        If i < 0 Then
            MessageBox.Show("リストを選択して下さい。", "注意")
            ActiveControl = ListBox1
            Exit Sub
        End If
        Hairetsu.stSitsuName(i).Name = TextBox1.Text
        NewPictureBoxDraw.WarikomiStr(TextBox1.Text, i)
        ListWrite()
        NewPictureBoxDraw.LineWrite()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub
End Class
