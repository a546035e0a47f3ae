' Device connection kinds; a zeroed ConnectionType reads as NotSet.
Namespace AttendantDevices.Settings

    Public Enum ConnectionType
        NotSet
        USB
        LAN
        Serial
    End Enum

    ''' <summary>
    ''' TelNumber and WaitDialTime are held as strings, the other serial values as Int32.
    ''' </summary>
    Public Structure SerialConnectionSettings
        Dim Baudrate As Int32
        Dim Port As Int32
        Dim TimeOut As Int32
        Dim TelNumber As String
        Dim WaitDialTime As String
    End Structure

End Namespace
