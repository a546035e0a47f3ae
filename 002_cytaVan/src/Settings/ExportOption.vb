' Export setting holding the default path field, named DefaultPaht.
Namespace Settings
    Public Structure ExportOption
        Dim DefaultPaht As String
    End Structure
End Namespace
