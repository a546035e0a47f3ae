' One product license for a company and user, with start and expiry dates and a hash string.
Imports cytaVan.Account.Enumerations

Namespace WebServiceTools
    Public Structure License
        Dim Product As ProductType
        Dim Company As String
        Dim User As String
        Dim StartDate As Date
        Dim ExpireDate As Date
        Dim LicenseHash As String
    End Structure

End Namespace
