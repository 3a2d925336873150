Imports WallMake = WindowsAppJwwWallMake.Hairetsu

''' <summary>
''' WallMake's jobs, run from its main window as a user runs them: settings typed in, O K, and
''' the dialogs answered.
''' </summary>
Public Class WallMakeTests

    ''' <summary>
    ''' Fills the main window: "TextBox3=120" types a value, "CheckBox5" ticks a box; then O K.
    ''' </summary>
    Public Shared Function Settings(ParamArray values() As String) As Action(Of Form)
        Return Sub(f)
                   For Each v In values
                       Dim p() As String = v.Split("="c)
                       Dim c As Control = f.Controls.Find(p(0), True)(0)
                       If TypeOf c Is CheckBox Then CType(c, CheckBox).Checked = True Else c.Text = p(1)
                   Next
                   Answers.Press("Button1")(f)
               End Sub
    End Function

    Public Shared Function Run(ParamArray answers() As Action(Of Form)) As Answers
        Dim a As New Answers(answers)
        Dim main As New WindowsAppJwwWallMake.Form1
        main.ShowDialog()
        a.Done()
        Return a
    End Function

    <Fact>
    Public Sub WallsWithUniformJoins()
        Prepare(TwoRooms)
        Run(Settings("TextBox3=120", "TextBox4=2", "TextBox5=3"), Answers.Reply(DialogResult.OK), Answers.Press("一律に行う"))
        IO.File.WriteAllLines("/tmp/out_walls.txt", Written())
    End Sub
End Class
