Imports System.Reflection

''' <summary>
''' AxisSquare's jobs, behind its licence check: O K on a Form1 whose Load has not run.
''' </summary>
Public Class AxisSquareTests

    ''' <summary>
    ''' Types the decimals and text type, ticks the boxes named, then runs O K.
    ''' </summary>
    Public Shared Function Run(decimals As String, txtType As String, boxes() As String, ParamArray answers() As Action(Of Form)) As Answers
        Dim a As New Answers(answers)
        Dim main As New WindowsAppJwwAxisSquare.Form1
        main.Controls.Find("TextBox1", True)(0).Text = decimals
        main.Controls.Find("TextBox2", True)(0).Text = txtType
        For Each b In boxes
            CType(main.Controls.Find(b, True)(0), CheckBox).Checked = True
        Next
        Try
            Click(main.Controls.Find("Button1", True)(0))
        Finally
            a.Stop()
        End Try
        a.Done()
        Return a
    End Function

    Public Shared Sub Click(button As Control)
        GetType(Button).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(button, {EventArgs.Empty})
    End Sub

    Private Shared ReadOnly Ok As Action(Of Form) = Answers.Reply(DialogResult.OK)

    <Fact>
    Public Sub RoomAreasAreWrittenAtTheRoomCentres()
        Prepare(TwoRooms)
        Dim a = Run("2", "3", {}, Ok)
        Assert.Equal({"|室面積の合計は 40.000 ㎡です。"}, a.Seen)
        Assert.Equal({"cn3", "ch 1550 2350 1 0 ""20.00㎡", "ch 5550 2350 1 0 ""20.00㎡", "#"}, IO.File.ReadAllLines("JWC_TEMP.TXT").Skip(9))
        Assert.Equal(Header.Skip(1).Take(9), IO.File.ReadAllLines("JWC_TEMP.TXT").Take(9))
    End Sub

    <Fact>
    Public Sub DecimalsTextTypeAndUnitFollowTheSettings()
        Prepare(TwoRooms)
        Run("0", "5", {"CheckBox4"}, Ok)
        ' Type 5 is 5 mm wide and high at 1:100: the label moves down by 250 and left by its half width.
        Assert.Equal({"cn5", "ch 1250 2250 1 0 ""20ｍ^u2", "ch 5250 2250 1 0 ""20ｍ^u2", "#"}, IO.File.ReadAllLines("JWC_TEMP.TXT").Skip(9))
    End Sub

    <Fact>
    Public Sub OutOfRangeDecimalsAndTextTypeFallBack()
        Prepare(TwoRooms)
        Dim a = Run("9", "12", {}, Ok, Ok, Ok)
        Assert.Equal({"注意|桁数は6とします。", "注意|文字種は現在の設定とします。"}, a.Seen.Take(2))
        ' The file's own type 3 is kept and sizes the labels; six decimals.
        Assert.Equal({"cn3", "ch 1250 2350 1 0 ""20.000000㎡", "ch 5250 2350 1 0 ""20.000000㎡", "#"}, IO.File.ReadAllLines("JWC_TEMP.TXT").Skip(9))
        ' Decimals that are not a number count as 0.
        Prepare(TwoRooms)
        Run("abc", "3", {}, Ok)
        Assert.Equal({"ch 1775 2350 1 0 ""20㎡", "ch 5775 2350 1 0 ""20㎡", "#"}, Written())
    End Sub

    <Fact>
    Public Sub OkSavesTheSettingsInTheLayoutLoadReads()
        Prepare(" 0 0 1000 0")
        Run("3", "4", {"CheckBox2", "CheckBox4"})
        ' Decimals, text type, then Excel, names, total, ㎡ as "True" or an empty line.
        Assert.Equal({"3", "4", "", "True", "", "True"}, IO.File.ReadAllLines(WindowsAppJwwAxisSquare.Hairetsu.sFilePathD2))
    End Sub

    <Fact>
    Public Sub ExcludedRoomDropsOutOfTheTotal()
        Prepare(TwoRooms)
        Dim a = Run("2", "3", {"CheckBox3"}, Ok, Answers.Reply(DialogResult.Yes),
            Answers.Act(Answers.Pick(0), Answers.Click("面積除外"), Answers.Click("確　　定")), Ok)
        Assert.Equal("|室面積の合計は 20㎡です。", a.Seen.Last())
        Assert.Equal({"ch 1850 2350 1 0 ""0㎡", "ch 5550 2350 1 0 ""20.00㎡", "ch 3250 3100 1 0 ""床面積：20.00㎡", "#"}, Written())
    End Sub

    <Fact>
    Public Sub TotalWithoutExclusions()
        Prepare(TwoRooms)
        Run("2", "3", {"CheckBox3"}, Ok, Answers.Reply(DialogResult.No))
        Assert.Equal("ch 3250 3100 1 0 ""床面積：40.00㎡", Written()(2))
    End Sub

    <Fact>
    Public Sub NamesTypedInForm6AreWrittenAboveTheAreas()
        Prepare(TwoRooms)
        Run("2", "3", {"CheckBox2"}, Ok, Answers.Act(Answers.Pick(1), Answers.Enter("居間"), Answers.Click("室名入力"), Answers.Click("確　　定")))
        Dim w() As String = Written()
        Assert.Equal("ch 5700 2515.00000357628 1 0 ""居間", w(3))
        Assert.Equal("ch 5550 2184.99999642372 1 0 ""20.00㎡", w(1))
    End Sub

    <Fact>
    Public Sub NestedRoomConfirmedWritesTheOuterAreaLessTheInner()
        Prepare(Nested)
        Dim a = Run("2", "3", {}, Answers.Press("確　　定"))
        Assert.Equal({"入れ子になった室（区画）の確認"}, a.Seen)
        Assert.Equal({"ch 2625 2850 1 0 ""4.00㎡", "ch 4550 3475 1 0 ""76.00㎡", "#"}, Written())
    End Sub

    <Fact>
    Public Sub NestedRoomCancelledLeavesTheFile()
        Prepare(Nested)
        Run("2", "3", {"CheckBox3"}, Answers.Press("キャンセル"))
        Assert.Equal(Header.Concat(Nested), IO.File.ReadAllLines("JWC_TEMP.TXT"))
    End Sub

    <Fact>
    Public Sub FewerThanTwoLinesLeaveTheFile()
        Prepare(" 0 0 1000 0")
        Dim a = Run("2", "3", {})
        Assert.Empty(a.Seen)
        Assert.Equal(Header.Concat({" 0 0 1000 0"}), IO.File.ReadAllLines("JWC_TEMP.TXT"))
    End Sub

    <Fact>
    Public Sub CancelClosesWithoutOutput()
        Prepare(TwoRooms)
        Dim main As New WindowsAppJwwAxisSquare.Form1
        Click(main.Controls.Find("Button2", True)(0))
        Assert.True(main.IsDisposed)
        Assert.Equal(Header.Concat(TwoRooms), IO.File.ReadAllLines("JWC_TEMP.TXT"))
    End Sub
    <Fact>
    Public Sub AnOutlineThatAxisLinesCrossIsNoRoom()
        ' The diagonal reaches past the plan, so the trace also finds the plan's outline; the
        ' lines crossing it make it no room. A line that only touches a room leaves it one.
        Prepare(TwoRooms.Concat({" -1000 -1000 9000 6000", " 4000 2500 5000 2500"}).ToArray())
        Assert.Equal("|室面積の合計は 40.000 ㎡です。", Run("2", "3", {}, Ok).Seen.Single())
        Assert.Equal({"ch 5410.71435546875 3600 1 0 ""4.46㎡", "ch 1839.28564453125 1100 1 0 ""4.46㎡", "ch 5550 2350 1 0 ""15.54㎡", "ch 1550 2350 1 0 ""15.54㎡", "#"}, Written())
    End Sub
End Class
