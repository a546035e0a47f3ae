Namespace Account.Interfaces
#Region "IActiveAccount"
''' <summary>
''' Interfaccia account abilitato a funzioni avanzate e che contiene la connessione aperta all'azienda
''' </summary>
Public Interface IActiveAccount : Inherits IAccount
    ''' <summary>
    ''' Se True indica che l'utente ha effettuato l'accesso all'ultima azienda ID
    ''' </summary>
    ReadOnly Property LoggedIn() As Boolean
    ''' <summary>
    ''' Terminale di connessione
    ''' </summary>
    Property Terminal() As String
    ''' <summary>
    ''' Codice identificativo di connessione temporaneo
    ''' </summary>
    Property TempExecCode() As String
    ''' <summary>
    ''' Azienda connessa
    ''' </summary>
    Property Company() As Classes.Company
    ''' <summary>
    ''' Azienda
    ''' </summary>
    Property OriginalCompany() As Classes.Company
    ''' <summary>
    ''' Sessione aperta verso website
    ''' </summary>
    Property Session() As WebServiceTools.SessionInfo
End Interface
#End Region
End Namespace
