''' <summary>
''' Shared state of WallMake: the element types, the arrays the classes hand on to each other, the
''' file paths and the settings the main form sets. Arrays start as Nothing, because readers test
''' Is Nothing.
''' </summary>
Public Module Hairetsu

    Public Structure Point
        Public ptX As Double
        Public ptY As Double
    End Structure

    Public Structure Line
        Public StPoint As Point
        Public EnPoint As Point
    End Structure

    Public Structure Vector
        Public X As Double
        Public Y As Double
    End Structure

    ''' <summary>
    ''' A closed outline; the last point joins the first.
    ''' </summary>
    Public Structure PolyLine
        Public a() As Point
    End Structure

    ''' <summary>
    ''' Square is in mm² (negative = excluded in Form13). Iland: 0 normal, 1 holds other rooms,
    ''' 2 lies inside another. A FocusPnt of (0,0) marks a discarded outline.
    ''' </summary>
    Public Structure SitsuProper
        Public PolyLine() As Point
        Public FocusPnt As Point
        Public Square As Double
        Public Square_P As Double
        Public Square_C As Double
        Public Iland As Integer
    End Structure

    ''' <summary>
    ''' One set of the wall file: its axis lines and its thickness.
    ''' </summary>
    Public Structure AxisWall
        Public ItWall() As Line
        Public WallWide As Double
    End Structure

    ''' <summary>
    ''' One wall of all sets. Cood: 0 = X, 1 = Y, 2 = W, 3 = other direction; Number: rank in it.
    ''' </summary>
    Public Structure EachLineProper
        Public ItWall As Line
        Public WallWide As Double
        Public LineAng As Double
        Public DsdFrmBS As Double
        Public Cood As Integer
        Public Number As Integer
    End Structure

    Public Structure WallFace
        Public ItWallL As Line
        Public ItWallR As Line
    End Structure

    Public Structure LineArray
        Public b() As Line
    End Structure

    Public Structure WallSegs
        Public ItWallLClm As LineArray
        Public ItWallRClm As LineArray
    End Structure

    Public Structure TrmLines
        Public ItWallClm As LineArray
    End Structure

    ''' <summary>
    ''' One set of the opening file: the short marker lines and their crossings with the walls.
    ''' </summary>
    Public Structure KaikoData
        Public Center() As Line
        Public Axis() As Point
    End Structure

    Public Structure TateguData
        Public Left As Line
        Public Right As Line
        Public Sikiri As Line
        Public Center As Line
    End Structure

    Public Structure SitsuNameProper
        Public Name As String
        Public Position As Point
    End Structure

    Public Structure SunpoData
        Public Main As Line
        Public Main2 As Line
        Public EachPnt() As Line
        Public Dstns() As Double
        Public EdgeCR As Double
    End Structure

    Public MyCal As New ClassLibraryThings.MyCalculate

    ' JWC_TEMP.TXT is where Jw_cad leaves it, the working folder; the other files sit beside the
    ' program.
    Public sFilePathJ As String = "JWC_TEMP.TXT"
    Public sFilePathD As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ePlus.txt")
    Public sFilePathD2 As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WallSetting.txt")
    Public sFilePathD3 As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "KaikoData.txt")
    Public sArrayJ() As String
    Public sArrayD() As String
    Public sArrayD2() As String
    Public sArrayD3() As String

    Public ReadNum As Integer
    Public LineSum As Integer
    Public iLine() As Line
    Public stAxis() As AxisWall
    Public stKaiko() As KaikoData
    Public EachLine() As EachLineProper
    Public stWalls() As WallFace
    Public stWallSegs() As WallSegs
    Public stAddEdgLines() As WallSegs
    Public stAddTrmLines() As TrmLines
    Public stAllLine() As Line
    Public stTategu() As TateguData
    Public stMado() As TateguData

    Public XAxis() As Line
    Public YAxis() As Line
    Public WAxis() As Line
    Public XAxisNum As Integer
    Public YAxisNum As Integer
    Public WAxisNum As Integer
    Public NAxisNum As Integer
    Public XAxisSeg() As Line
    Public YAxisSeg() As Line
    Public WAxisSeg() As Line
    Public NAxisSeg() As Line

    Public stSitsuUnit() As SitsuProper
    Public stSitsu() As SitsuProper
    Public stYukou() As SitsuProper
    Public stWholeSum As SitsuProper
    Public stWhole() As PolyLine
    Public stSitsuName() As SitsuNameProper
    Public StrChng() As String
    Public TotalSq As Double
    Public SqrSum As Double
    Public stSunpoX As SunpoData
    Public stSunpoY As SunpoData
    Public stSunpoW As SunpoData

    ''' <summary>
    ''' 1 / the scale of the file's layer group, so 0.01 at 1:100.
    ''' </summary>
    Public iScale As Double
    Public iDecimal As Integer
    Public iTxtType As Integer
    Public iCngTxtType As Integer
    Public sLayerG As String
    Public sLayerY As String
    Public BscWght As String
    Public sCngLayerG As String
    Public sCngLayerY As String
    Public sCngLayerGT As String
    Public sCngLayerYT As String
    Public sCngLayerGS As String
    Public sCngLayerYS As String
    Public iTtgLnType As Integer
    Public iSnpLnType As Integer

    Public SquareFlag As Boolean
    Public SitsuNameFlag As Boolean
    Public ScaleChkFlg As Boolean
    Public KaikoFlag As Boolean
    Public MadoFlag As Boolean
    Public SunpoFlag As Boolean
    Public YukouFlag As Boolean
    Public KaikModMFlag As Boolean
    Public KaikModEFlag As Boolean
    ''' <summary>
    ''' 0: every other wall cuts a face; other: only walls at least as thick do.
    ''' </summary>
    Public HoulakuType As Integer
    Public KaikoWidth As Double
    Public KaikFrmEndDst As Double
    Public CntrLng As Double

    ' 0 lets each step run; -1 switches it off.
    Public CndMode_Text As Integer
    Public CndMode_WLine As Integer
    Public CndMode_Kaiko As Integer
    Public CndMode_Mado As Integer
    Public CndMode_Square As Integer
    Public CndMode_Yukou As Integer
    Public CndMode_SitsuName As Integer

    Public sSheetName As String
    Public sStartCellName As String

    ''' <summary>
    ''' False when an axis line runs across the inside of the closed ring of edges, from one point
    ''' of the ring to another: such an outline holds several rooms (the outline of a whole plan
    ''' that lines reaching past it let the trace find), and each of those is traced on its own. A
    ''' line that only touches the ring, or lies inside it without touching, leaves it a room.
    ''' </summary>
    Public Function ChckLine(Lines() As Line) As Boolean
        Dim n As Integer = UBound(Lines)
        ClassLibraryThings.Calculation2D.LineBoundary(n)
        For i As Integer = 0 To n
            MyCal.BoundX1(i) = Lines(i).StPoint.ptX
            MyCal.BoundY1(i) = Lines(i).StPoint.ptY
            MyCal.BoundX2(i) = Lines(i).EnPoint.ptX
            MyCal.BoundY2(i) = Lines(i).EnPoint.ptY
        Next
        For Each Axis As EachLineProper In EachLine
            Dim a As Line = Axis.ItWall
            ' Where the axis line meets the ring, as distances along it, in order.
            Dim Meets As New List(Of Double)
            For Each b As Line In Lines
                If MyCal.JdgLineIntSec2(a.StPoint.ptX, a.StPoint.ptY, a.EnPoint.ptX, a.EnPoint.ptY, b.StPoint.ptX, b.StPoint.ptY, b.EnPoint.ptX, b.EnPoint.ptY) Then
                    Dim p() As Double = MyCal.LineIntSec(a.StPoint.ptX, a.StPoint.ptY, a.EnPoint.ptX, a.EnPoint.ptY, b.StPoint.ptX, b.StPoint.ptY, b.EnPoint.ptX, b.EnPoint.ptY)
                    Meets.Add(Math.Sqrt((p(0) - a.StPoint.ptX) ^ 2 + (p(1) - a.StPoint.ptY) ^ 2))
                End If
            Next
            Meets.Sort()
            Dim u As ClassLibraryThings.MyVector = MyCal.AxisToUnitC(a.StPoint.ptX, a.StPoint.ptY, a.EnPoint.ptX, a.EnPoint.ptY)
            For k As Integer = 1 To Meets.Count - 1
                Dim m As Double = (Meets(k - 1) + Meets(k)) / 2
                If MyCal.JdgPntInPoly3(a.StPoint.ptX + u.amtX * m, a.StPoint.ptY + u.amtY * m) Then Return False
            Next
        Next
        Return True
    End Function

End Module
