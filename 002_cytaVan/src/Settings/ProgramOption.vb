' Program behaviour settings, split into start, close and other groups.
Namespace Settings
    Public Structure ProgramOption
        Dim Start As ProgramOptionStart
        Dim [Close] As ProgramOptionClose
        Dim Other As ProgramOptionOther
    End Structure
End Namespace
