''' <summary>
''' The polygon of the point-in-polygon test: edge j runs from (BoundX1(j), BoundY1(j)) to
''' (BoundX2(j), BoundY2(j)). LineBoundary sizes the edges, the caller fills them.
''' </summary>
Public NotInheritable Class Calculation2D
    Public Shared BoundX1() As Double
    Public Shared BoundY1() As Double
    Public Shared BoundX2() As Double
    Public Shared BoundY2() As Double

    ''' <summary>
    ''' Makes room for the edges 0 to lastIndex, discarding the previous polygon.
    ''' </summary>
    Public Shared Sub LineBoundary(lastIndex As Integer)
        ReDim BoundX1(lastIndex)
        ReDim BoundY1(lastIndex)
        ReDim BoundX2(lastIndex)
        ReDim BoundY2(lastIndex)
    End Sub

    ''' <summary>
    ''' True when (x, y) lies strictly inside the polygon (even-odd rule). A point within PosTol of
    ''' an edge counts as outside.
    ''' </summary>
    Public Shared Function PntInBoundary(x As Double, y As Double) As Boolean
        If BoundX1 Is Nothing OrElse BoundX1.Length < 3 Then Return False
        Dim inside As Boolean = False
        For j As Integer = 0 To BoundX1.Length - 1
            Dim x1 As Double = BoundX1(j), y1 As Double = BoundY1(j)
            Dim x2 As Double = BoundX2(j), y2 As Double = BoundY2(j)
            If MyCalculate.PntSegDst(x, y, x1, y1, x2, y2) <= MyCalculate.PosTol Then Return False
            If (y1 > y) <> (y2 > y) Then
                If x < x1 + (y - y1) * (x2 - x1) / (y2 - y1) Then inside = Not inside
            End If
        Next
        Return inside
    End Function
End Class
