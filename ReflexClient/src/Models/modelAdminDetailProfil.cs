/*
 * Holds the editable settings of one profile as a flat set of bindable fields: an id, a label, an
 * active flag, CRM switches, and boolean grants laid out as a grid over six kinds named Suspect,
 * Prospect, Client, Concurrent, Fournisseur and Partenaire. Every property is a private backing
 * field plus a public accessor whose setter hands the write to SetProperty in modelBase. Whatever
 * the base does on a write therefore applies to each field alike. No member reads or derives
 * another, so keeping flags consistent with one another is left to the code that fills and reads
 * the model.
 */
using System;

namespace ReflexClient.Models {
    /// <summary>
    /// All fields start at C# defaults, so a freshly constructed instance has id_profil 0, every
    /// flag false and lib_profil empty, and grants nothing until a caller sets values. There is no
    /// constructor, validation or bulk setter, so loading a profile means assigning each property
    /// below individually.
    /// </summary>
    public class modelAdminDetailProfil : modelBase {
        #region Properties
        /// <summary>
        /// Profile identifier; 0 is only the int default, and nothing here checks the value against
        /// a range.
        /// </summary>
        private int id_profil_;
        public int id_profil { get { return id_profil_; } set { SetProperty(ref id_profil_, value); } }

        /// <summary>
        /// Initialised to String.Empty rather than left null, so a new instance exposes an empty
        /// label; a caller can still assign null, since the setter does not reject it.
        /// </summary>
        private string lib_profil_ = String.Empty;
        public string lib_profil { get { return lib_profil_; } set { SetProperty(ref lib_profil_, value); } }

        /// <summary>
        /// Stored independently of every other flag; setting it false does not clear or lock any of
        /// the grants below within this class.
        /// </summary>
        private bool actif_;
        public bool actif { get { return actif_; } set { SetProperty(ref actif_, value); } }

        /// <summary>
        /// crm_activee and chk_crm_activee_enable are separate fields with no code tying them
        /// together here. Changing one leaves the other untouched, so any rule that one should
        /// follow the other must be applied by whoever sets them.
        /// </summary>
        private bool crm_activee_;
        public bool crm_activee { get { return crm_activee_; } set { SetProperty(ref crm_activee_, value); } }

        private bool chk_crm_activee_enable_;
        public bool chk_crm_activee_enable { get { return chk_crm_activee_enable_; } set { SetProperty(ref chk_crm_activee_enable_, value); } }

        private bool masquer_opport_;
        public bool masquer_opport { get { return masquer_opport_; } set { SetProperty(ref masquer_opport_, value); } }


        /// <summary>
        /// First of four six-flag blocks (crea, erp, sup, sup_contact), each covering the same
        /// kinds in the same order: Suspect, Prospect, Client, Concurrent, Fournisseur, Partenaire.
        /// Adding a seventh kind means one property per block, four in total, and grows the
        /// transformation flags below from 6 × 5 = 30 to 7 × 6 = 42.
        /// </summary>
        private bool chk_crea_Suspect_;
        public bool chk_crea_Suspect { get { return chk_crea_Suspect_; } set { SetProperty(ref chk_crea_Suspect_, value); } }

        private bool chk_crea_Prospect_;
        public bool chk_crea_Prospect { get { return chk_crea_Prospect_; } set { SetProperty(ref chk_crea_Prospect_, value); } }

        private bool chk_crea_Client_;
        public bool chk_crea_Client { get { return chk_crea_Client_; } set { SetProperty(ref chk_crea_Client_, value); } }

        private bool chk_crea_Concurrent_;
        public bool chk_crea_Concurrent { get { return chk_crea_Concurrent_; } set { SetProperty(ref chk_crea_Concurrent_, value); } }

        private bool chk_crea_Fournisseur_;
        public bool chk_crea_Fournisseur { get { return chk_crea_Fournisseur_; } set { SetProperty(ref chk_crea_Fournisseur_, value); } }

        private bool chk_crea_Partenaire_;
        public bool chk_crea_Partenaire { get { return chk_crea_Partenaire_; } set { SetProperty(ref chk_crea_Partenaire_, value); } }




        /// <summary>
        /// erp block, same six kinds and order as the crea block; each flag is its own field, so
        /// granting crea for a kind does not imply erp for it.
        /// </summary>
        private bool chk_erp_Suspect_;
        public bool chk_erp_Suspect { get { return chk_erp_Suspect_; } set { SetProperty(ref chk_erp_Suspect_, value); } }

        private bool chk_erp_Prospect_;
        public bool chk_erp_Prospect { get { return chk_erp_Prospect_; } set { SetProperty(ref chk_erp_Prospect_, value); } }

        private bool chk_erp_Client_;
        public bool chk_erp_Client { get { return chk_erp_Client_; } set { SetProperty(ref chk_erp_Client_, value); } }

        private bool chk_erp_Concurrent_;
        public bool chk_erp_Concurrent { get { return chk_erp_Concurrent_; } set { SetProperty(ref chk_erp_Concurrent_, value); } }

        private bool chk_erp_Fournisseur_;
        public bool chk_erp_Fournisseur { get { return chk_erp_Fournisseur_; } set { SetProperty(ref chk_erp_Fournisseur_, value); } }

        private bool chk_erp_Partenaire_;
        public bool chk_erp_Partenaire { get { return chk_erp_Partenaire_; } set { SetProperty(ref chk_erp_Partenaire_, value); } }




        /// <summary>
        /// sup block, one flag per kind in the shared order; it is distinct from the sup_contact
        /// block further down, and the two can differ for the same kind.
        /// </summary>
        private bool chk_sup_Suspect_;
        public bool chk_sup_Suspect { get { return chk_sup_Suspect_; } set { SetProperty(ref chk_sup_Suspect_, value); } }

        private bool chk_sup_Prospect_;
        public bool chk_sup_Prospect { get { return chk_sup_Prospect_; } set { SetProperty(ref chk_sup_Prospect_, value); } }

        private bool chk_sup_Client_;
        public bool chk_sup_Client { get { return chk_sup_Client_; } set { SetProperty(ref chk_sup_Client_, value); } }

        private bool chk_sup_Concurrent_;
        public bool chk_sup_Concurrent { get { return chk_sup_Concurrent_; } set { SetProperty(ref chk_sup_Concurrent_, value); } }

        private bool chk_sup_Fournisseur_;
        public bool chk_sup_Fournisseur { get { return chk_sup_Fournisseur_; } set { SetProperty(ref chk_sup_Fournisseur_, value); } }

        private bool chk_sup_Partenaire_;
        public bool chk_sup_Partenaire { get { return chk_sup_Partenaire_; } set { SetProperty(ref chk_sup_Partenaire_, value); } }




        /// <summary>
        /// sup_contact block closes the per-kind grants; like the others it holds six independent
        /// booleans with no cross-checks.
        /// </summary>
        private bool chk_sup_contact_Suspect_;
        public bool chk_sup_contact_Suspect { get { return chk_sup_contact_Suspect_; } set { SetProperty(ref chk_sup_contact_Suspect_, value); } }

        private bool chk_sup_contact_Prospect_;
        public bool chk_sup_contact_Prospect { get { return chk_sup_contact_Prospect_; } set { SetProperty(ref chk_sup_contact_Prospect_, value); } }

        private bool chk_sup_contact_Client_;
        public bool chk_sup_contact_Client { get { return chk_sup_contact_Client_; } set { SetProperty(ref chk_sup_contact_Client_, value); } }

        private bool chk_sup_contact_Concurrent_;
        public bool chk_sup_contact_Concurrent { get { return chk_sup_contact_Concurrent_; } set { SetProperty(ref chk_sup_contact_Concurrent_, value); } }

        private bool chk_sup_contact_Fournisseur_;
        public bool chk_sup_contact_Fournisseur { get { return chk_sup_contact_Fournisseur_; } set { SetProperty(ref chk_sup_contact_Fournisseur_, value); } }

        private bool chk_sup_contact_Partenaire_;
        public bool chk_sup_contact_Partenaire { get { return chk_sup_contact_Partenaire_; } set { SetProperty(ref chk_sup_contact_Partenaire_, value); } }



        #region Transformation
        #region from Suspect
        /// <summary>
        /// Transformation flags are named chk_&lt;from&gt;_&lt;to&gt; and grouped by source kind in
        /// the regions. Each of the six kinds gets one flag for each of the five others and none
        /// for itself, giving 6 × 5 = 30 flags. For example, chk_Suspect_Prospect is the
        /// Suspect-to-Prospect entry, while chk_Prospect_Suspect is the separate reverse entry.
        /// </summary>
        private bool chk_Suspect_Client_;
        public bool chk_Suspect_Client { get { return chk_Suspect_Client_; } set { SetProperty(ref chk_Suspect_Client_, value); } }

        private bool chk_Suspect_Concurrent_;
        public bool chk_Suspect_Concurrent { get { return chk_Suspect_Concurrent_; } set { SetProperty(ref chk_Suspect_Concurrent_, value); } }

        private bool chk_Suspect_Fournisseur_;
        public bool chk_Suspect_Fournisseur { get { return chk_Suspect_Fournisseur_; } set { SetProperty(ref chk_Suspect_Fournisseur_, value); } }

        private bool chk_Suspect_Partenaire_;
        public bool chk_Suspect_Partenaire { get { return chk_Suspect_Partenaire_; } set { SetProperty(ref chk_Suspect_Partenaire_, value); } }

        private bool chk_Suspect_Prospect_;
        /// <summary>
        /// Within each source region the targets are listed alphabetically, so Prospect comes last
        /// here even though it is second in the per-kind blocks above.
        /// </summary>
        public bool chk_Suspect_Prospect { get { return chk_Suspect_Prospect_; } set { SetProperty(ref chk_Suspect_Prospect_, value); } }
        #endregion
        #region from Prospect
        /// <summary>
        /// Each flag stands alone: Prospect-to-Client is not derived from Suspect-to-Client or from
        /// any chain of two set flags.
        /// </summary>
        private bool chk_Prospect_Client_;
        public bool chk_Prospect_Client { get { return chk_Prospect_Client_; } set { SetProperty(ref chk_Prospect_Client_, value); } }

        private bool chk_Prospect_Concurrent_;
        public bool chk_Prospect_Concurrent { get { return chk_Prospect_Concurrent_; } set { SetProperty(ref chk_Prospect_Concurrent_, value); } }

        private bool chk_Prospect_Fournisseur_;
        public bool chk_Prospect_Fournisseur { get { return chk_Prospect_Fournisseur_; } set { SetProperty(ref chk_Prospect_Fournisseur_, value); } }

        private bool chk_Prospect_Partenaire_;
        public bool chk_Prospect_Partenaire { get { return chk_Prospect_Partenaire_; } set { SetProperty(ref chk_Prospect_Partenaire_, value); } }

        private bool chk_Prospect_Suspect_;
        public bool chk_Prospect_Suspect { get { return chk_Prospect_Suspect_; } set { SetProperty(ref chk_Prospect_Suspect_, value); } }
        #endregion
        #region from client
        /// <summary>
        /// The Client region has no Client-to-Client entry, following the rule that a kind never
        /// maps to itself.
        /// </summary>
        private bool chk_Client_Concurrent_;
        public bool chk_Client_Concurrent { get { return chk_Client_Concurrent_; } set { SetProperty(ref chk_Client_Concurrent_, value); } }

        private bool chk_Client_Fournisseur_;
        public bool chk_Client_Fournisseur { get { return chk_Client_Fournisseur_; } set { SetProperty(ref chk_Client_Fournisseur_, value); } }

        private bool chk_Client_Partenaire_;
        public bool chk_Client_Partenaire { get { return chk_Client_Partenaire_; } set { SetProperty(ref chk_Client_Partenaire_, value); } }

        private bool chk_Client_Prospect_;
        public bool chk_Client_Prospect { get { return chk_Client_Prospect_; } set { SetProperty(ref chk_Client_Prospect_, value); } }

        private bool chk_Client_Suspect_;
        public bool chk_Client_Suspect { get { return chk_Client_Suspect_; } set { SetProperty(ref chk_Client_Suspect_, value); } }
        #endregion
        #region from Fournisseur
        /// <summary>
        /// Regions run Suspect, Prospect, Client, Fournisseur, Concurrent, Partenaire, while the
        /// per-kind blocks put Concurrent before Fournisseur. Matching these flags by name rather
        /// than by position avoids mixing up the two groups.
        /// </summary>
        private bool chk_Fournisseur_Client_;
        public bool chk_Fournisseur_Client { get { return chk_Fournisseur_Client_; } set { SetProperty(ref chk_Fournisseur_Client_, value); } }

        private bool chk_Fournisseur_Concurrent_;
        public bool chk_Fournisseur_Concurrent { get { return chk_Fournisseur_Concurrent_; } set { SetProperty(ref chk_Fournisseur_Concurrent_, value); } }

        private bool chk_Fournisseur_Partenaire_;
        public bool chk_Fournisseur_Partenaire { get { return chk_Fournisseur_Partenaire_; } set { SetProperty(ref chk_Fournisseur_Partenaire_, value); } }

        private bool chk_Fournisseur_Prospect_;
        public bool chk_Fournisseur_Prospect { get { return chk_Fournisseur_Prospect_; } set { SetProperty(ref chk_Fournisseur_Prospect_, value); } }

        private bool chk_Fournisseur_Suspect_;
        public bool chk_Fournisseur_Suspect { get { return chk_Fournisseur_Suspect_; } set { SetProperty(ref chk_Fournisseur_Suspect_, value); } }
        #endregion
        #region from Concurrent
        private bool chk_Concurrent_Client_;
        public bool chk_Concurrent_Client { get { return chk_Concurrent_Client_; } set { SetProperty(ref chk_Concurrent_Client_, value); } }

        private bool chk_Concurrent_Fournisseur_;
        public bool chk_Concurrent_Fournisseur { get { return chk_Concurrent_Fournisseur_; } set { SetProperty(ref chk_Concurrent_Fournisseur_, value); } }

        private bool chk_Concurrent_Partenaire_;
        public bool chk_Concurrent_Partenaire { get { return chk_Concurrent_Partenaire_; } set { SetProperty(ref chk_Concurrent_Partenaire_, value); } }

        private bool chk_Concurrent_Prospect_;
        public bool chk_Concurrent_Prospect { get { return chk_Concurrent_Prospect_; } set { SetProperty(ref chk_Concurrent_Prospect_, value); } }

        private bool chk_Concurrent_Suspect_;
        public bool chk_Concurrent_Suspect { get { return chk_Concurrent_Suspect_; } set { SetProperty(ref chk_Concurrent_Suspect_, value); } }
        #endregion
        #region from Partenaire
        /// <summary>
        /// Last source region; with the five above it completes the 30 transformation flags. A new
        /// kind would need a new region here plus one added flag in each existing region.
        /// </summary>
        private bool chk_Partenaire_Client_;
        public bool chk_Partenaire_Client { get { return chk_Partenaire_Client_; } set { SetProperty(ref chk_Partenaire_Client_, value); } }

        private bool chk_Partenaire_Concurrent_;
        public bool chk_Partenaire_Concurrent { get { return chk_Partenaire_Concurrent_; } set { SetProperty(ref chk_Partenaire_Concurrent_, value); } }

        private bool chk_Partenaire_Fournisseur_;
        public bool chk_Partenaire_Fournisseur { get { return chk_Partenaire_Fournisseur_; } set { SetProperty(ref chk_Partenaire_Fournisseur_, value); } }

        private bool chk_Partenaire_Prospect_;
        public bool chk_Partenaire_Prospect { get { return chk_Partenaire_Prospect_; } set { SetProperty(ref chk_Partenaire_Prospect_, value); } }

        private bool chk_Partenaire_Suspect_;
        public bool chk_Partenaire_Suspect { get { return chk_Partenaire_Suspect_; } set { SetProperty(ref chk_Partenaire_Suspect_, value); } }
        #endregion
        #endregion

    }
    #endregion
}
