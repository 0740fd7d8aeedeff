/*
 * Declares the saved settings of nine list screens, all in one pattern. A root class deriving from
 * claXMLListeParamRoot holds a Selection and an Initialisation object, deriving from
 * claXMLListeParamSelectionBase and claXMLListeParamInitBase respectively, and each adds the
 * list's own fields. Both sub-objects are created by property initializers, so a new root never
 * holds null parts, though a caller may still assign null. The classes carry no logic: flags,
 * horizons and ids are plain auto-properties with their type defaults, and the few strings start
 * empty.
 */
namespace ReflexClient.Common
{
    /// <summary>Saved settings of the notes list.</summary>
    public class claXMLListeParamNotes : claXMLListeParamRoot
    {
        /// <summary>
        /// Built by the initializers, so Selection and Initialisation of a new notes setting can be
        /// read without a null check. The same holds for every root class below.
        /// </summary>
        public claXMLListeParamNotesSelection Selection { get; set; } = new claXMLListeParamNotesSelection();
        public claXMLListeParamNotesInitialisation Initialisation { get; set; } = new claXMLListeParamNotesInitialisation();
    }

    public class claXMLListeParamNotesSelection : claXMLListeParamSelectionBase
    {
        public bool chk_fiche_activite { get; set; }
        public bool chk_fiche_contact { get; set; }
        public bool chk_fiche_groupe { get; set; }
        public bool chk_fiche_opport { get; set; }
        public bool chk_fiche_societe { get; set; }
        public bool chk_pj_uniquement { get; set; }
        /// <summary>
        /// A min/max pair of ints for the creation horizon. Nothing here keeps min at or below max.
        /// </summary>
        public int horizon_creation_max { get; set; }
        public int horizon_creation_min { get; set; }
        public int id_categorie_memo { get; set; }
        /// <summary>
        /// Every user id in these selection classes is a short, so values above 32767 cannot be
        /// stored. The other ids, such as id_categorie_memo, are int.
        /// </summary>
        public short id_user { get; set; }
        /// <summary>
        /// Both search texts start as empty strings rather than null.
        /// </summary>
        public string txt_rechercher_fiches { get; set; } = "";
        public string txt_rechercher_notes { get; set; } = "";
    }

    public class claXMLListeParamNotesInitialisation : claXMLListeParamInitBase
    {
        /// <summary>
        /// Only the notes list has this flag. Each other Initialisation has chk_favoris,
        /// chk_mes_societes or both.
        /// </summary>
        public bool chk_concerne { get; set; }
    }

    /// <summary>Saved settings of the contacts list.</summary>
    public class claXMLListeParamContacts : claXMLListeParamRoot
    {
        public claXMLListeParamContactsSelection Selection { get; set; } = new claXMLListeParamContactsSelection();
        public claXMLListeParamContactsInitialisation Initialisation { get; set; } = new claXMLListeParamContactsInitialisation();
    }

    public class claXMLListeParamContactsSelection : claXMLListeParamSelectionBase
    {
        /// <summary>
        /// The same flags as the societes selection plus chk_sans_societe. The two are separate
        /// classes, so a flag added to one does not appear in the other.
        /// </summary>
        public bool chk_clients { get; set; }
        public bool chk_concurrents { get; set; }
        public bool chk_fournisseurs { get; set; }
        public bool chk_partenaires { get; set; }
        public bool chk_prospects { get; set; }
        public bool chk_sans_societe { get; set; }
        public bool chk_suspects { get; set; }
    }

    public class claXMLListeParamContactsInitialisation : claXMLListeParamInitBase
    {
        public bool chk_favoris { get; set; }
    }

    /// <summary>Saved settings of the annonces list.</summary>
    public class claXMLListeParamAnnonces : claXMLListeParamRoot
    {
        // Champs d'une nouvelle liste des annonces (colonnes de crmd_annonce) : numéro, groupe destinataire, auteur, titre.
        public const string c_Col_Numannonce = "id_annonce";
        /// <summary>
        /// Being const, these names are compiled into every assembly that reads them, so changing
        /// one means rebuilding those assemblies too.
        /// </summary>
        public const string c_Col_NumAgence = "id_groupe_user";
        public const string c_Col_RefCollegue = "id_user_creation";
        public const string c_Col_NumDevise = "titre";

        public claXMLListeParamAnnoncesSelection Selection { get; set; } = new claXMLListeParamAnnoncesSelection();
        public claXMLListeParamAnnoncesInitialisation Initialisation { get; set; } = new claXMLListeParamAnnoncesInitialisation();
    }

    public class claXMLListeParamAnnoncesSelection : claXMLListeParamSelectionBase
    {
        /// <summary>
        /// chk_passe also appears in the absences selection, as a separate property.
        /// </summary>
        public bool chk_passe { get; set; }
    }

    public class claXMLListeParamAnnoncesInitialisation : claXMLListeParamInitBase
    {
        public bool chk_mes_societes { get; set; }
    }

    /// <summary>Saved settings of the taches list.</summary>
    public class claXMLListeParamTaches : claXMLListeParamRoot
    {
        public claXMLListeParamTachesSelection Selection { get; set; } = new claXMLListeParamTachesSelection();
        public claXMLListeParamTachesInitialisation Initialisation { get; set; } = new claXMLListeParamTachesInitialisation();
    }

    public class claXMLListeParamTachesSelection : claXMLListeParamSelectionBase
    {
        public bool chk_non_consulte { get; set; }
        public bool chk_non_planifie { get; set; }
        /// <summary>
        /// Priorities, statuses and the four chk_prop_ flags are one bool per case, so any number
        /// of them can be true at once.
        /// </summary>
        public bool chk_priorite_1 { get; set; }
        public bool chk_priorite_2 { get; set; }
        public bool chk_priorite_3 { get; set; }
        public bool chk_priorite_4 { get; set; }
        public bool chk_priorite_5 { get; set; }
        public bool chk_prop_autre_cree_autre { get; set; }
        public bool chk_prop_autre_cree_moi { get; set; }
        public bool chk_prop_moi_cree_autre { get; set; }
        public bool chk_prop_moi_cree_moi { get; set; }
        public bool chk_sans_echeance { get; set; }
        public bool chk_statut_abandonne { get; set; }
        public bool chk_statut_en_attente { get; set; }
        public bool chk_statut_en_cours { get; set; }
        public bool chk_statut_non_commence { get; set; }
        public bool chk_statut_termine { get; set; }
        /// <summary>
        /// Single ints rather than min/max pairs, unlike the notes and opportunites horizons.
        /// </summary>
        public int horizon_echeance { get; set; }
        public int horizon_planif { get; set; }
        public int id_type_tache { get; set; }
        public short id_user_agenda { get; set; }
        public short id_user_creation { get; set; }
    }

    public class claXMLListeParamTachesInitialisation : claXMLListeParamInitBase
    {
        public bool chk_mes_societes { get; set; }
    }

    /// <summary>Saved settings of the rdv list.</summary>
    public class claXMLListeParamRdv : claXMLListeParamRoot
    {
        public claXMLListeParamRdvSelection Selection { get; set; } = new claXMLListeParamRdvSelection();
        public claXMLListeParamRdvInitialisation Initialisation { get; set; } = new claXMLListeParamRdvInitialisation();
    }

    public class claXMLListeParamRdvSelection : claXMLListeParamSelectionBase
    {
        public bool chk_previsionnel { get; set; }
        /// <summary>
        /// Two separate ints with no sign or range check between them.
        /// </summary>
        public int horizon_futur { get; set; }
        public int horizon_passe { get; set; }
        public int id_fam_rdv { get; set; }
        public short id_user_agenda { get; set; }
    }

    public class claXMLListeParamRdvInitialisation : claXMLListeParamInitBase
    {
        public bool chk_mes_societes { get; set; }
    }

    /// <summary>Saved settings of the societes list.</summary>
    public class claXMLListeParamSocietes : claXMLListeParamRoot
    {
        public claXMLListeParamSocietesSelection Selection { get; set; } = new claXMLListeParamSocietesSelection();
        public claXMLListeParamSocietesInitialisation Initialisation { get; set; } = new claXMLListeParamSocietesInitialisation();
    }

    public class claXMLListeParamSocietesSelection : claXMLListeParamSelectionBase
    {
        public bool chk_clients { get; set; }
        public bool chk_concurrents { get; set; }
        public bool chk_fournisseurs { get; set; }
        public bool chk_partenaires { get; set; }
        public bool chk_prospects { get; set; }
        public bool chk_suspects { get; set; }
    }

    public class claXMLListeParamSocietesInitialisation : claXMLListeParamInitBase
    {
        public bool chk_favoris { get; set; }
    }

    /// <summary>Saved settings of the opportunites list.</summary>
    public class claXMLListeParamOpportunites : claXMLListeParamRoot
    {
        public claXMLListeParamOpportunitesSelection Selection { get; set; } = new claXMLListeParamOpportunitesSelection();
        public claXMLListeParamOpportunitesInitialisation Initialisation { get; set; } = new claXMLListeParamOpportunitesInitialisation();
    }

    public class claXMLListeParamOpportunitesSelection : claXMLListeParamSelectionBase
    {
        /// <summary>
        /// chk_clotures and the three priority flags are independent, so all three priorities can
        /// be off at once.
        /// </summary>
        public bool chk_clotures { get; set; }
        public bool chk_priorite_basse { get; set; }
        public bool chk_priorite_haute { get; set; }
        public bool chk_priorite_normale { get; set; }
        /// <summary>
        /// etape_vente_min has no max partner. The signature horizon and the probability come as
        /// min/max pairs that no setter keeps in order.
        /// </summary>
        public int etape_vente_min { get; set; }
        public int horizon_sign_max { get; set; }
        public int horizon_sign_min { get; set; }
        public short id_user_resp { get; set; }
        public int probabilite_max { get; set; }
        public int probabilite_min { get; set; }
    }

    public class claXMLListeParamOpportunitesInitialisation : claXMLListeParamInitBase
    {
        /// <summary>
        /// The only Initialisation with both chk_favoris and chk_mes_societes.
        /// </summary>
        public bool chk_favoris { get; set; }
        public bool chk_mes_societes { get; set; }
    }

    /// <summary>Saved settings of the groupes list.</summary>
    public class claXMLListeParamGroupes : claXMLListeParamRoot
    {
        public claXMLListeParamGroupesSelection Selection { get; set; } = new claXMLListeParamGroupesSelection();
        public claXMLListeParamGroupesInitialisation Initialisation { get; set; } = new claXMLListeParamGroupesInitialisation();
    }

    /// <summary>
    /// Adds no field of its own. As a distinct type, it still keeps
    /// claXMLListeParamGroupes.Selection from holding another list's selection class.
    /// </summary>
    public class claXMLListeParamGroupesSelection : claXMLListeParamSelectionBase
    {
    }

    public class claXMLListeParamGroupesInitialisation : claXMLListeParamInitBase
    {
        public bool chk_favoris { get; set; }
    }

    /// <summary>Saved settings of the absences list.</summary>
    public class claXMLListeParamAbsences : claXMLListeParamRoot
    {
        public claXMLListeParamAbsencesSelection Selection { get; set; } = new claXMLListeParamAbsencesSelection();
        public claXMLListeParamAbsencesInitialisation Initialisation { get; set; } = new claXMLListeParamAbsencesInitialisation();
    }

    public class claXMLListeParamAbsencesSelection : claXMLListeParamSelectionBase
    {
        /// <summary>
        /// Mirrors fields of other lists, chk_passe from annonces and id_user_agenda from taches
        /// and rdv, but as its own properties.
        /// </summary>
        public bool chk_passe { get; set; }
        public int id_motif_absence { get; set; }
        public short id_user_agenda { get; set; }
    }

    public class claXMLListeParamAbsencesInitialisation : claXMLListeParamInitBase
    {
        /// <summary>
        /// Set on this class only. The same name in the taches, rdv, annonces and opportunites
        /// initialisations is a separate property.
        /// </summary>
        public bool chk_mes_societes { get; set; }
    }
}
