/*
 * Keeps an in-memory application log and notifies listeners as entries arrive. AggiungiEvento
 * appends each entry to the shared static list Eventi. It then raises NuovoEvento for every entry,
 * and NuovoErrore as well for Errore entries. Salva later writes the whole list to a text file.
 */
using System;
using System.Collections.Generic;
using System.IO;

namespace altaRio
{
    public sealed class Registro
    {

        public delegate void NuovoEventoEventHandler(elementoLog sender);
        public static event NuovoEventoEventHandler NuovoEvento;

        public delegate void NuovoErroreEventHandler(elementoLog sender);
        public static event NuovoErroreEventHandler NuovoErrore;

        /// <summary>
        /// Entries stay in insertion order and nothing here removes them, so Salva writes
        /// everything logged since startup.
        /// </summary>
        public static List<elementoLog> Eventi = new List<elementoLog>();

        public enum tipoLog
        {
            Evento = 1,
            Anomalia = 2,
            Errore = 3
        }

        public struct elementoLog
        {
            public string Messaggio;
            public tipoLog Tipo;
            public DateTime Data;
        }
        
        public static void AggiungiEvento(tipoLog Tipo, string Messaggio, DateTime Data)
        {
            AggiungiEvento(new elementoLog { Tipo = Tipo, Messaggio = Messaggio, Data = Data });
        }

        public static void AggiungiEvento(elementoLog Evento)
        {
            // An exception from a handler is swallowed and the entry stays in Eventi. If
            // NuovoEvento throws, NuovoErrore is not raised.
            try
            {

                Eventi.Add(Evento);

                if (NuovoEvento != null)
                {
                    NuovoEvento(Evento);
                }

                if (Evento.Tipo == tipoLog.Errore)
                {
                    if (NuovoErrore != null)
                    {
                        NuovoErrore(Evento);
                    }
                }
            }
            catch (Exception ex)
            {
                //niente
            }
        }


        public static void Salva(string Percorso)
        {
            try
            {
                string Cartella = Path.GetDirectoryName(Path.GetFullPath(Percorso));
                if (!Directory.Exists(Cartella))
                    Directory.CreateDirectory(Cartella);

                // Overwrites the file with one line per entry, shaped like "yyyy-MM-dd HH:mm:ss -
                // Errore: text". Line breaks inside messages are turned into spaces.
                using (StreamWriter sw = new StreamWriter(Percorso, false))
                    foreach (elementoLog Evento in Eventi)
                        sw.WriteLine(String.Format("{0:yyyy-MM-dd HH:mm:ss} - {1}: {2}", Evento.Data, Evento.Tipo, Evento.Messaggio.Replace("\r\n", " ")));
            }
            catch (Exception ex)
            {
                // The failure is added to Eventi but is not written to disk.
                AggiungiEvento(new elementoLog { Tipo = tipoLog.Errore, Messaggio = "Errore nel salvataggio del registro.\r\n" + ex.Message, Data = DateTime.Now });
            }
        }

    }
}
