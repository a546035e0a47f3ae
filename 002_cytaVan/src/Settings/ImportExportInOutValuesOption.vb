' Seven in/out strings: a general IO text plus three In and three Out values.
Namespace Settings
    Public Structure ImportExportInOutValuesOption
        Dim IO As String
        Dim In1 As String
        Dim In2 As String
        Dim In3 As String
        Dim Out1 As String
        Dim Out2 As String
        Dim Out3 As String
    End Structure
End Namespace
