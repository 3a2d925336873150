Imports H = WindowsAppJwwWallMake.Hairetsu

''' <summary>
''' The room table in Excel, through the stand-in in stubs/, which saves a workbook as one line a
''' cell: sheet, row, column, value.
''' </summary>
Public Class ExcelTests

    Private Shared Function Cells(book As String) As String()
        Return IO.File.ReadAllLines(book).Select(Function(l) l.Replace(ControlChars.Tab, " ")).ToArray()
    End Function

    <Fact>
    Public Sub AxisSquareWritesTheTableIntoAnExistingWorkbook()
        Prepare(TwoRooms)
        Dim book As String = IO.Path.Combine(Folder, "book.xlsx")
        IO.File.WriteAllText(book, "")
        AxisSquareTests.Run("2", "3", {"CheckBox1"}, Answers.Reply(DialogResult.OK), Answers.Type("面積表"), Answers.Type("C5"),
                            Answers.Reply(DialogResult.Yes), Answers.Choose(book), Answers.Reply(DialogResult.OK))
        ' No names: the areas start at the start cell's column.
        Assert.Equal({"面積表 5 3 面　積（㎡）", "面積表 6 3 20", "面積表 7 3 20"}, Cells(book))
        ' The drawing gets its area labels after the table.
        Assert.Equal({"ch 1550 2350 1 0 ""20.00㎡", "ch 5550 2350 1 0 ""20.00㎡", "#"}, Written().Skip(Written().Length - 3))
    End Sub

    <Fact>
    Public Sub WallMakeSavesANewWorkbookWhereTheSaveDialogSays()
        Prepare(TwoRooms)
        Dim book As String = IO.Path.Combine(Folder, "new.xlsx")
        WallMakeTests.Run(WallMakeTests.With_("CheckBox10", "CheckBox1"), Answers.Press("一律に行う"), Answers.Reply(DialogResult.OK),
                          Answers.Type("面積表"), Answers.Type("B3"), Answers.Reply(DialogResult.No), Answers.Reply(DialogResult.OK),
                          Answers.Choose(book, "Save"))
        ' A new workbook holds Sheet1; the table goes on the sheet added with the name asked for.
        Assert.Equal({"面積表 3 2 面　積（㎡）", "面積表 4 2 20", "面積表 5 2 20"}, Cells(book))
        Assert.Contains("ch 5550 2350 1 0 ""20.00㎡", Written())
    End Sub

    <Fact>
    Public Sub NamesNegativeAreasAndEffectiveAreasInAnExistingSheet()
        Prepare()
        Dim book As String = IO.Path.Combine(Folder, "book.xlsx")
        IO.File.WriteAllLines(book, {"面積表" & ControlChars.Tab & "1" & ControlChars.Tab & "1" & ControlChars.Tab & "見出し"})
        ReDim H.stSitsu(1)
        H.stSitsu(0).Square = -12000000
        H.stSitsu(1).Square = 20000000
        H.stSitsu(1).FocusPnt.ptX = 6000
        ReDim H.stSitsuName(1)
        H.stSitsuName(0).Name = "玄関"
        H.stSitsuName(1).Name = "居間"
        ReDim H.stYukou(0)
        H.stYukou(0).Square = 18500000
        H.stYukou(0).FocusPnt.ptX = 6400
        H.sSheetName = "面積表"
        H.sStartCellName = "AB12"
        Dim excel As New WindowsAppJwwWallMake.ExcelWork With {.sPath = book}
        Dim a As New Answers(Answers.Reply(DialogResult.OK), Answers.Reply(DialogResult.OK))
        excel.ExcelOpen()
        a.Done()
        ' Column AB is 28. An excluded room is written as 0; room 1 has no effective area near it.
        Assert.Equal({"面積表 1 1 見出し", "面積表 12 28 室　名", "面積表 12 29 面　積（㎡）", "面積表 12 30 有効面積（㎡）",
                      "面積表 13 28 玄関", "面積表 13 29 0", "面積表 14 28 居間", "面積表 14 29 20", "面積表 14 30 18.5"}, Cells(book))
        Assert.StartsWith("注意|一部の不整形な室は有効面積をExcelに書き出せません。", a.Seen(0))
    End Sub
End Class
