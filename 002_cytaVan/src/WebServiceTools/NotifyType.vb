' Notification kinds in blocks of ten: generic, version updates, expiry, offer requests.
Namespace WebServiceTools
    Public Enum NotifyType
        Generic = 0
        VersionUpdate = 10
        VersionUpdateASAP = 11

        Expiring = 20
        Expired = 21

        RequestOffer = 30
    End Enum
End Namespace
