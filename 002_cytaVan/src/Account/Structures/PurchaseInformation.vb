Namespace Account.Structures
    ''' <summary>
    ''' Informazioni di acquisto di un prodotto
    ''' </summary>
    Public Structure PurchaseInformation
        Public [Date] As Date
        Public Document As String
        Public Seller As Enumerations.PurchaseSellers
        Public Reseller As String

        ''' <summary>
        ''' Clear puts every field back to the values used as unset: the 1900 reset date, empty
        ''' strings and NotSet for the seller.
        ''' </summary>
        Public Sub Clear()
            [Date] = New Date(1900, 1, 1)
            Document = ""
            Seller = Enumerations.PurchaseSellers.NotSet
            Reseller = ""
        End Sub
    End Structure
End Namespace
