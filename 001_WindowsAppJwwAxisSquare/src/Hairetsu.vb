''' <summary>
''' AxisSquare's own files and values; the shared drawing state is WindowsAppJwwWallMake.Hairetsu.
''' L, F and I are the licence files, D2 the settings, D the wall file (never written here).
''' </summary>
Public Module Hairetsu
    Public sFilePathL As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "License_L.txt")
    Public sFilePathF As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "License_F.txt")
    Public sFilePathI As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "License_I.txt")
    Public sFilePathD2 As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AxisSetting.txt")
    Public sFilePathD As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AxisWall.txt")
    ' Jw_cad leaves JWC_TEMP.TXT in the working folder.
    Public sFilePathJ As String = "JWC_TEMP.TXT"
    Public sArrayL() As String
    Public sArrayF() As String
    Public sArrayI() As String
    Public iDecimal As Integer
End Module
