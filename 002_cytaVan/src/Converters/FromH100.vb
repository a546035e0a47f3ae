' Turns decimal hours into hours.minutes form rounded to two places, so 1.5 gives 1 + 0.5*60/100 =
' 1.30, meaning one hour thirty minutes.
Namespace Converters
    Public Class FromH100
        Public Shared Function ToH60(value As Double) As Double
            Dim resp As Double = 0
            Try
                Dim ore As Double = Math.Floor(value)
                Dim minuti As Double = value - ore
                resp = Math.Round(ore + (minuti * 60) / 100, 2)
            Catch ex As Exception
                resp = 0
            End Try
            Return resp
        End Function
    End Class
End Namespace
