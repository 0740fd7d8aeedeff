// Hidden-string helpers. In the first commit these names stand for texts hidden under a code
// (CAA, CC, CD, ResMan_0, General, XalludaNoeud, ResDef/Inv, LocalText, DictionnaryErrorTool,
// ReflexDbTableTools, VueText, CodeLocal, ReflexBI, ReflexSiteConstantes, ClaCode_Erreurs, c.d) or under numbered resources
// (eLibelleObjet, eLibelleRubrique, eResApp*, eLibelle). They decode nothing: each constant is
// its own member name, each function gives back the name it is handed, and the numbered
// resources are read through claTextesNumerotes like the other numbered texts.
using System;
using System.Linq;
using System.Linq.Expressions;

namespace ReflexClient
{
    // ReSharper disable once InconsistentNaming
    internal static class c
    {
        /// <summary>
        /// Returns the text unchanged and never reads the key, so c.d("x", anything) gives "x".
        /// </summary>
        public static string d(string p_Texte, string p_Cle)
        {
            return p_Texte;
        }
    }

    /// <summary>
    /// Each constant's value is the same text as its name; for example, CAA.Ajout is "Ajout".
    /// </summary>
    public static class CAA
    {
        public const string A = "A"; public const string Ajout = "Ajout";
        public const string Annonce = "Annonce"; public const string Annonces = "Annonces";
        public const string Annulation = "Annulation";
        public const string AssertionIdPrincipale = "AssertionIdPrincipale";
        public const string Attention = "Attention"; public const string Aucun = "Aucun";
        public const string Aucune = "Aucune"; public const string Ceci = "Ceci";
        public const string Confirmer = "Confirmer"; public const string Date = "Date";
        public const string Description = "Description"; public const string Detail = "Detail";
        public const string EnregistrementChange = "EnregistrementChange";
        public const string Faite = "Faite"; public const string Fill = "Fill";
        public const string Groupe_User = "Groupe_User";
        public const string Groupe_User_Requis = "Groupe_User_Requis";
        public const string Groupes = "Groupes"; public const string Liste = "Liste";
        public const string Manquante = "Manquante"; public const string Mise = "Mise";
        public const string Modification = "Modification";
        public const string Modifications = "Modifications";
        public const string Non_Autorisee = "Non_Autorisee"; public const string Nouvelle = "Nouvelle";
        public const string Planification = "Planification"; public const string Rapport = "Rapport";
        /// <summary>
        /// Reactivation and the lowercase reactivation further on are two separate constants,
        /// because C# names are case sensitive.
        /// </summary>
        public const string Reactivation = "Reactivation"; public const string Rendre = "Rendre";
        public const string Sauvegarder = "Sauvegarder"; public const string Suppression = "Suppression";
        public const string Utilisateurs = "Utilisateurs"; public const string reactivation = "reactivation";
        public const string table = "table";

        /// <summary>
        /// Reached as CAA.CeTypeAction.Valeurs, whose value is "Valeurs".
        /// </summary>
        public static class CeTypeAction
        {
            public const string Valeurs = "Valeurs";
        }
    }

    /// <summary>
    /// Only Asc is declared, so CC.SortOrder.Asc is "Asc" and no other sort order exists here.
    /// </summary>
    public static class CC
    {
        public static class SortOrder
        {
            public const string Asc = "Asc";
        }
    }

    /// <summary>
    /// As in CAA, each value repeats its name letter for letter, with case kept.
    /// </summary>
    public static class CD
    {
        public const string doubledoubleP = "doubledoubleP"; public const string pP = "pP"; public const string pPpPP = "pPpPP";
    }

    public static class CS
    {
        public static class n
        {
            /// <summary>Nom du membre désigné (o => o.Membre).</summary>
            public static string f<T>(T p_Objet, Expression<Func<T, object>> p_Membre)
            {
                // A member of a value type, such as o => o.Id with an int Id, arrives wrapped in a
                // Convert to object, so the UnaryExpression is unwrapped first; a reference-type
                // member arrives as the MemberExpression itself.
                Expression l_Corps = p_Membre.Body is UnaryExpression l_Conv ? l_Conv.Operand : p_Membre.Body;
                // Anything other than a member access, such as o => o.ToString(), makes this cast
                // throw InvalidCastException; p_Objet is used only to infer T.
                return ((MemberExpression)l_Corps).Member.Name;
            }
        }
    }

    /// <summary>
    /// Each value repeats its name; only the listed numbers exist, so for example ResMan_0.Get_11
    /// does not compile.
    /// </summary>
    public static class ResMan_0
    {
        public const string Get_10 = "Get_10"; public const string Get_14 = "Get_14";
        public const string Get_15 = "Get_15"; public const string Get_17 = "Get_17";
        public const string Get_30 = "Get_30"; public const string Get_32 = "Get_32";
        public const string Get_35 = "Get_35"; public const string Get_36 = "Get_36";
        public const string Get_38 = "Get_38"; public const string Get_40 = "Get_40";
        public const string Get_41 = "Get_41"; public const string Get_44 = "Get_44";
        public const string Get_50 = "Get_50"; public const string Get_54 = "Get_54";
        public const string Get_57 = "Get_57"; public const string Get_67 = "Get_67";
        public const string Get_69 = "Get_69"; public const string Get_75 = "Get_75";
        public const string Get_77 = "Get_77"; public const string Get_82 = "Get_82";
        public const string Get_84 = "Get_84"; public const string Get_85 = "Get_85";
        public const string Get_86 = "Get_86"; public const string Get_89 = "Get_89";
        public const string Get_90 = "Get_90"; public const string Get_93 = "Get_93";
        public const string Get_98 = "Get_98"; public const string Get_100 = "Get_100";
        public const string Get_102 = "Get_102"; public const string Get_113 = "Get_113";
        public const string Get_115 = "Get_115"; public const string Get_116 = "Get_116";
        public const string Get_120 = "Get_120"; public const string Get_122 = "Get_122";
        public const string Get_123 = "Get_123"; public const string Get_124 = "Get_124";
        public const string Get_125 = "Get_125"; public const string Get_128 = "Get_128";
        public const string Get_130 = "Get_130"; public const string Get_133 = "Get_133";
        public const string Get_138 = "Get_138"; public const string Get_142 = "Get_142";
        public const string Get_143 = "Get_143"; public const string Get_144 = "Get_144";
        public const string Get_146 = "Get_146"; public const string Get_147 = "Get_147";
        public const string Get_148 = "Get_148"; public const string Get_182 = "Get_182";
        public const string Get_201 = "Get_201"; public const string Get_202 = "Get_202";
        public const string Get_203 = "Get_203"; public const string Get_204 = "Get_204";
        public const string Get_205 = "Get_205"; public const string Get_206 = "Get_206";
        public const string Get_207 = "Get_207"; public const string Get_208 = "Get_208";
        public const string Get_209 = "Get_209"; public const string Get_210 = "Get_210";
        public const string Get_211 = "Get_211"; public const string Get_212 = "Get_212";
        public const string Get_213 = "Get_213"; public const string Get_214 = "Get_214";
        public const string Get_215 = "Get_215"; public const string Get_216 = "Get_216";
        public const string Get_217 = "Get_217"; public const string Get_218 = "Get_218";
    }

    /// <summary>
    /// Msg257 has the value "Msg257".
    /// </summary>
    public static class General
    {
        public const string Msg257 = "Msg257";
    }

    public static class XalludaNoeud
    {
        /// <summary>
        /// Names are kept verbatim, including the accented ftLibelléChampRecherche, whose value
        /// holds the same accented text.
        /// </summary>
        public const string ftColoneSoundex = "ftColoneSoundex"; public const string ftLabelListeTaches = "ftLabelListeTaches";
        public const string ftLibelléChampRecherche = "ftLibelléChampRecherche";
    }

    public static class CodeLocal
    {
        /// <summary>
        /// The double underscores in these names are kept in their values as well.
        /// </summary>
        public const string col__documentTitre = "col__documentTitre";
        public const string col_personne_nom_abreg = "col_personne_nom_abreg";
        public const string filtre__nonDesactive = "filtre__nonDesactive";
        public const string filtre__pasAuto = "filtre__pasAuto";
        public const string msg__creerGroupeContact = "msg__creerGroupeContact";
        public const string msg__destinationContacts = "msg__destinationContacts";
        public const string msg__erreurConnexionSource = "msg__erreurConnexionSource";
        public const string msg__erreurFatalSync = "msg__erreurFatalSync";
        public const string msg__erreurSuppressionSource = "msg__erreurSuppressionSource";
        public const string msg__nomGroupeSynchronisation = "msg__nomGroupeSynchronisation";
        public const string msg__numeroMail = "msg__numeroMail";
        public const string msg__sourceSync0 = "msg__sourceSync0";
        public const string msg__userSansAdrMail = "msg__userSansAdrMail";
        public const string no__listeGroupeContact = "no__listeGroupeContact";
    }

    public static class ReflexBI
    {
        public const string cChampId = "cChampId";
    }

    public static class ReflexSiteConstantes
    {
        public const string c_SRC_Soundex_Soc = "c_SRC_Soundex_Soc"; public const string c_Soundex_Rank_Soc = "c_Soundex_Rank_Soc";
    }

    /// <summary>
    /// Each array is built once, when the type is first initialised; for example, CL1115_ClassArray
    /// is { "CL1115_ClassArray[0]", "CL1115_ClassArray[1]", "CL1115_ClassArray[2]" }, and
    /// C572_ClassArray runs up to index 13.
    /// </summary>
    public static class ClaCode_Erreurs
    {
        public static readonly string[] CL1115_ClassArray = Noms(nameof(CL1115_ClassArray), 3);
        public static readonly string[] C572_ClassArray = Noms(nameof(C572_ClassArray), 14);
        public static readonly string[] MCube_ClassArray = Noms(nameof(MCube_ClassArray), 2);
        public static readonly string[] UpgradeIwcoResult_ClassArray = Noms(nameof(UpgradeIwcoResult_ClassArray), 2);

        /// <summary>
        /// Builds p_Nb strings of the form p_Nom[i] for i from 0 to p_Nb - 1; 0 gives an empty
        /// array, and a negative count throws ArgumentOutOfRangeException from Enumerable.Range.
        /// </summary>
        private static string[] Noms(string p_Nom, int p_Nb)
        {
            return Enumerable.Range(0, p_Nb).Select(i => p_Nom + "[" + i + "]").ToArray();
        }
    }

    public static class LocalText
    {
        /// <summary>
        /// The values equal the names here too, as in LocalText, DictionnaryErrorTool,
        /// ReflexDbTableTools and VueText below.
        /// </summary>
        public const string ck_2P = "ck_2P"; public const string ck_12P = "ck_12P";
    }

    public static class DictionnaryErrorTool
    {
        public const string strDeuxPoints = "strDeuxPoints"; public const string strPoint = "strPoint";
    }

    public static class ReflexDbTableTools
    {
        public const string _pre_col = "_pre_col";
    }

    public static class VueText
    {
        public const string msgDocCorrompuXML = "msgDocCorrompuXML";
    }

    public static class ResDef
    {
        /// <summary>
        /// Only the item enum's name is returned and the page is ignored, so AtwItemKey(StrDef,
        /// AtwNo.Erreurs) gives "Erreurs".
        /// </summary>
        public static string AtwItemKey(Inv.IdRes.EnumPages p_Page, Inv.IdRes.AtwNo p_No)
        {
            return p_No.ToString();
        }

        /// <summary>
        /// Only the line counts: AtwLigKey(any page, any item, AtwLig.Option) gives "Option", so
        /// lines with the same name under different items share one key.
        /// </summary>
        public static string AtwLigKey(Inv.IdRes.EnumPages p_Page, Inv.IdRes.AtwNo p_No, Inv.IdRes.AtwLig p_Lig)
        {
            return p_Lig.ToString();
        }
    }

    public static class Inv
    {
        public static class IdRes
        {
            /// <summary>
            /// EnumPages has the single member StrDef, which the ResDef methods accept but don't
            /// read.
            /// </summary>
            public enum EnumPages { StrDef }

            /// <summary>
            /// AtwNo and AtwLig give their member names to ResDef through ToString, so renaming a
            /// member changes the key it produces.
            /// </summary>
            public enum AtwNo { AnnoncesLabels, Archives, Erreurs, Inconnu, Info, PassePartout, Question, impression, menu }

            public enum AtwLig
            {
                BatchVersion, ErrInValid, ExoAchatGereActif, ExportImpress, ExportImpressReussi, MessErreurs,
                Option, Question, QuestionLesquels, QuestionPreparation
            }
        }
    }

    /// <summary>
    /// Plain enums number their members from 0 in the order declared, so eLibelleObjet.CTL is 1 and
    /// inserting a member shifts the values of all later ones.
    /// </summary>
    public enum eLibelleObjet { PICKER, CTL }

    /// <summary>
    /// The single member Unused is 0, the default value of the type.
    /// </summary>
    public enum eLibelleRubrique { Unused }

    /// <summary>
    /// COMMUN is 0 and OUTLOOK is 1.
    /// </summary>
    public enum eResApp { COMMUN, OUTLOOK }

    /// <summary>
    /// Values follow the order of declaration, from tAGENDA at 0 to tSYNCHRONISATION_CALENDRIER at
    /// 12.
    /// </summary>
    public enum eResAppCommun
    {
        tAGENDA, tANNULER, tBOITE_MAIL, tCALENDRIER, tCONTINUER, tDESC_AUCUN_CALENDRIER_DISP,
        tDESC_PAS_ACCES_BOITE_MAIL, tMAC_AGENDA_IMPORT_OUTLOOK_MSG_NONINSTALLE_008, tMENU_OUTIL,
        tMSG_ERROR_DATA_LIEN_AGENDA, tMSG_WARNING_CONFIGSYNC_UNIQUE, tMSG_WARNING_CONFIGSYNC_UNIQUE_AVECNOM,
        tSYNCHRONISATION_CALENDRIER
    }

    /// <summary>
    /// Four members, 0 to 3, in the order shown.
    /// </summary>
    public enum eResAppOutlook { tERREUR_CONNEXION_OUTLOOK, tERREUR_RECUP_MAILBOX, tSpecif_MailBox_Calend, tSpecif_Type_Selection }

    /// <summary>
    /// Fourteen members in sorted order, from MSG_CALENDRIER_EXCHANGE_MAILBOX at 0 to
    /// TXT_SYNCHRO_OUTLOOK_PAS_CMPTE_MAIL at 13; a new member placed by that order shifts the
    /// values after it.
    /// </summary>
    public enum eLibelle
    {
        MSG_CALENDRIER_EXCHANGE_MAILBOX, MSG_EXCEL_ALIGN_RIGHT, MSG_EXCEL_PREVIEW_OK,
        MSG_MENU_TOOL_REGIONALSET, MSG_PARAM_21_STANDARD_MINIMIZE, MSG_SYNCHRO_OUTLOOK_CONNEXION_KO,
        MSG_SYNCHRO_OUTLOOK_GET_PST_KO, MSG_SYNCHRO_OUTLOOK_PAS_CMPTE_MAIL, TXT_CALENDRIER_EXCHANGE_MAILBOX,
        TXT_DOSSIER__DATE_DEBUT, TXT_IMPORTATION_BUTTON_CANCEL, TXT_SYNCHRO_CONTACT_OUTLOOK_OPTION_IMPORT,
        TXT_SYNCHRO_OUTLOOK_CONNEXION_KO, TXT_SYNCHRO_OUTLOOK_PAS_CMPTE_MAIL
    }
}
