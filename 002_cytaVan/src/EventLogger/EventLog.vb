' Holds one logged event and formats it as a single line of text.
Namespace EventLogger

    Public Structure EventLog

        Public ID As String
        Public Description As String
        Public Type As EventLogType
        Public Level As EventLogLevel
        Public LogDateTime As Date

        ''' <summary>
        ''' Overloads hides Object.ToString only for calls on an EventLog-typed variable; the line
        ''' is the timestamp with four fraction digits, the level name and the description.
        ''' </summary>
        Public Overloads Function ToString() As String

            Dim result As String = ""

            Try

                result = String.Format("{0} - {1}: {2}", LogDateTime.ToString("yyyy/MM/dd HH:mm:ss:ffff"), Level.ToString(), Description)

            Catch ex As Exception

            End Try

            Return result

        End Function

    End Structure

End Namespace
