/*
 * Defines settings objects made only of int and bool values, and list models that each own one of
 * them. Each list class (modelListeRdv, modelListeSocietes, modelListeTaches) creates its config
 * in its constructor and keeps it in the inherited _back_Config field. A typed Config property
 * casts that field back to the concrete config type. Each list's AcceptChanges runs the base
 * version and then the config's own, so the list and its settings are accepted in one call. Every
 * config property writes its field through the inherited SetProperty.
 */
using ReflexClient.ViewModels;

namespace ReflexClient.Models
{
    // ##OPPORTUNITE
    public class modelListeOpportunitesConfig : modelListeConfigBase
    {
        /// <summary>
        /// The empty constructor assigns none of these fields, so a new instance starts at the
        /// language defaults: every int at 0 and every bool at false, until a caller sets them.
        /// </summary>
        private int _id_user_resp;
        private int _etape_vente_min;
        private bool _chk_priorite_basse;
        private bool _chk_priorite_normale;
        private bool _chk_priorite_haute;
        private bool _chk_clotures;
        private bool _chk_annules;
        /// <summary>
        /// The min and max values of each pair are stored separately, and no setter compares one
        /// with its partner. For example, setting sld_probabilite_min to 70 and then
        /// sld_probabilite_max to 30 keeps both values as given.
        /// </summary>
        private int _sld_probabilite_min;
        private int _sld_probabilite_max;
        private int _sld_horizon_sign_min;
        private int _sld_horizon_sign_max;


        public modelListeOpportunitesConfig()
        {
        }

        public int id_user_resp
        {
            get => _id_user_resp;
            // Every setter in these config classes follows this pattern. It passes the backing
            // field by ref together with a nameof string to SetProperty, so renaming a property
            // also changes the name that is passed.
            set => this.SetProperty(ref _id_user_resp, value, nameof(id_user_resp));
        }

        public int etape_vente_min
        {
            get => _etape_vente_min;
            set => this.SetProperty(ref _etape_vente_min, value, nameof(etape_vente_min));
        }

        public bool chk_priorite_basse
        {
            get => _chk_priorite_basse;
            set => this.SetProperty(ref _chk_priorite_basse, value, nameof(chk_priorite_basse));
        }

        public bool chk_priorite_normale
        {
            get => _chk_priorite_normale;
            set => this.SetProperty(ref _chk_priorite_normale, value, nameof(chk_priorite_normale));
        }

        public bool chk_priorite_haute
        {
            get => _chk_priorite_haute;
            set => this.SetProperty(ref _chk_priorite_haute, value, nameof(chk_priorite_haute));
        }

        public bool chk_clotures
        {
            get => _chk_clotures;
            set => this.SetProperty(ref _chk_clotures, value, nameof(chk_clotures));
        }

        public bool chk_annules
        {
            get => _chk_annules;
            set => this.SetProperty(ref _chk_annules, value, nameof(chk_annules));
        }

        public int sld_probabilite_min
        {
            get => _sld_probabilite_min;
            set => this.SetProperty(ref _sld_probabilite_min, value, nameof(sld_probabilite_min));
        }

        public int sld_probabilite_max
        {
            get => _sld_probabilite_max;
            set => this.SetProperty(ref _sld_probabilite_max, value, nameof(sld_probabilite_max));
        }

        public int sld_horizon_sign_min
        {
            get => _sld_horizon_sign_min;
            set => this.SetProperty(ref _sld_horizon_sign_min, value, nameof(sld_horizon_sign_min));
        }

        public int sld_horizon_sign_max
        {
            get => _sld_horizon_sign_max;
            set => this.SetProperty(ref _sld_horizon_sign_max, value, nameof(sld_horizon_sign_max));
        }

    }




    // ##RDV
    public class modelListeRdv : modelListeBase
    {
        public modelListeRdv()
        {
            // The config must be created here, before any read of Config. The getter only casts
            // _back_Config, so without this line Config would return null.
            _back_Config = new modelListeRdvConfig();
        }

        /// <summary>
        /// Config is a typed view over the shared base field. Reading it throws
        /// InvalidCastException if _back_Config holds any other config type. Assigning it replaces
        /// the object that the base class also sees.
        /// </summary>
        [NoChangeControl]
        public modelListeRdvConfig Config
        {
            get => (modelListeRdvConfig)_back_Config;
            set => this.SetProperty(ref _back_Config, value, nameof(Config));
        }

        /// <summary>
        /// Because this method is declared with new rather than as an override, the config is
        /// included only when AcceptChanges is called on a modelListeRdv reference. A call made
        /// through a modelListeBase reference runs only base.AcceptChanges.
        /// </summary>
        public new void AcceptChanges()
        {
            base.AcceptChanges();
            this.Config.AcceptChanges();
        }

    }

    /// <summary>
    /// This is the settings object created by the modelListeRdv constructor and accepted together
    /// with it.
    /// </summary>
    public class modelListeRdvConfig : modelListeConfigBase
    {
        private int _id_user_agenda;
        private int _id_fam_rdv;
        private int _sld_horizon_passe;
        private int _sld_horizon_futur;
        /// <summary>
        /// The two flags and the four ints are independent values, and nothing here links one to
        /// another.
        /// </summary>
        private bool _chk_previsionnel;
        private bool _chk_annules;


        public modelListeRdvConfig()
        {
        }

        public int id_user_agenda
        {
            get => _id_user_agenda;
            set => this.SetProperty(ref _id_user_agenda, value, nameof(id_user_agenda));
        }

        public int id_fam_rdv
        {
            get => _id_fam_rdv;
            set => this.SetProperty(ref _id_fam_rdv, value, nameof(id_fam_rdv));
        }

        public int sld_horizon_passe
        {
            get => _sld_horizon_passe;
            set => this.SetProperty(ref _sld_horizon_passe, value, nameof(sld_horizon_passe));
        }

        public int sld_horizon_futur
        {
            get => _sld_horizon_futur;
            set => this.SetProperty(ref _sld_horizon_futur, value, nameof(sld_horizon_futur));
        }

        public bool chk_previsionnel
        {
            get => _chk_previsionnel;
            set => this.SetProperty(ref _chk_previsionnel, value, nameof(chk_previsionnel));
        }

        public bool chk_annules
        {
            get => _chk_annules;
            set => this.SetProperty(ref _chk_annules, value, nameof(chk_annules));
        }

    }




    // ##SOCIETE
    public class modelListeSocietes : modelListeBase
    {
        public modelListeSocietes() 
        {
            // This follows the same arrangement as modelListeRdv: the config is created before any
            // Config read, and the getter casts _back_Config back to modelListeSocietesConfig.
            _back_Config = new modelListeSocietesConfig();
        }

        [NoChangeControl]
        public modelListeSocietesConfig Config
        {
            get => (modelListeSocietesConfig)_back_Config;
            set => this.SetProperty(ref _back_Config, value, nameof(Config));
        }

        /// <summary>
        /// As in modelListeRdv, this hides the base method instead of overriding it, so the config
        /// is accepted only through a modelListeSocietes reference.
        /// </summary>
        public new void AcceptChanges()
        {
            base.AcceptChanges();
            this.Config.AcceptChanges();
        }

    }

    /// <summary>
    /// This class adds no members of its own, so all of its settings come from
    /// modelListeConfigSwitchsTypeRelation. Instances are created by the modelListeSocietes
    /// constructor.
    /// </summary>
    public class modelListeSocietesConfig : modelListeConfigSwitchsTypeRelation
    {
        public modelListeSocietesConfig() 
        {
        }
    }




    // ##TACHE
    public class modelListeTaches : modelListeBase
    {
        public modelListeTaches()
        {
            // This has the same construction pattern as the other list classes. The getter below
            // depends on this assignment to avoid returning null.
            _back_Config = new modelListeTachesConfig();
        }

        [NoChangeControl]
        public modelListeTachesConfig Config
        {
            get => (modelListeTachesConfig)_back_Config;
            set => this.SetProperty(ref _back_Config, value, nameof(Config));
        }

        /// <summary>
        /// The base class accepts its changes first and the config second. The config is reached
        /// only when the caller holds a modelListeTaches reference, because this method hides the
        /// base one.
        /// </summary>
        public new void AcceptChanges()
        {
            base.AcceptChanges();
            this.Config.AcceptChanges();
        }

    }

    /// <summary>
    /// This config holds the largest set of values in the file. It uses the same field and
    /// SetProperty pattern as the others, and every member starts at 0 or false.
    /// </summary>
    public class modelListeTachesConfig : modelListeConfigBase
    {
        private int _id_user_agenda;
        private int _id_user_creation;
        private bool _chk_sans_echeance;
        private bool _chk_non_planifie;
        private int _id_type_tache;
        /// <summary>
        /// The five status flags are separate bools. Nothing here makes them exclusive, so any
        /// combination can be stored, including all true or all false.
        /// </summary>
        private bool _chk_statut_non_commence;
        private bool _chk_statut_en_cours;
        private bool _chk_statut_en_attente;
        private bool _chk_statut_termine;
        private bool _chk_statut_abandonne;
        /// <summary>
        /// The priority flags 1 to 5 are also separate bools, with no rule tying them together.
        /// </summary>
        private bool _chk_priorite_1;
        private bool _chk_priorite_2;
        private bool _chk_priorite_3;
        private bool _chk_priorite_4;
        private bool _chk_priorite_5;
        private int _sld_horizon_echeance;
        private int _sld_horizon_planif;
        private bool _chk_annules;
        /// <summary>
        /// These four chk_prop flags do not constrain one another, so each can be on or off
        /// regardless of the others.
        /// </summary>
        private bool _chk_prop_moi_cree_moi;
        private bool _chk_prop_moi_cree_autre;
        private bool _chk_prop_autre_cree_moi;
        private bool _chk_prop_autre_cree_autre;
        private bool _chk_non_consulte;


        public modelListeTachesConfig()
        {
        }

        public int id_user_agenda
        {
            get => _id_user_agenda;
            set => this.SetProperty(ref _id_user_agenda, value, nameof(id_user_agenda));
        }

        public int id_user_creation
        {
            get => _id_user_creation;
            set => this.SetProperty(ref _id_user_creation, value, nameof(id_user_creation));
        }

        public bool chk_sans_echeance
        {
            get => _chk_sans_echeance;
            set => this.SetProperty(ref _chk_sans_echeance, value, nameof(chk_sans_echeance));
        }

        public bool chk_non_planifie
        {
            get => _chk_non_planifie;
            set => this.SetProperty(ref _chk_non_planifie, value, nameof(chk_non_planifie));
        }

        public int id_type_tache
        {
            get => _id_type_tache;
            set => this.SetProperty(ref _id_type_tache, value, nameof(id_type_tache));
        }

        public bool chk_statut_non_commence
        {
            get => _chk_statut_non_commence;
            set => this.SetProperty(ref _chk_statut_non_commence, value, nameof(chk_statut_non_commence));
        }

        public bool chk_statut_en_cours
        {
            get => _chk_statut_en_cours;
            set => this.SetProperty(ref _chk_statut_en_cours, value, nameof(chk_statut_en_cours));
        }

        public bool chk_statut_en_attente
        {
            get => _chk_statut_en_attente;
            set => this.SetProperty(ref _chk_statut_en_attente, value, nameof(chk_statut_en_attente));
        }

        public bool chk_statut_termine
        {
            get => _chk_statut_termine;
            set => this.SetProperty(ref _chk_statut_termine, value, nameof(chk_statut_termine));
        }

        public bool chk_statut_abandonne
        {
            get => _chk_statut_abandonne;
            set => this.SetProperty(ref _chk_statut_abandonne, value, nameof(chk_statut_abandonne));
        }

        public bool chk_priorite_1
        {
            get => _chk_priorite_1;
            set => this.SetProperty(ref _chk_priorite_1, value, nameof(chk_priorite_1));
        }

        public bool chk_priorite_2
        {
            get => _chk_priorite_2;
            set => this.SetProperty(ref _chk_priorite_2, value, nameof(chk_priorite_2));
        }

        public bool chk_priorite_3
        {
            get => _chk_priorite_3;
            set => this.SetProperty(ref _chk_priorite_3, value, nameof(chk_priorite_3));
        }

        public bool chk_priorite_4
        {
            get => _chk_priorite_4;
            set => this.SetProperty(ref _chk_priorite_4, value, nameof(chk_priorite_4));
        }

        public bool chk_priorite_5
        {
            get => _chk_priorite_5;
            set => this.SetProperty(ref _chk_priorite_5, value, nameof(chk_priorite_5));
        }

        public int sld_horizon_echeance
        {
            get => _sld_horizon_echeance;
            set => this.SetProperty(ref _sld_horizon_echeance, value, nameof(sld_horizon_echeance));
        }

        public int sld_horizon_planif
        {
            get => _sld_horizon_planif;
            set => this.SetProperty(ref _sld_horizon_planif, value, nameof(sld_horizon_planif));
        }

        public bool chk_annules
        {
            get => _chk_annules;
            set => this.SetProperty(ref _chk_annules, value, nameof(chk_annules));
        }

        public bool chk_prop_moi_cree_moi
        {
            get => _chk_prop_moi_cree_moi;
            set => this.SetProperty(ref _chk_prop_moi_cree_moi, value, nameof(chk_prop_moi_cree_moi));
        }

        public bool chk_prop_moi_cree_autre
        {
            get => _chk_prop_moi_cree_autre;
            set => this.SetProperty(ref _chk_prop_moi_cree_autre, value, nameof(chk_prop_moi_cree_autre));
        }

        public bool chk_prop_autre_cree_moi
        {
            get => _chk_prop_autre_cree_moi;
            set => this.SetProperty(ref _chk_prop_autre_cree_moi, value, nameof(chk_prop_autre_cree_moi));
        }

        public bool chk_prop_autre_cree_autre
        {
            get => _chk_prop_autre_cree_autre;
            set => this.SetProperty(ref _chk_prop_autre_cree_autre, value, nameof(chk_prop_autre_cree_autre));
        }

        /// <summary>
        /// This last property uses the same SetProperty pattern. Like the other flags, it starts
        /// false because its field has no initializer.
        /// </summary>
        public bool chk_non_consulte
        {
            get => _chk_non_consulte;
            set => this.SetProperty(ref _chk_non_consulte, value, nameof(chk_non_consulte));
        }

    }
}
