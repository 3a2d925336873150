Imports L = WindowsAppJwwAxisSquare.Hairetsu

''' <summary>
''' AxisSquare's start-up check, from Form1_Load, on the licence files as shipped: empty, read as
''' an expired trial.
''' </summary>
Public Class LicenceTests

    Private Shared Function Start(ParamArray answers() As Action(Of Form)) As Answers
        ' Form1 itself, left open, would be a window with no answer.
        Return Tests.Answers.Show(New WindowsAppJwwAxisSquare.Form1, answers)
    End Function

    <Fact>
    Public Sub ExpiredTrialShowsTheNoticeAndItsCloseEndsTheProgram()
        Prepare(TwoRooms)
        Assert.Equal({"試用期間終了"}, Start(Answers.Press("終　了")).Seen)
        Start(Answers.Reply(DialogResult.Cancel))
    End Sub

    <Fact>
    Public Sub WrongKeyIsRefusedAndBlanksTheLicenceFile()
        Prepare(TwoRooms)
        Dim status As String = Nothing
        Start(Answers.Press("ライセンスキー入力"), Answers.Act(Answers.Enter("WRONG-KEY"), Answers.Click("登　録")),
            Answers.Act(Sub(f) status = f.Controls.Find("Label4", True)(0).Text, Answers.Click("キャンセル")))
        Assert.Equal("ライセンスキーが異なります。", status)
        ' The shipped file is empty; the refusal writes one blank line.
        Assert.Equal(Environment.NewLine, IO.File.ReadAllText(L.sFilePathL))
    End Sub

    <Fact>
    Public Sub CancelledKeyEntryEndsTheProgram()
        Prepare(TwoRooms)
        Dim a = Start(Answers.Press("ライセンスキー入力"), Answers.Reply(DialogResult.Cancel))
        Assert.Equal({"試用期間終了", "ライセンス認証"}, a.Seen)
        Assert.Empty(IO.File.ReadAllText(L.sFilePathD2))
    End Sub
End Class
