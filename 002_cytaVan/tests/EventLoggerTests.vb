Imports cytaVan.EventLogger

Public Class EventLoggerTests

    <Fact>
    Public Sub AddKeepsEntriesAtOrBelowTheLevelOnly()
        ' Info is the threshold: entries at Info and ERROR are kept, while a Debug entry is
        ' refused.
        Dim logger As New EventLoggerEngine(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N")), EventLogLevel.Info)
        Assert.True(logger.Add("Avvio", EventLogType.General, EventLogLevel.Info).Result)
        Assert.True(logger.Add("Errore lettura", EventLogType.Device, EventLogLevel.ERROR, "07").Result)

        Dim refused = logger.Add("Dettaglio", EventLogType.Device, EventLogLevel.Debug)
        ' A filtered entry gives Result False with Error False, which tells filtering apart from a
        ' failure.
        Assert.False(refused.Result)
        Assert.False(refused.Error)
        Assert.DoesNotContain(logger.Logs, Function(l) l.Description = "Dettaglio")
        ' The fourth argument given to Add, "07", becomes the part after the 'x' in the ID of the
        ' kept entry.
        Assert.Equal("04x07", logger.Logs.Last().ID)
    End Sub

    <Fact>
    Public Sub SaveWritesOnlyWhatIsNewAndExportAlwaysWrites()
        Dim logger As New EventLoggerEngine(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N")))
        logger.Add("Timbratura salvata", EventLogType.Record, EventLogLevel.Result)

        Assert.True(logger.Save().Result)
        Dim lines = IO.File.ReadAllLines(logger.Settings.FilePath)
        Assert.Contains(lines, Function(l) l.EndsWith("Result: Timbratura salvata"))
        ' A second Save with nothing added writes nothing and reports it in Description. Export
        ' writes the kept entries again, even after the file has been deleted.
        Assert.Equal("Nessun nuovo log da scrivere", logger.Save().Description)

        IO.File.Delete(logger.Settings.FilePath)
        Assert.True(logger.Export().Result)
        Assert.Contains(IO.File.ReadAllLines(logger.Settings.FilePath), Function(l) l.EndsWith("Result: Timbratura salvata"))
    End Sub

    <Fact>
    Public Sub SaveAndExportWriteTheLastKeptEntryOnceWhenTheClosingEntryIsFiltered()
        ' At level Result, both the ERROR entry and the Result entry are kept. The closing text
        ' passed to Save is filtered out, so the file holds two lines, and the Export that follows
        ' Save does not repeat the last entry.
        Dim logger As New EventLoggerEngine(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N")), EventLogLevel.Result)
        logger.Add("Lettura badge 0000001001 fallita", EventLogType.Device, EventLogLevel.ERROR)
        logger.Add("Timbrature inviate: 3", EventLogType.Record, EventLogLevel.Result)

        Assert.True(logger.Save("Chiusura turno").Result)
        Assert.Equal(2, IO.File.ReadAllLines(logger.Settings.FilePath).Length)
        Assert.True(logger.Export().Result)
        Assert.Equal(2, IO.File.ReadAllLines(logger.Settings.FilePath).Length)
    End Sub

End Class
