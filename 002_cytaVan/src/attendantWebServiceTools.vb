Imports System.Net
Imports System.Text
Imports cytaVan.WebServiceTools

''' <summary>
''' Each interface method takes the client version, name and IP as arguments; the overloads without
''' them read the fields set in the constructor.
''' </summary>
Public Class attendantWebServiceTools
    Implements SyncServicesInterface

    ''' <summary>
    ''' The three service endpoints serviceURI picks between according to runtimeOptions.Debug.
    ''' </summary>
    Private Const URI_Release = "https://www.service-one.example/api/ak"
    Private Const URI_Debug = "https://localhost:44399/api/ak"
    Private Const URI_Local = "http://cloud.service-one.example/api/ak"

    ''' <summary>
    ''' Endpoints downloadURI picks between; both it and serviceURI append the hash and command
    ''' after a slash.
    ''' </summary>
    Public Const URI_Download As String = "http://services.vendor-two.example/activation/api/ak"
    Public Const URI_DownloadDebug As String = "http://localhost:60109/api/ak"
    Public Const URL_Download As String = "http://www.vendor-downloads.example/download/package0400/"

#Region "Proprietà"
    ''' <summary>
    ''' Only 0 (hashcodeCreate) and 1 (hashcodeCreateStandard) are matched by the request builders;
    ''' any other value leaves the hash in the URL empty.
    ''' </summary>
    Private hashcodeMethod As Byte      ' Calcolo dell'hashcode (0: da stringa composta ---- 1: standard)
    ''' <summary>
    ''' Client identity appended as the last three fields of most commands by the overloads that
    ''' take no client arguments.
    ''' </summary>
    Private clientVersion As String
    Private clientName As String
    Private clientIP As String

    ''' <summary>
    ''' Both Local and any unlisted mode give URI_Download, so only LocalHost changes the download
    ''' endpoint.
    ''' </summary>
    Public ReadOnly Property downloadURI As String
        Get
            ' Stays empty if reading runtimeOptions.Debug throws, because the Catch swallows the
            ' exception.
            Dim rVal As String = ""
            Try
                Select Case runtimeOptions.Debug
                    Case Enumerations.GUI.DebugMode.Local
                        rVal = URI_Download

                    Case Enumerations.GUI.DebugMode.LocalHost
                        rVal = URI_DownloadDebug

                    Case Else
                        rVal = URI_Download

                End Select

            Catch ex As Exception
            End Try
            Return rVal
        End Get
    End Property

    ''' <summary>
    ''' Read on every call by RispostaCheckHTTP, RispostaHTTP, RichiestaHTTP and CheckServizioWeb,
    ''' so changing Debug at run time redirects the next request. Local maps to URI_Local, LocalHost
    ''' to URI_Debug, anything else to URI_Release.
    ''' </summary>
    Public ReadOnly Property serviceURI As String
        Get
            Dim rVal As String = ""
            Try
                Select Case runtimeOptions.Debug
                    Case Enumerations.GUI.DebugMode.Local
                        rVal = URI_Local

                    Case Enumerations.GUI.DebugMode.LocalHost
                        rVal = URI_Debug

                    Case Else
                        rVal = URI_Release

                End Select

            Catch ex As Exception
            End Try
            Return rVal
        End Get
    End Property

    ''' <summary>
    ''' Cache for ServerDisponibile; only CheckServizioWeb writes these two fields.
    ''' </summary>
    Private serverAvailable As Boolean = False
    ''' <summary>
    ''' Starts far in the past so the five-minute window cannot hold before the first probe records
    ''' Now.
    ''' </summary>
    Private serverCheckTime As DateTime = New DateTime(1900, 1, 1, 0, 0, 0)
    ''' <summary>
    ''' Gate used by both request routes before they contact the service; reading it can itself send
    ''' a ~SCK probe.
    ''' </summary>
    Public ReadOnly Property ServerDisponibile() As Boolean
        Get
            Dim rVal As Boolean = False
            Try
                ' A successful probe is reused while fewer than five whole minutes have passed:
                ' checked at 10:00, a read at 10:04 gives 4 and is cached, one at 10:05 gives 5
                ' and probes again. A failed probe leaves serverAvailable False, so failures are
                ' never cached and every read probes again.
                rVal = serverAvailable AndAlso DateDiff(DateInterval.Minute, serverCheckTime, Now) < 5
                If Not (rVal) Then
                    ' CheckServizioWeb refreshes serverAvailable and serverCheckTime as a side
                    ' effect.
                    rVal = CheckServizioWeb()
                End If

            Catch ex As Exception
            End Try
            Return rVal
        End Get
    End Property
    ''' <summary>
    ''' Read only for its Debug mode, which picks the endpoints.
    ''' </summary>
    Private runtimeOptions As Programma.ExecutionOption

    Private cryptoServices As clsCryptoService
#End Region

#Region "Costruttori"
    ''' <summary>
    ''' method is the hash selector stored in hashcodeMethod; version, name and ip become the
    ''' default client identity for the short overloads.
    ''' </summary>
    Public Sub New(runtimeInfo As Programma.ExecutionOption, method As Byte, version As String, name As String, ip As String)
        cryptoServices = New clsCryptoService("CRYPTO_KEY_PLACEHOLDER")
        clientVersion = version
        clientName = name
        clientIP = ip

        hashcodeMethod = method
        runtimeOptions = runtimeInfo
    End Sub
#End Region

#Region "Metodi"
#Region "SERVER"
    ''' <summary>
    ''' Sends "~SCK|version|name|ip" through the three-argument _rispostaHTTP directly, not through
    ''' RispostaCheckHTTP, since that route reads ServerDisponibile, which calls back here. True
    ''' only when the first field of the verified payload is "OK".
    ''' </summary>
    Public Function CheckServizioWeb() As Boolean
        Dim rVal As Boolean = False
        Try
            Dim cmd As String = String.Format("{0}|", "~SCK")
            cmd &= String.Format("{0}|{1}|{2}", Utility.Functions.stringClear(clientVersion), Utility.Functions.stringClear(clientName), Utility.Functions.stringClear(clientIP))

            ' Effettuo la richiesta controllando che le risposte da parte del server siano quelle attese.
            Dim risp As String = _rispostaHTTP(Me.serviceURI, cmd, Me.hashcodeMethod)
            ' Any error reply from _rispostaHTTP begins with "KO", and an empty reply leaves its
            ' default "KO|", so all of these give False.
            Dim ris() As String = risp.Split("|"c)
            rVal = ris(0) = "OK"
            ' Success and failure both update the cache; on failure the timestamp has no effect
            ' because serverAvailable is False.
            serverAvailable = rVal
            serverCheckTime = DateTime.Now

        Catch ex As Exception
        End Try
        Return rVal
    End Function
#End Region

#Region "AZIENDE"
    ''' <summary>
    ''' Hashes the plain password with hashcodePassword and turns the four booleans into strings
    ''' with Converters.FromBoolean; callers of CompanyRegister directly must do both themselves.
    ''' </summary>
    Public Function AziendaRegistra(aziendaDescrizione As String, aziendaPIVA As String, utenteNome As String, utenteCognome As String, utenteEmail As String, utentePassword As String, salvaPassword As Boolean, flagTermini As Boolean, flagCondizioni As Boolean, flagPrivacy As Boolean) As String
        Return CompanyRegister(aziendaDescrizione, aziendaPIVA, utenteNome, utenteCognome, utenteEmail, Utility.Functions.hashcodePassword(utentePassword), Converters.FromBoolean.ToString(salvaPassword), Converters.FromBoolean.ToString(flagTermini), Converters.FromBoolean.ToString(flagCondizioni), Converters.FromBoolean.ToString(flagPrivacy), clientVersion, clientName, clientIP)
    End Function
    ''' <summary>
    ''' Splits the request in two: cmd (command code plus client identity) goes into the URL and is
    ''' hashed, while hcmd (company, user, password and flags) travels as the POST body through
    ''' RispostaHTTP and is not part of the request hash.
    ''' </summary>
    Public Function CompanyRegister(aziendaDescrizione As String, aziendaPIVA As String, utenteNome As String, utenteCognome As String, utenteEmail As String, utentePassword As String, salvaPassword As String, flagTermini As String, flagCondizioni As String, flagPrivacy As String, clientVersione As String, clientNome As String, clientIP As String) As String Implements SyncServicesInterface.CompanyRegister
        Dim rVal As String = "KO|"

        Try
            Dim cmd As String = String.Format("{0}|", "~CRE")
            cmd &= String.Format("{0}|{1}|{2}", Utility.Functions.stringClear(clientVersione), Utility.Functions.stringClear(clientNome), Utility.Functions.stringClear(clientIP))
            ' Body fields are positional and each one, the last included, is followed by a pipe,
            ' so adding or reordering fields shifts every later position.
            Dim hcmd As String = String.Format("{0}|{1}|", Utility.Functions.stringClear(aziendaDescrizione), Utility.Functions.stringClear(aziendaPIVA))
            hcmd &= String.Format("{0}|{1}|{2}|{3}|", Utility.Functions.stringClear(utenteNome), Utility.Functions.stringClear(utenteCognome), Utility.Functions.stringClear(utenteEmail), Utility.Functions.stringClear(utentePassword))
            hcmd &= String.Format("{0}|{1}|{2}|{3}|", Utility.Functions.stringClear(salvaPassword), Utility.Functions.stringClear(flagTermini), Utility.Functions.stringClear(flagCondizioni), Utility.Functions.stringClear(flagPrivacy))

            ' Returns "KO|" unchanged if building the strings throws before the request is made.
            rVal = RispostaHTTP(cmd, hcmd)

        Catch ex As Exception
        End Try
        Return rVal
    End Function

    Public Function AziendaLeggi(aziendaCodice As String, aziendaOrigineCodice As String, utenteNome As String) As String
        ' Fills in the client identity stored by the constructor.
        Return CompanyRead(aziendaCodice, aziendaOrigineCodice, utenteNome, clientVersion, clientName, clientIP)
    End Function
    ''' <summary>
    ''' Everything travels in the URL of a GET request; the result is the verified payload or a
    ''' "KO|" message.
    ''' </summary>
    Public Function CompanyRead(aziendaCodice As String, aziendaOrigineCodice As String, utenteNome As String, clientVersione As String, clientNome As String, clientIP As String) As String Implements SyncServicesInterface.CompanyRead
        Dim rVal As String = "KO|"
        Try
            ' Comando (~CRD)
            ' P1: aziendaCodice
            ' P2: origineCodice
            ' P3: utenteNome
            ' P4: clientVersione
            ' P5: clientNome
            ' P6: clientIP
            Dim cmd As String = String.Format("{0}|{1}|{2}|{3}|", "~CRD", Utility.Functions.stringClear(aziendaCodice), Utility.Functions.stringClear(aziendaOrigineCodice), Utility.Functions.stringClear(utenteNome))
            ' The last field has no trailing pipe, unlike the fields before it.
            cmd &= String.Format("{0}|{1}|{2}", Utility.Functions.stringClear(clientVersione), Utility.Functions.stringClear(clientNome), Utility.Functions.stringClear(clientIP))
            ' Goes through the availability gate, so when the server is marked down no request is
            ' made and a fixed "KO|" message comes back.
            rVal = RispostaCheckHTTP(cmd)

        Catch ex As Exception
        End Try

        Return rVal
    End Function

    ''' <summary>
    ''' Sends the enum's numeric value as text; left out, the product is NotSet's number.
    ''' </summary>
    Public Function AziendaLeggiLicenze(aziendaCodice As String, soloAttive As String, Optional prodotto As Account.Enumerations.ProductType = Account.Enumerations.ProductType.NotSet) As String
        Return CompanyReadLicenses(aziendaCodice, soloAttive, CInt(prodotto).ToString, clientVersion, clientName, clientIP)
    End Function
    ''' <summary>
    ''' Passes the product text through unchanged, for callers that already have the code as a
    ''' string.
    ''' </summary>
    Public Function AziendaLeggiLicenze(aziendaCodice As String, soloAttive As String, prodotto As String) As String
        Return CompanyReadLicenses(aziendaCodice, soloAttive, prodotto, clientVersion, clientName, clientIP)
    End Function
    Public Function CompanyReadLicenses(aziendaCodice As String, soloAttive As String, prodotto As String, clientVersione As String, clientNome As String, clientIP As String) As String Implements SyncServicesInterface.CompanyReadLicenses
        Dim rVal As String = "KO|"
        Try
            ' Comando (~CRL)
            ' P1: aziendaCodice
            ' P2: soloAttive
            ' P3: clientVersione
            ' P4: clientNome
            ' P5: clientIP
            ' P6: prodotto
            Dim cmd As String = String.Format("{0}|{1}|{2}|", "~CRL", Utility.Functions.stringClear(aziendaCodice), Utility.Functions.stringClear(soloAttive))
            ' The product goes last, after the client identity, not next to the other filters.
            cmd &= String.Format("{0}|{1}|{2}|{3}", Utility.Functions.stringClear(clientVersione), Utility.Functions.stringClear(clientNome), Utility.Functions.stringClear(clientIP), Utility.Functions.stringClear(prodotto))
            rVal = RispostaCheckHTTP(cmd)

        Catch ex As Exception
        End Try

        Return rVal
    End Function
#End Region

#Region "ACCOUNT"
    ''' <summary>
    ''' Uses the POST route like CompanyRegister; the password and flags are sent exactly as given,
    ''' since nothing here hashes or converts them.
    ''' </summary>
    Public Function AccountRegister(aziendaCodice As String, utenteNome As String, utenteCognome As String, utenteEmail As String, utentePassword As String, salvaPassword As String, flagPrivacy As String, clientVersione As String, clientNome As String, clientIP As String) As String Implements SyncServicesInterface.AccountRegister
        Dim rVal As String = "KO|"

        Try
            Dim cmd As String = String.Format("{0}|", "~ARE")
            cmd &= String.Format("{0}|{1}|{2}", Utility.Functions.stringClear(clientVersione), Utility.Functions.stringClear(clientNome), Utility.Functions.stringClear(clientIP))
            ' The company code opens the body, then the user fields; every field ends with a pipe.
            Dim hcmd As String = String.Format("{0}|", Utility.Functions.stringClear(aziendaCodice))
            hcmd &= String.Format("{0}|{1}|{2}|{3}|", Utility.Functions.stringClear(utenteNome), Utility.Functions.stringClear(utenteCognome), Utility.Functions.stringClear(utenteEmail), Utility.Functions.stringClear(utentePassword))
            hcmd &= String.Format("{0}|{1}|", Utility.Functions.stringClear(salvaPassword), Utility.Functions.stringClear(flagPrivacy))
            rVal = RispostaHTTP(cmd, hcmd)

        Catch ex As Exception
        End Try

        Return rVal
    End Function

    ''' <summary>
    ''' The body is just "user|password" with no trailing pipe, unlike the registration bodies.
    ''' </summary>
    Public Function AccountConfirm(utenteNome As String, utentePassword As String, clientVersione As String, clientNome As String, clientIP As String) As String Implements SyncServicesInterface.AccountConfirm
        Dim rVal As String = "KO|"

        Try
            Dim cmd As String = String.Format("{0}|", "~ACF")
            cmd &= String.Format("{0}|{1}|{2}", Utility.Functions.stringClear(clientVersione), Utility.Functions.stringClear(clientNome), Utility.Functions.stringClear(clientIP))
            Dim hcmd As String = String.Format("{0}|{1}", Utility.Functions.stringClear(utenteNome), Utility.Functions.stringClear(utentePassword))
            rVal = RispostaHTTP(cmd, hcmd)

        Catch ex As Exception
        End Try

        Return rVal
    End Function

    ''' <summary>
    ''' Hashes the plain password with hashcodePassword and converts the flag before using the
    ''' interface overload with the stored identity.
    ''' </summary>
    Public Function AccountLogin(utenteNome As String, utentePassword As String, salvaPassword As Boolean) As String
        Return AccountLogin(utenteNome, Utility.Functions.hashcodePassword(utentePassword), Converters.FromBoolean.ToString(salvaPassword), clientVersion, clientName, clientIP)
    End Function
    ''' <summary>
    ''' Same split as registration: command code and identity in the URL, credentials and flag in
    ''' the POST body.
    ''' </summary>
    Public Function AccountLogin(utenteNome As String, utentePassword As String, salvaPassword As String, clientVersione As String, clientNome As String, clientIP As String) As String Implements SyncServicesInterface.AccountLogin
        Dim rVal As String = "KO|"

        Try
            Dim cmd As String = String.Format("{0}|", "~ALI")
            cmd &= String.Format("{0}|{1}|{2}", Utility.Functions.stringClear(clientVersione), Utility.Functions.stringClear(clientNome), Utility.Functions.stringClear(clientIP))
            Dim hcmd As String = String.Format("{0}|{1}|{2}", Utility.Functions.stringClear(utenteNome), Utility.Functions.stringClear(utentePassword), Utility.Functions.stringClear(salvaPassword))

            rVal = RispostaHTTP(cmd, hcmd)

        Catch ex As Exception
        End Try
        Return rVal
    End Function
    ''' <summary>
    ''' Sends the same ~ALI command as AccountLogin with the stored client identity, but passes the
    ''' password and flag as given, without hashing or conversion.
    ''' </summary>
    Public Function AccountLoginStandard(utenteNome As String, utentePassword As String, salvaPassword As String) As String
        Dim rVal As String = "KO|"

        Try
            Dim cmd As String = String.Format("{0}|", "~ALI")
            cmd &= String.Format("{0}|{1}|{2}", Utility.Functions.stringClear(clientVersion), Utility.Functions.stringClear(clientName), Utility.Functions.stringClear(clientIP))
            Dim hcmd As String = String.Format("{0}|{1}|{2}", Utility.Functions.stringClear(utenteNome), Utility.Functions.stringClear(utentePassword), Utility.Functions.stringClear(salvaPassword))

            rVal = RispostaHTTP(cmd, hcmd)

        Catch ex As Exception
        End Try
        Return rVal
    End Function

    ''' <summary>
    ''' Fills in the stored client identity.
    ''' </summary>
    Public Function AccountLoginStored(aziendaCodice As String, utenteNome As String, utentePassword As String) As String
        Return AccountLoginStored(aziendaCodice, utenteNome, utentePassword, clientVersion, clientName, clientIP)
    End Function
    ''' <summary>
    ''' Unlike AccountLogin, the company code, user and password all sit in the URL of a GET request
    ''' rather than in a body.
    ''' </summary>
    Public Function AccountLoginStored(aziendaCodice As String, utenteNome As String, utentePassword As String, clientVersione As String, clientNome As String, clientIP As String) As String Implements SyncServicesInterface.AccountLoginStored
        Dim rVal As String = "KO|"
        Try
            ' Comando (~ALS)
            ' P1: aziendaCodice
            ' P2: utenteNome
            ' P3: utentePassword
            Dim cmd As String = String.Format("{0}|{1}|{2}|{3}|", "~ALS", Utility.Functions.stringClear(aziendaCodice), Utility.Functions.stringClear(utenteNome), Utility.Functions.stringClear(utentePassword))
            cmd &= String.Format("{0}|{1}|{2}", Utility.Functions.stringClear(clientVersione), Utility.Functions.stringClear(clientNome), Utility.Functions.stringClear(clientIP))
            rVal = RispostaCheckHTTP(cmd)

        Catch ex As Exception
        End Try

        Return rVal
    End Function


    Public Function AccountResetPassword(utenteNome As String) As String
        Return AccountResetPassword(utenteNome, clientVersion, clientName, clientIP)
    End Function
    ''' <summary>
    ''' Sends only the user name plus client identity through the gated GET route.
    ''' </summary>
    Public Function AccountResetPassword(utenteNome As String, clientVersione As String, clientNome As String, clientIP As String) As String Implements SyncServicesInterface.AccountResetPassword
        Dim rVal As String = "KO|"
        Try
            ' Comando (~ARP)
            ' P1: utenteNome
            Dim cmd As String = String.Format("{0}|{1}|", "~ARP", Utility.Functions.stringClear(utenteNome))
            cmd &= String.Format("{0}|{1}|{2}", Utility.Functions.stringClear(clientVersione), Utility.Functions.stringClear(clientNome), Utility.Functions.stringClear(clientIP))
            rVal = RispostaCheckHTTP(cmd)

        Catch ex As Exception
        End Try

        Return rVal
    End Function


    ''' <summary>
    ''' Sends two forms of the same password, hashcodeCreate as the current one and hashcodePassword
    ''' as the new one. CBool runs before AccountConvert's Try, so a salvaPassword text that is
    ''' neither boolean nor numeric throws out of this call instead of giving "KO|".
    ''' </summary>
    Public Function AccountConverti(utenteNome As String, password As String, salvaPassword As String) As String
        Return AccountConvert(utenteNome, Utility.Functions.hashcodeCreate(password), Utility.Functions.hashcodePassword(password), Converters.FromBoolean.ToString(CBool(salvaPassword)), clientVersion, clientName, clientIP)
    End Function
    ''' <summary>
    ''' Body order is user, current password, new password, save flag, each followed by a pipe.
    ''' </summary>
    Public Function AccountConvert(utenteNome As String, password As String, nuovaPassword As String, salvaPassword As String, clientVersione As String, clientNome As String, clientIP As String) As String Implements SyncServicesInterface.AccountConvert
        Dim rVal As String = "KO|"

        Try
            Dim cmd As String = String.Format("{0}|", "~ACV")
            cmd &= String.Format("{0}|{1}|{2}", Utility.Functions.stringClear(clientVersione), Utility.Functions.stringClear(clientNome), Utility.Functions.stringClear(clientIP))
            Dim hcmd As String = String.Format("{0}|{1}|{2}|{3}|", Utility.Functions.stringClear(utenteNome), Utility.Functions.stringClear(password), Utility.Functions.stringClear(nuovaPassword), Utility.Functions.stringClear(salvaPassword))
            rVal = RispostaHTTP(cmd, hcmd)

        Catch ex As Exception
        End Try
        Return rVal
    End Function
#End Region

#Region "UTENTI"
    Public Function UtentiRegistra() As String
        Dim rVal As String = ""

        Return rVal
    End Function

    ''' <summary>
    ''' Fills in the stored client identity.
    ''' </summary>
    Public Function UtentiLeggi(aziendaCodice As String, utenteFiltro As String, soloAttivi As String, filtroUDL As String) As String
        Return UsersRead(aziendaCodice, utenteFiltro, soloAttivi, filtroUDL, clientVersion, clientName, clientIP)
    End Function
    Public Function UsersRead(aziendaCodice As String, utenteFiltro As String, soloAttivi As String, filtroUDL As String, clientVersione As String, clientNome As String, clientIP As String) As String Implements SyncServicesInterface.UsersRead
        Dim rVal As String = "KO|"

        Try
            'P1: aziendaCodice
            'P2: utenteFiltro
            'P3: soloAttivi
            'P4: filtroUDL
            ' P5: clientVersione
            ' P6: clientNome
            ' P7: clientIP
            Dim cmd As String = String.Format("{0}|{1}|{2}|{3}|{4}|", "~URD", Utility.Functions.stringClear(aziendaCodice), Utility.Functions.stringClear(utenteFiltro), Utility.Functions.stringClear(soloAttivi), Utility.Functions.stringClear(filtroUDL))
            ' Ends with the client identity after the four filter fields, matching P5-P7 above.
            cmd &= String.Format("{0}|{1}|{2}", Utility.Functions.stringClear(clientVersione), Utility.Functions.stringClear(clientNome), Utility.Functions.stringClear(clientIP))
            rVal = RispostaCheckHTTP(cmd)

        Catch ex As Exception
        End Try

        Return rVal
    End Function

    ''' <summary>
    ''' Fills in the stored client identity.
    ''' </summary>
    Public Function UtentiSalva(aziendaCodice As String, stringaUtenti As String, filtroUDL As String) As String
        Return UsersSave(aziendaCodice, stringaUtenti, filtroUDL, clientVersion, clientName, clientIP)
    End Function
    Public Function UsersSave(aziendaCodice As String, stringaUtenti As String, filtroUDL As String, clientVersione As String, clientNome As String, clientIP As String) As String Implements SyncServicesInterface.UsersSave
        Dim rVal As String = "KO|"

        Try
            ' The whole users string is sent as one field in the URL of a GET request.
            Dim cmd As String = String.Format("{0}|{1}|{2}|", "~USV", Utility.Functions.stringClear(aziendaCodice), Utility.Functions.stringClear(stringaUtenti))
            cmd &= String.Format("{0}|{1}|{2}", Utility.Functions.stringClear(clientVersione), Utility.Functions.stringClear(clientNome), Utility.Functions.stringClear(clientIP))
            rVal = RispostaCheckHTTP(cmd)

        Catch ex As Exception
        End Try

        Return rVal
    End Function

#End Region

#Region "PRESENZE"
    ''' <summary>
    ''' Formats the date as four-digit year, month and day joined by hyphens before sending it as
    ''' text, e.g. the 5th of March becomes YYYY-03-05 with the year filled in.
    ''' </summary>
    Public Function PresenzeRegistraSingola(aziendaCodice As String, utenteBadge As String, terminale As String, dispositivo As String, presenzaData As Date, presenzaOra As String, presenzaCausale As String, presenzaVerso As String) As String
        Dim retVal As String = RecordsSaveSingle(aziendaCodice, utenteBadge, terminale, dispositivo, presenzaData.ToString("yyyy-MM-dd"), presenzaOra, presenzaCausale, presenzaVerso, clientVersion, clientName, clientIP)

        Return retVal
    End Function
    ''' <summary>
    ''' Its default result is "" rather than "KO|", so an exception while building the command
    ''' returns an empty string.
    ''' </summary>
    Public Function RecordsSaveSingle(aziendaCodice As String, utenteBadge As String, terminale As String, dispositivo As String, presenzaData As String, presenzaOra As String, presenzaCausale As String, presenzaVerso As String, clientVersione As String, clientNome As String, clientIP As String) As String Implements SyncServicesInterface.RecordsSaveSingle
        Dim rVal As String = ""

        Try
            ' Field order: company, badge, terminal, device, date, time, reason, direction, then
            ' client identity.
            Dim cmd As String = String.Format("{0}|{1}|{2}|", "~RSS", Utility.Functions.stringClear(aziendaCodice), Utility.Functions.stringClear(utenteBadge))
            cmd &= String.Format("{0}|{1}|{2}|", Utility.Functions.stringClear(terminale), Utility.Functions.stringClear(dispositivo), Utility.Functions.stringClear(presenzaData))
            cmd &= String.Format("{0}|{1}|{2}|", Utility.Functions.stringClear(presenzaOra), Utility.Functions.stringClear(presenzaCausale), Utility.Functions.stringClear(presenzaVerso))
            cmd &= String.Format("{0}|{1}|{2}", Utility.Functions.stringClear(clientVersione), Utility.Functions.stringClear(clientNome), Utility.Functions.stringClear(clientIP))
            rVal = RispostaCheckHTTP(cmd)

        Catch ex As Exception
        End Try

        Return rVal
    End Function

    ''' <summary>
    ''' Like RecordsSaveSingle, returns "" rather than "KO|" if building the command throws.
    ''' </summary>
    Public Function RecordsElabData(aziendaCodice As String, clientVersione As String, clientNome As String, clientIP As String) As String Implements SyncServicesInterface.RecordsElabData
        Dim rVal As String = ""

        Try
            Dim cmd As String = String.Format("{0}|{1}|", "~RED", Utility.Functions.stringClear(aziendaCodice))
            cmd &= String.Format("{0}|{1}|{2}", Utility.Functions.stringClear(clientVersione), Utility.Functions.stringClear(clientNome), Utility.Functions.stringClear(clientIP))
            rVal = RispostaCheckHTTP(cmd)

        Catch ex As Exception
        End Try

        Return rVal
    End Function

#End Region

#Region "DISPOSITIVI"
    ''' <summary>
    ''' Sends the device model as its numeric value and converts the purchase date and type with the
    ''' Converters helpers before delegating.
    ''' </summary>
    Public Function DispositivoRegistra(aziendaCodice As String, numeroSeriale As String, dispositivoTipo As AttendantDevices.DeviceModel, dispositivoDescrizione As String, acquistoData As Date, acquistoTipo As Byte, acquistoRivenditore As String, acquistoDocumento As String) As String
        Return DeviceRegister(aziendaCodice, numeroSeriale, CInt(dispositivoTipo).ToString, dispositivoDescrizione, Converters.FromDate.ToString(acquistoData), Converters.FromByte.ToString(acquistoTipo), acquistoRivenditore, acquistoDocumento, clientVersion, clientName, clientIP)
    End Function
    ''' <summary>
    ''' Builds a gated GET command whose fields do not follow the parameter order: the description
    ''' comes right after the serial number and dispositivoTipo is placed last, after the client
    ''' identity.
    ''' </summary>
    Public Function DeviceRegister(aziendaCodice As String, numeroSeriale As String, dispositivoTipo As String, dispositivoDescrizione As String, acquistoData As String, acquistoTipo As String, acquistoRivenditore As String, acquistoDocumento As String, clientVersione As String, clientNome As String, clientIP As String) As String Implements SyncServicesInterface.DeviceRegister
        Dim rVal As String = "KO|"
        Try
            Dim cmd As String = String.Format("{0}|{1}|{2}|{3}|", "~DRE", Utility.Functions.stringClear(aziendaCodice), Utility.Functions.stringClear(numeroSeriale), Utility.Functions.stringClear(dispositivoDescrizione))
            cmd &= String.Format("{0}|{1}|{2}|{3}|", Utility.Functions.stringClear(acquistoData), Utility.Functions.stringClear(acquistoTipo), Utility.Functions.stringClear(acquistoRivenditore), Utility.Functions.stringClear(acquistoDocumento))
            cmd &= String.Format("{0}|{1}|{2}|{3}", Utility.Functions.stringClear(clientVersione), Utility.Functions.stringClear(clientNome), Utility.Functions.stringClear(clientIP), Utility.Functions.stringClear(dispositivoTipo))
            rVal = RispostaCheckHTTP(cmd)

        Catch ex As Exception
        End Try

        Return rVal
    End Function

    ''' <summary>
    ''' Its clientVersion, clientName and clientIP parameters hide the fields of the same names, so
    ''' only the values passed in are sent.
    ''' </summary>
    Public Function DeviceConfirm(aziendaCodice As String, productCode As String, serialNumber As String, userID As String, clientVersion As String, clientName As String, clientIP As String) As String Implements SyncServicesInterface.DeviceConfirm
        Dim rVal As String = "KO|"
        Try
            Dim cmd As String = String.Format("{0}|{1}|{2}|{3}|{4}|", "~DCF", Utility.Functions.stringClear(aziendaCodice), Utility.Functions.stringClear(productCode), Utility.Functions.stringClear(serialNumber), Utility.Functions.stringClear(userID))
            cmd &= String.Format("{0}|{1}|{2}", Utility.Functions.stringClear(clientVersion), Utility.Functions.stringClear(clientName), Utility.Functions.stringClear(clientIP))
            rVal = RispostaCheckHTTP(cmd)

        Catch ex As Exception
        End Try

        Return rVal
    End Function

    Public Function DispositiviLeggi(aziendaCodice As String, numeroSeriale As String) As String
        Return DeviceRead(aziendaCodice, numeroSeriale, clientVersion, clientName, clientIP)
    End Function
    ''' <summary>
    ''' Gated GET with company code and serial number, then client identity.
    ''' </summary>
    Public Function DeviceRead(aziendaCodice As String, numeroSeriale As String, clientVersione As String, clientNome As String, clientIP As String) As String Implements SyncServicesInterface.DeviceRead
        Dim rVal As String = "KO|"
        Try
            ' Comando (~DRD)
            ' P1: aziendaCodice
            ' P2: numeroSeriale
            ' P3: clientVersione
            ' P4: clientNome
            ' P5: clientIP
            Dim cmd As String = String.Format("{0}|{1}|{2}|", "~DRD", Utility.Functions.stringClear(aziendaCodice), Utility.Functions.stringClear(numeroSeriale))
            cmd &= String.Format("{0}|{1}|{2}|", Utility.Functions.stringClear(clientVersione), Utility.Functions.stringClear(clientNome), Utility.Functions.stringClear(clientIP))
            rVal = RispostaCheckHTTP(cmd)

        Catch ex As Exception
        End Try

        Return rVal
    End Function

    Public Function DispositiviConverti(aziendaCodice As String, arrayDsispositivi As String) As String
        Return DeviceConvert(aziendaCodice, arrayDsispositivi, clientVersion, clientName, clientIP)
    End Function
    ''' <summary>
    ''' The device list goes as a single field, as one string, in the URL.
    ''' </summary>
    Public Function DeviceConvert(aziendaCodice As String, arrayDsispositivi As String, clientVersione As String, clientNome As String, clientIP As String) As String Implements SyncServicesInterface.DeviceConvert
        Dim rVal As String = "KO|"
        Try
            ' Comando (~DCV)
            ' P1: aziendaCodice
            ' P2: arrayDsispositivi
            ' P3: clientVersione
            ' P4: clientNome
            ' P5: clientIP
            Dim cmd As String = String.Format("{0}|{1}|{2}|", "~DCV", Utility.Functions.stringClear(aziendaCodice), Utility.Functions.stringClear(arrayDsispositivi))
            cmd &= String.Format("{0}|{1}|{2}", Utility.Functions.stringClear(clientVersione), Utility.Functions.stringClear(clientNome), Utility.Functions.stringClear(clientIP))
            rVal = RispostaCheckHTTP(cmd)

        Catch ex As Exception
        End Try

        Return rVal
    End Function

    Public Function DispositiviSalva(aziendaCodice As String, numeroSeriale As String, indice As String, descrizione As String, connessioneTipo As String, indirizzoTipo As String, porta As String, indirizzoIP As String) As String
        Return DeviceSave(aziendaCodice, numeroSeriale, indice, descrizione, connessioneTipo, indirizzoTipo, porta, indirizzoIP, clientVersion, clientName, clientIP)
    End Function
    ''' <summary>
    ''' Field order: company, serial, index, description, connection type, address type, port, IP
    ''' address, then client identity.
    ''' </summary>
    Public Function DeviceSave(aziendaCodice As String, numeroSeriale As String, indice As String, descrizione As String, connessioneTipo As String, indirizzoTipo As String, porta As String, indirizzoIP As String, clientVersione As String, clientNome As String, clientIP As String) As String Implements SyncServicesInterface.DeviceSave
        Dim rVal As String = "KO|"
        Try
            ' Comando (~DSV)
            ' P1: aziendaCodice
            ' P2: numeroSeriale
            Dim cmd As String = String.Format("{0}|{1}|{2}|", "~DSV", Utility.Functions.stringClear(aziendaCodice), Utility.Functions.stringClear(numeroSeriale))
            cmd &= String.Format("{0}|{1}|{2}|", Utility.Functions.stringClear(indice), Utility.Functions.stringClear(descrizione), Utility.Functions.stringClear(connessioneTipo))
            cmd &= String.Format("{0}|{1}|{2}|", Utility.Functions.stringClear(indirizzoTipo), Utility.Functions.stringClear(porta), Utility.Functions.stringClear(indirizzoIP))
            cmd &= String.Format("{0}|{1}|{2}", Utility.Functions.stringClear(clientVersione), Utility.Functions.stringClear(clientNome), Utility.Functions.stringClear(clientIP))
            rVal = RispostaCheckHTTP(cmd)

        Catch ex As Exception
        End Try

        Return rVal
    End Function
#End Region

#Region "NOTIFICHE"
    ''' <summary>
    ''' Converts the active-only filter with Converters.FromBoolean before delegating with the
    ''' stored identity.
    ''' </summary>
    Public Function NotificheLeggi(aziendaCodice As String, prodotto As String, filtroAttivi As Boolean) As String
        Return NotifyRead(aziendaCodice, prodotto, Converters.FromBoolean.ToString(filtroAttivi), clientVersion, clientName, clientIP)
    End Function
    ''' <summary>
    ''' Gated GET with company, product and filter, followed by client identity.
    ''' </summary>
    Public Function NotifyRead(aziendaCodice As String, prodotto As String, filtroAttivi As String, clientVersione As String, clientNome As String, clientIP As String) As String Implements SyncServicesInterface.NotifyRead
        Dim rVal As String = "KO|"
        Try
            ' Comando (~NRD)
            ' P1: aziendaCodice
            ' P2: prodotto
            ' P3: filtroAttivi
            Dim cmd As String = String.Format("{0}|{1}|{2}|{3}|", "~NRD", Utility.Functions.stringClear(aziendaCodice), Utility.Functions.stringClear(prodotto), Utility.Functions.stringClear(filtroAttivi))
            cmd &= String.Format("{0}|{1}|{2}", Utility.Functions.stringClear(clientVersione), Utility.Functions.stringClear(clientNome), Utility.Functions.stringClear(clientIP))
            rVal = RispostaCheckHTTP(cmd)

        Catch ex As Exception
        End Try

        Return rVal
    End Function
#End Region

    ''' <summary>
    ''' GET route used by most read and save commands; uses the current serviceURI and the hash
    ''' method set in the constructor.
    ''' </summary>
    Public Function RispostaCheckHTTP(comando As String) As String
        Return _rispostaCheckHTTP(Me.serviceURI, comando, Me.hashcodeMethod)
    End Function
    ''' <summary>
    ''' When the server is marked down it returns a fixed "KO|" message without sending anything;
    ''' any exception, including one from the availability probe, becomes "KO|" plus its message.
    ''' </summary>
    Public Function _rispostaCheckHTTP(_uri As String, _comando As String, _method As Byte) As String
        Dim rVal As String = "KO|"
        Try
            If Me.ServerDisponibile Then
                rVal = _rispostaHTTP(_uri, _comando, _method)
            Else
                rVal = "KO|Server non disponibile. Riprovare più tardi." & vbCrLf & "Se il problema persiste contattare l'assistenza."
            End If
        Catch ex As Exception
            rVal = String.Format("KO|{0}", ex.Message)

        End Try

        Return rVal
    End Function
    ''' <summary>
    ''' Expects replies shaped "hash|payload" and checks the hash of everything after the first
    ''' pipe. It is not gated by ServerDisponibile, which lets CheckServizioWeb call it without
    ''' looping.
    ''' </summary>
    Public Function _rispostaHTTP(_uri As String, _comando As String, _method As Byte) As String
        Dim rVal As String = "KO|"
        Try
            ' The GET builder has already removed double quotes from the reply, so the hash is
            ' checked on the unquoted text.
            Dim risp As String = _richiestaHTTP(_uri, _comando, _method)
            Dim remoteHash As String = ""
            Dim verifyOK As Boolean = False
            ' An empty reply skips every check and returns "KO|".
            If risp.Length > 0 Then
                ' With no pipe in the reply, ris(0).Length + 1 runs past the end, so Substring
                ' throws and the Catch returns "KO|" plus the message.
                Dim ris() As String = risp.Split("|"c)
                remoteHash = ris(0)
                ' Either hash function is accepted for replies, whatever hashcodeMethod is, so
                ' replies signed with either form verify.
                If Utility.Functions.hashcodeCreate(risp.Substring(ris(0).Length + 1)) = remoteHash Then
                    verifyOK = True
                ElseIf Utility.Functions.hashcodeCreateStandard(risp.Substring(ris(0).Length + 1)) = remoteHash Then
                    verifyOK = True

                End If
                If verifyOK Then
                    ' Reaching here means the reply had a pipe, so ris has at least two parts;
                    ' with exactly two the payload is ris(1), e.g. "H|OK" gives "OK".
                    If ris.Length <= 2 Then
                        rVal = ris(1)
                    Else
                        ' With more parts the fields after the hash are joined again: "H|OK|42"
                        ' gives "OK|42". A pipe is added only once text exists, so "H||x" gives
                        ' "x".
                        rVal = ""
                        For ricCount As Integer = 1 To ris.Length - 1
                            rVal &= If(rVal.Length > 0, "|", "") & ris(ricCount)
                        Next

                    End If
                Else
                    rVal = "KO|Errore nella risposta del server. Controllare i parametri e riprovare. Se tale anomalia persiste contattare l'assistenza tecnica."

                End If

            End If

        Catch ex As Exception
            rVal = "KO|" & ex.Message
        End Try

        Return rVal
    End Function

    ''' <summary>
    ''' Returns the raw "hash|payload" text without checking the reply hash or the server's
    ''' availability.
    ''' </summary>
    Public Function RichiestaHTTP(comando As String) As String
        Return _richiestaHTTP(Me.serviceURI, comando, Me.hashcodeMethod)
    End Function
    ''' <summary>
    ''' Builds uri + "/" + hash + "|" + command and sends it as a GET; e.g. with hash H and command
    ''' "~SCK|v|n|ip" the URL ends in "/H|~SCK|v|n|ip". Only the command is hashed.
    ''' </summary>
    Public Function _richiestaHTTP(_uri As String, _comando As String, _method As Byte) As String
        Dim retVal As String = ""
        Dim URL As String = ""
        Dim hString As String = ""
        ' Any method other than 0 or 1 leaves hString empty, so the URL segment starts with a bare
        ' pipe.
        Select Case _method
            Case 0
                hString = Utility.Functions.hashcodeCreate(_comando)

            Case 1
                hString = Utility.Functions.hashcodeCreateStandard(_comando)

        End Select
        URL = _uri & "/" & hString & "|" & _comando

        Try
            Dim URLContents As New Uri(URL)
            Dim proto As String = URLContents.Scheme

            ' A scheme other than http or https matches no case and leaves retVal empty, which
            ' _rispostaHTTP turns into "KO|".
            Select Case proto
                Case Uri.UriSchemeHttp
                    Dim HTTPReq As HttpWebRequest = WebRequest.Create(URLContents)
                    HTTPReq.Method = "GET"
                    ' GetResponse throws a WebException on HTTP error statuses and on connection
                    ' failures, so those end in the Catch below.
                    Dim HTTPResp As HttpWebResponse = HTTPReq.GetResponse()
                    Using sr = New System.IO.StreamReader(HTTPResp.GetResponseStream)
                        retVal = sr.ReadToEnd
                    End Using

                    ' Removes every double quote, including any inside the payload, before the
                    ' text reaches hash verification.
                    retVal = retVal.Replace("""", "")
                    HTTPResp.Close()

                Case Uri.UriSchemeHttps
                    Dim HTTPSReq As HttpWebRequest = WebRequest.Create(URLContents)
                    HTTPSReq.Method = "GET"
                    Dim HTTPSResp As HttpWebResponse = HTTPSReq.GetResponse()
                    Using sr = New System.IO.StreamReader(HTTPSResp.GetResponseStream)
                        retVal = sr.ReadToEnd
                    End Using
                    retVal = retVal.Replace("""", "")
                    HTTPSResp.Close()

            End Select

        Catch ex As Exception
            ' Error text is signed with hashcodeCreate in the same "hash|payload" shape as a
            ' server reply, so _rispostaHTTP verifies it and hands back "KO|message": a failure
            ' "timeout" becomes "<hash>|KO|timeout" and then "KO|timeout".
            retVal = "KO|" & ex.Message

            retVal = Utility.Functions.hashcodeCreate(retVal) & "|" & retVal

        End Try

        Return retVal
    End Function


    ''' <summary>
    ''' POST route for commands with a data body; uses the current serviceURI and the hash method
    ''' set in the constructor.
    ''' </summary>
    Public Function RispostaHTTP(_comando As String, _dataString As String) As String
        Return _rispostaHTTP(Me.serviceURI, _comando, _dataString, Me.hashcodeMethod)
    End Function
    ''' <summary>
    ''' Same as RispostaHTTP but forces hash method 1 for the URL, ignoring hashcodeMethod.
    ''' </summary>
    Public Function RispostaHTTPStandard(_comando As String, _dataString As String) As String
        Return _rispostaHTTP(Me.serviceURI, _comando, _dataString, 1)
    End Function
    ''' <summary>
    ''' Gated POST counterpart of the three-argument _rispostaHTTP: same "hash|payload" check and
    ''' rejoining, but reached only when ServerDisponibile is True.
    ''' </summary>
    Public Function _rispostaHTTP(_uri As String, _comando As String, _dataString As String, _method As Byte) As String
        Dim rVal As String = "KO|"
        Try
            If Me.ServerDisponibile Then
                Try
                    ' The string overload encodes the body as UTF-8 before posting it.
                    Dim risp As String = _richiestaHTTP(_uri, _comando, _dataString, _method)
                    Dim remoteHash As String = ""
                    Dim verifyOK As Boolean = False
                    If risp.Length > 0 Then
                        ' The POST builder does not strip double quotes, so they are removed here
                        ' before the hash is checked.
                        risp = risp.Replace("""", "")
                        Dim ris() As String = risp.Split("|"c)
                        remoteHash = ris(0)

                        ' Any reply without a pipe makes Substring throw; the inner Catch turns
                        ' that into "KO|" plus the message.
                        If Utility.Functions.hashcodeCreate(risp.Substring(ris(0).Length + 1)) = remoteHash Then
                            verifyOK = True
                        ElseIf Utility.Functions.hashcodeCreateStandard(risp.Substring(ris(0).Length + 1)) = remoteHash Then
                            verifyOK = True

                        End If

                        If verifyOK Then
                            ' Payload extraction matches the GET route: two parts give ris(1),
                            ' more parts are joined again from index 1.
                            If ris.Length <= 2 Then
                                rVal = ris(1)
                            Else
                                rVal = ""
                                For ricCount As Integer = 1 To ris.Length - 1
                                    rVal &= If(rVal.Length > 0, "|", "") & ris(ricCount)
                                Next

                            End If
                        Else
                            rVal = "KO|Errore nella risposta del server. Controllare i parametri e riprovare. Se tale anomalia persiste contattare l'assistenza tecnica."

                        End If

                    End If

                Catch ex As Exception
                    rVal = "KO|" & ex.Message

                End Try
            Else
                ' Returned without sending anything when the cached or freshly probed state says
                ' the server is down.
                rVal = "KO|Server non disponibile. Riprovare più tardi." & vbCrLf & "Se il problema persiste contattare l'assistenza."
            End If

        Catch ex As Exception

        End Try

        Return rVal
    End Function

    ''' <summary>
    ''' Returns the raw reply without checking its hash. A Nothing data string makes UTF8.GetBytes
    ''' throw, which is swallowed and leaves the result Nothing.
    ''' </summary>
    Public Function RichiestaHTTP(_comando As String, _dataString As String) As String
        Dim rVal As String

        Try
            rVal = _richiestaHTTP(Me.serviceURI, _comando, Encoding.UTF8.GetBytes(_dataString), Me.hashcodeMethod)

        Catch ex As Exception

        End Try

        Return rVal
    End Function

    ''' <summary>
    ''' Posts the bytes as given and returns the raw reply, unchecked.
    ''' </summary>
    Public Function RichiestaHTTP(_comando As String, ByVal _dataBytes As Byte()) As String
        Return _richiestaHTTP(Me.serviceURI, _comando, _dataBytes, Me.hashcodeMethod)
    End Function
    ''' <summary>
    ''' Encodes the body as UTF-8 and delegates to the byte overload.
    ''' </summary>
    Public Function _richiestaHTTP(_uri As String, _comando As String, _dataString As String, _method As Byte) As String
        Return _richiestaHTTP(_uri, _comando, Encoding.UTF8.GetBytes(_dataString), _method)
    End Function
    ''' <summary>
    ''' Uses the same URL layout as the GET builder (hash of the command only) and sends the bytes
    ''' as the POST body; the body is never hashed.
    ''' </summary>
    Public Function _richiestaHTTP(_uri As String, _comando As String, ByVal _dataBytes As Byte(), _method As Byte) As String
        Dim retVal As String = ""

        Dim URL As String = ""
        Dim hString As String = ""
        Select Case _method
            Case 0
                hString = Utility.Functions.hashcodeCreate(_comando)

            Case 1
                hString = Utility.Functions.hashcodeCreateStandard(_comando)

        End Select
        URL = _uri & "/" & hString & "|" & _comando

        Try
            Dim URLContents As New Uri(URL)
            Dim proto As String = URLContents.Scheme

            Select Case proto
                Case Uri.UriSchemeHttp
                    Dim HTTPReq As HttpWebRequest = WebRequest.Create(URLContents)
                    HTTPReq.Method = "POST"
                    HTTPReq.ContentType = "file"
                    ' ContentLength has to be set before GetRequestStream, because HttpWebRequest
                    ' does not allow changing it once the request stream is open.
                    HTTPReq.ContentLength = _dataBytes.Length

                    ' Closing the request stream at the end of the Using block finishes the body
                    ' before GetResponse is called.
                    Using stream = HTTPReq.GetRequestStream()
                        stream.Write(_dataBytes, 0, _dataBytes.Length)
                    End Using

                    Dim HTTPResp As HttpWebResponse = HTTPReq.GetResponse()
                    Using sr = New System.IO.StreamReader(HTTPResp.GetResponseStream)
                        retVal = sr.ReadToEnd()
                    End Using

                    ' Unlike the GET builder, the reply keeps its double quotes; the POST route in
                    ' _rispostaHTTP removes them.
                    HTTPResp.Close()

                Case Uri.UriSchemeHttps
                    Dim HTTPSReq As HttpWebRequest = WebRequest.Create(URLContents)
                    HTTPSReq.Method = "POST"
                    HTTPSReq.ContentType = "file"
                    HTTPSReq.ContentLength = _dataBytes.Length

                    Using stream = HTTPSReq.GetRequestStream()
                        stream.Write(_dataBytes, 0, _dataBytes.Length)
                    End Using

                    ' Typed as WebResponse rather than HttpWebResponse; only the response stream
                    ' and Close are used, so both types behave the same here.
                    Dim HTTPSResp As WebResponse = HTTPSReq.GetResponse()
                    Using sr = New System.IO.StreamReader(HTTPSResp.GetResponseStream)
                        retVal = sr.ReadToEnd()
                    End Using

                    HTTPSResp.Close()

            End Select

        Catch ex As Exception
            ' Request failures are signed with hashcodeCreate like a server reply, so the
            ' verifying caller accepts them and returns "KO|" plus the exception message.
            retVal = "KO|" & ex.Message

            retVal = Utility.Functions.hashcodeCreate(retVal) & "|" & retVal

        End Try

        Return retVal
    End Function
#End Region

End Class
