/*
 * Derives from ConvXmldocRoot and passes the field reference table to its base; the conversion
 * accepts any input as is.
 */
using System.Xml.Xsl;
using System.Xml.Serialization;
using System.Xml.Schema;

namespace ReflexClient.Common
{
    public class ConvXmldocListeGroupes : ConvXmldocRoot
    {
        public ConvXmldocListeGroupes(dsListeConfig.dtListeChampDataTable p_dt_ChampRef)
            :base (p_dt_ChampRef)
        {
        }

        /// <summary>
        /// Leaves p_Serial and p_Version untouched and always returns true.
        /// </summary>
        public override bool Convertir(ref string p_Serial, ref int p_Version)
        {
            // Cleared so no earlier message remains after this success.
            ErrorMsg = string.Empty;
            return true;
        }

    }
}
