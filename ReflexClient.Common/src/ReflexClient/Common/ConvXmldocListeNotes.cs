/*
 * Subclass of ConvXmldocRoot whose constructor only forwards the field reference table, and whose
 * conversion changes nothing.
 */
using System.Xml.Xsl;
using System.Xml.Serialization;
using System.Xml.Schema;

namespace ReflexClient.Common
{
    public class ConvXmldocListeNotes : ConvXmldocRoot
    {
        public ConvXmldocListeNotes(dsListeConfig.dtListeChampDataTable p_dt_ChampRef)
            :base (p_dt_ChampRef)
        {
        }

        /// <summary>
        /// Both ref arguments come back exactly as passed in, and the result is always true.
        /// </summary>
        public override bool Convertir(ref string p_Serial, ref int p_Version)
        {
            // An empty ErrorMsg goes with the true result below.
            ErrorMsg = string.Empty;
            return true;
        }

    }
}
