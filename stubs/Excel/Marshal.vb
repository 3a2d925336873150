' Stand-in for one member of System.Runtime.InteropServices.Marshal, ReleaseComObject, which
' ExcelWork calls on every Excel object. This machine has no COM, and the real member throws
' ArgumentException for any object that is not a COM object, as the Excel stand-in's are. The class
' is global, so ExcelWork's unqualified Marshal binds to it before the file's Imports. The stand-in's
' objects hold no COM reference: there is nothing to release, and no reference is left.
Public Class Marshal
    Public Shared Function ReleaseComObject(o As Object) As Integer
        Return 0
    End Function
End Class
