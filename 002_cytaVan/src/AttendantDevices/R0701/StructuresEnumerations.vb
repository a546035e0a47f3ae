' Codes for R0701 language, status counters and info fields; StatusType and InfoType both start at
' 1 and both use 1 for ManagerCount, so the enum type, not the number, tells which query is meant.
Namespace AttendantDevices.R0701
    Public Enum LanguageList
        Italian = 0
        English = 1
    End Enum
    Public Enum StatusType
        ManagerCount = 1
        UsersCount = 2
        FPCount = 3
        PasswordCount = 4
        PendingSLogCount = 5
        PendingGLogCount = 6
        TotalSLogCount = 7
        TotalGLogCount = 8
        BadgeCount = 9
    End Enum
    Public Enum InfoType
        ManagerCount = 1
        DeviceNumber = 2
        Languge = 3
        AutoPowerOff = 4
        AutoStandBy = 5
        GLogWarning = 6
        SLogWarning = 7
        ReverifyTime = 8
        BaudRate = 9
        DateSeparator = 10

    End Enum
End Namespace
