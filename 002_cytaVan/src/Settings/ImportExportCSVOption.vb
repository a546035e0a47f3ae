' Separator is a String, so it may hold more than one character.
Namespace Settings
    Public Structure ImportExportCSVOption
        Dim Separator As String
    End Structure
End Namespace
