''' <summary>
''' Esempio: registra un dispositivo e una timbratura sul servizio web (in modalità LocalHost) e
''' rilegge i dispositivi dell'azienda.
''' Uso: mono cytaVan.Example.exe numeroSeriale badge [cartellaLog]
''' </summary>
Module Program

    ''' <summary>
    ''' The account used for the login below; both strings go to AccountLogin exactly as written.
    ''' </summary>
    Private Const Utente As String = "admin@demo.example"
    Private Const Password As String = "Presenze2026"

    ''' <summary>
    ''' The return value is the process exit code: 2 when fewer than two arguments are given, 1 when
    ''' the service is unreachable, the login is refused or the device list cannot be read, and 0
    ''' when the device list has been printed.
    ''' </summary>
    Function Main(args As String()) As Integer
        If args.Length < 2 Then
            Console.WriteLine("Uso: cytaVan.Example.exe numeroSeriale badge [cartellaLog]")
            Return 2
        End If
        Dim numeroSeriale As String = args(0)
        Dim badge As String = args(1)

        Dim opzioni As New Programma.ExecutionOption
        ' Clear runs before Debug is set, so every other option starts from its reset value and
        ' only the debug mode differs.
        opzioni.Clear()
        opzioni.Debug = Enumerations.GUI.DebugMode.LocalHost
        ' The logger is shared through BaseKit.Logger and is set before the client is created; the
        ' optional third argument names the log folder, "log" otherwise.
        BaseKit.Logger = New EventLogger.EventLoggerEngine(If(args.Length > 2, args(2), "log"))
        Dim client As New clsClientWebServiceTools(opzioni, 0, "1.0", Environment.MachineName, "127.0.0.1")

        If Not client.CheckServizioWeb() Then
            Console.WriteLine("Servizio web non disponibile")
            Return 1
        End If

        Dim risposta As String = client.AccountLogin(Utente, Password, False)
        ' Successful replies begin with "OK|"; Substring(3) drops that prefix and leaves the
        ' record text that AccountReadString parses.
        If Not risposta.StartsWith("OK|") Then
            Console.WriteLine("Accesso non riuscito: " & risposta)
            Return 1
        End If
        Dim account = Functions.AccountReadString(risposta.Substring(3))
        Dim azienda As String = account.Company.Code
        Console.WriteLine("Accesso: " & account.FullName & " (azienda " & azienda & ")")

        ' The replies of registration and stamp are only printed, so a refused registration does
        ' not stop the program from going on to read the devices.
        Console.WriteLine("Registrazione dispositivo: " & client.DispositivoRegistra(azienda, numeroSeriale, AttendantDevices.DeviceModel.R701, "Dispositivo " & numeroSeriale, Date.Today, 1, "", ""))
        Console.WriteLine("Timbratura: " & client.PresenzeRegistraSingola(azienda, badge, Environment.MachineName, numeroSeriale, Date.Today, Date.Now.ToString("HH:mm"), "0", "0"))

        risposta = client.DispositiviLeggi(azienda, "")
        If Not risposta.StartsWith("OK|") Then
            Console.WriteLine("Lettura dispositivi non riuscita: " & risposta)
            Return 1
        End If
        Console.WriteLine("Dispositivi dell'azienda " & azienda & ":")
        ' The device records in the reply are joined with '§', one per device, and each is parsed
        ' on its own.
        For Each riga In risposta.Substring(3).Split("§"c)
            Dim dispositivo = Functions.DeviceReadString(riga)
            Console.WriteLine(String.Format("  {0}  {1}  modello {2}  verificato {3}", dispositivo.SerialNumber, dispositivo.ToString(), dispositivo.Model, dispositivo.Verified))
        Next
        Return 0
    End Function

End Module
