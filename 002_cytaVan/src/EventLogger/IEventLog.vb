' One event-log entry: string ID, description, type, level and timestamp.
Imports cytaVan.EventLogger

Namespace EventLogger
    Public Interface IEventLog
        Property ID() As String
        Property Description() As String
        Property Type() As EventLogType
        Property Level() As EventLogLevel
        Property LogDateTime() As DateTime
    End Interface
End Namespace
