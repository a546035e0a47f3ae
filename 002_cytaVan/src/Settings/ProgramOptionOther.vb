' Holds the ShowFeedback flag, False when default-initialised.
Namespace Settings
    Public Structure ProgramOptionOther
        Dim ShowFeedback As Boolean
    End Structure
End Namespace
