' One string each for the fingerprint, badge and password verify modes.
Namespace Settings
    Public Structure ImportExportVerifyModeValuesOption
        Dim FingerPrint As String
        Dim Badge As String
        Dim Password As String
    End Structure
End Namespace
