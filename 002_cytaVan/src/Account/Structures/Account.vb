' Holds account data in two value types that implement the account interfaces. Account carries a
' stored user profile, while ActiveAccount adds the runtime state of a signed-in user: company
' records, a session, terminal, program info and a temporary code. Nearly every property passes
' straight through to its own private field without validation, so callers must keep the values
' consistent. Each structure's Clear sets the members it touches to fixed defaults. Because both
' are structures, assignment, property reads and casts to an interface all work on copies rather
' than on one shared instance.
Imports System.ComponentModel
Imports cytaVan.Account.Enumerations
Imports cytaVan.Account.Interfaces
Imports cytaVan.Account.Classes
Imports cytaVan.WebServiceTools
Imports AccountLevel = cytaVan.Account.Enumerations.AccountLevel
Imports License = cytaVan.WebServiceTools.License

Namespace Account.Structures
    ''' <summary>
    ''' Value type: assigning an Account to another variable or to an IAccount reference copies
    ''' every field, so setting a property on the copy leaves the original unchanged. A fresh New
    ''' Account() has Nothing strings, dates at Date.MinValue and underlying value 0 for Level, not
    ''' the defaults that Clear sets.
    ''' </summary>
    Public Structure Account
        Implements IAccount
        Private _NomeUtente As String
        Private _Nome As String
        Private _Cognome As String
        Private _Azienda As String
        Private _AziendaURL As String
        Private _Email As String
        Private _EmailConfirmed As Boolean
        Private _PasswordHash As String
        Private _PhoneNumber As String
        Private _PhoneNumberConfirmed As Boolean
        ''' <summary>
        ''' The Level setter does not check its value, so any integer cast to AccountLevel is stored
        ''' as it is.
        ''' </summary>
        Private _Livello As AccountLevel
        Private _LivelloLog As Integer
        Private _CodiceCollaboratore As String
        Private _DataCreazione As Date
        Private _UltimaModifica As Date
        Private _UltimoAccesso As Date
        Private _TotaleAccessi As Integer
        Private _Lingua As String
        Private _Abilitato As Boolean
        Private _Flag_SupportoTecnico As Boolean
        Private _LivelloTecnico As Integer
        Private _PartitaIVA As String
        Private _Licenza As Subscription

        ''' <summary>
        ''' The value is stored without trimming or validation, so an empty or Nothing user name is
        ''' accepted here.
        ''' </summary>
        Public Property Username As String Implements IAccount.Username
            Get
                Return _NomeUtente
            End Get
            Set(value As String)
                _NomeUtente = value
            End Set
        End Property
        Public Property FirstName As String Implements IAccount.FirstName
            Get
                Return _Nome
            End Get
            Set(value As String)
                _Nome = value
            End Set
        End Property
        Public Property LastName As String Implements IAccount.LastName
            Get
                Return _Cognome
            End Get
            Set(value As String)
                _Cognome = value
            End Set
        End Property
        Public Property CompanyCode As String Implements IAccount.CompanyCode
            Get
                Return _Azienda
            End Get
            Set(value As String)
                _Azienda = value
            End Set
        End Property
        Public Property CompanyURL As String Implements IAccount.CompanyURL
            Get
                Return _AziendaURL
            End Get
            Set(value As String)
                _AziendaURL = value
            End Set
        End Property
        Public Property Email As String Implements IAccount.Email
            Get
                Return _Email
            End Get
            Set(value As String)
                _Email = value
            End Set
        End Property
        ''' <summary>
        ''' This is an independent flag: assigning a new Email does not reset it, so a caller
        ''' replacing the address must update it too.
        ''' </summary>
        Public Property VerifiedEmail As Boolean Implements IAccount.VerifiedEmail
            Get
                Return _EmailConfirmed
            End Get
            Set(value As Boolean)
                _EmailConfirmed = value
            End Set
        End Property
        ''' <summary>
        ''' The setter stores the value exactly as given; nothing in this structure transforms it.
        ''' </summary>
        Public Property Password As String Implements IAccount.Password
            Get
                Return _PasswordHash
            End Get
            Set(value As String)
                _PasswordHash = value
            End Set
        End Property
        Public Property Phone As String Implements IAccount.Phone
            Get
                Return _PhoneNumber
            End Get
            Set(value As String)
                _PhoneNumber = value
            End Set
        End Property
        ''' <summary>
        ''' Like VerifiedEmail, this flag does not follow Phone, so changing the number leaves the
        ''' old verification state in place.
        ''' </summary>
        Public Property VerifiedPhone As Boolean Implements IAccount.VerifiedPhone
            Get
                Return _PhoneNumberConfirmed
            End Get
            Set(value As Boolean)
                _PhoneNumberConfirmed = value
            End Set
        End Property
        Public Property Level As AccountLevel Implements IAccount.Level
            Get
                Return _Livello
            End Get
            Set(value As AccountLevel)
                _Livello = value
            End Set
        End Property
        Public Property LogLevel As Integer Implements IAccount.LogLevel
            Get
                Return _LivelloLog
            End Get
            Set(value As Integer)
                _LivelloLog = value
            End Set
        End Property
        Public Property EmployeeCode As String Implements IAccount.EmployeeCode
            Get
                Return _CodiceCollaboratore
            End Get
            Set(value As String)
                _CodiceCollaboratore = value
            End Set
        End Property
        Public Property CreationDate As Date Implements IAccount.CreationDate
            Get
                Return _DataCreazione
            End Get
            Set(value As Date)
                _DataCreazione = value
            End Set
        End Property
        Public Property LastEdit As Date Implements IAccount.LastEdit
            Get
                Return _UltimaModifica
            End Get
            Set(value As Date)
                _UltimaModifica = value
            End Set
        End Property
        Public Property LastLogin As Date Implements IAccount.LastLogin
            Get
                Return _UltimoAccesso
            End Get
            Set(value As Date)
                _UltimoAccesso = value
            End Set
        End Property
        ''' <summary>
        ''' This is a plain counter; the setter does not increment, so recording a login means
        ''' reading it, adding one and writing the result back.
        ''' </summary>
        Public Property TotalLogin As Integer Implements IAccount.TotalLogin
            Get
                Return _TotaleAccessi
            End Get
            Set(value As Integer)
                _TotaleAccessi = value
            End Set
        End Property
        Public Property Language As String Implements IAccount.Language
            Get
                Return _Lingua
            End Get
            Set(value As String)
                _Lingua = value
            End Set
        End Property
        Public Property Enabled As Boolean Implements IAccount.Enabled
            Get
                Return _Abilitato
            End Get
            Set(value As Boolean)
                _Abilitato = value
            End Set
        End Property
        Public Property Flag_TechSupport As Boolean Implements IAccount.Flag_TechSupport
            Get
                Return _Flag_SupportoTecnico
            End Get
            Set(value As Boolean)
                _Flag_SupportoTecnico = value
            End Set
        End Property
        ''' <summary>
        ''' There is no Implements clause here, nor on PartitaIVA below, so both are reachable only
        ''' through a variable typed as Account and not through IAccount.
        ''' </summary>
        Public Property LivelloTecnico As Integer
            Get
                Return _LivelloTecnico
            End Get
            Set(value As Integer)
                _LivelloTecnico = value
            End Set
        End Property
        Public Property PartitaIVA As String
            Get
                Return _PartitaIVA
            End Get
            Set(value As String)
                _PartitaIVA = value
            End Set
        End Property
        Public Property Subscription As Subscription Implements IAccount.Subscription
            Get
                Return _Licenza
            End Get
            Set(value As Subscription)
                _Licenza = value
            End Set
        End Property
        ''' <summary>
        ''' FullName is computed on each read and never stored. Trim drops the separator when a part
        ''' is missing: FirstName "Ada" with an empty LastName formats to "Ada " and returns "Ada",
        ''' and two Nothing parts give " " and then "". Leading or trailing spaces inside the names
        ''' are removed as well.
        ''' </summary>
        Public ReadOnly Property FullName As String Implements IAccount.FullName
            Get
                Return (String.Format("{0} {1}", FirstName, LastName)).Trim
            End Get
        End Property
        ''' <summary>
        ''' Clear resets the structure in place, so it must be called on a variable, array element
        ''' or writable field. Calling it through a property getter or a ReadOnly field clears only
        ''' a temporary copy. Strings become empty rather than Nothing, the account is disabled and
        ''' Subscription gets a new instance.
        ''' </summary>
        Public Sub Clear()
            Username = ""
            FirstName = ""
            LastName = ""
            CompanyCode = ""
            CompanyURL = ""
            Email = ""
            VerifiedEmail = False
            Password = ""
            Phone = ""
            VerifiedPhone = False
            Level = AccountLevel.User
            LogLevel = 0
            EmployeeCode = ""
            ' The 1900-01-01 sentinel differs from Date.MinValue, so a cleared account can be told
            ' apart by its dates from one that was never cleared.
            CreationDate = New Date(1900, 1, 1)
            LastEdit = New Date(1900, 1, 1)
            LastLogin = New Date(1900, 1, 1)
            TotalLogin = 0
            ' IT is the only non-empty string default this reset assigns.
            Language = "IT"
            Enabled = False
            Flag_TechSupport = False
            LivelloTecnico = 0
            PartitaIVA = ""
            Subscription = New Subscription
        End Sub
    End Structure
    ''' <summary>
    ''' ActiveAccount is the runtime counterpart of Account. Its FullName implements
    ''' IAccount.FullName while the structure declares only IActiveAccount, which is valid only
    ''' because IActiveAccount inherits IAccount. An ActiveAccount can therefore be passed wherever
    ''' an IAccount is expected, as a boxed copy.
    ''' </summary>
    Public Structure ActiveAccount
        Implements IActiveAccount

        ''' <summary>
        ''' License here means the WebServiceTools type through the file's alias, not
        ''' System.ComponentModel.License, which the System.ComponentModel import would otherwise
        ''' also bring in.
        ''' </summary>
        Private _Licenses As List(Of License)
        Private _NomeUtente As String
        Private _Nome As String
        Private _Cognome As String
        Private _AziendaCodice As String
        Private _AziendaURL As String
        ''' <summary>
        ''' The Company value is kept apart from the code in _AziendaCodice and the URL in
        ''' _AziendaURL, and setting one does not update the others.
        ''' </summary>
        Private _Azienda As Company
        ''' <summary>
        ''' This is stored separately from _Azienda, so Company and OriginalCompany can hold
        ''' different values.
        ''' </summary>
        Private _AziendaOrigine As Company
        Private _Email As String
        Private _EmailVerificata As Boolean
        Private _Telefono As String
        Private _TelefonoVerificato As Boolean
        Private _Livello As AccountLevel
        Private _LivelloLog As Integer
        Private _CodiceCollaboratore As String
        Private _DataCreazione As Date
        Private _UltimaModifica As Date
        Private _UltimoAccesso As Date
        Private _TotaleAccessi As Integer
        Private _Lingua As String
        Private _Abilitato As Boolean
        Private _Licenza As Subscription
        Private _Flag_SupportoTecnico As Boolean
        Private _Sessione As SessionInfo
        Private _Loggato As Boolean
        Private _Terminale As String
        Private _CodiceLavoroTemp As String

        ''' <summary>
        ''' Being a field, member calls such as Programma.Clear() reach the stored value directly. A
        ''' property getter would return a copy whenever ProgramInfo is a value type.
        ''' </summary>
        Public Programma As ProgramInfo
        ''' <summary>
        ''' Any exception ends the reset at the failing step and is discarded. Members after that
        ''' step keep their previous values, and the caller gets no error. Like Account.Clear, it
        ''' mutates in place and has no effect when called on a copy returned by a property.
        ''' </summary>
        Public Sub Clear()
            Try
                CompanyCode = ""
                CompanyURL = ""
                Username = ""
                FirstName = ""
                LastName = ""
                Email = ""
                VerifiedEmail = False
                Password = ""
                Phone = ""
                VerifiedPhone = False
                Level = AccountLevel.User
                LogLevel = 0
                ' This is the same instant as New Date(1900, 1, 1) in Account.Clear; the zero time
                ' arguments change nothing.
                CreationDate = New Date(1900, 1, 1, 0, 0, 0)
                LastEdit = New Date(1900, 1, 1, 0, 0, 0)
                LastLogin = New Date(1900, 1, 1, 0, 0, 0)
                TotalLogin = 0
                ' The value is left empty, not IT as in Account.Clear, so code reading Language
                ' after this reset must handle an empty code.
                Language = ""
                Enabled = False
                Flag_TechSupport = False
                Subscription = New Subscription
                ' Company and OriginalCompany each receive their own new Company rather than one
                ' shared value.
                Company = New Company
                OriginalCompany = New Company
                ' Clear resets the stored session through its own Clear method rather than
                ' replacing the session value; the Session property would hand back a copy.
                _Sessione.Clear()
                LoggedIn = False
                Terminal = ""
                TempExecCode = ""
                EmployeeCode = ""
                ' This runs last, so if Programma cannot be cleared the catch absorbs the failure
                ' after every other member has already been reset.
                Programma.Clear()
            Catch ex As Exception

            End Try
        End Sub
        Public Property Username As String Implements IActiveAccount.Username
            Get
                Return _NomeUtente
            End Get
            Set(value As String)
                _NomeUtente = value
            End Set
        End Property
        Public Property FirstName As String Implements IActiveAccount.FirstName
            Get
                Return _Nome
            End Get
            Set(value As String)
                _Nome = value
            End Set
        End Property
        Public Property LastName As String Implements IActiveAccount.LastName
            Get
                Return _Cognome
            End Get
            Set(value As String)
                _Cognome = value
            End Set
        End Property
        Public Property CompanyCode As String Implements IActiveAccount.CompanyCode
            Get
                Return _AziendaCodice
            End Get
            Set(value As String)
                _AziendaCodice = value
            End Set
        End Property
        Public Property CompanyURL As String Implements IActiveAccount.CompanyURL
            Get
                Return _AziendaURL
            End Get
            Set(value As String)
                _AziendaURL = value
            End Set
        End Property
        Public Property Company As Company Implements IActiveAccount.Company
            Get
                Return _Azienda
            End Get
            Set(value As Company)
                _Azienda = value
            End Set
        End Property
        Public Property OriginalCompany As Company Implements IActiveAccount.OriginalCompany
            Get
                Return _AziendaOrigine
            End Get
            Set(value As Company)
                _AziendaOrigine = value
            End Set
        End Property
        Public Property Email As String Implements IActiveAccount.Email
            Get
                Return _Email
            End Get
            Set(value As String)
                _Email = value
            End Set
        End Property
        Public Property VerifiedEmail As Boolean Implements IActiveAccount.VerifiedEmail
            Get
                Return _EmailVerificata
            End Get
            Set(value As Boolean)
                _EmailVerificata = value
            End Set
        End Property
        ''' <summary>
        ''' Unlike the other members, this is auto-implemented. It has no named backing field.
        ''' </summary>
        Public Property [Password] As String Implements IActiveAccount.Password
        Public Property Phone As String Implements IActiveAccount.Phone
            Get
                Return _Telefono
            End Get
            Set(value As String)
                _Telefono = value
            End Set
        End Property
        Public Property VerifiedPhone As Boolean Implements IActiveAccount.VerifiedPhone
            Get
                Return _TelefonoVerificato
            End Get
            Set(value As Boolean)
                _TelefonoVerificato = value
            End Set
        End Property
        Public Property Level As AccountLevel Implements IActiveAccount.Level
            Get
                Return _Livello
            End Get
            Set(value As AccountLevel)
                _Livello = value
            End Set
        End Property
        Public Property LogLevel As Integer Implements IActiveAccount.LogLevel
            Get
                Return _LivelloLog
            End Get
            Set(value As Integer)
                _LivelloLog = value
            End Set
        End Property
        Public Property EmployeeCode As String Implements IActiveAccount.EmployeeCode
            Get
                Return _CodiceCollaboratore
            End Get
            Set(value As String)
                _CodiceCollaboratore = value
            End Set
        End Property
        Public Property CreationDate As Date Implements IActiveAccount.CreationDate
            Get
                Return _DataCreazione
            End Get
            Set(value As Date)
                _DataCreazione = value
            End Set
        End Property
        Public Property LastEdit As Date Implements IActiveAccount.LastEdit
            Get
                Return _UltimaModifica
            End Get
            Set(value As Date)
                _UltimaModifica = value
            End Set
        End Property
        Public Property LastLogin As Date Implements IActiveAccount.LastLogin
            Get
                Return _UltimoAccesso
            End Get
            Set(value As Date)
                _UltimoAccesso = value
            End Set
        End Property
        Public Property TotalLogin As Integer Implements IActiveAccount.TotalLogin
            Get
                Return _TotaleAccessi
            End Get
            Set(value As Integer)
                _TotaleAccessi = value
            End Set
        End Property
        Public Property Language As String Implements IActiveAccount.Language
            Get
                Return _Lingua
            End Get
            Set(value As String)
                _Lingua = value
            End Set
        End Property
        Public Property Enabled As Boolean Implements IActiveAccount.Enabled
            Get
                Return _Abilitato
            End Get
            Set(value As Boolean)
                _Abilitato = value
            End Set
        End Property
        Public Property Subscription As Subscription Implements IActiveAccount.Subscription
            Get
                Return _Licenza
            End Get
            Set(value As Subscription)
                _Licenza = value
            End Set
        End Property
        Public Property Flag_TechSupport As Boolean Implements IActiveAccount.Flag_TechSupport
            Get
                Return _Flag_SupportoTecnico
            End Get
            Set(value As Boolean)
                _Flag_SupportoTecnico = value
            End Set
        End Property
        Public Property Session As SessionInfo Implements IActiveAccount.Session
            Get
                Return _Sessione
            End Get
            Set(value As SessionInfo)
                _Sessione = value
            End Set
        End Property
        ''' <summary>
        ''' LoggedIn is set independently of Session and Terminal. Nothing here keeps them in step,
        ''' so callers must update them together.
        ''' </summary>
        Public Property LoggedIn As Boolean Implements IActiveAccount.LoggedIn
            Get
                Return _Loggato
            End Get
            Set(value As Boolean)
                _Loggato = value
            End Set
        End Property
        Public Property Terminal As String Implements IActiveAccount.Terminal
            Get
                Return _Terminale
            End Get
            Set(value As String)
                _Terminale = value
            End Set
        End Property
        Public Property TempExecCode As String Implements IActiveAccount.TempExecCode
            Get
                Return _CodiceLavoroTemp
            End Get
            Set(value As String)
                _CodiceLavoroTemp = value
            End Set
        End Property

        ''' <summary>
        ''' Concatenation with &amp; treats Nothing as an empty string, so the result matches
        ''' Account.FullName: "Ada" and Nothing give "Ada ", then "Ada" after Trim.
        ''' </summary>
        Public ReadOnly Property FullName As String Implements IAccount.FullName
            Get
                Return (Me.FirstName & " " & Me.LastName).Trim
            End Get
        End Property
    End Structure
End Namespace
