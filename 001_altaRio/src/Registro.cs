using System;
using System.Collections.Generic;

namespace altaRio
{
    public sealed class Registro
    {

        public delegate void NuovoEventoEventHandler(elementoLog sender);
        public static event NuovoEventoEventHandler NuovoEvento;

        public delegate void NuovoErroreEventHandler(elementoLog sender);
        public static event NuovoErroreEventHandler NuovoErrore;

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

        }

    }
}
