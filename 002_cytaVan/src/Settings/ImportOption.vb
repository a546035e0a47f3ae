' Import settings: the DefaultPaht path plus the CreateUser flag.
Namespace Settings
    Public Structure ImportOption
        Dim DefaultPaht As String
        Dim CreateUser As Boolean
    End Structure
End Namespace
