/*
 * Checks Registro's static event list and its events. Salva writes one formatted line per event,
 * creating the missing folders. NuovoEvento is raised for both a plain event and an error,
 * NuovoErrore only for the error.
 */
using System;
using System.Collections.Generic;
using System.IO;
using altaRio;
using Xunit;

public class RegistroTests
{
    [Fact]
    public void SalvaWritesOneLinePerEventCreatingTheFolderAndReplacingTheOlderFile()
    {
        string percorso = Path.Combine(Path.GetTempPath(), "altaRio-" + Guid.NewGuid().ToString("N"), "log", "registro.txt");
        // The list is static, so it is cleared first, leaving the file with exactly these two
        // lines.
        Registro.Eventi.Clear();
        Registro.AggiungiEvento(Registro.tipoLog.Evento, "Avvio", new DateTime(2026, 12, 1, 8, 0, 0));
        Registro.AggiungiEvento(Registro.tipoLog.Anomalia, "Badge sconosciuto\r\n0000009999", new DateTime(2026, 12, 1, 8, 30, 0));

        Registro.Salva(percorso);
        // Each line is "yyyy-MM-dd HH:mm:ss - Tipo: Messaggio", and the CR LF inside the message
        // becomes a single space.
        Assert.Equal(new[] { "2026-12-01 08:00:00 - Evento: Avvio", "2026-12-01 08:30:00 - Anomalia: Badge sconosciuto 0000009999" }, File.ReadAllLines(percorso));

        // After the first event is removed, saving to the same path leaves a single line, so Salva
        // replaces the file rather than appending to it.
        Registro.Eventi.RemoveAt(0);
        Registro.Salva(percorso);
        Assert.Equal(new[] { "2026-12-01 08:30:00 - Anomalia: Badge sconosciuto 0000009999" }, File.ReadAllLines(percorso));
    }

    [Fact]
    public void NuovoErroreFiresForAnErrorAndNotForAPlainEvent()
    {
        var eventi = new List<string>();
        var errori = new List<string>();
        Registro.NuovoEventoEventHandler suEvento = e => eventi.Add(e.Messaggio);
        Registro.NuovoErroreEventHandler suErrore = e => errori.Add(e.Messaggio);
        // The events are static, so the handlers are removed in finally. Otherwise they would keep
        // collecting messages from later tests.
        Registro.NuovoEvento += suEvento;
        Registro.NuovoErrore += suErrore;
        try
        {
            Registro.AggiungiEvento(Registro.tipoLog.Evento, "Download avviato", DateTime.Now);
            Registro.AggiungiEvento(Registro.tipoLog.Errore, "Server non raggiungibile", DateTime.Now);
        }
        finally
        {
            Registro.NuovoEvento -= suEvento;
            Registro.NuovoErrore -= suErrore;
        }
        Assert.Equal(new[] { "Download avviato", "Server non raggiungibile" }, eventi);
        Assert.Equal(new[] { "Server non raggiungibile" }, errori);
    }
}
