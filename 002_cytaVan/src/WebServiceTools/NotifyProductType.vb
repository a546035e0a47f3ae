' NotSet is -1, so a zeroed field reads as Cloud, not NotSet.
Namespace WebServiceTools
    Public Enum NotifyProductType
        NotSet = -1

        Cloud = 0
        WarrantyExt = 1
        HelpDesk = 2
        Other = 3

        Custom = 4
    End Enum
End Namespace
