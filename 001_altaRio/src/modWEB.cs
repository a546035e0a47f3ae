/*
 * Chooses the base address of the remote service from the debug mode that @base reads once from
 * ALTARIO_DEBUG_MODE.
 */
using System;

namespace altaRio
{
    sealed class modWEB
    {
        private const string debugURI = "";
        private const string releaseURI = "";

        private const string uriLocalServer = "http://cloud.attendance.example/api/ak";
        private const string uriLocalHost = "https://localhost:44399/api/ak";
        private const string uriRelease = "https://www.attendance.example/api/ak";

        /// <summary>
        /// Evaluated on each access. Export appends its own path segment to this value.
        /// </summary>
        public static string serverURI
        {
            get
            {
                string URL = uriRelease;
                try
                {
                    // NoDebug, and any mode without its own case such as DebugMode, keep the
                    // release address set above. LocalServer and LocalHost switch to their own
                    // endpoints.
                    switch (@base.debugMode)
                    {
                        case @base.debugModeType.NoDebug:
                            URL = uriRelease;
                            break;
                        case @base.debugModeType.LocalServer:
                            URL = uriLocalServer;
                            break;
                        case @base.debugModeType.LocalHost:
                            URL = uriLocalHost;
                            break;
                    }
                }
                catch(Exception e)
                {
                    //default (niente)
                }
                return URL;
            } 
        }

    }
}
