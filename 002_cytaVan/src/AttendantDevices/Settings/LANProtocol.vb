' Transport for a LAN connection; TCP is 0, the default.
Namespace AttendantDevices.Settings

    Public Enum LANProtocol
        TCP
        UDP
    End Enum

End Namespace
