' Pairs an account level with a user count as public fields; Clear resets them in place to
' AccountLevel.User and zero.
Imports cytaVan.Account.Enumerations
Imports cytaVan.Account.Interfaces
Imports cytaVan.Account.Classes
Imports cytaVan.WebServiceTools
Imports AccountLevel = cytaVan.Account.Enumerations.AccountLevel

Namespace Account.Structures
    Public Structure LicensedUser
        Public UserType As AccountLevel
        Public MaxUsers As Integer
        Public Sub Clear()
            UserType = AccountLevel.User
            MaxUsers = 0
        End Sub
    End Structure
End Namespace
