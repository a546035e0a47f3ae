' One bell entry: count, enabled flag, and hour and minute as Int32 with no range checked.
Namespace Structures
    Public Structure BellTime
        Dim BellCount As Int32
        Dim Enabled As Boolean
        Dim Hour As Int32
        Dim Minute As Int32
    End Structure

End Namespace
