/*
 * Reads settings from the common folder through a claXmlIniManager as soon as it is constructed.
 * The manager exists only for the duration of each Load call.
 */
using CalreVo.Kernel;

namespace ReflexClient.Common
{
    public class claGlobalSettings
    {
        public claGlobalSettings()
        {
            Load();
        }

        ~claGlobalSettings()
        {
        }

        private claXmlIniManager m_XmlIniManager;

        private const string ctTrace = "trace";
        private const string ctTraceGeolocalisationWeb = "trace_geolocalisation_web";

        /// <summary>
        /// Each call creates a fresh manager, loads from the common folder and then drops the
        /// reference, so nothing loaded stays reachable through this object.
        /// </summary>
        public void Load()
        {
            this.m_XmlIniManager = new claXmlIniManager();

            m_XmlIniManager.Load_CommonFolder();
            m_XmlIniManager = null;
        }
    }
}
