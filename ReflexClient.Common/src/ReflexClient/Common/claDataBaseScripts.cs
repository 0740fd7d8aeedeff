/*
 * Builds ordered lists of database scripts for creating or upgrading a base and exposes them
 * through al_Script. Each LoadScript method except LoadScript_Cubes_ChangementVersion replaces vm
 * with a new list and then calls step methods that append to it. The cube upgrade appends to the
 * list that is already there. That upgrade runs as a chain: each step whose start version matches
 * moves the version forward, so every later step runs too.
 */
using System.Collections;

namespace ReflexClient.Common
{
    public partial class claDataBaseScripts
    {
        #region Constructeurs / Destructeur

        public claDataBaseScripts()
        {

        }

        ~claDataBaseScripts()
        {

        }
        #endregion

        #region Fonctions generales

        /// <summary>
        /// Default for Text_NonRenseigne, taken from k.dai; the setter changes it for this instance
        /// only.
        /// </summary>
        string vn = k.dai("", 59457);
		/// <summary>
		/// Valeur des champs non renseignes
		/// </summary>
		public string Text_NonRenseigne
		{
			get
			{
                return vn;
			}
			set
			{
                vn = value;
			}
		}

        //CreateTables
        ArrayList vm; public ArrayList al_Script { get { return vm; } }
        const string vo = "50MB";
        const string vp = "20MB";
        const string vq = "50MB";
        const string vr = "50MB";
        const string vs = "10%";
        const string vt = "50MB";
        const string vu = "5MB";
        const string vv = "UNLIMITED";
        const string vw = "5MB";
        const string vx = "4.2.0";
        const string vy = "4.2.0";
        const string vz = "2.8.2";
        const string wa = "2.8.2";
        const string wb = "4.1.56.1";
        const string wc = "4.1.131.1";
        const string wd = "4.1.156.2";
        const string we = "4.1.131.1";
        const string wf = "4.1.131.1";
        const string wg = "4.1.161.1";
        const string wh = "4.1.111.1";
        const string wi = "4.1.131.1";
        const string wj = "";

        /// <summary>
        /// Each get calls k.dai again; no value is kept between reads.
        /// </summary>
        public static string VersionBaseActuelle
        {
            get { return k.dai("", 60564); }
        }

        public static string VersionBaseCubeActuelle
        {
            get { return k.dai("", 59864); }
        }

        public static string VersionBaseMinimaleMAJ
        {
            get { return k.dai("", 59646); }
        }

        public static string VersionBaseCubeMinimaleMAJ
        {
            get { return k.dai("", 61831); }
        }

        public static string VersionBasePrilezaMinimale_dev
        {
            get { return k.dai("", 58865); }
        }

        public static string VersionBasePrilezaMinimale_ach
        {
            get { return k.dai("", 60410); }
        }

        public static string VersionBasePrilezaMinimale_cde
        {
            get { return k.dai("", 58192); }
        }

        public static string VersionBasePrilezaMinimale_fac
        {
            get { return k.dai("", 63424); }
        }

        public static string VersionBasePrilezaMinimale_scf
        {
            get { return k.dai("", 61114); }
        }

        public static string VersionBasePrilezaMinimale_pro
        {
            get { return k.dai("", 63452); }
        }

        public static string VersionBasePrilezaMinimale_liv
        {
            get { return k.dai("", 61924); }
        }

        public static string VersionBasePrilezaMinimale_aff
        {
            get { return k.dai("", 58791); }
        }

        public static string VersionBasePrilezaMaximale
        {
            get { return ""; }
        }

		public void LoadScript_CreateTables( string p_NomBase, string p_Repertoirebase )
		{
            // A new list rather than a cleared one: a caller still holding the previous al_Script
            // keeps its scripts unchanged.
            vm = new ArrayList();

            wk(p_NomBase,p_Repertoirebase);
            wl();
            ws();
		}

		/// <summary>
		/// Création des tables pour la base CRM
        /// </summary>
		public void LoadScript_CreateTables_Doc( string p_NomBase_CRM, string p_Repertoirebase )
		{
            vm = new ArrayList();

            // wk receives the CRM base name with a k.dai prefix, not the bare name passed in.
            wk( k.dai("", 63654) + p_NomBase_CRM, p_Repertoirebase);
            xb(p_NomBase_CRM);
		}
       
		/// <summary>
		/// Changement de version de la base Reflex : démarre la liste des scripts, que le changement de version
		/// des cubes complète. Les versions minimale et actuelle de la base sont les mêmes (4.2.0) : aucune étape.
		/// </summary>
		public void LoadScript_ChangementVersion(string p_NomBase, string p_VersionBaseDepart)
		{
			vm = new ArrayList();
		}

		/// <summary>
		/// Changement de version des cubes OLAP -> base Reflex
		/// </summary>
        public void LoadScript_Cubes_ChangementVersion(string p_NomBase, string p_VersionBaseCubeDepart)
        {        
            // Works on a local copy, so the version reached at the end is neither stored nor
            // returned; only the scripts added to vm remain. vm must first have been created by a
            // LoadScript method, otherwise the first step that adds a script meets a null list.
            string VersionBaseCubeDepart = p_VersionBaseCubeDepart;

            // Installation initiale des objets du Cube
            if (VersionBaseCubeDepart == k.dai("", 62724))
            {
                VersionBaseCubeDepart = k.dai("", 60716);
                wt();
            }
                
            // Creation table système T_XLS et table T_EDITION
            if (VersionBaseCubeDepart == k.dai("", 60716))
            {
                VersionBaseCubeDepart = k.dai("", 63741);
                wu();
            }
                
            // Mise à jour de la vue V_HUMAIN
            if (VersionBaseCubeDepart == k.dai("", 63741))
            {
                VersionBaseCubeDepart = k.dai("", 61585);
                wv();
            }
                
            if (VersionBaseCubeDepart == k.dai("", 61585))
            {
                VersionBaseCubeDepart = k.dai("", 58715);
                ww();
            }
                
            // Optimisation de la rubrique => Humain_IndRemise
            if (VersionBaseCubeDepart == k.dai("", 58715))
            {
                VersionBaseCubeDepart = k.dai("", 59641);
                wx();
            }

            // Corrige le default de la rubrique Finance_PrxxRevient 
            if (VersionBaseCubeDepart == k.dai("", 59641))
            {
                VersionBaseCubeDepart = k.dai("", 62490);
                wy();
            }
                
            // Corrige la vue v_humain
            if (VersionBaseCubeDepart == k.dai("", 62490))
            {
                VersionBaseCubeDepart = k.dai("", 63087);
                wz();
            }

            if (VersionBaseCubeDepart == k.dai("", 63087))
            {
                VersionBaseCubeDepart = k.dai("", 60193);
 				// Mise à jour de la vue
				xa();
            }
        }
    #endregion
	}
}
