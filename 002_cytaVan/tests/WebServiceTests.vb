Imports cytaVan.WebServiceTools

''' <summary>
''' Every web service operation, through both client classes, against the stand-in on localhost.
''' </summary>
Public Class WebServiceTests

    ''' <summary>
    ''' Version, client name and IP are passed unchanged to every service call and to every client
    ''' constructor.
    ''' </summary>
    Private Const Version As String = "1.0"
    Private Const ClientName As String = "PC-TEST"
    Private Const ClientIP As String = "127.0.0.1"
    Private Const Administrator As String = "admin@demo.example"
    ''' <summary>
    ''' The password is hashed once with hashcodePassword, and the hash is what registration and
    ''' login send. The refusal test hashes its wrong password the same way.
    ''' </summary>
    Private Shared ReadOnly AdministratorPassword As String = Functions.hashcodePassword("Presenze2026")

    ''' <summary>
    ''' Each theory runs once per client class, so both classes are held to the same replies from
    ''' the same service.
    ''' </summary>
    Public Shared ReadOnly Property Clients As IEnumerable(Of Object())
        Get
            Return {New Object() {GetType(clsClientWebServiceTools)}, New Object() {GetType(attendantWebServiceTools)}}
        End Get
    End Property

    ''' <summary>
    ''' Both client classes are built through Activator with the same five arguments and are used
    ''' through SyncServicesInterface. Activator picks the constructor by the runtime types of the
    ''' arguments, hence CByte. Clear runs before Debug is set to LocalHost.
    ''' </summary>
    Private Shared Function NewClient(kind As Type) As SyncServicesInterface
        Dim options As New Programma.ExecutionOption
        options.Clear()
        options.Debug = Enumerations.GUI.DebugMode.LocalHost
        Return Activator.CreateInstance(kind, options, CByte(0), Version, ClientName, ClientIP)
    End Function

    ''' <summary>
    ''' Data asserts that the reply starts with "OK" and returns what follows "OK|". For example,
    ''' "OK|2" gives "2", while a bare "OK" gives "".
    ''' </summary>
    Private Shared Function Data(reply As String) As String
        Assert.StartsWith("OK", reply)
        Return If(reply.Length > 3, reply.Substring(3), "")
    End Function

    ''' <summary>
    ''' Unique appends the first 10 hex digits of a new Guid to the prefix, so every run registers
    ''' fresh VAT numbers, e-mails and serials that do not clash with earlier runs against the same
    ''' service.
    ''' </summary>
    Private Shared Function Unique(prefix As String) As String
        Return prefix & Guid.NewGuid().ToString("N").Substring(0, 10)
    End Function

    ''' <summary>
    ''' NewCompany registers a fresh company and returns the data part of the reply, which the tests
    ''' then use as the company code.
    ''' </summary>
    Private Shared Function NewCompany(client As SyncServicesInterface, email As String) As String
        Return Data(client.CompanyRegister("Azienda di prova", Unique("9"), "Anna", "Bianchi", email, AdministratorPassword, "0", "1", "1", "1", Version, ClientName, ClientIP))
    End Function

    Private Shared Function NewAccount(client As SyncServicesInterface, password As String) As String
        ' NewAccount registers the account under company "C001" with a unique e-mail, and passes
        ' the data part of the reply through stringRebuild to get the username used for later
        ' logins.
        Return Functions.stringRebuild(Data(client.AccountRegister("C001", "Luca", "Verdi", Unique("u") & "@test.example", password, "0", "1", Version, ClientName, ClientIP)))
    End Function

    ''' <summary>
    ''' savePassword is sent as text, "0" or "1", as the service expects for its flags.
    ''' </summary>
    Private Shared Function Login(client As SyncServicesInterface, username As String, password As String, Optional savePassword As String = "0") As String
        Return client.AccountLogin(username, password, savePassword, Version, ClientName, ClientIP)
    End Function

    <Theory, MemberData(NameOf(Clients))>
    Public Sub CheckService(kind As Type)
        ' Declared as Object, so CheckServizioWeb is resolved at run time on whichever class
        ' Activator created.
        Dim client As Object = NewClient(kind)
        Assert.True(client.CheckServizioWeb())
    End Sub

    <Theory, MemberData(NameOf(Clients))>
    Public Sub CompanyRegisterThenRead(kind As Type)
        Dim client = NewClient(kind)
        Dim email = Unique("a") & "@test.example"
        Dim vat = Unique("8")
        Dim code = Data(client.CompanyRegister("Officine Rossi S.p.A.", vat, "Anna", "Bianchi", email, AdministratorPassword, "0", "1", "1", "1", Version, ClientName, ClientIP))

        Dim company = Functions.CompanyReadString(Data(client.CompanyRead(code, code, email, Version, ClientName, ClientIP)))
        Assert.Equal(code, company.Code)
        Assert.Equal("Officine Rossi S.p.A.", company.Description)
        Assert.Equal(vat, company.VATNumber)
        ' A second company with the same VAT number is refused with a KO reply, even though its
        ' e-mail is new.
        Assert.StartsWith("KO", client.CompanyRegister("Doppione", vat, "A", "B", Unique("b") & "@test.example", AdministratorPassword, "0", "1", "1", "1", Version, ClientName, ClientIP))
    End Sub

    <Theory, MemberData(NameOf(Clients))>
    Public Sub AccountLoginGivesTheAccountAndRefusesAWrongPassword(kind As Type)
        Dim client = NewClient(kind)
        ' The administrator account must already exist on the service, with set first and last
        ' names.
        Dim account = Functions.AccountReadString(Data(Login(client, Administrator, AdministratorPassword)))
        Assert.Equal(Administrator, account.Username)
        Assert.Equal("Mario", account.FirstName)
        Assert.Equal("Rossi", account.LastName)

        Assert.StartsWith("KO", Login(client, Administrator, Functions.hashcodePassword("sbagliata")))
    End Sub

    <Theory, MemberData(NameOf(Clients))>
    Public Sub AccountRegisterThenConfirm(kind As Type)
        Dim client = NewClient(kind)
        Dim password = Functions.hashcodePassword("Nuova.2026")
        Dim username = NewAccount(client, password)
        ' A newly registered account starts with VerifiedEmail False. AccountConfirm, given the
        ' same username and password hash, answers a bare "OK" and makes the flag True.
        Assert.False(Functions.AccountReadString(Data(Login(client, username, password))).VerifiedEmail)

        Assert.Equal("OK", client.AccountConfirm(username, password, Version, ClientName, ClientIP))
        Assert.True(Functions.AccountReadString(Data(Login(client, username, password))).VerifiedEmail)
    End Sub

    <Theory, MemberData(NameOf(Clients))>
    Public Sub AccountLoginStoredWithTheSessionHash(kind As Type)
        Dim client = NewClient(kind)
        ' The stored login is tried only after a login that asked to save the password, and the
        ' test relies on that order.
        Data(Login(client, Administrator, AdministratorPassword, "1"))

        Dim session As New SessionInfo
        session.Clear()
        ' The session is filled on the client with the same name, IP, version, company and
        ' username as the call, and with SavePassword True. GenerateClientHash(True) then gives
        ' the value that is sent in place of a password.
        session.UpdateInfo(ClientName, ClientIP, Version, "C001", Administrator)
        session.SavePassword = True
        Dim reply = client.AccountLoginStored("C001", Administrator, session.GenerateClientHash(True), Version, ClientName, ClientIP)

        Assert.Equal(Administrator, Functions.AccountReadString(Data(reply)).Username)
    End Sub

    <Theory, MemberData(NameOf(Clients))>
    Public Sub AccountResetPassword(kind As Type)
        Dim client = NewClient(kind)
        Dim password = Functions.hashcodePassword("Prima.2026")
        Dim username = NewAccount(client, password)

        ' AccountResetPassword replies with the username, and afterwards the old password hash is
        ' refused.
        Assert.Equal(username, Functions.stringRebuild(Data(client.AccountResetPassword(username, Version, ClientName, ClientIP))))
        Assert.StartsWith("KO", Login(client, username, password))
    End Sub

    <Theory, MemberData(NameOf(Clients))>
    Public Sub AccountConvertThenLoginWithTheNewPassword(kind As Type)
        Dim client = NewClient(kind)
        Dim password = Functions.hashcodePassword("Vecchia.2026")
        Dim newPassword = Functions.hashcodePassword("Nuova.2027")
        Dim username = NewAccount(client, password)

        ' AccountConvert replaces the password: the new hash logs in and the old one gets KO.
        Assert.Equal("OK", client.AccountConvert(username, password, newPassword, "0", Version, ClientName, ClientIP))
        Assert.Equal(username, Functions.AccountReadString(Data(Login(client, username, newPassword))).Username)
        Assert.StartsWith("KO", Login(client, username, password))
    End Sub

    <Theory, MemberData(NameOf(Clients))>
    Public Sub DeviceRegisterConfirmRead(kind As Type)
        Dim client = NewClient(kind)
        Dim serial = Unique("SN")
        ' Every argument is text, with the date written year-month-day. A newly registered device
        ' reads back with Verified False until DeviceConfirm runs.
        Assert.Equal("OK", client.DeviceRegister("C001", serial, "1", "Ingresso principale", "2026-01-15", "2", "Rivenditore", "FT 12/2026", Version, ClientName, ClientIP))
        Assert.False(Functions.DeviceReadString(Data(client.DeviceRead("C001", serial, Version, ClientName, ClientIP))).Verified)

        ' After DeviceConfirm the device reads back verified, and the description and purchase
        ' document given at registration are kept.
        Assert.Equal("OK", client.DeviceConfirm("C001", "50", serial, "1", Version, ClientName, ClientIP))
        Dim device = Functions.DeviceReadString(Data(client.DeviceRead("C001", serial, Version, ClientName, ClientIP)))
        Assert.Equal(serial, device.SerialNumber)
        Assert.Equal("Ingresso principale", device.Description)
        Assert.True(device.Verified)
        Assert.Equal("FT 12/2026", device.PurchaseInfo.Document)
    End Sub

    <Theory, MemberData(NameOf(Clients))>
    Public Sub DeviceConvertThenSave(kind As Type)
        Dim client = NewClient(kind)
        Dim device As New AttendantDevices.Structures.Device(Unique("SN"), AttendantDevices.DeviceModel.R701, 2)
        device.Index = 7
        device.Description = "Magazzino"
        ' DeviceConvert takes several device records joined by '§' and answers "OK|" followed by
        ' the number of records accepted, here 2.
        Dim rows = Functions.DeviceCreateString(device) & "§" & Functions.DeviceCreateString(New AttendantDevices.Structures.Device(Unique("SN"), AttendantDevices.DeviceModel.Generic))
        Assert.Equal("OK|2", client.DeviceConvert("C001", rows, Version, ClientName, ClientIP))

        ' DeviceSave overwrites the index, the description and the LAN connection. The model stays
        ' R701 from DeviceConvert, and the address comes back padded to three digits per segment.
        Assert.Equal("OK", client.DeviceSave("C001", device.SerialNumber, "8", "Uscita", "2", "0", "4370", "192.168.1.201", Version, ClientName, ClientIP))
        Dim saved = Functions.DeviceReadString(Data(client.DeviceRead("C001", device.SerialNumber, Version, ClientName, ClientIP)))
        Assert.Equal(AttendantDevices.DeviceModel.R701, saved.Model)
        Assert.Equal(8, saved.Index)
        Assert.Equal("Uscita", saved.Description)
        Assert.Equal(AttendantDevices.Settings.ConnectionType.LAN, saved.Connection)
        Assert.Equal("192.168.001.201", saved.LANSettings.Address)
        Assert.Equal(4370, saved.LANSettings.Port)
    End Sub

    <Theory, MemberData(NameOf(Clients))>
    Public Sub UsersSaveThenReadWithAFilter(kind As Type)
        Dim client = NewClient(kind)
        ' A fresh company is used, so the users read back are only the two saved here.
        Dim code = NewCompany(client, Unique("u") & "@test.example")
        Dim first As New Employees.EmployeeStruct With {.ID = 1, .Username = "Giulia Neri", .Enabled = True, .Badge = "0000002001"}
        Dim second As New Employees.EmployeeStruct With {.ID = 2, .Username = "Paolo Gallo", .Enabled = False, .Badge = "0000002002"}
        ' The user records are joined with '§', and the reply "OK|2" counts the rows saved.
        Assert.Equal("OK|2", client.UsersSave(code, Functions.UserCreateString(first) & "§" & Functions.UserCreateString(second), "", Version, ClientName, ClientIP))

        ' Filtering by badge returns just the matching user.
        Dim found = Data(client.UsersRead(code, "0000002002", "0", "", Version, ClientName, ClientIP)).Split("§"c)
        Assert.Single(found)
        Assert.Equal("Paolo Gallo", Functions.UserReadString(found(0)).Username)
        Assert.Equal(2, Data(client.UsersRead(code, "", "0", "", Version, ClientName, ClientIP)).Split("§"c).Length)
        ' With "1" as the third argument only one of the two users comes back; of the two, only
        ' the first is Enabled.
        Assert.Equal(1, Data(client.UsersRead(code, "", "1", "", Version, ClientName, ClientIP)).Split("§"c).Length)
    End Sub

    <Theory, MemberData(NameOf(Clients))>
    Public Sub RecordsSaveSingleThenProcessingCountsThem(kind As Type)
        Dim client = NewClient(kind)
        ' A fresh company is used, so processing counts only the stamps saved here.
        Dim code = NewCompany(client, Unique("r") & "@test.example")
        Data(client.RecordsSaveSingle(code, "0000003001", "T1", "1", "2026-12-01", "08:00", "0", "0", Version, ClientName, ClientIP))
        Data(client.RecordsSaveSingle(code, "0000003001", "T1", "1", "2026-12-01", "17:30", "0", "1", Version, ClientName, ClientIP))
        ' Two stamps for the same badge and day at different times are accepted; this third one,
        ' with month 13, is refused with KO.
        Assert.StartsWith("KO", client.RecordsSaveSingle(code, "0000003001", "T1", "1", "2026-13-45", "17:30", "0", "1", Version, ClientName, ClientIP))

        ' RecordsElabData answers with the number of stamps it processed: 2 on the first call and
        ' 0 on the second, so processed stamps are not counted again.
        Assert.Equal("OK|2", client.RecordsElabData(code, Version, ClientName, ClientIP))
        Assert.Equal("OK|0", client.RecordsElabData(code, Version, ClientName, ClientIP))
    End Sub

    <Theory, MemberData(NameOf(Clients))>
    Public Sub CompanyReadLicensesOnlyActiveLeavesOutTheExpired(kind As Type)
        Dim client = NewClient(kind)
        ' Company "C001" must hold two licenses on the service. With "1" as the active-only flag,
        ' only the one still within its dates comes back.
        Assert.Equal(2, Functions.ProductListReadString(Data(client.CompanyReadLicenses("C001", "0", "0", Version, ClientName, ClientIP))).Count)

        Dim active = Functions.ProductListReadString(Data(client.CompanyReadLicenses("C001", "1", "0", Version, ClientName, ClientIP)))
        Assert.Equal("LIC-2025-0002", Assert.Single(active).SerialNumber)
    End Sub

    <Theory, MemberData(NameOf(Clients))>
    Public Sub NotifyReadOnlyActiveLeavesOutTheExpired(kind As Type)
        Dim client = NewClient(kind)
        ' With "-1" as the second argument both notifications are returned; with "1" in third
        ' place only the one still active is returned.
        Assert.Equal(2, Data(client.NotifyRead("C001", "-1", "0", Version, ClientName, ClientIP)).Split("§"c).Length)

        Dim active = Data(client.NotifyRead("C001", "-1", "1", Version, ClientName, ClientIP)).Split("§"c)
        Assert.Equal("Manutenzione programmata", Functions.NotifyReadString(Assert.Single(active)).Title)
    End Sub

End Class
