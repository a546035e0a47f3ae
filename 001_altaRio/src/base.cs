using System;

namespace altaRio
{
    sealed class @base
    {
        internal enum debugModeType
        {
            NoDebug,
            LocalServer,
            LocalHost,
            DebugMode
        }

        // NoDebug (server di rilascio), salvo un'altra modalità nella variabile d'ambiente ALTARIO_DEBUG_MODE, per esempio LocalHost
        internal static debugModeType debugMode = Enum.TryParse(Environment.GetEnvironmentVariable("ALTARIO_DEBUG_MODE"), out debugModeType modo) ? modo : debugModeType.NoDebug;
    }
}
