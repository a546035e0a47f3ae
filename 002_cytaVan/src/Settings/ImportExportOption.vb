' Groups import/export settings: value mappings, CSV and XLS options, and import and export
' settings.
Namespace Settings
    Public Structure ImportExportOption
        Dim Values As ImportExportValuesOption
        Dim CSV As ImportExportCSVOption
        Dim XLS As ImportExportXLSOption
        Dim Import As ImportOption
        Dim Export As ExportOption
    End Structure
End Namespace
