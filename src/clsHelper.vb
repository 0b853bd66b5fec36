''' <summary>
''' Converts bytes to megabytes of 1048576 bytes, rounded to two places.
''' </summary>
Public Class clsHelper
    Public Shared Function BytesToMegabytes(ByVal Bytes As Long) As Double
        Return Math.Round(Bytes / 1024 / 1024, 2)
    End Function
End Class
