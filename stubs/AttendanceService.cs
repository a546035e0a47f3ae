// STAND-IN for the attendance web service: the commands of ../shared/stub-protocol.md on in-memory data.
// Text fields are kept as they travel, encoded the way cytaVan's Functions.stringClear writes them.
using System.Globalization;
using System.Security.Cryptography;
using System.Text;
using System.Text.Encodings.Web;
using System.Text.Json;

public class AttendanceService
{
    const string Sep = "⌂", RowSep = "§", SharedKey = "YOUR_SHARED_KEY";
    static readonly Encoding Ansi;
    static AttendanceService()
    {
        Encoding.RegisterProvider(CodePagesEncodingProvider.Instance);
        Ansi = Encoding.GetEncoding(1252, new EncoderReplacementFallback("?"), new DecoderReplacementFallback("?"));
    }

    public class Company { public string Code, Description, Vat, FirstName = "", LastName = "", Email, Terms = "0", Conditions = "0", Privacy = "0"; public DateTime Activated = DateTime.Today; }
    public class Account { public string Username, Company, FirstName, LastName, Email, Password; public int Level; public bool Verified; public DateTime Created = DateTime.Today, LastLogin = new DateTime(1900, 1, 1); public int TotalLogin; public HashSet<string> SavedClients = new(); }
    public class Licence { public int Id, Product, MaxUser, AssignedUser; public string Company, Serial, Key = "", Hash = ""; public DateTime Start, Expire; public bool Nfr; }
    public class Notification { public int Id, Type, Product; public string Company, Title, Description, Link = "", DetailTitle = "", DetailLink = ""; public DateTime Start, End; }
    public class Record { public int Number; public string Company, Badge, Terminal, Device, Time, Method, InOut; public DateTime Date; public bool Processed; }
    public class Device { public string Company; public string[] Fields; }
    public class User { public string Company; public string[] Fields; }
    public class Seed { public List<Company> Companies = new(); public List<Account> Accounts = new(); public List<Licence> Licences = new(); public List<Notification> Notifications = new(); public List<Record> Records = new(); }

    readonly Seed data;
    readonly List<Device> devices = new();
    readonly List<User> users = new();
    readonly object gate = new();
    int recordCounter;

    public AttendanceService(string seedPath)
    {
        var options = new JsonSerializerOptions { PropertyNameCaseInsensitive = true, IncludeFields = true };
        data = JsonSerializer.Deserialize<Seed>(File.ReadAllText(seedPath), options);
        foreach (var c in data.Companies) { c.Description = Clear(c.Description); c.Email = Clear(c.Email); }
        foreach (var a in data.Accounts) { a.Username = Clear(a.Username); a.Email = Clear(a.Email); a.FirstName = Clear(a.FirstName); a.LastName = Clear(a.LastName); a.Password = Clear(a.Password); }
        foreach (var n in data.Notifications) { n.Title = Clear(n.Title); n.Description = Clear(n.Description); }
        foreach (var r in data.Records) { r.Number = ++recordCounter; r.Time = Clear(r.Time); r.Processed = true; }
    }

    // ---- encodings shared with the clients ----
    public static string Clear(string text) => (text ?? "").Trim().Replace(".", ",").Replace("/", "Ç").Replace("#", "ü").Replace("\\", "{").Replace(":", "}").Replace("&", "+ECOMM+");
    public static string Rebuild(string text) => (text ?? "").Trim().Replace(",", ".").Replace("Ç", "/").Replace("ü", "#").Replace("{", "\\").Replace("}", ":").Replace("+ECOMM+", "&");
    public static string CustomHash(string text) =>
        string.Concat(MD5.HashData(Ansi.GetBytes(text + "\0")).Take(15).Select(b => b.ToString("X")));
    public static string StandardHash(string text) => Convert.ToHexString(MD5.HashData(Encoding.UTF8.GetBytes(text)));
    static string HashPassword(string password) => Convert.ToBase64String(MD5.HashData(Encoding.Unicode.GetBytes(password)));
    static string Day(DateTime date) => date.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture);
    static string Flag(bool value) => value ? "1" : "0";
    static string At(string[] values, int index) => index < values.Length ? values[index] : "";
    static string[] Fields(string row, int count) { var values = row.Split(Sep); return Enumerable.Range(0, count).Select(i => At(values, i)).ToArray(); }
    static string Row(params object[] fields) => string.Join(Sep, fields) + Sep;
    static bool Today(DateTime start, DateTime end) => start <= DateTime.Now && end >= DateTime.Now;

    public string Handle(string text, string body)
    {
        var bar = text.IndexOf('|');
        if (bar < 0) return "KO|Richiesta non valida";
        string head = text.Substring(0, bar), command = text.Substring(bar + 1);
        var f = command.Split('|');
        lock (gate)
        {
            if (head == "TCST") return f[0] == "~PRD" ? Timesheet(f) : "KO|Comando sconosciuto";
            string payload;
            if (head != CustomHash(command) && head != StandardHash(command)) payload = "KO|Codice di verifica non valido";
            else payload = Execute(f, body.Split('|'));
            return StandardHash(payload) + "|" + payload;
        }
    }

    string Execute(string[] f, string[] d) => f[0] switch
    {
        "~SCK" => "OK",
        "~CRE" => CompanyRegister(d),
        "~CRD" => data.Accounts.Any(a => a.Company == f[1] && a.Username == At(f, 3)) ? "OK|" + CompanyString(FindCompany(f[1])) : "KO|Utente non associato all'azienda",
        "~CRL" => "OK|" + string.Join(RowSep, data.Licences.Where(l => l.Company == f[1] && (At(f, 6) is "" or "0" || At(f, 6) == l.Product.ToString())
                                                                     && (At(f, 2) != "1" || Today(l.Start, l.Expire))).Select(LicenceString)),
        "~ARE" => AccountRegister(d),
        "~ACF" => WithAccount(At(d, 0), At(d, 1), a => { a.Verified = true; return "OK"; }),
        "~ALI" => WithAccount(At(d, 0), At(d, 1), a => Login(a, At(d, 2) == "1" ? At(f, 2) : null)),
        "~ALS" => AccountLoginStored(f),
        "~ARP" => AccountResetPassword(At(f, 1)),
        "~ACV" => WithAccount(At(d, 0), At(d, 1), a => { a.Password = At(d, 2); return "OK"; }),
        "~URD" => "OK|" + string.Join(RowSep, users.Where(u => u.Company == f[1] && (At(f, 2) == "" || u.Fields[1] == f[2] || u.Fields[5] == f[2])
                                                              && (At(f, 3) != "1" || u.Fields[2] == "1")).Select(u => Row(u.Fields))),
        "~USV" => UsersSave(f[1], At(f, 2)),
        "~RSS" => RecordSave(f),
        "~RED" => RecordsProcess(f[1]),
        "~DRE" => DeviceRegister(f),
        "~DCF" => WithDevice(f[1], At(f, 3), dev => { dev.Fields[6] = "1"; return "OK"; }),
        "~DRD" => "OK|" + string.Join(RowSep, devices.Where(dev => dev.Company == f[1] && (At(f, 2) == "" || dev.Fields[0] == f[2])).Select(dev => Row(dev.Fields))),
        "~DCV" => DevicesConvert(f[1], At(f, 2)),
        "~DSV" => WithDevice(f[1], At(f, 2), dev =>
        {
            (dev.Fields[1], dev.Fields[2], dev.Fields[7], dev.Fields[10], dev.Fields[9], dev.Fields[8]) = (f[3], f[4], f[5], f[6], f[7], f[8]);
            return "OK";
        }),
        "~NRD" => "OK|" + string.Join(RowSep, data.Notifications.Where(n => (f[1] == "" || n.Company == f[1]) && (At(f, 2) is "" or "-1" || At(f, 2) == n.Product.ToString())
                                                                          && (At(f, 3) != "1" || Today(n.Start, n.End))).Select(NotificationString)),
        _ => "KO|Comando sconosciuto"
    };

    Company FindCompany(string code) => data.Companies.FirstOrDefault(c => c.Code == code);

    string CompanyRegister(string[] d)
    {
        string description = At(d, 0), vat = At(d, 1), email = At(d, 4);
        if (description == "" || vat == "" || email == "") return "KO|Descrizione, partita IVA ed email sono obbligatorie";
        if (data.Companies.Any(c => c.Vat == vat)) return "KO|Partita IVA già registrata";
        if (data.Accounts.Any(a => a.Username == email || a.Email == email)) return "KO|Email già registrata";
        var number = data.Companies.Count + 1;
        while (FindCompany($"C{number:000}") != null) number++;
        var company = new Company { Code = $"C{number:000}", Description = description, Vat = vat, FirstName = At(d, 2), LastName = At(d, 3), Email = email, Terms = At(d, 7), Conditions = At(d, 8), Privacy = At(d, 9) };
        data.Companies.Add(company);
        data.Accounts.Add(new Account { Username = email, Company = company.Code, FirstName = At(d, 2), LastName = At(d, 3), Email = email, Password = At(d, 5), Level = 1 });
        return "OK|" + company.Code;
    }

    string AccountRegister(string[] d)
    {
        string email = At(d, 3);
        if (FindCompany(At(d, 0)) == null) return "KO|Azienda sconosciuta";
        if (email == "" || data.Accounts.Any(a => a.Username == email || a.Email == email)) return "KO|Email già registrata";
        data.Accounts.Add(new Account { Username = email, Company = At(d, 0), FirstName = At(d, 1), LastName = At(d, 2), Email = email, Password = At(d, 4) });
        return "OK|" + email;
    }

    string WithAccount(string username, string password, Func<Account, string> action)
    {
        var account = data.Accounts.FirstOrDefault(a => a.Username == username);
        if (account == null || account.Password != password) return "KO|Nome utente o password non validi";
        return action(account);
    }

    string Login(Account account, string savedClient)
    {
        if (savedClient != null) account.SavedClients.Add(savedClient);
        account.LastLogin = DateTime.Now;
        account.TotalLogin++;
        return "OK|" + AccountString(account);
    }

    string AccountLoginStored(string[] f)
    {
        string company = f[1], username = At(f, 2), clientName = At(f, 5);
        var account = data.Accounts.FirstOrDefault(a => a.Username == username && a.Company == company);
        if (account == null || !account.SavedClients.Contains(clientName)) return "KO|Accesso memorizzato non trovato";
        if (At(f, 3) != CustomHash($"{Rebuild(company)}|{Rebuild(username)}|{Rebuild(clientName)}|1")) return "KO|Codice client non valido";
        return Login(account, null);
    }

    string AccountResetPassword(string username)
    {
        var account = data.Accounts.FirstOrDefault(a => a.Username == username);
        if (account == null) return "KO|Utente sconosciuto";
        var password = RandomNumberGenerator.GetString("ABCDEFGHJKLMNPQRSTUVWXYZabcdefghijkmnpqrstuvwxyz23456789", 10);
        account.Password = Clear(HashPassword(password));
        Console.WriteLine($"~ARP: nuova password per {Rebuild(username)} inviata a {Rebuild(account.Email)}: {password}");
        return "OK|" + account.Email;
    }

    string UsersSave(string company, string rows)
    {
        if (FindCompany(company) == null) return "KO|Azienda sconosciuta";
        var count = 0;
        foreach (var row in rows.Split(RowSep, StringSplitOptions.RemoveEmptyEntries))
        {
            var fields = Fields(row, 6);
            users.RemoveAll(u => u.Company == company && u.Fields[0] == fields[0]);
            users.Add(new User { Company = company, Fields = fields });
            count++;
        }
        return "OK|" + count;
    }

    string RecordSave(string[] f)
    {
        if (FindCompany(f[1]) == null) return "KO|Azienda sconosciuta";
        if (!DateTime.TryParseExact(Rebuild(At(f, 5)), "yyyy-MM-dd", CultureInfo.InvariantCulture, DateTimeStyles.None, out var date)) return "KO|Data non valida";
        var record = new Record { Number = ++recordCounter, Company = f[1], Badge = At(f, 2), Terminal = At(f, 3), Device = At(f, 4), Date = date, Time = At(f, 6), Method = At(f, 7), InOut = At(f, 8) };
        data.Records.Add(record);
        return "OK|" + record.Number;
    }

    string RecordsProcess(string company)
    {
        if (FindCompany(company) == null) return "KO|Azienda sconosciuta";
        var pending = data.Records.Where(r => r.Company == company && !r.Processed).ToList();
        pending.ForEach(r => r.Processed = true);
        return "OK|" + pending.Count;
    }

    string DeviceRegister(string[] f)
    {
        if (FindCompany(f[1]) == null) return "KO|Azienda sconosciuta";
        if (devices.Any(dev => dev.Fields[0] == At(f, 2))) return "KO|Dispositivo già registrato";
        var index = devices.Count(dev => dev.Company == f[1]) + 1;
        // serial, index, description, -, model, HW version, verified, connection, address, port, address type, protocol,
        // purchase date, document, seller, reseller, licence: the order of Functions.DeviceCreateString
        devices.Add(new Device { Company = f[1], Fields = new[] { At(f, 2), index.ToString(), At(f, 3), "", At(f, 11), "0", "0", "0", "", "0", "0", "0", At(f, 4), At(f, 7), At(f, 5), At(f, 6), "" } });
        return "OK";
    }

    string WithDevice(string company, string serial, Func<Device, string> action)
    {
        var device = devices.FirstOrDefault(dev => dev.Company == company && dev.Fields[0] == serial);
        return device == null ? "KO|Dispositivo sconosciuto" : action(device);
    }

    string DevicesConvert(string company, string rows)
    {
        if (FindCompany(company) == null) return "KO|Azienda sconosciuta";
        var count = 0;
        foreach (var row in rows.Split(RowSep, StringSplitOptions.RemoveEmptyEntries))
        {
            var fields = Fields(row, 17);
            devices.RemoveAll(dev => dev.Fields[0] == fields[0]);
            devices.Add(new Device { Company = company, Fields = fields });
            count++;
        }
        return "OK|" + count;
    }

    // ---- record strings, in the field order of the matching Functions.*CreateString ----
    string CompanyString(Company c) => Row(c.Code, "", "0", c.Description, c.FirstName, c.LastName, c.Vat, "", c.Email, "", "", "", "", "", "", "", "", "", "", "", "",
                                           Day(c.Activated), "0", "0", "", c.Terms, c.Conditions, c.Privacy, "22}00", "06}00", "0", "0", "0");

    static string LicenceString(Licence l) => LicenceString(l, Sep);
    static string LicenceString(Licence l, string separator) =>
        string.Join(separator, l.Id, l.Company, l.Product, l.Serial, l.MaxUser, l.AssignedUser, Day(l.Start), Day(l.Expire), l.Key, l.Hash, Flag(l.Nfr), Flag(Today(l.Start, l.Expire))) + separator;

    string AccountString(Account a)
    {
        var licence = data.Licences.FirstOrDefault(l => l.Company == a.Company && Today(l.Start, l.Expire));
        var subscription = licence == null ? "0~~0~~0~0~1900-01-01~1900-01-01~~~0~0~" : LicenceString(licence, "~");
        return string.Join(Sep, a.Username, a.FirstName, a.LastName, a.Company, a.Email, Flag(a.Verified), a.Password, "", "0", a.Level, "0", "",
                           Day(a.Created), Clear(a.Created.ToString("yyyy-MM-dd HH:mm:ss")), Clear(a.LastLogin.ToString("yyyy-MM-dd HH:mm:ss")),
                           a.TotalLogin, "IT", "0", Clear(subscription));
    }

    static string NotificationString(Notification n) =>
        Row(n.Id, n.Company, n.Title, n.Description, n.Type, n.Product, "", n.Link, n.DetailTitle, n.DetailLink, Day(n.Start), Day(n.End), Flag(Today(n.Start, n.End)));

    // ---- altaRio: TCST|~PRD|company|VAT|from|to|user filter ----
    string Timesheet(string[] f)
    {
        var company = FindCompany(At(f, 1));
        if (company == null) return "KO|Azienda sconosciuta";
        if (Rebuild(company.Vat) != At(f, 2)) return "KO|Partita IVA non corrispondente all'azienda";
        if (!DateTime.TryParseExact(At(f, 3), "yyyy-MM-dd", CultureInfo.InvariantCulture, DateTimeStyles.None, out var from) ||
            !DateTime.TryParseExact(At(f, 4), "yyyy-MM-dd", CultureInfo.InvariantCulture, DateTimeStyles.None, out var to))
            return "KO|Date non valide";
        var filter = At(f, 5);
        var records = data.Records.Where(r => r.Company == company.Code && r.Date >= from && r.Date <= to && (filter == "" || Rebuild(r.Badge) == filter))
                                  .OrderBy(r => r.Date).ThenBy(r => Rebuild(r.Time));

        using var stream = new MemoryStream();
        using (var json = new Utf8JsonWriter(stream, new JsonWriterOptions { Indented = true, Encoder = JavaScriptEncoder.UnsafeRelaxedJsonEscaping }))
        {
            json.WriteStartObject();
            json.WriteString("Azienda", company.Code);
            json.WriteString("DaData", Day(from));
            json.WriteString("AData", Day(to));
            json.WriteStartArray("Timbrature");
            foreach (var r in records)
            {
                json.WriteStartObject();
                json.WriteNumber("Numero", r.Number);
                json.WriteString("Badge", Rebuild(r.Badge));
                json.WriteString("Data", Day(r.Date));
                json.WriteString("Ora", Rebuild(r.Time));
                json.WriteString("Terminale", Rebuild(r.Terminal));
                json.WriteString("Dispositivo", Rebuild(r.Device));
                json.WriteString("Causale", Rebuild(r.Method));
                json.WriteString("Verso", Rebuild(r.InOut));
                json.WriteEndObject();
            }
            json.WriteEndArray();
            json.WriteEndObject();
        }
        var text = Encoding.UTF8.GetString(stream.ToArray()).Replace("\"", "\\").Replace("\r\n", "+vbCrLf+").Replace("\n", "+vbCrLf+").Replace("\t", "+vbTab+");

        var key = SHA1.HashData(Encoding.Unicode.GetBytes(SharedKey));
        var iv = SHA1.HashData(Array.Empty<byte>());
        Array.Resize(ref key, 24);
        Array.Resize(ref iv, 8);
        using var des = TripleDES.Create();
        des.Key = key;
        return "OK|" + Convert.ToBase64String(des.EncryptCbc(Encoding.Unicode.GetBytes(text), iv));
    }
}
