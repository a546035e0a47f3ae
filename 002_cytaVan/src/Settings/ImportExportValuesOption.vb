' Pairs the in/out value strings with the verify-mode value strings.
Namespace Settings
    Public Structure ImportExportValuesOption
        Dim InOut As ImportExportInOutValuesOption
        Dim VerifyMode As ImportExportVerifyModeValuesOption
    End Structure
End Namespace
