Namespace Account.Enumerations
    ''' <summary>
    ''' Tipo di modulo aggiuntivo
    ''' </summary>
    Public Enum ProductModules
        ''' <summary>
        ''' The module codes jump from 2 to 10, so they cannot be used as list indexes.
        ''' </summary>
        AttendanceBase = 1
        AttendanceAdvanced = 2
        DocumentManagement = 10
    End Enum

    ''' <summary>
    ''' Tipi di prodotto gestiti
    ''' </summary>
    Public Enum ProductType
        ''' <summary>
        ''' 52 is skipped, so product codes are not contiguous. NotSet is what an unassigned field
        ''' holds.
        ''' </summary>
        NotSet = 0
        ipsaHW = 50      ' Hardware
        ipsaST = 51      ' Licenza Standard
        ipsaMD = 53      ' Licenza Mobile-Device
        ipsaMU = 54      ' Modulo Utente
        ipsaCS = 55      ' Canone di Supporto
    End Enum

    ''' <summary>
    ''' Definisce il venditore del prodotto
    ''' </summary>
    Public Enum PurchaseSellers
        ''' <summary>
        ''' Reseller is 2 here but 1 in ResellerType; the two enumerations are not interchangeable.
        ''' </summary>
        NotSet = 0
        GARVARENInformatica = 1
        Reseller = 2
        Amazon = 3
        Ebay = 4
    End Enum

    ''' <summary>
    ''' Tipo di rivenditore
    ''' </summary>
    Public Enum ResellerType
        NotSet = 0
        Reseller = 1
        ServicePoint = 2
        GARVAREN = 3
    End Enum
End Namespace
