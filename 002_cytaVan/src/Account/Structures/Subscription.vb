Imports cytaVan.Account.Enumerations
Imports cytaVan.Account.Interfaces

Namespace Account.Structures
    ''' <summary>
    ''' Licenza sottoscritta da un'azienda
    ''' </summary>
    Public Structure Subscription
        Implements ISubscription

        Public Property ID As Integer Implements ISubscription.ID
        Public Property Company As String Implements ISubscription.Company
        Public Property Product As ProductType Implements ISubscription.Product
        Public Property SerialNumber As String Implements ISubscription.SerialNumber
        Public Property MaxUser As Integer Implements ISubscription.MaxUser
        Public Property AssignedUser As Integer Implements ISubscription.AssignedUser
        Public Property StartDate As Date Implements ISubscription.StartDate
        Public Property ExpireDate As Date Implements ISubscription.ExpireDate
        Public Property LicenseKey As String Implements ISubscription.LicenseKey
        Public Property LicenseHash As String Implements ISubscription.LicenseHash
        ''' <summary>
        ''' A Subscription made with New leaves both lists Nothing, as any structure does for
        ''' reference fields, until Clear assigns empty ones.
        ''' </summary>
        Public Property AvailableUser As List(Of LicensedUser) Implements ISubscription.AvailableUser
        Public Property AvailableModules As List(Of ProductModules) Implements ISubscription.AvailableModules
        Public Property NFR As Boolean Implements ISubscription.NFR

        ''' <summary>
        ''' Active compares both bounds with the current clock, inclusively, so the answer changes
        ''' over time. An ExpireDate of today at midnight is already past for the rest of that day.
        ''' With the 1900 dates that Clear assigns, Active is False.
        ''' </summary>
        Public ReadOnly Property Active As Boolean Implements ISubscription.Active
            Get
                Return Me.StartDate <= Date.Now And Me.ExpireDate >= Date.Now
            End Get
        End Property

        ''' <summary>
        ''' Clear assigns the 1900 reset dates, the NotSet product and two new empty lists. Callers
        ''' such as ProductsTests call it right after New and before setting any field. An exception
        ''' during the reset is caught and dropped.
        ''' </summary>
        Public Sub Clear()
            Try
                ID = 0
                Company = ""
                Product = ProductType.NotSet
                SerialNumber = ""
                MaxUser = 0
                AssignedUser = 0
                StartDate = New Date(1900, 1, 1)
                ExpireDate = New Date(1900, 1, 1)
                LicenseKey = ""
                LicenseHash = ""
                AvailableUser = New List(Of LicensedUser)
                AvailableModules = New List(Of ProductModules)
                NFR = False
            Catch ex As Exception

            End Try
        End Sub
    End Structure
End Namespace
