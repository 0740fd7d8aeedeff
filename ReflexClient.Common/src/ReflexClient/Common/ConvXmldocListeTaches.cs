/*
 * ConvXmldocRoot subclass that forwards the field reference table to the base and treats every
 * input as already converted.
 */
using System.Xml.Xsl;
using System.Xml.Serialization;
using System.Xml.Schema;

namespace ReflexClient.Common
{
    public class ConvXmldocListeTaches : ConvXmldocRoot
    {
        public ConvXmldocListeTaches(dsListeConfig.dtListeChampDataTable p_dt_ChampRef)
            :base (p_dt_ChampRef)
        {
        }

        /// <summary>
        /// Success comes back unconditionally; the ref string and version are not touched.
        /// </summary>
        public override bool Convertir(ref string p_Serial, ref int p_Version)
        {

            // Emptied to match the success reported on the next line.
            ErrorMsg = string.Empty;
            return true;
        }

    }
}
