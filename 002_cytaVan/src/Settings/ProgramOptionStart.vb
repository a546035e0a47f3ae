' Start-up flags for users and attendance, both False by default.
Namespace Settings
    Public Structure ProgramOptionStart
        Dim LoadUsers As Boolean
        Dim LoadAttendance As Boolean
    End Structure
End Namespace
