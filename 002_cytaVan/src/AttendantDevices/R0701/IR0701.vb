' Settings an R0701 device object exposes; apart from Language, each is an Int16 with no range
' checked at this level, and Connected is read-only.
Imports cytaVan.AttendantDevices.R0701

Namespace AttendantDevices.R0701
    Public Interface IR0701
        Property Language() As LanguageList
        Property AutoSwitchOff As Int16
        Property AutoStandBy As Int16
        Property GLogWarning As Int16
        Property SLogWarning As Int16
        Property VerifyTime As Int16
        Property DateSeparator As Int16
        ReadOnly Property Connected As Boolean
    End Interface
End Namespace
