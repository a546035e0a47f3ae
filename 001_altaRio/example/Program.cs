using System;
using System.Globalization;
using System.IO;
using System.Linq;
using altaRio;
using altaRio.Cartellino;

// Esempio: scarica il cartellino di un'azienda in un file JSON e stampa il registro degli eventi.
// Uso: mono altaRio.Example.exe azienda partitaIVA daData aData [badge] cartella   (date yyyy-MM-dd)
static class Program
{
    static int Main(string[] args)
    {
        if (args.Length < 5)
        {
            Console.WriteLine("Uso: altaRio.Example.exe azienda partitaIVA daData aData [badge] cartella");
            return 2;
        }
        DateTime daData = DateTime.ParseExact(args[2], "yyyy-MM-dd", CultureInfo.InvariantCulture);
        DateTime aData = DateTime.ParseExact(args[3], "yyyy-MM-dd", CultureInfo.InvariantCulture);
        string badge = args.Length > 5 ? args[4] : "";
        string cartella = Path.GetFullPath(args[args.Length - 1]);

        string cartellino = Export.DownloadToJSON(args[0], args[1], daData, aData, badge, cartella);

        foreach (Registro.elementoLog evento in Registro.Eventi)
            Console.WriteLine("{0:yyyy-MM-dd HH:mm:ss} {1}: {2}", evento.Data, evento.Tipo, evento.Messaggio.Replace("\r\n", " "));

        if (cartellino.Length == 0)
            return 1;
        FileInfo file = new DirectoryInfo(cartella).GetFiles("*.json").OrderByDescending(f => f.LastWriteTimeUtc).First();
        Console.WriteLine("File: " + file.FullName);
        return 0;
    }
}
