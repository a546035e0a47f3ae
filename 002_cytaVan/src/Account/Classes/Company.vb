' Holds one customer company's record, with identity, tax and contact data, the address, status
' flags, a night time window and the list of owned subscriptions. The constructor runs Clear, so
' every new instance starts from the same defaults and has a non-null subscription list.
' addSubscriptions and Clear work on the backing field of Subscriptions directly. addSubscriptions
' grows that list one item at a time, and Clear replaces it with a new empty list.
Imports System.ComponentModel
Imports cytaVan.Account.Enumerations
Imports cytaVan.Account.Interfaces
Imports cytaVan.Account.Structures
Imports cytaVan.Converters

Namespace Account.Classes
''' <summary>
''' Carica l'oggeto intero o in parte con i dati del cliente corrente.
''' </summary>
Public Class Company
    Implements ICompany

    ' *** Codice dell'utente (può essere lo stesso della tabella USER)
    Public Property Code As String Implements ICompany.Code
    Public Property ID As String Implements ICompany.ID
    Public Property CustomerNumber As Integer Implements ICompany.CustomerNumber
    Public Property IDCode As Integer Implements ICompany.IDCode
    ' *** Denominazione
    Public Property Description As String Implements ICompany.Description
    Public Property FirstName As String Implements ICompany.FirstName
    Public Property LastName As String Implements ICompany.LastName
    ' *** VAT Number
    Public Property VATNumber As String Implements ICompany.VATNumber
    ' *** Codice Fiscale
    Public Property FiscalCode As String Implements ICompany.FiscalCode
    ' *** Indirizzo E-Mail
    Public Property Email As String Implements ICompany.Email
    ' *** Indirizzo PEC
    Public Property PEC As String Implements ICompany.PEC
    ' *** Codice Univoco
    Public Property UnivocalCode As String Implements ICompany.UnivocalCode
    ' *** Indirizzo
    Public Property Address As String Implements ICompany.Address
    Public Property City As String Implements ICompany.City
    Public Property Province As String Implements ICompany.Province
    Public Property ZIPCode As String Implements ICompany.ZIPCode
    ' *** Altri dati
    Public Property Phone As String Implements ICompany.Phone
    Public Property Fax As String Implements ICompany.Fax
    Public Property Country As String Implements ICompany.Country
    Public Property Language As String Implements ICompany.Language
    Public Property Currency As String Implements ICompany.Currency
    Public Property Logo As String Implements ICompany.Logo
    ''' <summary>
    ''' Clear sets this to a fixed year-1900 date rather than Date.MinValue, so code that checks for
    ''' "not set" must compare against that value.
    ''' </summary>
    Public Property ActivationDate As Date Implements ICompany.ActivationDate
    Public Property DB_Connection As String Implements ICompany.DB_Connection
    Public Property Flag_Disabled As Boolean Implements ICompany.Flag_Disabled
    Public Property Flag_Suspended As Boolean Implements ICompany.Flag_Suspended
    ' *** Messaggio di stato dell'utente caricato
    Public Property Message As String Implements ICompany.Message
    Public Property Flag_Terms As Boolean Implements ICompany.Flag_Terms
    Public Property Flag_Conditions As Boolean Implements ICompany.Flag_Conditions
    Public Property Flag_Privacy As Boolean Implements ICompany.Flag_Privacy
    ''' <summary>
    ''' Start and end are kept as "HH:mm" text. With the defaults from Clear (22:00 to 06:00) the
    ''' start is later than the end, so the window crosses midnight.
    ''' </summary>
    Public Property NightStartTime As String Implements ICompany.NightStartTime
    Public Property NightEndTime As String Implements ICompany.NightEndTime
    ' *** Contatore dipendente operativo
    Public Property CountingCode As Integer Implements ICompany.CountingCode
    Public Property Reseller As Integer Implements ICompany.Reseller
    Public Property Flag_Reseller As ResellerType Implements ICompany.Flag_Reseller
    Public Property Flag_PA As Boolean Implements ICompany.Flag_PA
    Public Property Flag_NightTimeRecalc As Boolean Implements ICompany.Flag_NightTimeRecalc
    Public Property SyncField As SyncFieldAvailable Implements ICompany.SyncField
    ' *** Lista delle licenze possedute
    Public Property Subscriptions As List(Of Subscription) Implements ICompany.Subscriptions

    ''' <summary>
    ''' Creates the list if it is Nothing, which can happen after a caller assigns Nothing to
    ''' Subscriptions. A Nothing item is ignored, and a duplicate is added again. Any exception is
    ''' swallowed, so the caller gets no failure signal.
    ''' </summary>
    Public Sub addSubscriptions(newItem As Subscription)
        Try
            If IsNothing(_Subscriptions) Then _Subscriptions = New List(Of Subscription)
            If Not IsNothing(newItem) Then _Subscriptions.Add(newItem)
        Catch ex As Exception

        End Try
    End Sub

#Region "Funzioni interne oggetto"
    ''' <summary>
    ''' Running Clear here means every property listed in Clear holds a defined default before use,
    ''' and Subscriptions is never Nothing right after construction.
    ''' </summary>
    Public Sub New()
        Call Clear()
    End Sub
    ''' <summary>
    ''' IDCode, Flag_PA, Flag_NightTimeRecalc and SyncField are not assigned here. On a reused
    ''' instance they keep their previous values, and on a new instance they hold their type
    ''' defaults.
    ''' </summary>
    Public Sub Clear()
        Code = ""
        ID = ""
        CustomerNumber = 0
        Description = ""
        FirstName = ""
        LastName = ""
        VATNumber = ""
        FiscalCode = ""
        Email = ""
        PEC = ""
        UnivocalCode = ""
        Address = ""
        City = ""
        Province = ""
        ZIPCode = ""
        Phone = ""
        Fax = ""
        Country = ""
        Language = ""
        Currency = ""
        Logo = ""
        ActivationDate = New Date(1900, 1, 1)
        DB_Connection = ""
        Flag_Disabled = False
        Flag_Suspended = False
        Message = ""
        Flag_Terms = False
        Flag_Conditions = False
        Flag_Privacy = False
        NightStartTime = "22:00"
        NightEndTime = "06:00"
        CountingCode = 0
        Reseller = 0
        Flag_Reseller = ResellerType.NotSet
        ' A new list is assigned instead of clearing the old one. Any list reference obtained from
        ' Subscriptions before this call keeps its items.
        _Subscriptions = New List(Of Subscription)
    End Sub

#End Region

End Class
End Namespace
