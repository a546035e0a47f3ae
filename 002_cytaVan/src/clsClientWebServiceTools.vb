Imports cytaVan.WebServiceTools.Utility.Functions

''' <summary>
''' Client for a remote sync service. Each operation builds a pipe-delimited command string, adds a
''' hash of it to the URL and sends it by HTTP GET, or by POST when extra data goes in the body. It
''' then checks the hash the server puts before its reply. Failures come back as strings starting
''' with "KO|", never as exceptions, except where noted. Each Italian-named overload fills the last
''' three identity fields from the instance and calls the interface method of the same operation.
''' </summary>
Public Class clsClientWebServiceTools
    Implements WebServiceTools.SyncServicesInterface

    ' Parametri associati ad una specifica applicazione necessari per la gestione del servizio dati in cloud ...
    Private Const URI_Release As String = "https://www.service.example/api/ak"
    ''' <summary>
    ''' Chosen by serviceURI only when runtimeOptions.Debug is DebugMode.LocalHost.
    ''' </summary>
    Private Const URI_Debug As String = "https://localhost:44399/api/ak"

    ''' <summary>
    ''' Chosen by serviceURI only when runtimeOptions.Debug is DebugMode.Local.
    ''' </summary>
    Private Const URI_Local As String = "http://cloud.service.example/api/ak"

    ' Indirizzo base del servizio web di download del software ...
    Public Const URI_Download As String = "http://services.activation.example/ActivationServices/api/ak"
    ''' <summary>
    ''' Returned by downloadURI only for DebugMode.LocalHost; every other mode gets URI_Download.
    ''' </summary>
    Public Const URI_DownloadDebug As String = "http://localhost:60109/api/ak"
    ' Indirizzo base del download del software ...
    Public Const URL_Download As String = "http://www.software.example/download/Software0400/"

    ''' <summary>
    ''' Picks the hash put in front of each outgoing command: 0 uses hashcodeCreate and 1 uses
    ''' hashcodeCreateStandard. Any other value leaves the hash empty, so the URL becomes uri &amp;
    ''' "/|" &amp; command. Replies are checked against both functions whatever this value is.
    ''' </summary>
    Private hashcodeMethod As Byte

    ''' <summary>
    ''' clientVersion, clientName and clientIP are the identity fields the short overloads append,
    ''' in this order, at the end of most commands.
    ''' </summary>
    Private clientVersion As String
    Private clientName As String
    Private clientIP As String

    ''' <summary>
    ''' serverAvailable and serverCheckTime together cache the last result of CheckServizioWeb for
    ''' ServerDisponibile. A False result is never reused, so the 1900 start time only matters once
    ''' a check has succeeded.
    ''' </summary>
    Private serverAvailable As Boolean = False
    Private serverCheckTime As Date = New Date(1900, 1, 1, 0, 0, 0)

    ''' <summary>
    ''' Read on every access of serviceURI and downloadURI, so the endpoint follows the current
    ''' Debug mode of this object.
    ''' </summary>
    Private runtimeOptions As Programma.ExecutionOption

    Private cryptoServices As New clsCryptoService("YOUR_CRYPTO_KEY")

    ''' <summary>
    ''' Only stores values and makes no network call. Because serverAvailable starts False, the
    ''' first gated request always triggers a "~SCK" check first.
    ''' </summary>
    Public Sub New(ByVal runtimeInfo As Programma.ExecutionOption, _
                            ByVal method As Byte, ByVal version As String, ByVal name As String, ByVal ip As String)
        Me.clientVersion = version
        Me.clientName = name
        Me.clientIP = ip

        Me.hashcodeMethod = method

        Me.runtimeOptions = runtimeInfo
    End Sub


    ''' <summary>
    ''' The Local mode and any unlisted mode both resolve to URI_Download. If reading the mode
    ''' throws, the empty string is returned and any URL built from it will fail.
    ''' </summary>
    ReadOnly Property downloadURI As String
        Get
            Dim _ris As String = ""
            Try
                Select Case runtimeOptions.Debug
                    Case Enumerations.GUI.DebugMode.Local
                        _ris = URI_Download
                    Case Enumerations.GUI.DebugMode.LocalHost
                        _ris = URI_DownloadDebug
                    Case Else
                        _ris = URI_Download
                End Select
            Catch ex As Exception

            End Try
            Return _ris
        End Get
    End Property

    ''' <summary>
    ''' Every short request method sends to this URI. Local maps to URI_Local, LocalHost to
    ''' URI_Debug, and any other mode to URI_Release. If reading the mode throws, the result is the
    ''' empty string.
    ''' </summary>
    ReadOnly Property serviceURI As String
        Get
            Dim _ris As String = ""
            Try
                Select Case runtimeOptions.Debug
                    Case Enumerations.GUI.DebugMode.Local
                        _ris = URI_Local
                    Case Enumerations.GUI.DebugMode.LocalHost
                        _ris = URI_Debug
                    Case Else
                        _ris = URI_Release
                End Select
            Catch ex As Exception

            End Try
            Return _ris
        End Get
    End Property

    ''' <summary>
    ''' A successful check is reused for less than five minutes. With a check at 10:00:00, an access
    ''' at 10:04:00 gives DateDiff 4 and returns True with no traffic. At 10:05:00 the difference is
    ''' 5, so CheckServizioWeb runs again. While the cached value is False, every access makes a new
    ''' round trip.
    ''' </summary>
    ReadOnly Property ServerDisponibile As Boolean
        Get
            Dim _ris As Boolean = False
            Try
                ' OrElse makes the network check run only when the cached result is missing or
                ' stale.
                _ris = (serverAvailable AndAlso (DateDiff(DateInterval.Minute, serverCheckTime, Now) < 5)) OrElse CheckServizioWeb()
            Catch ex As Exception

            End Try
            Return _ris
        End Get
    End Property

    ''' <summary>
    ''' Sends "~SCK|version|name|ip" by GET through _rispostaHTTP, which checks the reply hash, and
    ''' succeeds only if the first field of the checked payload is "OK". It calls _rispostaHTTP
    ''' directly rather than through ServerDisponibile, which keeps it from calling itself. Callers
    ''' can use it to force a fresh check outside the five-minute window.
    ''' </summary>
    Public Function CheckServizioWeb() As Boolean
        Dim _ris As Boolean = False

        Try
            Dim _richiesta As String = String.Format("{0}|", "~SCK")
            _richiesta &= String.Format("{0}|{1}|{2}", stringClear(clientVersion), stringClear(clientName), stringClear(clientIP))
            ' On any transport or hash failure _rispostaHTTP returns text starting with "KO", so
            ' the comparison gives False rather than throwing.
            _ris = (_rispostaHTTP(serviceURI, _richiesta, hashcodeMethod).Split("|")(0) = "OK")

            ' The cache is updated for both outcomes, and only when no exception occurred. A
            ' stored False makes the next ServerDisponibile check again.
            serverAvailable = _ris
            serverCheckTime = Date.Now
        Catch ex As Exception

        End Try

        Return _ris
    End Function

    ''' <summary>
    ''' Runs the plain password through hashcodePassword and turns each Boolean into text with
    ''' Converters.FromBoolean before sending. The caller therefore passes the user's typed
    ''' password, not an already-hashed one.
    ''' </summary>
    Public Overloads Function AziendaRegistra(ByVal aziendaDescrizione As String, ByVal aziendaPIVA As String, _
                               ByVal utenteNome As String, ByVal utenteCognome As String, ByVal utenteEmail As String, _
                               ByVal utentePassword As String, ByVal salvaPassword As Boolean, _
                               ByVal flagTermini As Boolean, ByVal flagCondizioni As Boolean, ByVal flagPrivacy As Boolean) As String
        Return CompanyRegister(aziendaDescrizione, aziendaPIVA, _
                                     utenteNome, utenteCognome, utenteEmail, _
                                     hashcodePassword(utentePassword), Converters.FromBoolean.ToString(salvaPassword), _
                                     Converters.FromBoolean.ToString(flagTermini), Converters.FromBoolean.ToString(flagCondizioni), Converters.FromBoolean.ToString(flagPrivacy), _
                                     clientVersion, clientName, clientIP)
    End Function
    ''' <summary>
    ''' The URL carries only the command code and client identity, and only that part is hashed.
    ''' Company and user data go in the POST body through RispostaHTTP, which also checks server
    ''' availability. Every body field, the last included, ends with "|".
    ''' </summary>
    Public Overloads Function CompanyRegister(ByVal aziendaDescrizione As String, ByVal aziendaPIVA As String, _
                               ByVal utenteNome As String, ByVal utenteCognome As String, ByVal utenteEmail As String, _
                               ByVal utentePassword As String, ByVal salvaPassword As String, _
                               ByVal flagTermini As String, ByVal flagCondizioni As String, ByVal flagPrivacy As String, _
                              ByVal clientVersione As String, ByVal clientNome As String, ByVal clientIP As String) As String Implements WebServiceTools.SyncServicesInterface.CompanyRegister
        ' Returned unchanged if building the strings throws before any request is made.
        Dim _ris As String = "KO|"

        Try
            Dim _richiesta As String = String.Format("{0}|", "~CRE")
            _richiesta &= String.Format("{0}|{1}|{2}", stringClear(clientVersione), stringClear(clientNome), stringClear(clientIP))

            Dim _dati As String = String.Format("{0}|{1}|", stringClear(aziendaDescrizione), stringClear(aziendaPIVA))
            _dati &= String.Format("{0}|{1}|{2}|{3}|", stringClear(utenteNome), stringClear(utenteCognome), stringClear(utenteEmail), stringClear(utentePassword))
            _dati &= String.Format("{0}|{1}|{2}|{3}|", stringClear(salvaPassword), stringClear(flagTermini), stringClear(flagCondizioni), stringClear(flagPrivacy))

            _ris = RispostaHTTP(_richiesta, _dati)

        Catch ex As Exception

        End Try

        Return _ris
    End Function

    ''' <summary>
    ''' Fills in the instance identity and forwards to CompanyRead.
    ''' </summary>
    Public Overloads Function AziendaLeggi(ByVal aziendaCodice As String, ByVal aziendaOrigineCodice As String, _
                           ByVal utenteNome As String) As String
        Return CompanyRead(aziendaCodice, aziendaOrigineCodice, utenteNome, clientVersion, clientName, clientIP)
    End Function
    ''' <summary>
    ''' Sent by GET through RispostaCheckHTTP. Company code, origin code and user name all travel in
    ''' the URL, followed by the three identity fields.
    ''' </summary>
    Public Overloads Function CompanyRead(ByVal aziendaCodice As String, ByVal aziendaOrigineCodice As String, _
                           ByVal utenteNome As String, _
                           ByVal clientVersione As String, ByVal clientNome As String, ByVal clientIP As String) As String Implements WebServiceTools.SyncServicesInterface.CompanyRead
        Dim _ris As String = "KO|"

        Try
            Dim _richiesta As String = String.Format("{0}|{1}|{2}|{3}|", "~CRD", stringClear(aziendaCodice), stringClear(aziendaOrigineCodice), stringClear(utenteNome))
            _richiesta &= String.Format("{0}|{1}|{2}", stringClear(clientVersione), stringClear(clientNome), stringClear(clientIP))

            _ris = RispostaCheckHTTP(_richiesta)

        Catch ex As Exception

        End Try

        Return _ris
    End Function

    ''' <summary>
    ''' Turns the product enum into its integer text, so the default NotSet is sent as that member's
    ''' number.
    ''' </summary>
    Public Overloads Function AziendaLeggiLicenze(ByVal aziendaCodice As String, ByVal soloAttive As String, _
                               Optional ByVal prodotto As Account.Enumerations.ProductType = Account.Enumerations.ProductType.NotSet) As String
        Return CompanyReadLicenses(aziendaCodice, soloAttive, CInt(prodotto).ToString, clientVersion, clientName, clientIP)
    End Function
    Public Overloads Function AziendaLeggiLicenze(ByVal aziendaCodice As String, ByVal soloAttive As String, _
                               ByVal prodotto As String) As String
        Return CompanyReadLicenses(aziendaCodice, soloAttive, prodotto, clientVersion, clientName, clientIP)
    End Function
    ''' <summary>
    ''' The product value is written after the client IP, making it the last field. Most other
    ''' commands end with the IP instead.
    ''' </summary>
    Public Overloads Function CompanyReadLicenses(ByVal aziendaCodice As String, ByVal soloAttive As String, _
                               ByVal prodotto As String, _
                               ByVal clientVersione As String, ByVal clientNome As String, ByVal clientIP As String) As String Implements WebServiceTools.SyncServicesInterface.CompanyReadLicenses
        Dim _ris As String = "KO|"

        Try
            Dim _richiesta As String = String.Format("{0}|{1}|{2}|", "~CRL", stringClear(aziendaCodice), stringClear(soloAttive))
            _richiesta &= String.Format("{0}|{1}|{2}|{3}", stringClear(clientVersione), stringClear(clientNome), stringClear(clientIP), stringClear(prodotto))

            _ris = RispostaCheckHTTP(_richiesta)

        Catch ex As Exception

        End Try

        Return _ris
    End Function

    ''' <summary>
    ''' Has no short overload, so the caller supplies the identity fields. The password goes into
    ''' the POST body exactly as given; no hashcodePassword is applied here.
    ''' </summary>
    Public Overloads Function AccountRegister(ByVal aziendaCodice As String, _
                               ByVal utenteNome As String, ByVal utenteCognome As String, ByVal utenteEmail As String, _
                               ByVal utentePassword As String, ByVal salvaPassword As String, _
                               ByVal flagPrivacy As String, _
                               ByVal clientVersione As String, ByVal clientNome As String, ByVal clientIP As String) As String Implements WebServiceTools.SyncServicesInterface.AccountRegister
        Dim _ris As String = "KO|"

        Try
            Dim _richiesta As String = String.Format("{0}|", "~ARE")
            _richiesta &= String.Format("{0}|{1}|{2}", stringClear(clientVersione), stringClear(clientNome), stringClear(clientIP))

            ' The body starts with the company code and ends with the save-password and privacy
            ' flags, each followed by "|".
            Dim _dati As String = String.Format("{0}|", stringClear(aziendaCodice))
            _dati &= String.Format("{0}|{1}|{2}|{3}|", stringClear(utenteNome), stringClear(utenteCognome), stringClear(utenteEmail), stringClear(utentePassword))
            _dati &= String.Format("{0}|{1}|", stringClear(salvaPassword), stringClear(flagPrivacy))

            _ris = RispostaHTTP(_richiesta, _dati)

        Catch ex As Exception

        End Try

        Return _ris
    End Function

    ''' <summary>
    ''' The body is "user|password" with no trailing separator, unlike the registration bodies.
    ''' </summary>
    Public Overloads Function AccountConfirm(ByVal utenteNome As String, ByVal utentePassword As String, _
                                                  ByVal clientVersione As String, ByVal clientNome As String, ByVal clientIP As String) As String Implements WebServiceTools.SyncServicesInterface.AccountConfirm
        Dim _ris As String = "KO|"

        Try
            Dim _richiesta As String = String.Format("{0}|", "~ACF")
            _richiesta &= String.Format("{0}|{1}|{2}", stringClear(clientVersione), stringClear(clientNome), stringClear(clientIP))

            Dim _dati As String = String.Format("{0}|{1}", stringClear(utenteNome), stringClear(utentePassword))

            _ris = RispostaHTTP(_richiesta, _dati)

        Catch ex As Exception

        End Try

        Return _ris
    End Function

    ''' <summary>
    ''' Hashes the typed password, turns the flag into text, and forwards to the interface overload
    ''' with the instance identity.
    ''' </summary>
    Public Overloads Function AccountLogin(ByVal utenteNome As String, ByVal utentePassword As String, ByVal salvaPassword As Boolean) As String
        Return AccountLogin(utenteNome, hashcodePassword(utentePassword), Converters.FromBoolean.ToString(salvaPassword), clientVersion, clientName, clientIP)
    End Function
    ''' <summary>
    ''' The user, password and save flag go in the POST body. Only "~ALI" and the identity are part
    ''' of the hashed URL.
    ''' </summary>
    Public Overloads Function AccountLogin(ByVal utenteNome As String, ByVal utentePassword As String, ByVal salvaPassword As String, _
                               ByVal clientVersione As String, ByVal clientNome As String, ByVal clientIP As String) As String Implements WebServiceTools.SyncServicesInterface.AccountLogin
        Dim _ris As String = "KO|"

        Try
            Dim _richiesta As String = String.Format("{0}|", "~ALI")
            _richiesta &= String.Format("{0}|{1}|{2}", stringClear(clientVersione), stringClear(clientNome), stringClear(clientIP))

            Dim _dati As String = String.Format("{0}|{1}|{2}", stringClear(utenteNome), stringClear(utentePassword), stringClear(salvaPassword))

            _ris = RispostaHTTP(_richiesta, _dati)

        Catch ex As Exception

        End Try

        Return _ris
    End Function
    ''' <summary>
    ''' Sends the same "~ALI" command as AccountLogin, but takes the password and flag as strings
    ''' and sends them unchanged. The request hash still follows hashcodeMethod, because the call
    ''' goes through RispostaHTTP rather than RispostaHTTPStandard.
    ''' </summary>
    Public Overloads Function AccountLoginStandard(ByVal utenteNome As String, ByVal utentePassword As String, ByVal salvaPassword As String) As String
        Dim _ris As String = "KO|"

        Try
            Dim _richiesta As String = String.Format("{0}|", "~ALI")
            _richiesta &= String.Format("{0}|{1}|{2}", stringClear(clientVersion), stringClear(clientName), stringClear(clientIP))

            Dim _dati As String = String.Format("{0}|{1}|{2}", stringClear(utenteNome), stringClear(utentePassword), stringClear(salvaPassword))

            _ris = RispostaHTTP(_richiesta, _dati)

        Catch ex As Exception

        End Try

        Return _ris
    End Function
    ''' <summary>
    ''' Passes the password through unchanged and adds the instance identity.
    ''' </summary>
    Public Overloads Function AccountLoginStored(ByVal aziendaCodice As String, _
                               ByVal utenteNome As String, ByVal utentePassword As String) As String
        Return AccountLoginStored(aziendaCodice, utenteNome, utentePassword, clientVersion, clientName, clientIP)
    End Function
    ''' <summary>
    ''' A GET command, so company code, user name and password are all part of the URL and its hash.
    ''' </summary>
    Public Overloads Function AccountLoginStored(ByVal aziendaCodice As String, _
                               ByVal utenteNome As String, ByVal utentePassword As String, _
                               ByVal clientVersione As String, ByVal clientNome As String, ByVal clientIP As String) As String Implements WebServiceTools.SyncServicesInterface.AccountLoginStored
        Dim _ris As String = "KO|"

        Try
            Dim _richiesta As String = String.Format("{0}|{1}|{2}|{3}|", "~ALS", stringClear(aziendaCodice), stringClear(utenteNome), stringClear(utentePassword))
            _richiesta &= String.Format("{0}|{1}|{2}", stringClear(clientVersione), stringClear(clientNome), stringClear(clientIP))

            _ris = RispostaCheckHTTP(_richiesta)

        Catch ex As Exception

        End Try

        Return _ris
    End Function

    ''' <summary>
    ''' Adds the instance identity to a reset request for the given user name.
    ''' </summary>
    Public Overloads Function AccountResetPassword(ByVal utenteNome As String) As String
        Return AccountResetPassword(utenteNome, clientVersion, clientName, clientIP)
    End Function
    Public Overloads Function AccountResetPassword(ByVal utenteNome As String, _
                                                   ByVal clientVersione As String, ByVal clientNome As String, ByVal clientIP As String) As String Implements WebServiceTools.SyncServicesInterface.AccountResetPassword
        Dim _ris As String = "KO|"

        Try
            Dim _richiesta As String = String.Format("{0}|{1}|", "~ARP", stringClear(utenteNome))
            _richiesta &= String.Format("{0}|{1}|{2}", stringClear(clientVersione), stringClear(clientNome), stringClear(clientIP))

            _ris = RispostaCheckHTTP(_richiesta)

        Catch ex As Exception

        End Try

        Return _ris
    End Function

    ''' <summary>
    ''' Sends the same clear password twice: once through hashcodeCreate as the current value and
    ''' once through hashcodePassword as the new one. CBool runs outside any Try, so a save flag
    ''' that VB cannot read as a Boolean throws InvalidCastException to the caller.
    ''' </summary>
    Public Overloads Function AccountConverti(ByVal utenteNome As String,
                            ByVal password As String, ByVal salvaPassword As String) As String
        Return AccountConvert(utenteNome, hashcodeCreate(password), hashcodePassword(password), Converters.FromBoolean.ToString(CBool(salvaPassword)), clientVersion, clientName, clientIP)
    End Function
    ''' <summary>
    ''' Body order is user, current password, new password and save flag, each followed by "|".
    ''' </summary>
    Public Overloads Function AccountConvert(ByVal utenteNome As String,
                               ByVal password As String, ByVal nuovaPassword As String, ByVal salvaPassword As String, _
                               ByVal clientVersione As String, ByVal clientNome As String, ByVal clientIP As String) As String Implements WebServiceTools.SyncServicesInterface.AccountConvert
        Dim _ris As String = "KO|"

        Try
            Dim _richiesta As String = String.Format("{0}|", "~ACV")
            _richiesta &= String.Format("{0}|{1}|{2}", stringClear(clientVersione), stringClear(clientNome), stringClear(clientIP))

            Dim _dati As String = String.Format("{0}|{1}|{2}|{3}|", stringClear(utenteNome), stringClear(password), stringClear(nuovaPassword), stringClear(salvaPassword))

            _ris = RispostaHTTP(_richiesta, _dati)

        Catch ex As Exception

        End Try

        Return _ris
    End Function

    Public Function UtentiRegistra() As String
        Dim _ris As String = ""

        Return _ris
    End Function
    ''' <summary>
    ''' Forwards the filters with the instance identity to UsersRead.
    ''' </summary>
    Public Overloads Function UtentiLeggi(ByVal aziendaCodice As String, _
                               ByVal utenteFiltro As String, ByVal soloAttivi As String, _
                               ByVal filtroUDL As String) As String
        Return UsersRead(aziendaCodice, utenteFiltro, soloAttivi, filtroUDL, clientVersion, clientName, clientIP)
    End Function
    ''' <summary>
    ''' GET command whose filter fields sit between "~URD" and the identity fields, in the order
    ''' company, user filter, active-only flag, UDL filter.
    ''' </summary>
    Public Overloads Function UsersRead(ByVal aziendaCodice As String, _
                               ByVal utenteFiltro As String, ByVal soloAttivi As String, _
                               ByVal filtroUDL As String, _
                               ByVal clientVersione As String, ByVal clientNome As String, ByVal clientIP As String) As String Implements WebServiceTools.SyncServicesInterface.UsersRead
        Dim _ris As String = "KO|"

        Try
            Dim _richiesta As String = String.Format("{0}|{1}|{2}|{3}|{4}|", "~URD", stringClear(aziendaCodice), stringClear(utenteFiltro), stringClear(soloAttivi), stringClear(filtroUDL))
            _richiesta &= String.Format("{0}|{1}|{2}", stringClear(clientVersione), stringClear(clientNome), stringClear(clientIP))

            _ris = RispostaCheckHTTP(_richiesta)

        Catch ex As Exception

        End Try

        Return _ris
    End Function

    Public Overloads Function UtentiSalva(ByVal aziendaCodice As String, ByVal stringaUtenti As String, _
                               ByVal filtroUDL As String) As String
        Return UsersSave(aziendaCodice, stringaUtenti, filtroUDL, clientVersion, clientName, clientIP)
    End Function
    ''' <summary>
    ''' stringaUtenti is sent as one URL field, so any internal structure it has must survive
    ''' stringClear and URL handling.
    ''' </summary>
    Public Overloads Function UsersSave(ByVal aziendaCodice As String, ByVal stringaUtenti As String, _
                               ByVal filtroUDL As String, _
                               ByVal clientVersione As String, ByVal clientNome As String, ByVal clientIP As String) As String Implements WebServiceTools.SyncServicesInterface.UsersSave
        Dim _ris As String = "KO|"

        Try
            Dim _richiesta As String = String.Format("{0}|{1}|{2}|", "~USV", stringClear(aziendaCodice), stringClear(stringaUtenti))
            _richiesta &= String.Format("{0}|{1}|{2}", stringClear(clientVersione), stringClear(clientNome), stringClear(clientIP))

            _ris = RispostaCheckHTTP(_richiesta)

        Catch ex As Exception

        End Try

        Return _ris
    End Function

    ''' <summary>
    ''' Formats the date as a four-digit year, two-digit month and two-digit day joined by hyphens.
    ''' The time of day passes separately as the presenzaOra string.
    ''' </summary>
    Public Overloads Function PresenzeRegistraSingola(ByVal aziendaCodice As String, ByVal utenteBadge As String, _
                               ByVal terminale As String, ByVal dispositivo As String, _
                               ByVal presenzaData As Date, ByVal presenzaOra As String, _
                               ByVal presenzaCausale As String, ByVal presenzaVerso As String) As String
        Return RecordsSaveSingle(aziendaCodice, utenteBadge, terminale, dispositivo, presenzaData.ToString("yyyy-MM-dd"), presenzaOra, presenzaCausale, presenzaVerso, clientVersion, clientName, clientIP)
    End Function
    ''' <summary>
    ''' Starts from an empty string instead of "KO|", so a failure while building the command
    ''' returns "". Callers testing for a "KO" prefix will not see that case as an error.
    ''' </summary>
    Public Overloads Function RecordsSaveSingle(ByVal aziendaCodice As String, ByVal utenteBadge As String, _
                               ByVal terminale As String, ByVal dispositivo As String, _
                               ByVal presenzaData As String, ByVal presenzaOra As String, _
                               ByVal presenzaCausale As String, ByVal presenzaVerso As String, _
                               ByVal clientVersione As String, ByVal clientNome As String, ByVal clientIP As String) As String Implements WebServiceTools.SyncServicesInterface.RecordsSaveSingle
        Dim _ris As String = ""

        Try
            ' The fields go in this order: code, company, badge, terminal, device, date, time,
            ' cause, direction, then the identity fields.
            Dim _richiesta As String = String.Format("{0}|{1}|{2}|", "~RSS", stringClear(aziendaCodice), stringClear(utenteBadge))
            _richiesta &= String.Format("{0}|{1}|{2}|", stringClear(terminale), stringClear(dispositivo), stringClear(presenzaData))
            _richiesta &= String.Format("{0}|{1}|{2}|", stringClear(presenzaOra), stringClear(presenzaCausale), stringClear(presenzaVerso))
            _richiesta &= String.Format("{0}|{1}|{2}", stringClear(clientVersione), stringClear(clientNome), stringClear(clientIP))

            _ris = RispostaCheckHTTP(_richiesta)

        Catch ex As Exception

        End Try

        Return _ris
    End Function 'RecordsSaveSingle

    ''' <summary>
    ''' No short overload exists, so the caller supplies the identity. Like RecordsSaveSingle, it
    ''' returns "" if building the command throws.
    ''' </summary>
    Public Overloads Function RecordsElabData(ByVal aziendaCodice As String, _
                               ByVal clientVersione As String, ByVal clientNome As String, ByVal clientIP As String) As String Implements WebServiceTools.SyncServicesInterface.RecordsElabData
        Dim _ris As String = ""

        Try
            Dim _richiesta As String = String.Format("{0}|{1}|", "~RED", stringClear(aziendaCodice))
            _richiesta &= String.Format("{0}|{1}|{2}", stringClear(clientVersione), stringClear(clientNome), stringClear(clientIP))

            _ris = RispostaCheckHTTP(_richiesta)

        Catch ex As Exception

        End Try

        Return _ris
    End Function

    ''' <summary>
    ''' The device model enum becomes its integer text. The purchase date and byte go through
    ''' Converters, and the instance identity is added.
    ''' </summary>
    Public Overloads Function DispositivoRegistra(ByVal aziendaCodice As String, ByVal numeroSeriale As String, _
                               ByVal dispositivoTipo As AttendantDevices.DeviceModel, ByVal dispositivoDescrizione As String, _
                               ByVal acquistoData As Date, ByVal acquistoTipo As Byte, ByVal acquistoRivenditore As String, _
                               ByVal acquistoDocumento As String) As String
        Return DeviceRegister(aziendaCodice, numeroSeriale, CInt(dispositivoTipo).ToString, dispositivoDescrizione, Converters.FromDate.ToString(acquistoData), Converters.FromByte.ToString(acquistoTipo), acquistoRivenditore, acquistoDocumento, clientVersion, clientName, clientIP)
    End Function
    ''' <summary>
    ''' The device type is placed after the client IP as the last field. The purchase fields come
    ''' between the description and the identity.
    ''' </summary>
    Public Overloads Function DeviceRegister(ByVal aziendaCodice As String, ByVal numeroSeriale As String,
                               ByVal dispositivoTipo As String, ByVal dispositivoDescrizione As String,
                               ByVal acquistoData As String, ByVal acquistoTipo As String, ByVal acquistoRivenditore As String,
                               ByVal acquistoDocumento As String,
                               ByVal clientVersione As String, ByVal clientNome As String, ByVal clientIP As String) As String Implements WebServiceTools.SyncServicesInterface.DeviceRegister
        Dim _ris As String = "KO|"

        Try
            Dim _richiesta As String = String.Format("{0}|{1}|{2}|{3}|", "~DRE", stringClear(aziendaCodice), stringClear(numeroSeriale), stringClear(dispositivoDescrizione))
            _richiesta &= String.Format("{0}|{1}|{2}|{3}|", stringClear(acquistoData), stringClear(acquistoTipo), stringClear(acquistoRivenditore), stringClear(acquistoDocumento))
            _richiesta &= String.Format("{0}|{1}|{2}|{3}", stringClear(clientVersione), stringClear(clientNome), stringClear(clientIP), stringClear(dispositivoTipo))

            _ris = RispostaCheckHTTP(_richiesta)

        Catch ex As Exception

        End Try

        Return _ris
    End Function

    ''' <summary>
    ''' The parameter names shadow the instance fields, so this method always sends the identity its
    ''' caller passes in.
    ''' </summary>
    Public Overloads Function DeviceConfirm(ByVal aziendaCodice As String, ByVal productCode As String, ByVal serialNumber As String, ByVal userID As String,
                                                 ByVal clientVersion As String, ByVal clientName As String, ByVal clientIP As String) As String Implements WebServiceTools.SyncServicesInterface.DeviceConfirm
        Dim _ris As String = "KO|"

        Try
            Dim _richiesta As String = String.Format("{0}|{1}|{2}|{3}|{4}|", "~DCF", stringClear(aziendaCodice), stringClear(productCode), stringClear(serialNumber), stringClear(userID))
            _richiesta &= String.Format("{0}|{1}|{2}", stringClear(clientVersion), stringClear(clientName), stringClear(clientIP))

            _ris = RispostaCheckHTTP(_richiesta)

        Catch ex As Exception

        End Try

        Return _ris
    End Function

    ''' <summary>
    ''' Adds the instance identity for a device lookup by company and serial number.
    ''' </summary>
    Public Overloads Function DispositiviLeggi(ByVal aziendaCodice As String, ByVal numeroSeriale As String) As String
        Return DeviceRead(aziendaCodice, numeroSeriale, clientVersion, clientName, clientIP)
    End Function
    Public Overloads Function DeviceRead(ByVal aziendaCodice As String, ByVal numeroSeriale As String, _
                               ByVal clientVersione As String, ByVal clientNome As String, ByVal clientIP As String) As String Implements WebServiceTools.SyncServicesInterface.DeviceRead
        Dim _ris As String = "KO|"

        Try
            Dim _richiesta As String = String.Format("{0}|{1}|{2}|", "~DRD", stringClear(aziendaCodice), stringClear(numeroSeriale))
            ' This identity segment ends with "|", so the command ends with an empty final field,
            ' unlike the other GET commands.
            _richiesta &= String.Format("{0}|{1}|{2}|", stringClear(clientVersione), stringClear(clientNome), stringClear(clientIP))

            _ris = RispostaCheckHTTP(_richiesta)

        Catch ex As Exception

        End Try

        Return _ris
    End Function

    ''' <summary>
    ''' The device list arrives as a single string and is sent unchanged apart from stringClear.
    ''' </summary>
    Public Overloads Function DispositiviConverti(ByVal aziendaCodice As String, _
                               ByVal arrayDsispositivi As String) As String
        Return DeviceConvert(aziendaCodice, arrayDsispositivi, clientVersion, clientName, clientIP)
    End Function
    Public Overloads Function DeviceConvert(ByVal aziendaCodice As String, _
                               ByVal arrayDsispositivi As String, _
                               ByVal clientVersione As String, ByVal clientNome As String, ByVal clientIP As String) As String Implements WebServiceTools.SyncServicesInterface.DeviceConvert
        Dim _ris As String = "KO|"

        Try
            Dim _richiesta As String = String.Format("{0}|{1}|{2}|", "~DCV", stringClear(aziendaCodice), stringClear(arrayDsispositivi))
            _richiesta &= String.Format("{0}|{1}|{2}", stringClear(clientVersione), stringClear(clientNome), stringClear(clientIP))

            _ris = RispostaCheckHTTP(_richiesta)

        Catch ex As Exception

        End Try

        Return _ris
    End Function

    Public Overloads Function DispositiviSalva(ByVal aziendaCodice As String, ByVal numeroSeriale As String, _
                               ByVal indice As String, ByVal descrizione As String, ByVal connessioneTipo As String, _
                               ByVal indirizzoTipo As String, ByVal porta As String, ByVal indirizzoIP As String) As String
        Return DeviceSave(aziendaCodice, numeroSeriale, indice, descrizione, connessioneTipo, indirizzoTipo, porta, indirizzoIP, _
              clientVersion, clientName, clientIP)
    End Function
    ''' <summary>
    ''' Connection settings follow company and serial number in this order: index, description,
    ''' connection type, address type, port, IP address.
    ''' </summary>
    Public Overloads Function DeviceSave(ByVal aziendaCodice As String, ByVal numeroSeriale As String, _
                               ByVal indice As String, ByVal descrizione As String, ByVal connessioneTipo As String, _
                               ByVal indirizzoTipo As String, ByVal porta As String, ByVal indirizzoIP As String, _
                               ByVal clientVersione As String, ByVal clientNome As String, ByVal clientIP As String) As String Implements WebServiceTools.SyncServicesInterface.DeviceSave
        Dim _ris As String = "KO|"

        Try
            Dim _richiesta As String = String.Format("{0}|{1}|{2}|", "~DSV", stringClear(aziendaCodice), stringClear(numeroSeriale))
            _richiesta &= String.Format("{0}|{1}|{2}|", stringClear(indice), stringClear(descrizione), stringClear(connessioneTipo))
            _richiesta &= String.Format("{0}|{1}|{2}|", stringClear(indirizzoTipo), stringClear(porta), stringClear(indirizzoIP))
            _richiesta &= String.Format("{0}|{1}|{2}", stringClear(clientVersione), stringClear(clientNome), stringClear(clientIP))

            _ris = RispostaCheckHTTP(_richiesta)

        Catch ex As Exception

        End Try

        Return _ris
    End Function

    ''' <summary>
    ''' The active-only Boolean becomes text through Converters.FromBoolean before forwarding.
    ''' </summary>
    Public Overloads Function NotificheLeggi(ByVal aziendaCodice As String, _
                        ByVal prodotto As String, ByVal filtroAttivi As Boolean) As String
        Return NotifyRead(aziendaCodice, prodotto, Converters.FromBoolean.ToString(filtroAttivi), clientVersion, clientName, clientIP)
    End Function
    Public Overloads Function NotifyRead(ByVal aziendaCodice As String, _
                       ByVal prodotto As String, ByVal filtroAttivi As String, _
                       ByVal clientVersione As String, ByVal clientNome As String, ByVal clientIP As String) As String Implements WebServiceTools.SyncServicesInterface.NotifyRead
        Dim _ris As String = "KO|"

        Try
            Dim _richiesta As String = String.Format("{0}|{1}|{2}|{3}|", "~NRD", stringClear(aziendaCodice), stringClear(prodotto), stringClear(filtroAttivi))
            _richiesta &= String.Format("{0}|{1}|{2}", stringClear(clientVersione), stringClear(clientNome), stringClear(clientIP))

            _ris = RispostaCheckHTTP(_richiesta)

        Catch ex As Exception

        End Try

        Return _ris
    End Function
    ''' <summary>
    ''' The GET entry point for the read and save commands. It uses the current serviceURI and
    ''' hashcodeMethod.
    ''' </summary>
    Public Function RispostaCheckHTTP(ByVal comando As String) As String
        Return _rispostaCheckHTTP(serviceURI, comando, hashcodeMethod)
    End Function
    ''' <summary>
    ''' Checks availability before sending. When the server is unavailable, it returns a fixed "KO|"
    ''' message without contacting the endpoint. ServerDisponibile may send its own "~SCK" request,
    ''' so one call can make two HTTP round trips.
    ''' </summary>
    Public Function _rispostaCheckHTTP(ByVal _uri As String, ByVal _comando As String, _
                                      ByVal _method As Byte) As String
        Dim _ris As String = "KO|"

        Try
            If ServerDisponibile Then
                _ris = _rispostaHTTP(_uri, _comando, _method)
            Else
                _ris = "KO|Server non disponibile. Riprovare più tardi." & ControlChars.NewLine & "Se il problema persiste contattare l'assistenza."
            End If
        Catch ex As Exception
            _ris = String.Format("KO|{0}", ex.Message)
        End Try

        Return _ris
    End Function

    ''' <summary>
    ''' Sends a GET command and checks the reply, which must have the form "hash|payload". The text
    ''' after the first "|" is hashed with both hash functions, and a match with either accepts the
    ''' reply. The hash is then removed: "H|OK" becomes "OK" and "H|OK|12" becomes "OK|12". An empty
    ''' reply gives "KO|". A reply with no "|" makes Substring throw, which is caught and returned
    ''' as "KO|" plus the message.
    ''' </summary>
    Public Function _rispostaHTTP(ByVal _uri As String, ByVal _comando As String, ByVal _method As Byte) As String
        Dim _ris As String = "KO|"

        Try
            Dim _risHTTP As String = _richiestaHTTP(_uri, _comando, _method)
            Dim _hashcodeRemoto As String = ""
            Dim _check As Boolean = False

            ' Quotes have already been stripped by the GET _richiestaHTTP, so no Replace is needed
            ' here.
            If _risHTTP.Length > 0 Then
                Dim _arrayRis As String() = _risHTTP.Split("|")
                _hashcodeRemoto = _arrayRis(0)

                If hashcodeCreate(_risHTTP.Substring(_arrayRis(0).Length + 1)) = _hashcodeRemoto Then
                    _check = True
                ElseIf hashcodeCreateStandard(_risHTTP.Substring(_arrayRis(0).Length + 1)) = _hashcodeRemoto Then
                    _check = True
                End If
                If _check Then
                    ' With exactly one field after the hash, that field is the whole result.
                    If _arrayRis.Length <= 2 Then
                        _ris = _arrayRis(1)
                    Else
                        _ris = ""
                        ' Rejoins the fields after the hash. A separator is added only once _ris
                        ' is non-empty, so leading empty fields disappear: "H||X" yields "X".
                        For _i As Integer = 1 To _arrayRis.Length - 1
                            _ris &= (If(_ris.Length > 0, "|", "")) & _arrayRis(_i)
                        Next
                    End If
                Else
                    _ris = "KO|Errore nella risposta del server. Controllare i parametri e riprovare. Se tale anomalia persiste contattare l'assistenza tecnica."
                End If
            End If
        Catch ex As Exception
            _ris = "KO|" & ex.Message
        End Try

        Return _ris
    End Function

    Public Function RichiestaHTTP(ByVal comando As String) As String
        Return _richiestaHTTP(serviceURI, comando, hashcodeMethod)
    End Function
    ''' <summary>
    ''' Builds the URL as uri &amp; "/" &amp; hash &amp; "|" &amp; command, so the command itself is
    ''' part of the path. The hash is computed outside the Try, so an exception from the hash
    ''' functions reaches the caller. A scheme other than http or https leaves the result empty.
    ''' </summary>
    Public Function _richiestaHTTP(ByVal _uri As String, ByVal _comando As String, ByVal _method As Byte) As String
        Dim _ris As String = ""

        Dim _richiesta As String = ""
        Dim _hashcode As String = ""

        Select Case _method
            Case 0
                _hashcode = hashcodeCreate(_comando)
            Case 1
                _hashcode = hashcodeCreateStandard(_comando)
        End Select

        _richiesta = _uri & "/" & _hashcode & "|" & _comando

        Try

            ' An invalid combined string makes the Uri constructor throw, which goes to the Catch
            ' below.
            Dim _indirizzo As New Uri(_richiesta)
            Select Case _indirizzo.Scheme
                Case System.Uri.UriSchemeHttp
                    Dim _http As Net.HttpWebRequest = Net.WebRequest.Create(_indirizzo)
                    _http.Method = "GET"

                    Dim risposta As Net.HttpWebResponse = _http.GetResponse
                    Using _reader = New System.IO.StreamReader(risposta.GetResponseStream)
                        _ris = _reader.ReadToEnd()
                    End Using

                    ' Any double quote in the body is removed, so a reply wrapped in quotes
                    ' reaches the hash check without them.
                    _ris = _ris.Replace("""", "")

                    ' Chiusura della connessione HTTP ...
                    risposta.Close()
                Case System.Uri.UriSchemeHttps
                    Dim _http As Net.HttpWebRequest = Net.WebRequest.Create(_indirizzo)
                    _http.Method = "GET"

                    Dim risposta As Net.HttpWebResponse = _http.GetResponse
                    Using _reader = New System.IO.StreamReader(risposta.GetResponseStream)
                        _ris = _reader.ReadToEnd()
                    End Using

                    _ris = _ris.Replace("""", "")

                    ' Chiusura della connessione HTTP ...
                    risposta.Close()
            End Select
        Catch ex As Exception
            ' The local error text gets a hashcodeCreate prefix so that it passes the reply check
            ' in _rispostaHTTP. The caller then receives "KO|" plus the exception message instead
            ' of a hash-mismatch message.
            _ris = "KO|" & ex.Message
            _ris = hashcodeCreate(_ris) & "|" & _ris
        End Try

        Return _ris
    End Function
    ''' <summary>
    ''' The POST entry point for commands with a data body. It uses the current serviceURI and
    ''' hashcodeMethod.
    ''' </summary>
    Public Function RispostaHTTP(ByVal _comando As String, ByVal _dataString As String) As String
        Return _rispostaHTTP(serviceURI, _comando, _dataString, hashcodeMethod)
    End Function
    ''' <summary>
    ''' Always hashes the request with hashcodeCreateStandard (method 1), whatever hashcodeMethod
    ''' holds.
    ''' </summary>
    Public Function RispostaHTTPStandard(ByVal _comando As String, ByVal _dataString As String) As String
        Return _rispostaHTTP(serviceURI, _comando, _dataString, 1)
    End Function
    ''' <summary>
    ''' POST counterpart of the GET _rispostaHTTP. It checks ServerDisponibile first, then applies
    ''' the same hash check and hash removal to the reply. The quote stripping is done here because
    ''' the POST _richiestaHTTP returns the body as read.
    ''' </summary>
    Public Function _rispostaHTTP(ByVal _uri As String, ByVal _comando As String, ByVal _dataString As String, ByVal _method As Byte) As String
        Dim _ris As String = "KO|"

        Try
            If ServerDisponibile Then
                Try
                    Dim _risHTTP As String = _richiestaHTTP(_uri, _comando, _dataString, _method)
                    Dim _hashcodeRemoto As String = ""
                    Dim _check As Boolean = False

                    If _risHTTP.Length > 0 Then
                        ' The quotes must be removed before splitting, or the hash field and
                        ' payload would not match what the server hashed.
                        _risHTTP = _risHTTP.Replace("""", "")

                        Dim _arrayRis As String() = _risHTTP.Split("|")
                        _hashcodeRemoto = _arrayRis(0)

                        If hashcodeCreate(_risHTTP.Substring(_arrayRis(0).Length + 1)) = _hashcodeRemoto Then
                            _check = True
                        ElseIf hashcodeCreateStandard(_risHTTP.Substring(_arrayRis(0).Length + 1)) = _hashcodeRemoto Then
                            _check = True
                        End If
                        If _check Then
                            If _arrayRis.Length <= 2 Then
                                _ris = _arrayRis(1)
                            Else
                                _ris = ""
                                For _i As Integer = 1 To _arrayRis.Length - 1
                                    _ris &= (If(_ris.Length > 0, "|", "")) & _arrayRis(_i)
                                Next
                            End If
                        Else
                            _ris = "KO|Errore nella risposta del server. Controllare i parametri e riprovare. Se tale anomalia persiste contattare l'assistenza tecnica."
                        End If
                    End If
                Catch ex As Exception
                    _ris = "KO|" & ex.Message
                End Try
            Else
                _ris = "KO|Server non disponibile. Riprovare più tardi." & ControlChars.NewLine & "Se il problema persiste contattare l'assistenza."
            End If
        Catch ex As Exception

        End Try
        Return _ris
    End Function
    ''' <summary>
    ''' Returns the raw "hash|payload" text with no availability check and no reply check. The data
    ''' string is encoded as UTF-8 before posting.
    ''' </summary>
    Public Function RichiestaHTTP(ByVal _comando As String, ByVal _dataString As String) As String
        Dim _ris As String

        Try
            _ris = _richiestaHTTP(serviceURI, _comando, Text.Encoding.UTF8.GetBytes(_dataString), hashcodeMethod)
        Catch ex As Exception

        End Try

        Return _ris
    End Function
    ''' <summary>
    ''' Posts the bytes as given to the current serviceURI and returns the raw, unchecked reply.
    ''' </summary>
    Public Function RichiestaHTTP(ByVal _comando As String, ByVal _dataBytes As Byte()) As String
        Return _richiestaHTTP(serviceURI, _comando, _dataBytes, hashcodeMethod)
    End Function
    ''' <summary>
    ''' Encodes the text as UTF-8 and passes it to the byte-array overload. That overload sets
    ''' ContentLength from the byte count, not the character count.
    ''' </summary>
    Public Function _richiestaHTTP(ByVal _uri As String, ByVal _comando As String, ByVal _dataString As String, ByVal _method As Byte) As String
        Return _richiestaHTTP(_uri, _comando, Text.Encoding.UTF8.GetBytes(_dataString), _method)
    End Function
    ''' <summary>
    ''' Builds the hashed URL the same way as the GET version, but sends _dataBytes as the request
    ''' body. Only the command in the URL is hashed; the body is not. As with GET, the hash is
    ''' computed outside the Try, and schemes other than http and https return "".
    ''' </summary>
    Public Function _richiestaHTTP(ByVal _uri As String, ByVal _comando As String, ByVal _dataBytes As Byte(), ByVal _method As Byte) As String
        Dim _ris As String = ""

        Dim _richiesta As String = ""
        Dim _hashcode As String = ""

        Select Case _method
            Case 0
                _hashcode = hashcodeCreate(_comando)
            Case 1
                _hashcode = hashcodeCreateStandard(_comando)
        End Select

        _richiesta = _uri & "/" & _hashcode & "|" & _comando

        Try
            Dim _indirizzo As New Uri(_richiesta)
            Select Case _indirizzo.Scheme
                Case System.Uri.UriSchemeHttp
                    Dim _http As Net.HttpWebRequest = Net.WebRequest.Create(_indirizzo)
                    _http.Method = "POST"
                    ' ContentLength must be set before GetRequestStream, and the request stream is
                    ' closed by Using before GetResponse is called.
                    _http.ContentType = "file"
                    _http.ContentLength = _dataBytes.Length

                    Using _httpStream = _http.GetRequestStream()
                        _httpStream.Write(_dataBytes, 0, _dataBytes.Length)
                    End Using
                    Dim _httpResponse As Net.HttpWebResponse = _http.GetResponse
                    Using _reader = New System.IO.StreamReader(_httpResponse.GetResponseStream)
                        _ris = _reader.ReadToEnd()
                    End Using
                    ' Chiusura della connessione HTTP ...
                    _httpResponse.Close()
                Case System.Uri.UriSchemeHttps
                    Dim _http As Net.HttpWebRequest = Net.WebRequest.Create(_indirizzo)
                    _http.Method = "POST"
                    _http.ContentType = "file"
                    _http.ContentLength = _dataBytes.Length

                    Using _httpStream = _http.GetRequestStream()
                        _httpStream.Write(_dataBytes, 0, _dataBytes.Length)
                    End Using
                    Dim _httpResponse As Net.WebResponse = _http.GetResponse
                    Using _reader = New System.IO.StreamReader(_httpResponse.GetResponseStream)
                        _ris = _reader.ReadToEnd()
                    End Using
                    ' Chiusura della connessione HTTP ...
                    _httpResponse.Close()
            End Select
        Catch ex As Exception
            ' Errors get the same hashcodeCreate prefix as in the GET version, so _rispostaHTTP
            ' turns them into "KO|" plus the exception message.
            _ris = "KO|" & ex.Message
            _ris = hashcodeCreate(_ris) & "|" & _ris
        End Try

        Return _ris
    End Function

End Class
