Imports ClassLibraryThings

''' <summary>
''' The rules of ClassLibraryThings that the traces rest on.
''' </summary>
Public Class GeometryTests
    Private ReadOnly Cal As New MyCalculate

    <Fact>
    Public Sub ACrossingIsNotATouch()
        ' A T joint: the end of one line lies on the other.
        Assert.False(Cal.JdgLineIntSec(0, 0, 10, 0, 5, 0, 5, 10))
        Assert.True(Cal.JdgLineIntSec2(0, 0, 10, 0, 5, 0, 5, 10))
        Assert.True(Cal.JdgLineIntSec(0, 0, 10, 0, 5, -5, 5, 5))
        Assert.False(Cal.JdgLineIntSec2(0, 0, 10, 0, 11, -5, 11, 5))
    End Sub

    <Fact>
    Public Sub ParallelLinesNeverMeet()
        Assert.False(Cal.JdgLineIntSec2(0, 0, 10, 0, 0, 0, 20, 0))
        Assert.Equal({Double.PositiveInfinity, Double.PositiveInfinity}, Cal.LineIntSec(0, 0, 10, 0, 0, 5, 10, 5))
        ' Collinear lines that touch end to end are one line; a gap keeps them apart.
        Assert.True(Cal.JdgLineIncruding(0, 0, 10, 0, 10, 0, 20, 0))
        Assert.False(Cal.JdgLineIncruding(0, 0, 10, 0, 11, 0, 20, 0))
    End Sub

    <Fact>
    Public Sub APointOnTheBoundaryIsOutside()
        Calculation2D.LineBoundary(3)
        Dim x() As Double = {0, 10, 10, 0}, y() As Double = {0, 0, 10, 10}
        For j As Integer = 0 To 3
            Cal.BoundX1(j) = x(j) : Cal.BoundY1(j) = y(j)
            Cal.BoundX2(j) = x((j + 1) Mod 4) : Cal.BoundY2(j) = y((j + 1) Mod 4)
        Next
        Assert.True(Cal.JdgPntInPoly3(5, 5))
        Assert.False(Cal.JdgPntInPoly3(10, 5))
        Assert.False(Cal.JdgPntInPoly3(15, 5))
    End Sub

    <Fact>
    Public Sub TheSharpestRightTurnHasTheSmallestAngle()
        ' Incoming along +x to (10, 0), y up: right turn, straight on, left turn.
        Assert.Equal(Math.PI / 2, Cal.SegAngle(0, 0, 10, 0, 10, 0, 10, -10), 9)
        Assert.Equal(Math.PI, Cal.SegAngle(0, 0, 10, 0, 10, 0, 20, 0), 9)
        Assert.Equal(3 * Math.PI / 2, Cal.SegAngle(0, 0, 10, 0, 10, 0, 10, 10), 9)
        Dim r As MyVector = Cal.NormalVectorRC(Cal.AxisToVectorC(0, 0, 10, 0))
        Assert.Equal({0.0, -10.0}, {r.amtX, r.amtY})
    End Sub
End Class
