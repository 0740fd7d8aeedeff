/*
 * Sets the shape of a converter that brings a list document's serialized settings up to date:
 * Convertir receives the serial text and its version by reference, so it can rewrite both, and
 * answers success as a bool, with ErrorMsg for a failure. Each list (companies, contacts,
 * opportunities, announcements, absences) has its own subclass, built on that list's field table.
 * Every subclass shown clears ErrorMsg and returns true, leaving the text and version as they
 * came.
 */
namespace ReflexClient.Common
{
    /// <summary>
    /// Brings the serialized settings of a list document up to the current version; each list has
    /// its own converter built on the list's field table.
    /// </summary>
    public abstract class ConvXmldocRoot
    {
        /// <summary>
        /// The list's field table, given at construction, for the subclasses to read during a
        /// conversion.
        /// </summary>
        protected dsListeConfig.dtListeChampDataTable _dt_ChampRef;

        /// <summary>
        /// Starts empty and is cleared at the start of every Convertir shown.
        /// </summary>
        public string ErrorMsg { get; set; } = "";

        protected ConvXmldocRoot(dsListeConfig.dtListeChampDataTable p_dt_ChampRef)
        {
            _dt_ChampRef = p_dt_ChampRef;
        }

        /// <summary>
        /// Both arguments are input and output: callers read p_Serial and p_Version back after the
        /// call.
        /// </summary>
        public abstract bool Convertir(ref string p_Serial, ref int p_Version);
    }

    public class ConvXmldocListeSocietes : ConvXmldocRoot
    {
        public ConvXmldocListeSocietes(dsListeConfig.dtListeChampDataTable p_dt_ChampRef) : base(p_dt_ChampRef)
        {
        }

        public override bool Convertir(ref string p_Serial, ref int p_Version)
        {
            ErrorMsg = string.Empty;
            return true;
        }
    }

    public class ConvXmldocListeContacts : ConvXmldocRoot
    {
        public ConvXmldocListeContacts(dsListeConfig.dtListeChampDataTable p_dt_ChampRef) : base(p_dt_ChampRef)
        {
        }

        public override bool Convertir(ref string p_Serial, ref int p_Version)
        {
            ErrorMsg = string.Empty;
            return true;
        }
    }

    public class ConvXmldocListeOpportunites : ConvXmldocRoot
    {
        public ConvXmldocListeOpportunites(dsListeConfig.dtListeChampDataTable p_dt_ChampRef) : base(p_dt_ChampRef)
        {
        }

        public override bool Convertir(ref string p_Serial, ref int p_Version)
        {
            ErrorMsg = string.Empty;
            return true;
        }
    }

    public class ConvXmldocListeAnnonces : ConvXmldocRoot
    {
        public ConvXmldocListeAnnonces(dsListeConfig.dtListeChampDataTable p_dt_ChampRef) : base(p_dt_ChampRef)
        {
        }

        public override bool Convertir(ref string p_Serial, ref int p_Version)
        {
            ErrorMsg = string.Empty;
            return true;
        }
    }

    public class ConvXmldocListeAbsences : ConvXmldocRoot
    {
        public ConvXmldocListeAbsences(dsListeConfig.dtListeChampDataTable p_dt_ChampRef) : base(p_dt_ChampRef)
        {
        }

        public override bool Convertir(ref string p_Serial, ref int p_Version)
        {
            ErrorMsg = string.Empty;
            return true;
        }
    }
}
