' Root settings value holding the program, import/export and default groups.
Namespace Settings
    Public Structure MainSettings
        Dim Program As ProgramOption
        Dim ImportExport As ImportExportOption
        Dim [Default] As DefaultSettings
    End Structure
End Namespace
