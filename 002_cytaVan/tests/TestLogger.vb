''' <summary>
''' Sets BaseKit.Logger to a real EventLoggerEngine, as a caller of the library does.
''' </summary>
Friend Module TestLogger
    Friend Sub Ensure()
        If BaseKit.Logger Is Nothing Then BaseKit.Logger = New EventLogger.EventLoggerEngine(IO.Path.Combine(IO.Path.GetTempPath(), "cytaVan-tests"))
    End Sub
End Module
