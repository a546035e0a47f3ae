Namespace Account.Interfaces
''' <summary>
''' Interfaccia dell'account
''' </summary>
Public Interface IAccount
    ''' <summary>
    ''' Login dell'amministratore
    ''' </summary>
    Property Username() As String
    ''' <summary>
    ''' FirstName and LastName are separate settable values; FullName further down has no setter.
    ''' </summary>
    Property FirstName() As String
    Property LastName() As String
    ''' <summary>
    ''' Codice dell'azienda associata all'account
    ''' </summary>
    Property CompanyCode() As String
    ''' <summary>
    ''' URL sito web configurato per accedere
    ''' </summary>
    Property CompanyURL() As String
    Property Email() As String
    Property VerifiedEmail() As Boolean
    Property Password() As String
    Property Phone() As String
    Property VerifiedPhone() As Boolean
    ''' <summary>
    ''' Livello di enablement dell'accout (Utente, Amministratore, etc)
    ''' </summary>
    Property Level() As Enumerations.AccountLevel
    ''' <summary>
    ''' Plain Integer, separate from Level, which uses the AccountLevel enumeration.
    ''' </summary>
    Property LogLevel() As Integer
    Property EmployeeCode() As String
    Property CreationDate() As DateTime
    Property LastEdit() As DateTime
    Property LastLogin() As DateTime
    Property TotalLogin() As Integer
    Property Language() As String
    ''' <summary>
    ''' Read-only, so callers cannot set it; its value comes from the implementing type.
    ''' </summary>
    ReadOnly Property FullName() As String
    ''' <summary>
    ''' Se False l'utente non può accedere
    ''' </summary>
    Property Enabled() As Boolean
    ''' <summary>
    ''' Se True, questo utente fa parte del team di supporto tecnico
    ''' </summary>
    Property Flag_TechSupport() As Boolean
    ''' <summary>
    ''' Informazioni sulle aziende sottoscritte
    ''' </summary>
    Property Subscription() As Structures.Subscription
End Interface

''' <summary>
''' Interfaccia azienda
''' </summary>
Public Interface ICompany
    Property Code() As String
    ''' <summary>
    ''' Code and ID are strings, IDCode is an integer; keep the three apart when mapping a company.
    ''' </summary>
    Property ID() As String
    Property IDCode() As Integer
    Property CustomerNumber() As Integer
    Property Description() As String
    Property FirstName() As String
    Property LastName() As String
    Property VATNumber() As String
    Property FiscalCode() As String
    Property Email() As String
    Property PEC() As String
    Property UnivocalCode() As String
    Property Address() As String
    Property City() As String
    Property Province() As String
    Property ZIPCode() As String
    Property Phone() As String
    Property Fax() As String
    Property Country() As String
    Property Language() As String
    Property Currency() As String
    Property Logo() As String
    Property ActivationDate() As DateTime
    Property DB_Connection() As String
    Property Flag_Disabled() As Boolean
    Property Flag_Suspended() As Boolean
    Property Message() As String
    Property Flag_Terms() As Boolean
    Property Flag_Conditions() As Boolean
    Property Flag_Privacy() As Boolean
    ''' <summary>
    ''' Night start and end times are strings, not DateTime; the interface does not fix their
    ''' format.
    ''' </summary>
    Property NightStartTime() As String
    Property NightEndTime() As String
    Property Flag_NightTimeRecalc() As Boolean
    Property CountingCode() As Integer
    Property SyncField() As Structures.SyncFieldAvailable
    ''' <summary>
    ''' Reseller is a plain Integer, while Flag_Reseller holds a ResellerType value despite its
    ''' Flag_ prefix.
    ''' </summary>
    Property Reseller() As Integer
    Property Flag_Reseller() As Enumerations.ResellerType
    Property Flag_PA() As Boolean
    ''' <summary>
    ''' A company holds a list of subscriptions, whereas IAccount exposes a single Subscription.
    ''' </summary>
    Property Subscriptions() As List(Of Structures.Subscription)
End Interface

''' <summary>
''' Interfaccia azienda sottoscritta
''' </summary>
Public Interface ISubscription
    ''' <summary>
    ''' Identificativo della licenza sottoscritta
    ''' </summary>
    Property ID() As Integer
    ''' <summary>
    ''' Sigla dell'azienda
    ''' </summary>
    Property Company() As String
    ''' <summary>
    ''' Modello prodotto
    ''' </summary>
    Property Product() As Enumerations.ProductType
    ''' <summary>
    ''' Numero di serie
    ''' </summary>
    Property SerialNumber() As String
    ''' <summary>
    ''' Massimo numero di utenze attribuite ad ILaserID
    ''' </summary>
    Property MaxUser() As Integer
    ''' <summary>
    ''' Numero di utenti attribuiti
    ''' </summary>
    Property AssignedUser() As Integer
    ''' <summary>
    ''' Data di inizio validità della licenza
    ''' </summary>
    Property StartDate() As DateTime
    ''' <summary>
    ''' Data di scadenza
    ''' </summary>
    Property ExpireDate() As DateTime
    ''' <summary>
    ''' Chiave da passare in sede di registrazione
    ''' </summary>
    Property LicenseKey() As String
    Property LicenseHash() As String
    ''' <summary>
    ''' Dettaglio degli utenti assegnati alla licenza
    ''' </summary>
    Property AvailableUser() As List(Of Structures.LicensedUser)
    ''' <summary>
    ''' Lista dei moduli attivi
    ''' </summary>
    Property AvailableModules() As List(Of Enumerations.ProductModules)
    ''' <summary>
    ''' Se True contrassegna una licenza non-for-resale
    ''' </summary>
    Property NFR() As Boolean
    ''' <summary>
    ''' Read-only, with no setter; the implementing type decides when a licence counts as active.
    ''' </summary>
    ReadOnly Property Active() As Boolean
End Interface
End Namespace
