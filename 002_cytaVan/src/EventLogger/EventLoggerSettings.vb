' Holds the logger's file location, level filter and display switches, and derives the full log
' file path from them.
Imports cytaVan.Enumerations

Namespace EventLogger


    Public Structure EventLoggerSettings

        Public FileName As String
        Public Directory As String
        Public LogLevel As EventLogLevel
        Public RuntimeMode As GUI.RuntimeMode
        Public DebugMode As GUI.DebugMode
        Public ShowMessage As Boolean
        Public ShowFeedback As Boolean

        ''' <summary>
        ''' Path.Combine throws on a Nothing part, as when the fields were never set; the result is
        ''' then "", and a StreamWriter opened on it in Save or Export fails into their Catch.
        ''' </summary>
        Public ReadOnly Property FilePath As String
            Get

                Dim result As String = ""

                Try

                    result = IO.Path.Combine(Me.Directory, Me.FileName)

                Catch ex As Exception

                End Try

                Return result

            End Get
        End Property

        ''' <summary>
        ''' Clear sets LogLevel to Result, while the engine constructor defaults to Info.
        ''' </summary>
        Public Sub Clear()

            Try

                Me.FileName = ""
                Me.Directory = ""
                Me.LogLevel = EventLogLevel.Result

                Me.RuntimeMode = GUI.RuntimeMode.Service
                Me.DebugMode = GUI.DebugMode.NotSet

                Me.ShowMessage = False
                Me.ShowFeedback = False

            Catch ex As Exception

            End Try

        End Sub

    End Structure

End Namespace
