/*
 * Downloads a company's attendance card for a date span from the remote service, decrypts the
 * reply and can write it to a JSON file. The one static method runs three stages in order. First
 * it fixes up the date span. Then it sends a single GET request and reads the OK/KO reply. Last,
 * it saves the text only if the local flag Connesso was set by a successful decrypt. Outcomes are
 * logged through Registro instead of thrown, and the decrypted text is returned.
 */
using System;
using System.Linq;
using System.Net;
using System.IO;
using System.Runtime.InteropServices;
using Microsoft.VisualBasic;

namespace altaRio.Cartellino
{
    public class Export
    {
        public Export()
        {

        }

        /// <summary>
        /// An empty Percorso means nothing is written. An empty NomeFile means a name is built from
        /// the parameters. Sovrascrivi chooses between replacing an existing file and picking a new
        /// numbered name.
        /// </summary>
        public static string DownloadToJSON(string CodiceAzienda, string PartitaIVA, DateTime DaData, DateTime aData, string FiltroUtente = "", string Percorso = "", string NomeFile = "", Boolean Sovrascrivi = false)
        {
            // RSP stays empty unless the OK branch decrypts successfully, so callers get an empty
            // string on every download failure. Connesso gates the save stage.
            String RSP = "";
            Boolean Connesso = false;

            try
            {
                // When the start is not before the end, the end becomes one month after the start
                // minus one day, so a start on the 10th gives an end on the 9th of the next month.
                // Equal dates are widened the same way.
                if (DateTime.Compare(DaData, aData) >= 0)
                {
                    aData = DateAndTime.DateAdd(DateInterval.Month, 1, DaData);
                    aData = DateAndTime.DateAdd(DateInterval.Day, -1, aData);
                }
            }
            catch (Exception e)
            {
                // This entry goes straight into the list, so it raises neither NuovoEvento nor
                // NuovoErrore.
                Registro.Eventi.Add(new Registro.elementoLog { Tipo = Registro.tipoLog.Errore, Messaggio = "Controllo date non riuscito", Data = DateTime.Now });
            }

            
            // reperimento dati
            try
            {

                // Parameters are joined with pipes and the dates are sent as yyyy-MM-dd.
                // FiltroUtente is appended even when it is empty.
                String URL = String.Format("~PRD|{0}|{1}|{2}|{3}|{4}", CodiceAzienda, PartitaIVA, DaData.ToString("yyyy-MM-dd"), aData.ToString("yyyy-MM-dd"), FiltroUtente);
                URL = modWEB.serverURI + "/TCST|" + URL;
                // effettua la chiamata e legge i dati restituiti

                try
                {

                    String Response = "";

                    Uri SiteUri = new Uri(URL);

                    // Only http and https are requested. Any other scheme leaves Response empty,
                    // which splits into one empty element, matches no case and leaves Connesso
                    // false.
                    if (SiteUri.Scheme == Uri.UriSchemeHttp)
                    {
                        HttpWebRequest req = (HttpWebRequest)WebRequest.Create(SiteUri);
                        req.Method = "GET";
                        req.ContentType = "text";
                        using (HttpWebResponse resp = (HttpWebResponse)req.GetResponse())
                        using (StreamReader read = new StreamReader(resp.GetResponseStream()))
                            Response = read.ReadToEnd();
                    }
                    else if (SiteUri.Scheme == Uri.UriSchemeHttps)
                    {
                        HttpWebRequest req = (HttpWebRequest)WebRequest.Create(SiteUri);
                        req.Method = "GET";
                        req.ContentType = "text";
                        using (HttpWebResponse resp = (HttpWebResponse)req.GetResponse())
                        using (StreamReader read = new StreamReader(resp.GetResponseStream()))
                            Response = read.ReadToEnd();
                    }

                    // Strips one surrounding quote on each side, so a quoted body "OK|data"
                    // becomes OK|data before splitting.
                    if (Response.StartsWith("\""))
                        Response = Response.Substring(1);

                    if (Response.EndsWith("\""))
                        Response = Response.Substring(0, Response.Length - 1);

                    // estrazione dati
                    String[] Dati = Response.Split('|');

                    if (Dati.Count() > 0)
                    {

                        switch (Dati[0])
                        {
                            // If Dati[1] is missing, or DecryptData throws on bad Base64 or a
                            // wrong key, the catch below resets Connesso to false even though it
                            // was set to true first.
                            case "OK":
                                Connesso = true;
                                clsCryptoService crp = new clsCryptoService(Environment.GetEnvironmentVariable("ALTARIO_CHIAVE_CONDIVISA"));
                                // The key comes from the ALTARIO_CHIAVE_CONDIVISA environment
                                // variable. After decryption, each backslash becomes a double
                                // quote and the +vbCrLf+ and +vbTab+ markers become CRLF and a
                                // tab.
                                RSP = crp.DecryptData(Dati[1]).Replace("\\", "\"").Replace("+vbCrLf+", "\r\n").Replace("+vbTab+", "\t");
                                Registro.AggiungiEvento(new Registro.elementoLog { Tipo = Registro.tipoLog.Evento, Messaggio = "Download cartellino completato correttamente.", Data = DateTime.Now });
                                break;
                            case "KO":
                                Connesso = false;
                                Registro.AggiungiEvento(new Registro.elementoLog { Tipo = Registro.tipoLog.Evento, Messaggio = String.Format("Download cartellino non riuscito. {0}", (Dati.Count() > 1 && Dati[1].Length > 0 ? "\r\n" + Dati[1] : "")), Data = DateTime.Now });
                                break;
                        }

                    }

                }
                catch (Exception e)
                {
                    // Network, HTTP status, parsing and decryption failures all end here, so no
                    // file is written.
                    Connesso = false;
                    Registro.AggiungiEvento(new Registro.elementoLog { Tipo = Registro.tipoLog.Errore, Messaggio = "Errore nel contattare il server\r\n" + e.Message, Data = DateTime.Now });
                }
            }
            catch (System.Net.HttpListenerException e)
            {
                // These outer handlers only see failures that happen before the request, such as
                // building the URL from serverURI.
                Registro.AggiungiEvento(new Registro.elementoLog { Tipo = Registro.tipoLog.Errore, Messaggio = "Errore nel contattare il server\r\n" + e.Message, Data = DateTime.Now });
            }
            catch (Exception ex)
            {
                Registro.AggiungiEvento(new Registro.elementoLog { Tipo = Registro.tipoLog.Errore, Messaggio = "Errore nel contattare il server\r\n" + ex.Message, Data = DateTime.Now });
            }


            // salvataggio (nel caso di connessione riuscita)
            try
            {
                // Saving needs both a decrypted reply and a folder. The returned text does not
                // depend on whether saving succeeds.
                if (Connesso && Percorso.Length > 0)
                {

                    try
                    {
                        if (!Directory.Exists(Percorso))
                            Directory.CreateDirectory(Percorso);
                    }
                    catch (Exception e)
                    {
                        Registro.AggiungiEvento(new Registro.elementoLog { Tipo = Registro.tipoLog.Errore, Messaggio = "Impossibile creare il percorso specificato\r\n" + e.Message, Data = DateTime.Now });
                        Connesso = false;
                    }

                    if (Connesso) // continua se ok
                    {
                        // preparazione del nome del file
                        if (NomeFile.Length == 0)
                            NomeFile = String.Format("Cartellino_{0}_{1}{2}-{3}.json", CodiceAzienda, FiltroUtente.Length > 0 ? FiltroUtente + "_" : "", DaData.ToString("yyyyMM"), aData.ToString("yyyyMM"));

                        // NomeFileRif may be swapped for a numbered name, while NomeFile keeps the
                        // requested name for the log message.
                        String NomeFileRif = NomeFile;
                        // file già esistente
                        if (File.Exists(Path.Combine(Percorso, NomeFileRif)))
                            if (Sovrascrivi)
                            {
                                try
                                {
                                    // If the delete fails, the error is logged and the write below
                                    // is still attempted under the same name.
                                    File.Delete(Path.Combine(Percorso, NomeFileRif));
                                    Registro.AggiungiEvento(new Registro.elementoLog { Tipo = Registro.tipoLog.Evento, Messaggio = String.Format("Il file [{0}] è stato eliminato.", NomeFileRif), Data = DateTime.Now });
                                }
                                catch (Exception e)
                                {
                                    Registro.AggiungiEvento(new Registro.elementoLog { Tipo = Registro.tipoLog.Errore, Messaggio = "Errore nella cancellazione del file precedente.\r\n" + e.Message, Data = DateTime.Now });
                                }
                            }
                            else
                            {
                                bool Disponibile = false;

                                String NomeBase, Estensione;
                                // A .json suffix is matched case-insensitively and its case is
                                // kept, so Report.JSON gives base Report and extension JSON. Any
                                // other name keeps its full text as the base and gets json.
                                if (NomeFileRif.Length >= 5 && NomeFileRif.Substring(NomeFileRif.Length - 5, 5).ToLower() == ".json")
                                {
                                    NomeBase = NomeFileRif.Substring(0, NomeFileRif.Length - 5);
                                    Estensione = NomeFileRif.Substring(NomeFileRif.Length - 4, 4);
                                }
                                else
                                {
                                    NomeBase = NomeFileRif;
                                    Estensione = "json";
                                }

                                int Progressivo = 1;
                                do
                                {
                                    // Tries base_001.ext, then base_002.ext and so on until a free
                                    // name is found. Past 999 the number grows to four digits.
                                    string NewName = String.Format("{0}_{1}.{2}", NomeBase, Progressivo.ToString("000"), Estensione);
                                    Disponibile = !File.Exists(Path.Combine(Percorso, NewName));
                                    if (Disponibile)
                                        NomeFileRif = NewName;

                                    Progressivo++;
                                } while (!Disponibile);

                                Registro.AggiungiEvento(new Registro.elementoLog { Tipo = Registro.tipoLog.Evento, Messaggio = String.Format("File [{0}] già esistente, il nuovo file verrà chiamato [{1}].", NomeFile, NomeFileRif), Data= DateTime.Now });

                            }

                        if (Connesso) // continua se ok
                        {
                            try
                            {
                                using (StreamWriter sw = new StreamWriter(Path.Combine(Percorso, NomeFileRif)))
                                    sw.Write(RSP);
                                Registro.AggiungiEvento(new Registro.elementoLog { Tipo = Registro.tipoLog.Evento, Messaggio = String.Format("Scrittura file completata correttamente.{0}File disponibile in:{1}{2}", "\r\n", "\r\n", Percorso), Data = DateTime.Now });
                            }
                            catch (Exception e)
                            {
                                Registro.AggiungiEvento(new Registro.elementoLog { Tipo = Registro.tipoLog.Errore, Messaggio = "Errore nella scrittura del file.\r\n" + e.Message, Data = DateTime.Now });
                            }
                        }
                    }

                }
            }
            catch (Exception ex)
            {
                Registro.AggiungiEvento(new Registro.elementoLog { Tipo = Registro.tipoLog.Errore, Messaggio = "Errore nella scrittura del file.\r\n" + ex.Message, Data = DateTime.Now });
            }

            return RSP;
        }



    }
}
