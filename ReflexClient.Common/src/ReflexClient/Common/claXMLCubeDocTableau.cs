/*
 * Every member is an auto-property with no check and no link to another, so any consistency
 * between them is left to the code that sets them. Strings start empty rather than null. Flags,
 * numbers and dates take their type defaults of false, 0 and DateTime.MinValue.
 */
using System;

namespace ReflexClient.Common
{
    /// <summary>
    /// Table options of a cube document: report totals, period filters and the selections
    /// proper to quote, order and opportunity cubes. The names follow the controls that edit them.
    /// </summary>
    public class claXMLCubeDocTableau
    {
        public bool chk_Sum_C_Report { get; set; }
        public bool chk_Repartition_C_Report { get; set; }
        public bool chk_Cum_C_Report { get; set; }
        public bool chk_RepartitionCum_C_Report { get; set; }
        public bool chk_Sum_R_Report { get; set; }
        public bool chk_Score_R_Report { get; set; }

        /// <summary>
        /// Each period level, from year down to day, has a start and end pair kept as text. They
        /// are not parsed here, so an end before its start is stored as is.
        /// </summary>
        public string txt_FiltreAnneeDeb { get; set; } = "";
        public string txt_FiltreAnneeFin { get; set; } = "";
        public string txt_FiltreTrimestreDeb { get; set; } = "";
        public string txt_FiltreTrimestreFin { get; set; } = "";
        public string txt_FiltreMoisDeb { get; set; } = "";
        public string txt_FiltreMoisFin { get; set; } = "";
        public string txt_FiltreSemDeb { get; set; } = "";
        public string txt_FiltreSemFin { get; set; } = "";
        public string txt_FiltreJourDeb { get; set; } = "";
        public string txt_FiltreJourFin { get; set; } = "";
        public DateTime dat_FiltreDateDu { get; set; }
        public DateTime dat_FiltreDateAu { get; set; }

        public bool chk_FiltreNbPeriodes { get; set; }
        /// <summary>
        /// A decimal, so a fractional number of periods can be stored. It sits beside the int
        /// cbo_FiltreNbPeriodes and the chk_FiltreNbPeriodes flag.
        /// </summary>
        public decimal upd_FiltreNbPeriodes { get; set; }
        public int cbo_FiltreNbPeriodes { get; set; }
        public bool chk_FiltrePeriodeEnCours { get; set; }
        public bool chk_AnneeACeJour { get; set; }
        public bool chk_AnneeACeJourAuto { get; set; }
        public DateTime dat_AnneeACeJour { get; set; }

        public bool chk_Devis_accepte { get; set; }
        public bool chk_Devis_renouvellement { get; set; }
        public bool chk_Cde_commerciale { get; set; }
        public bool chk_Cde_production { get; set; }
        public bool chk_Cde_Autre { get; set; }
        public bool chk_Cde_dossier_histo { get; set; }
        public bool chk_Cde_dossier_clos { get; set; }
        public bool chk_Opport_Ouvert { get; set; }
        public bool chk_Opport_Gagne { get; set; }
        public bool chk_Opport_Perdu { get; set; }
        public bool chk_Opport_Abandon { get; set; }
        /// <summary>
        /// The only string among the cube selections, starting empty. trk_Opport_Probabilite beside
        /// it is an int with no range check.
        /// </summary>
        public string cbo_Opport_Etape { get; set; } = "";
        public int trk_Opport_Probabilite { get; set; }
        public bool chk_Aff_Definitif { get; set; }
    }
}
