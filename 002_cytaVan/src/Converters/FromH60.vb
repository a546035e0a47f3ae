' Reads value as hours.minutes and returns decimal hours to two places, so 1.30 gives 1 +
' 0.30*100/60 = 1.50.
Namespace Converters
    Public Class FromH60
        Public Shared Function ToH100(value As Double) As Double
            Dim resp As Double = 0
            Try
                Dim ore As Double = Math.Floor(value)
                Dim minuti As Double = value - ore
                ' Minutes past .59 are capped, so 1.75 becomes 1.59 and the result is 1.98.
                If minuti > 0.59 Then
                    minuti = 0.59
                    value = ore + minuti
                End If
                resp = Math.Round(ore + (minuti * 100) / 60, 2)
            Catch ex As Exception
                resp = 0
            End Try
            Return resp
        End Function
    End Class
End Namespace
