/*
 * Builds on ConvXmldocRoot, forwarding the field reference table; converting accepts the
 * serialized text and version without change.
 */
using System.Xml.Xsl;
using System.Xml.Serialization;
using System.Xml.Schema;

namespace ReflexClient.Common
{
    public class ConvXmldocListeRdv : ConvXmldocRoot
    {
        public ConvXmldocListeRdv(dsListeConfig.dtListeChampDataTable p_dt_ChampRef)
            :base (p_dt_ChampRef)
        {
        }

        /// <summary>
        /// Never alters p_Serial or p_Version, so callers keep their input and get true back.
        /// </summary>
        public override bool Convertir(ref string p_Serial, ref int p_Version)
        {

            // Reset so a message from an earlier call does not linger.
            ErrorMsg = string.Empty;
            return true;
        }

    }
}
