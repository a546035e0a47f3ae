' Close-time flags for users and attendance, both False by default.
Namespace Settings
    Public Structure ProgramOptionClose
        Dim SaveUsers As Boolean
        Dim SaveAttendance As Boolean
    End Structure
End Namespace
