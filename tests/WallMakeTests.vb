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
        Return Tests.Answers.Show(New WindowsAppJwwWallMake.Form1, answers)
    End Function

    Private Shared ReadOnly Ok As Action(Of Form) = Answers.Reply(DialogResult.OK)
    Private Shared ReadOnly Base() As String = {"TextBox1=2", "TextBox2=3", "TextBox3=120", "TextBox4=2", "TextBox5=3", "TextBox9=4", "TextBox10=5", "TextBox11=6", "TextBox12=7", "TextBox13=8", "TextBox14=9"}

    Friend Shared Function With_(ParamArray more() As String) As Action(Of Form)
        Return Settings(Base.Concat(more).ToArray())
    End Function

    <Fact>
    Public Sub WallsWithoutJoinsAreWholeFacesOnTheWallLayer()
        Prepare(TwoRooms)
        Dim a = Run(With_(), Answers.Press("行わない"))
        Assert.Equal({"壁作成設定", "包絡確認"}, a.Seen)
        Assert.Equal({"lg2", "ly3", "0 60 8000 60", "0 -60 8000 -60", "0 5060 8000 5060", "0 4940 8000 4940", "-60 0 -60 5000", "60 0 60 5000",
                      "3940 0 3940 5000", "4060 0 4060 5000", "7940 0 7940 5000", "8060 0 8060 5000", "#"}, Written())
        Assert.Equal({"0", "#1", "120"}.Concat(TwoRooms), IO.File.ReadAllLines(WallMake.sFilePathD))
        Assert.Equal({"0", "#1", "120"}, IO.File.ReadAllLines(WallMake.sFilePathD3))
    End Sub

    <Fact>
    Public Sub UniformJoinsCutTheFacesAtEveryCrossing()
        Prepare(TwoRooms)
        Run(With_(), Answers.Press("一律に行う"))
        Dim w() As String = Written()
        ' The middle wall ends on the outer walls: their inner faces stop at its faces, and the
        ' outer corners are closed by edge lines.
        Assert.Equal({"60 60 3940 60", "4060 60 7940 60", "0 -60 8000 -60", "0 -60 -60 -60", "8060 -60 8000 -60"}, w.Skip(2).Take(5))
        Assert.Contains("3940 60 3940 4940", w)
        Assert.Contains("4060 60 4060 4940", w)
        Assert.Equal(23, w.Length)
    End Sub

    <Fact>
    Public Sub JoinedFacesOfAnLShapedPlanWriteNoZeroLengthLine()
        Prepare(" 0 0 7000 0", " 7000 0 7000 4000", " 7000 4000 3000 4000", " 3000 4000 3000 9000", " 3000 9000 0 9000", " 0 9000 0 0", " 4500 0 4500 4000")
        Run(With_("TextBox3=150"), Answers.Press("一律に行う"))
        Dim w() As String = Written()
        ' The inner face under the step is one piece; its array kept no unfilled slot at (0,0).
        Assert.Contains("4425 3925 3000 3925", w)
        Assert.DoesNotContain("0 0 0 0", w)
        Assert.Equal(31, w.Length)
    End Sub

    ''' <summary>A 100 wall set, then a 300 set crossing it, joined as the second run says.</summary>
    Private Shared Function ThickOverThin(join As String, ParamArray more() As String) As String()
        Prepare(TwoRooms.Take(3).Concat({" 8000 0 8000 5000"}).ToArray())
        Run(With_("TextBox3=100"), Answers.Press("一律に行う"))
        Again(" 4000 -1000 4000 6000", " -1000 2500 9000 2500")
        Run(With_({"TextBox3=300"}.Concat(more).ToArray()), Answers.Press(join))
        Return Written()
    End Function

    <Fact>
    Public Sub JoinsPerWallSetLetAThickerWallRunThroughAThinnerOne()
        Dim w() As String = ThickOverThin("壁セットごとに行う")
        ' The 300 walls cut each other only; the 100 walls' faces stop at them.
        Assert.Contains("3850 -1000 3850 2350", w)
        Assert.Contains("50 50 3850 50", w)
        Assert.Contains("-50 0 -50 2350", w)
        Assert.DoesNotContain("3850 -1000 3850 2350", ThickOverThin("一律に行う"))
    End Sub

    <Fact>
    Public Sub ASecondRunAddsAWallSetThatJoinsTheFirst()
        Prepare(TwoRooms)
        Run(With_(), Answers.Press("一律に行う"))
        Again(" 6000 0 6000 5000", " 2000 0 2000 5000")
        Run(With_("TextBox3=200"), Answers.Press("一律に行う"))
        Assert.Equal({"1", "#1", "120"}.Concat(TwoRooms).Concat({"#2", "200", " 6000 0 6000 5000", " 2000 0 2000 5000"}), IO.File.ReadAllLines(WallMake.sFilePathD))
        Assert.Equal({"1", "#1", "120", "#2", "200"}, IO.File.ReadAllLines(WallMake.sFilePathD3))
        ' The new walls' faces stop at the old walls' faces.
        Assert.Contains("5900 60 5900 4940", Written())
    End Sub

    <Fact>
    Public Sub AnEmptiedOpeningFileIsRebuiltInStepWithTheWallSets()
        Prepare(TwoRooms)
        Run(With_(), Answers.Press("一律に行う"))
        IO.File.WriteAllText(WallMake.sFilePathD3, "")
        Again(" 6000 0 6000 5000", " 2000 0 2000 5000")
        Run(With_("TextBox3=200"), Answers.Press("一律に行う"))
        Assert.Equal({"1", "#1", "120", "#2", "200"}, IO.File.ReadAllLines(WallMake.sFilePathD3))
    End Sub

    <Fact>
    Public Sub ElevenSavedWallSetsAreReadBack()
        ' Eleven sets, as eleven runs leave them: the walls, then one wall a set; no openings.
        Prepare(TwoRooms)
        Dim walls As New List(Of String)({"10", "#1", "120"}), openings As New List(Of String)({"10", "#1", "120"})
        walls.AddRange(TwoRooms)
        For k As Integer = 2 To 11
            walls.AddRange({"#" & k, "120", " " & (4000 + 300 * k) & " 0 " & (4000 + 300 * k) & " 5000"})
            openings.AddRange({"#" & k, "120"})
        Next
        IO.File.WriteAllLines(WallMake.sFilePathD, walls)
        IO.File.WriteAllLines(WallMake.sFilePathD3, openings)
        Again(" 2000 0 2000 5000", " 0 2500 4000 2500")
        Run(With_(), Answers.Press("一律に行う"))
        Assert.Equal(walls.Skip(1).Concat({"#12", "120", " 2000 0 2000 5000", " 0 2500 4000 2500"}), IO.File.ReadAllLines(WallMake.sFilePathD).Skip(1))
        Assert.Equal({"11", "#12", "120"}, IO.File.ReadAllLines(WallMake.sFilePathD3).Where(Function(l, i) i = 0 Or i > 22))
    End Sub

    <Fact>
    Public Sub ARepeatedWallSetIsWarned()
        Prepare(TwoRooms)
        Run(With_(), Answers.Press("一律に行う"))
        Again(TwoRooms)
        Dim a = Run(With_(), Ok, Answers.Press("一律に行う"))
        Assert.Equal("注意|重複したデータ（以前のデータ）があります。再度試して下さい。", a.Seen(1))
        Assert.Equal("1", IO.File.ReadAllLines(WallMake.sFilePathD)(0))
    End Sub

    <Fact>
    Public Sub ASetWhoseLinesAreAllOpeningsIsSavedWithNoWalls()
        Prepare(TwoRooms)
        Run(With_(), Answers.Press("一律に行う"))
        ' The two short lines cross each other, so both are openings: the duplicate check has no
        ' wall of the new set to compare.
        Again(" 6000 4700 6000 5300", " 5800 5100 6200 5100")
        Dim a = Run(With_("CheckBox5", "TextBox6=800"), Answers.Press("一律に行う"))
        Assert.Equal({"壁作成設定", "包絡確認"}, a.Seen)
        Assert.Equal({"1", "#1", "120"}.Concat(TwoRooms).Concat({"#2", "120"}), IO.File.ReadAllLines(WallMake.sFilePathD))
    End Sub

    <Fact>
    Public Sub DummyNumZeroDropsTheLoadedOpeningsAndKeepsTheSlots()
        Prepare(TwoRooms.Concat({" 2000 -300 2000 300"}).ToArray())
        Run(With_("CheckBox5", "TextBox6=800"), Answers.Press("一律に行う"))
        Again(" 6000 0 6000 5000", " 5700 2500 6300 2500")
        Dim n As Integer
        Call New WindowsAppJwwWallMake.TextWork(False).TextIn(n)
        WallMake.KaikoFlag = True
        Dim data As New WindowsAppJwwWallMake.DataWork With {.DummyNum = 0, .KaikMode = 0}
        data.DataIn()
        data.DataIn2()
        data.GetAxis()
        Assert.Equal(1, UBound(WallMake.stKaiko))
        Assert.Null(WallMake.stKaiko(0).Center)
        Assert.Equal(6000, WallMake.stKaiko(1).Axis(0).ptX)
    End Sub

    <Fact>
    Public Sub ShortLinesAcrossWallsBecomeOpeningsInEveryWallSet()
        Prepare(TwoRooms.Concat({" 2000 -300 2000 300"}).ToArray())
        Run(With_("CheckBox5", "TextBox6=800"), Answers.Press("一律に行う"))
        Dim w() As String = Written()
        ' The faces are cut at the jambs, and the sill goes on the fittings layer.
        Assert.Equal({"60 60 1600 60", "2400 60 3940 60"}, w.Skip(2).Take(2))
        Assert.Equal({"1600 -60 1600 60", "2400 -60 2400 60", "lg4", "ly5", "lc6", "1600 0 2400 0", "#"}, w.Skip(w.Length - 7))
        Assert.Equal({" 2000 -300 2000 300", " 2000 0"}, IO.File.ReadAllLines(WallMake.sFilePathD3).Skip(3))
        ' Three wall sets: each set's openings are read back, and none is added at (0,0).
        Again(" 6000 0 6000 5000", " 5700 2500 6300 2500")
        Run(With_(), Answers.Press("一律に行う"))
        Again(" 0 2500 4000 2500", " 1000 2200 1000 2800")
        Run(With_(), Answers.Press("一律に行う"))
        w = Written()
        Assert.Equal({"lg4", "ly5", "lc6", "1600 0 2400 0", "6000 2900 6000 2100", "600 2500 1400 2500", "#"}, w.Skip(w.Length - 7))
        Assert.Empty(w.Where(Function(l) l.StartsWith("0 0 ") Or l.EndsWith(" 0 0")))
    End Sub

    <Fact>
    Public Sub AnOpeningSnapsOnlyToAnAxisSegmentItCrosses()
        ' The marker crosses the axis at the T joint, where two segments meet and neither is
        ' crossed: it stays where it was drawn.
        Prepare(TwoRooms.Concat({" 3800 -300 4200 300"}).ToArray())
        Run(With_("CheckBox5", "TextBox6=800", "CheckBox6", "TextBox8=500"), Answers.Press("一律に行う"))
        Dim w() As String = Written()
        Assert.Equal({"lg4", "ly5", "lc6", "3667.17988226486 221.880078490091 4332.82011773514 -221.880078490091", "3800 -300 4200 300", "#"}, w.Skip(w.Length - 6))
    End Sub

    <Fact>
    Public Sub WindowsGoOnTheOuterWalls()
        Prepare(TwoRooms)
        Run(With_("CheckBox8", "TextBox8=300"), Answers.Press("一律に行う"))
        Dim w() As String = Written()
        Dim i As Integer = Array.IndexOf(w, "lg4")
        ' Six windows, each a sill and two frame lines, then the jambs on the wall layer.
        Assert.Equal({"lg4", "ly5", "lc6"}, w.Skip(i).Take(3))
        Assert.Equal({"lg2", "ly3", "lc1"}, w.Skip(i + 21).Take(3))
        Assert.Equal(i + 24 + 12 + 1, w.Length)
        Dim sills = Function() Enumerable.Range(0, 6).Select(Function(k) String.Join(" ", w(i + 3 + 3 * k).Split(" "c).Select(Function(v) Math.Round(CDbl(v))))).ToList()
        ' 60 % of each 4000 edge, and 60 % of each 5000 end wall, centred.
        Assert.Equal({"4800 0 7200 0", "800 0 3200 0", "7200 5000 4800 5000", "3200 5000 800 5000", "0 4000 0 1000", "8000 1000 8000 4000"}, sills())
        ' 70 % of a 2500 edge; the 5000 edge after it on the same wall line gets 60 % again.
        Prepare(" 0 0 7500 0", " 7500 0 7500 5000", " 7500 5000 0 5000", " 0 5000 0 0", " 5000 0 5000 5000")
        Run(With_("CheckBox8", "TextBox8=500"), Answers.Press("一律に行う"))
        w = Written()
        i = Array.IndexOf(w, "lg4")
        Assert.Equal({"5375 0 7125 0", "1000 0 4000 0", "7500 1000 7500 4000", "7125 5000 5375 5000", "4000 5000 1000 5000", "0 4000 0 1000"}, sills())
    End Sub

    <Fact>
    Public Sub DimensionsOfEachAxisFamily()
        Prepare(TwoRooms)
        Run(With_("CheckBox9"), Answers.Press("一律に行う"))
        Dim w() As String = Written()
        Dim i As Integer = Array.IndexOf(w, "lg7")
        Assert.Equal({"lg7", "ly8", "lc9", "0 -3000 8000 -3000", "0 -3800 8000 -3800", "0 -3000 0 -2000", "ci 0 -3000 50 0 360",
                      "4000 -3000 4000 -2000", "ci 4000 -3000 50 0 360", "ch 1700 -3000 4000 0 ""4000"}, w.Skip(i).Take(10))
        Assert.Contains("ch 3700 -3800 8000 0 ""8000", w)
        Assert.Contains("ch -3000 2200 0 5000 ""5000", w)
    End Sub

    <Fact>
    Public Sub EffectiveAreasAreTracedInsideTheWallFaces()
        Prepare(TwoRooms)
        Run(With_("CheckBox11", "CheckBox10"), Answers.Press("一律に行う"), Ok)
        ' (4000 - 120) × (5000 - 120) = 18.93 ㎡, under each room's area.
        Assert.Equal({"ch 1550 2350 1 0 ""20.00㎡", "ch 5550 2350 1 0 ""20.00㎡", "ch 1400 2019.99999284744 1 0 ""(18.93㎡)", "ch 5400 2019.99999284744 1 0 ""(18.93㎡)", "#"},
                     Written().Skip(Written().Length - 5))
        ' Faces that stop at a thicker set leave open ends: a trace from one is no room.
        ThickOverThin("壁セットごとに行う", "CheckBox11")
        Assert.DoesNotContain(WallMake.stYukou, Function(y) y.Square = 0)
    End Sub

    <Fact>
    Public Sub NestedRoomsAndNamesFromTheMainWindow()
        Prepare(Nested)
        Run(With_("CheckBox10", "CheckBox2"), Answers.Press("一律に行う"), Answers.Press("確　　定"),
            Answers.Act(Answers.Pick(0), Answers.Enter("納戸"), Answers.Click("室名入力"), Answers.Click("確　　定")))
        Assert.Equal({"ch 2625 2684.99999642372 1 0 ""4.00㎡", "ch 4550 3309.99999642372 1 0 ""76.00㎡", "ch 2700 3015.00000357628 1 0 ""納戸",
                      "ch 5000 3640.00000357628 1 0 """, "#"}, Written().Skip(Written().Length - 5))
    End Sub

    <Fact>
    Public Sub CancelClosesWithoutOutput()
        Prepare(TwoRooms)
        Run(Answers.Press("キャンセル"))
        Assert.Equal(Header.Concat(TwoRooms), IO.File.ReadAllLines("JWC_TEMP.TXT"))
        Assert.Empty(IO.File.ReadAllText(WallMake.sFilePathD))
    End Sub

    <Fact>
    Public Sub TheMainWindowOpensWithTheSavedSettings()
        Prepare(" 0 0 1000 0")
        ' Decimals that are not a number are saved as 0.
        Run(With_("CheckBox9", "TextBox6=800", "TextBox1=abc"))
        Dim shown As String = Nothing
        Run(Answers.Act(Sub(f) shown = f.Controls.Find("TextBox1", True)(0).Text & " " & f.Controls.Find("TextBox3", True)(0).Text & " " &
                            f.Controls.Find("TextBox6", True)(0).Text & " " & CType(f.Controls.Find("CheckBox9", True)(0), CheckBox).Checked, Answers.Click("キャンセル")))
        Assert.Equal("0 120 800 True", shown)
    End Sub
End Class
