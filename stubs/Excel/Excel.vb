' Stand-in for Excel and its interop assembly: Excel is a host program reached through COM, which
' does not run here. It keeps the cells in memory and writes them on Save/SaveAs to the workbook's
' path as plain text, one line a cell: sheet, row, column and value, separated by tabs. Open reads
' such a file back. Only the members that ExcelWork uses are here.
Imports System.Collections.Generic

Namespace Microsoft.Office.Interop.Excel

    Public Enum Constants
        xlLeft = -4131
    End Enum

    Public Class Application
        Public Property DisplayAlerts As Boolean
        Public ReadOnly Property Workbooks As New Workbooks

        ''' <summary>
        ''' This stub's Quit does nothing, unlike Excel, which closes the application.
        ''' </summary>
        Public Sub Quit()
        End Sub
    End Class

    Public Class Workbooks
        Public Function Add() As Workbook
            Dim book As New Workbook
            book.Sheets.Add().Name = "Sheet1"
            Return book
        End Function

        Public Function Open(Filename As String, Optional UpdateLinks As Object = Nothing, Optional [ReadOnly] As Object = Nothing,
                             Optional Format As Object = Nothing, Optional Password As Object = Nothing, Optional WriteResPassword As Object = Nothing,
                             Optional IgnoreReadOnlyRecommended As Object = Nothing, Optional Origin As Object = Nothing, Optional Delimiter As Object = Nothing,
                             Optional Editable As Object = Nothing, Optional Notify As Object = Nothing, Optional Converter As Object = Nothing,
                             Optional AddToMru As Object = Nothing, Optional Local As Object = Nothing, Optional CorruptLoad As Object = Nothing) As Workbook
            Dim book As New Workbook With {.Path = Filename}
            For Each text As String In IO.File.ReadAllLines(Filename)
                Dim f() As String = text.Split(ControlChars.Tab)
                If f.Length < 4 Then Continue For
                Dim sheet As Worksheet = book.Sheets.Find(f(0))
                If sheet Is Nothing Then
                    sheet = book.Sheets.Add()
                    sheet.Name = f(0)
                End If
                sheet.Values(Tuple.Create(CInt(f(1)), CInt(f(2)))) = f(3)
            Next
            Return book
        End Function
    End Class

    Public Class Workbook
        Friend Path As String
        Public ReadOnly Property Sheets As New Sheets

        Public Sub Save()
            SaveAs(Path)
        End Sub

        Public Sub SaveAs(Filename As Object)
            Dim lines As New List(Of String)
            For Each sheet As Worksheet In Sheets
                For Each cell In sheet.Values
                    lines.Add(sheet.Name & ControlChars.Tab & cell.Key.Item1 & ControlChars.Tab & cell.Key.Item2 & ControlChars.Tab & CStr(cell.Value))
                Next
            Next
            IO.File.WriteAllLines(CStr(Filename), lines)
            Path = CStr(Filename)
        End Sub

        ''' <summary>
        ''' SaveChanges is ignored and nothing happens here, unlike Excel, which closes the workbook
        ''' and can save it first.
        ''' </summary>
        Public Sub Close(Optional SaveChanges As Object = Nothing)
        End Sub
    End Class

    Public Class Sheets
        Implements IEnumerable

        Private ReadOnly list As New List(Of Worksheet)

        Default Public ReadOnly Property Item(name As Object) As Object
            Get
                ' An unknown name gives Nothing in this stub, unlike Excel, which raises an error.
                ' A number is looked up as a sheet name, not as a position.
                Return Find(CStr(name))
            End Get
        End Property

        Friend Function Find(name As String) As Worksheet
            Return list.Find(Function(s) s.Name = name)
        End Function

        ''' <summary>
        ''' The sheet goes at the end and has no name, unlike Excel, which inserts it before the
        ''' active sheet with a default name.
        ''' </summary>
        Public Function Add() As Worksheet
            Dim sheet As New Worksheet
            list.Add(sheet)
            Return sheet
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return list.GetEnumerator()
        End Function
    End Class

    Public Class Worksheet
        Public Property Name As String
        ' Cell values by (row, column), sorted so that a saved file reads row by row.
        Friend ReadOnly Values As New SortedDictionary(Of Tuple(Of Integer, Integer), Object)

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, 1, 1, Integer.MaxValue, Integer.MaxValue)
            End Get
        End Property

        Public Function Range(Cell1 As Object, Cell2 As Object) As Range
            Return Cells.Range(Cell1, Cell2)
        End Function
    End Class

    ''' <summary>
    ''' A block of cells from (Row, Column) to (LastRow, LastColumn).
    ''' </summary>
    Public Class Range
        Private ReadOnly Sheet As Worksheet
        Private ReadOnly Row As Integer, Column As Integer, LastRow As Integer, LastColumn As Integer

        Friend Sub New(sheet As Worksheet, row As Integer, column As Integer, lastRow As Integer, lastColumn As Integer)
            Me.Sheet = sheet
            Me.Row = row
            Me.Column = column
            Me.LastRow = lastRow
            Me.LastColumn = lastColumn
        End Sub

        Public Property HorizontalAlignment As Object
        Public Property IndentLevel As Object
        Public Property ColumnWidth As Object

        ''' <summary>
        ''' The cell at (RowIndex, ColumnIndex) counted from this block's corner; with one index,
        ''' the cell that far along the block's first row. Assigning sets the cell's value.
        ''' </summary>
        Default Public Property Item(RowIndex As Object, Optional ColumnIndex As Object = Nothing) As Object
            Get
                If ColumnIndex Is Nothing Then Return New Range(Sheet, Row, Column + CInt(RowIndex) - 1, Row, Column + CInt(RowIndex) - 1)
                Dim r As Integer = Row + CInt(RowIndex) - 1, c As Integer = Column + CInt(ColumnIndex) - 1
                Return New Range(Sheet, r, c, r, c)
            End Get
            Set(value As Object)
                Dim cell As Range = Item(RowIndex, ColumnIndex)
                cell.Value = value
            End Set
        End Property

        Public Property Value As Object
            Get
                ' A block of several cells gives its top-left cell's value here, unlike Excel,
                ' which returns an array of all its values.
                Dim v As Object = Nothing
                Sheet.Values.TryGetValue(Tuple.Create(Row, Column), v)
                Return v
            End Get
            Set(v As Object)
                Sheet.Values(Tuple.Create(Row, Column)) = v
            End Set
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property Columns(Optional index As Object = Nothing) As Range
            Get
                If index Is Nothing Then Return Me
                Return New Range(Sheet, Row, Column + CInt(index) - 1, LastRow, Column + CInt(index) - 1)
            End Get
        End Property

        Public ReadOnly Property EntireColumn As Range
            Get
                Return New Range(Sheet, 1, Column, Integer.MaxValue, LastColumn)
            End Get
        End Property

        Public Function Range(Cell1 As Object, Cell2 As Object) As Range
            ' Only Range objects are accepted, unlike Excel, which also takes addresses such as
            ' "A1".
            Dim a As Range = CType(Cell1, Range), b As Range = CType(Cell2, Range)
            Return New Range(Sheet, Math.Min(a.Row, b.Row), Math.Min(a.Column, b.Column), Math.Max(a.LastRow, b.LastRow), Math.Max(a.LastColumn, b.LastColumn))
        End Function
    End Class

End Namespace
