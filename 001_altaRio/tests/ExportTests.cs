/*
 * Exercises Export.DownloadToJSON for one company in October 2026: the badge filter, the file name
 * and its numbering in the target folder, the one-month range used when the start is not before
 * the end, and two failures (a VAT number that does not match, another shared key). Both failures
 * return an empty string and create no folder. Badge pulls the badge numbers out of the returned
 * JSON in order. NuovaCartella gives each test a new GUID-named temp folder, so the file tests
 * start empty.
 */
using System;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using altaRio;
using altaRio.Cartellino;
using Xunit;

// Cartellino.Export.DownloadToJSON against the web service stand-in and its seed company.
public class ExportTests
{
    const string Azienda = "C001", PartitaIVA = "01234567890";
    static readonly DateTime Ottobre = new DateTime(2026, 10, 1), FineOttobre = new DateTime(2026, 10, 31);

    static string NuovaCartella() => Path.Combine(Path.GetTempPath(), "altaRio-" + Guid.NewGuid().ToString("N"));
    /// <summary>
    /// The pattern expects the indented spacing "Badge": "digits", so different JSON formatting
    /// would make it match nothing.
    /// </summary>
    static string[] Badge(string json) => Regex.Matches(json, "\"Badge\": \"(\\d+)\"").Cast<Match>().Select(m => m.Groups[1].Value).ToArray();

    [Fact]
    public void DownloadGivesTheMonthsRecordsAndOnlyTheFilteredBadge()
    {
        string json = Export.DownloadToJSON(Azienda, PartitaIVA, Ottobre, FineOttobre);
        Assert.Contains("\"Azienda\": \"C001\"", json);
        Assert.Contains("\r\n", json);
        // October holds three records, two for badge 0000001001 and one for 0000001002, in the
        // order the JSON lists them.
        Assert.Equal(new[] { "0000001001", "0000001001", "0000001002" }, Badge(json));

        Assert.Equal(new[] { "0000001002" }, Badge(Export.DownloadToJSON(Azienda, PartitaIVA, Ottobre, FineOttobre, "0000001002")));
    }

    [Fact]
    public void FileGetsTheDefaultNameThenANumberUnlessOverwritten()
    {
        string cartella = NuovaCartella();
        string json = Export.DownloadToJSON(Azienda, PartitaIVA, Ottobre, FineOttobre, "0000001001", cartella);
        // The default name is Cartellino_, the company, the badge and the yyyyMM of both dates,
        // and the file holds exactly the returned string.
        Assert.Equal(json, File.ReadAllText(Path.Combine(cartella, "Cartellino_C001_0000001001_202610-202610.json")));

        Export.DownloadToJSON(Azienda, PartitaIVA, Ottobre, FineOttobre, "0000001001", cartella);
        // A second download with the same name keeps the first file and writes a copy with the
        // suffix _001.
        Assert.True(File.Exists(Path.Combine(cartella, "Cartellino_C001_0000001001_202610-202610_001.json")));

        File.WriteAllText(Path.Combine(cartella, "Cartellino_C001_0000001001_202610-202610.json"), "vecchio");
        // With the last argument true the existing file is replaced. Two files in the folder show
        // that no _002 copy was added.
        Export.DownloadToJSON(Azienda, PartitaIVA, Ottobre, FineOttobre, "0000001001", cartella, "", true);
        Assert.Equal(json, File.ReadAllText(Path.Combine(cartella, "Cartellino_C001_0000001001_202610-202610.json")));
        Assert.Equal(2, Directory.GetFiles(cartella).Length);
    }

    [Fact]
    public void FromNotBeforeToGivesOneMonthFromFrom()
    {
        string cartella = NuovaCartella();
        // With 1 November after 1 October, AData becomes 30 November, so the range is the whole
        // month from the start date. The seventh argument sets the file name.
        string json = Export.DownloadToJSON(Azienda, PartitaIVA, new DateTime(2026, 11, 1), new DateTime(2026, 10, 1), "", cartella, "novembre.json");
        Assert.Contains("\"AData\": \"2026-11-30\"", json);
        Assert.Equal(3, Badge(json).Length);
        Assert.True(File.Exists(Path.Combine(cartella, "novembre.json")));
    }

    [Fact]
    public void WrongVATNumberGivesNothingAndAKOEvent()
    {
        string cartella = NuovaCartella();
        // On failure nothing is returned and the target folder is not created.
        Assert.Equal("", Export.DownloadToJSON(Azienda, "99999999999", Ottobre, FineOttobre, "", cartella));
        Assert.False(Directory.Exists(cartella));

        Registro.elementoLog evento = Registro.Eventi.Last();
        Assert.StartsWith("Download cartellino non riuscito.", evento.Messaggio);
        // The logged message starts with a fixed prefix and names the VAT number as the cause.
        Assert.Contains("Partita IVA", evento.Messaggio);
    }

    [Fact]
    public void AnotherSharedKeyGivesNothingAnErrorAndNoFile()
    {
        // The test switches the key variable to another value. The finally block restores the old
        // value, and a null value removes the variable, so later tests use the usual key.
        string cartella = NuovaCartella(), chiave = Environment.GetEnvironmentVariable("ALTARIO_CHIAVE_CONDIVISA");
        Environment.SetEnvironmentVariable("ALTARIO_CHIAVE_CONDIVISA", "ALTRA_CHIAVE");
        try
        {
            Assert.Equal("", Export.DownloadToJSON(Azienda, PartitaIVA, Ottobre, FineOttobre, "", cartella));
        }
        finally
        {
            Environment.SetEnvironmentVariable("ALTARIO_CHIAVE_CONDIVISA", chiave);
        }
        Assert.False(Directory.Exists(cartella));
        // This failure is logged with type Errore.
        Assert.Equal(Registro.tipoLog.Errore, Registro.Eventi.Last().Tipo);
    }
}
