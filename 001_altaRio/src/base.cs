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

        internal static debugModeType debugMode = debugModeType.LocalHost;
    }
}
