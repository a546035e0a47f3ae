' Says whether a device address is an IP or a DNS name.
Namespace AttendantDevices.Settings

    Public Enum AddressProtocol
        IP
        DNS
    End Enum

End Namespace
