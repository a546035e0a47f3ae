' Purchase channel codes, with NotSet at 0 as the default.
Namespace WebServiceTools
    Public Enum PurchaseSellers
        NotSet = 0
        DorveNex = 1
        Reseller = 2
        Amazon = 3
        Ebay = 4
    End Enum
End Namespace
