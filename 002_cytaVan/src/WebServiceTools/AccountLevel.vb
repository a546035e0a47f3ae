' Account levels 0 to 2, with a last level at 255, well above the others.
Namespace WebServiceTools
    Public Enum AccountLevel
        User = 0
        Administrator = 1
        Manager = 2
        GARVAREN = 255
    End Enum
End Namespace
