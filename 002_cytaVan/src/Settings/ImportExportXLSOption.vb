' The single XLS flag, SheetPerUser, is False when the structure is default-initialised.
Namespace Settings
    Public Structure ImportExportXLSOption
        Dim SheetPerUser As Boolean
    End Structure
End Namespace
