''' <summary>
''' Tolerances of the geometry tests.
''' </summary>
Public NotInheritable Class MyMath
    ''' <summary>
    ''' Tolerance of segment parameters and of the parallel test.
    ''' </summary>
    Public Const ParamEps As Double = 0.000000001
    ''' <summary>
    ''' Points closer than this, in drawing units, count as the same point or as on a line.
    ''' </summary>
    Public Const PosTol As Double = 0.1
End Class
