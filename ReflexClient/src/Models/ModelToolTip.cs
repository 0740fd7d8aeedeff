/*
 * Four tooltip data holders, for a participant, an attachment, an opportunity and a company, all
 * deriving from modelBase. Each class pairs a plain integer key property with display properties
 * that carry NoChangeControl and assign through the inherited SetProperty helper. No class
 * computes anything: a caller fills the properties and a bound view reads them. Label fields are
 * set one by one, so nothing here keeps an id and its label in step.
 */
using System;

namespace ReflexClient.Models
{
    #region modelParticipToolTip
    /// <summary>
    /// Tooltip content for a participant: key, label, company and group names, five phone strings,
    /// email and two booleans.
    /// </summary>
    public class modelParticipToolTip : modelBase
    {
        #region Properties
        /// <summary>
        /// Backing field for the key, the only field in this class whose property has no
        /// NoChangeControl attribute.
        /// </summary>
        private int _id_particip;
        public int id_particip
        {
            get { return _id_particip; }
            // Plain assignment, so setting id_particip skips whatever SetProperty does in
            // modelBase, unlike every other setter in this class.
            set { _id_particip = value; }
        }

        /// <summary>
        /// Starts as an empty string while the other string fields start null, so a binding on
        /// lib_id_particip reads empty text before it is filled.
        /// </summary>
        private string _lib_id_particip = "";
        [NoChangeControl]
        public string lib_id_particip { get { return _lib_id_particip; } set { SetProperty(ref _lib_id_particip, value); } }

        private string _lib_societe;
        [NoChangeControl]
        public string lib_societe { get { return _lib_societe; } set { SetProperty(ref _lib_societe, value); } }

        private string _lib_groupe;
        [NoChangeControl]
        public string lib_groupe { get { return _lib_groupe; } set { SetProperty(ref _lib_groupe, value); } }

        /// <summary>
        /// The company's two numbers are stored apart from the participant's numbers below; neither
        /// set is copied from the other.
        /// </summary>
        private string _tel1_soc;
        [NoChangeControl]
        public string tel1_soc { get { return _tel1_soc; } set { SetProperty(ref _tel1_soc, value); } }

        private string _tel2_soc;
        [NoChangeControl]
        public string tel2_soc { get { return _tel2_soc; } set { SetProperty(ref _tel2_soc, value); } }

        private string _prenom_nom;
        [NoChangeControl]
        public string prenom_nom { get { return _prenom_nom; } set { SetProperty(ref _prenom_nom, value); } }

        /// <summary>
        /// Five separate phone strings follow for the participant, each set on its own and stored
        /// as given, with no format check.
        /// </summary>
        private string _tel1_particip;
        [NoChangeControl]
        public string tel1_particip { get { return _tel1_particip; } set { SetProperty(ref _tel1_particip, value); } }

        private string _tel2_particip;
        [NoChangeControl]
        public string tel2_particip { get { return _tel2_particip; } set { SetProperty(ref _tel2_particip, value); } }

        private string _portable_particip;
        [NoChangeControl]
        public string portable_particip { get { return _portable_particip; } set { SetProperty(ref _portable_particip, value); } }

        private string _tel_perso_particip;
        [NoChangeControl]
        public string tel_perso_particip { get { return _tel_perso_particip; } set { SetProperty(ref _tel_perso_particip, value); } }

        private string _portable_perso_particip;
        [NoChangeControl]
        public string portable_perso_particip { get { return _portable_perso_particip; } set { SetProperty(ref _portable_perso_particip, value); } }

        private string _email;
        [NoChangeControl]
        public string email { get { return _email; } set { SetProperty(ref _email, value); } }

        /// <summary>
        /// Both booleans are independent and read false until assigned.
        /// </summary>
        private bool _est_favoris;
        [NoChangeControl]
        public bool est_favoris { get { return _est_favoris; } set { SetProperty(ref _est_favoris, value); } }

        private bool _est_contact;
        [NoChangeControl]
        public bool est_contact { get { return _est_contact; } set { SetProperty(ref _est_contact, value); } }
        #endregion
    }
    #endregion modelParticipToolTip

    #region modelPJToolTip
    /// <summary>
    /// Tooltip content for an attachment: key, label, file name, creator name, creation timestamp
    /// and a size in taille_origine_ko.
    /// </summary>
    public class modelPJToolTip : modelBase
    {
        #region Properties
        private int _id_pj;
        public int id_pj
        {
            get { return _id_pj; }
            // Same direct assignment as id_particip, bypassing SetProperty.
            set { _id_pj = value; }
        }

        /// <summary>
        /// Empty rather than null by default, like lib_id_particip.
        /// </summary>
        private string _lib_id_pj = "";
        [NoChangeControl]
        public string lib_id_pj { get { return _lib_id_pj; } set { SetProperty(ref _lib_id_pj, value); } }

        private string _nom_fichier;
        [NoChangeControl]
        public string nom_fichier { get { return _nom_fichier; } set { SetProperty(ref _nom_fichier, value); } }

        private string _prenom_nom_user_creation;
        [NoChangeControl]
        public string prenom_nom_user_creation { get { return _prenom_nom_user_creation; } set { SetProperty(ref _prenom_nom_user_creation, value); } }

        /// <summary>
        /// DateTime is a value type, so before assignment this reads DateTime.MinValue rather than
        /// null; a view cannot tell an unset date from a real one without checking for that value.
        /// </summary>
        private DateTime _date_creation;
        [NoChangeControl]
        public DateTime date_creation { get { return _date_creation; } set { SetProperty(ref _date_creation, value); } }

        /// <summary>
        /// Held as an int, so only whole values fit; any rounding must happen before assignment.
        /// </summary>
        private int _taille_origine_ko;
        [NoChangeControl]
        public int taille_origine_ko { get { return _taille_origine_ko; } set { SetProperty(ref _taille_origine_ko, value); } }
        #endregion
    }
    #endregion modelPJToolTip

    #region modelOpportToolTip
    /// <summary>
    /// Tooltip content for an opportunity, where most related entities appear twice, as an integer
    /// id and a display label: societe, groupe, etat_opport, etape_vente and commercial.
    /// </summary>
    public class modelOpportToolTip : modelBase
    {
        #region Properties
        private int _id_opport;
        public int id_opport
        {
            get { return _id_opport; }
            // Direct assignment again, unlike the SetProperty setters that follow.
            set { _id_opport = value; }
        }

        /// <summary>
        /// Empty by default, so the label binds to empty text until filled.
        /// </summary>
        private string _lib_id_opport = "";
        [NoChangeControl]
        public string lib_id_opport { get { return _lib_id_opport; } set { SetProperty(ref _lib_id_opport, value); } }

        private string _objet;
        [NoChangeControl]
        public string objet { get { return _objet; } set { SetProperty(ref _objet, value); } }

        /// <summary>
        /// Each id and its label are separate properties; setting id_societe does not update
        /// lib_societe, so the filler has to set both.
        /// </summary>
        private int _id_societe;
        [NoChangeControl]
        public int id_societe { get { return _id_societe; } set { SetProperty(ref _id_societe, value); } }

        private string _lib_societe;
        [NoChangeControl]
        public string lib_societe { get { return _lib_societe; } set { SetProperty(ref _lib_societe, value); } }

        private int _id_groupe;
        [NoChangeControl]
        public int id_groupe { get { return _id_groupe; } set { SetProperty(ref _id_groupe, value); } }

        private string _lib_groupe;
        [NoChangeControl]
        public string lib_groupe { get { return _lib_groupe; } set { SetProperty(ref _lib_groupe, value); } }

        private int _id_etat_opport;
        [NoChangeControl]
        public int id_etat_opport { get { return _id_etat_opport; } set { SetProperty(ref _id_etat_opport, value); } }

        private string _lib_etat_opport;
        [NoChangeControl]
        public string lib_etat_opport { get { return _lib_etat_opport; } set { SetProperty(ref _lib_etat_opport, value); } }

        private int _id_etape_vente;
        [NoChangeControl]
        public int id_etape_vente { get { return _id_etape_vente; } set { SetProperty(ref _id_etape_vente, value); } }

        private string _lib_etape_vente;
        [NoChangeControl]
        public string lib_etape_vente { get { return _lib_etape_vente; } set { SetProperty(ref _lib_etape_vente, value); } }

        /// <summary>
        /// Free text stored as given, with no length or content check here.
        /// </summary>
        private string _memo_etape;
        [NoChangeControl]
        public string memo_etape { get { return _memo_etape; } set { SetProperty(ref _memo_etape, value); } }

        private int _id_commercial;
        [NoChangeControl]
        public int id_commercial { get { return _id_commercial; } set { SetProperty(ref _id_commercial, value); } }

        private string _lib_commercial;
        [NoChangeControl]
        public string lib_commercial { get { return _lib_commercial; } set { SetProperty(ref _lib_commercial, value); } }

        /// <summary>
        /// montant and pourcentage are both ints, so fractional values cannot be stored and nothing
        /// here bounds pourcentage to any range.
        /// </summary>
        private int _montant;
        [NoChangeControl]
        public int montant { get { return _montant; } set { SetProperty(ref _montant, value); } }

        private int _pourcentage;
        [NoChangeControl]
        public int pourcentage { get { return _pourcentage; } set { SetProperty(ref _pourcentage, value); } }

        /// <summary>
        /// Reads false until assigned.
        /// </summary>
        private bool _est_favoris;
        [NoChangeControl]
        public bool est_favoris { get { return _est_favoris; } set { SetProperty(ref _est_favoris, value); } }
        #endregion
    }
    #endregion modelOpportToolTip

    #region modelSocieteToolTip
    /// <summary>
    /// Tooltip content for a company: key, labels, location strings, two phones, email, site_web
    /// and est_favoris.
    /// </summary>
    public class modelSocieteToolTip : modelBase
    {
        #region Properties
        private int _id_societe;
        public int id_societe
        {
            get { return _id_societe; }
            // Same direct assignment as the other keys, bypassing SetProperty.
            set { _id_societe = value; }
        }

        /// <summary>
        /// Empty by default, like the other lib_id fields.
        /// </summary>
        private string _lib_id_societe = "";
        [NoChangeControl]
        public string lib_id_societe { get { return _lib_id_societe; } set { SetProperty(ref _lib_id_societe, value); } }

        private string _lib_societe;
        [NoChangeControl]
        public string lib_societe { get { return _lib_societe; } set { SetProperty(ref _lib_societe, value); } }

        private string _lib_groupe;
        [NoChangeControl]
        public string lib_groupe { get { return _lib_groupe; } set { SetProperty(ref _lib_groupe, value); } }

        /// <summary>
        /// code_departem_fr, ville and lib_pays are independent strings; none is derived from the
        /// others.
        /// </summary>
        private string _code_departem_fr;
        [NoChangeControl]
        public string code_departem_fr { get { return _code_departem_fr; } set { SetProperty(ref _code_departem_fr, value); } }

        private string _ville;
        [NoChangeControl]
        public string ville { get { return _ville; } set { SetProperty(ref _ville, value); } }

        private string _lib_pays;
        [NoChangeControl]
        public string lib_pays { get { return _lib_pays; } set { SetProperty(ref _lib_pays, value); } }

        private string _tel_princip;
        [NoChangeControl]
        public string tel_princip { get { return _tel_princip; } set { SetProperty(ref _tel_princip, value); } }

        private string _tel_second;
        [NoChangeControl]
        public string tel_second { get { return _tel_second; } set { SetProperty(ref _tel_second, value); } }

        private string _email;
        [NoChangeControl]
        public string email { get { return _email; } set { SetProperty(ref _email, value); } }

        /// <summary>
        /// Stored as a raw string; nothing here checks its form.
        /// </summary>
        private string _site_web;
        [NoChangeControl]
        public string site_web { get { return _site_web; } set { SetProperty(ref _site_web, value); } }

        private bool _est_favoris;
        [NoChangeControl]
        public bool est_favoris { get { return _est_favoris; } set { SetProperty(ref _est_favoris, value); } }
        #endregion
    }
    #endregion modelSocieteToolTip

} // namespace ReflexClient.Models
