using ReflexClient.Common;
using System;
using System.Linq;
using System.Text.RegularExpressions;
using CalreVo.Kernel;
using CalreVo.Data;

namespace ReflexClient.DataLayer
{
    /// <summary>
    /// Classe embarquant les spécificités pour la période : date.
    /// </summary>
    public partial class claDataCubeDateFactory
    {
        #region Attribut interne

        private enum teSourceDate
        {
            Undefined,
            Jour,
            Semaine,
            Mois,
            Trimestre,
            Annee
        };

        private claStrCriteresDate m_Criteres;
        private string m_NomSQL_AxeTemporel;
        private string m_TextNull_AxeTemporel;
        private int m_Exercice_Mois;
        private DateTime m_Date_Reference;
        private claDataObjectProvider m_ClaDataObjectProvider;
        Regex m_rx;
        #endregion

        #region Constructeur

        public claDataCubeDateFactory(claDataBase p_Base)
            : base()
        {
            // Initialisation des données
            m_Criteres = new claStrCriteresDate();
            m_ClaDataObjectProvider = new claDataObjectProvider(p_Base.Connection);
            // Paramètres par défault
            m_NomSQL_AxeTemporel = "";
            m_TextNull_AxeTemporel = "";
            m_Exercice_Mois = 0;
            m_rx = new Regex(@"%\[([_a-zA-Z0-9]+)(;([-+0-9]+))?(;([-+0-9]+))?(;([A-Z]+))?\]%");
            m_Date_Reference = DateTime.Today;
        } // Fin constructeur

        #endregion

        #region Proprietes

        /// <summary>
        /// Décalage en mois du début de l'exercice (de -11 à 11)
        /// </summary>
        public int Exercice_Mois
        {
            get
            {
                return m_Exercice_Mois;
            }
            set
            {
                if (value > -12 && value < 12)
                {
                    m_Exercice_Mois = value;
                }
            }
        }

        /// <summary>
        /// Date de référence pour le calcul des dates par défaut (Aujourd'hui ou une date de référence particulière)
        /// </summary>
        public DateTime Date_Reference
        {
            get
            {
                return m_Date_Reference;
            }
            set
            {
                m_Date_Reference = value;
            }
        }

        public claStrCriteresDate Criteres
        {
            get
            {
                return m_Criteres;
            }
            set
            {
                m_Criteres = value;
            }
        }

        public string NomSQL_AxeTemporel
        {
            get
            {
                return m_NomSQL_AxeTemporel;
            }
            set
            {
                m_NomSQL_AxeTemporel = value;
            }
        }

        /// <summary>
        /// Colonne des données du cube portant la date de l'axe temporel
        /// </summary>
        public string DelegateDate
        {
            get
            {
                return m_Criteres.NomChamp_AxeTemporel;
            }
        }

        public string TextNull_AxeTemporel
        {
            get
            {
                return m_TextNull_AxeTemporel;
            }
            set
            {
                m_TextNull_AxeTemporel = value;
            }
        }

        #endregion

        #region Méthodes

        public void Detecter_et_Remplacer_MotCle(ref string r_ChaineSQL, string p_MotCleSource)
        {
            DateTime t_Date_A = new DateTime();
            DateTime t_Date_B = new DateTime();
            String t_NouvelleValeur = "";

            String t_PartieCentrale = "";
            int t_Decalage = 0;
            int t_Decalage2 = 0;
            teSourceDate t_SourceDate = teSourceDate.Undefined;

            // Extraction des data dans la chaine
            Detecter_et_Extraire_Partie_Definition_Variable(ref p_MotCleSource, ref t_PartieCentrale, ref t_Decalage, ref t_Decalage2, ref t_SourceDate);

            switch (t_PartieCentrale)
            {
                case "DATE_ACTUELLE": // Aujourd'hui
                    t_Date_A = Calculer_Date_Aujourdhui(t_Decalage);
                    t_NouvelleValeur = Convertir_Date_En_String_SQLvalue(t_Date_A, t_Decalage2, t_SourceDate, teSourceDate.Annee);
                    break;
                case "JOUR_DEBUT": // Début de la période
                    t_Date_A = Calculer_Debut_Periode(teSourceDate.Jour, t_Decalage);
                    t_NouvelleValeur = Convertir_Date_En_String_SQLvalue(t_Date_A, t_Decalage2, t_SourceDate, teSourceDate.Jour);
                    break;
                case "JOUR_FIN": // Fin de la période
                    t_Date_A = Calculer_Fin_Periode(teSourceDate.Jour, t_Decalage, ref t_Decalage2, t_SourceDate);
                    t_NouvelleValeur = Convertir_Date_En_String_SQLvalue(t_Date_A, t_Decalage2, t_SourceDate, teSourceDate.Jour);
                    break;
                case "SEMAINE_DEBUT": // Début de la période
                    t_Date_A = Calculer_Debut_Semaine(t_Decalage, ref t_Decalage2, t_SourceDate);
                    t_NouvelleValeur = Convertir_Date_En_String_SQLvalue(t_Date_A, t_Decalage2, t_SourceDate, teSourceDate.Semaine);
                    break;
                case "SEMAINE_FIN": // Fin de la période
                    t_Date_A = Calculer_Fin_Semaine(t_Decalage, ref t_Decalage2, t_SourceDate);
                    t_NouvelleValeur = Convertir_Date_En_String_SQLvalue(t_Date_A, t_Decalage2, t_SourceDate, teSourceDate.Semaine);
                    break;
                case "MOIS_DEBUT": // Début de la période
                    t_Date_A = Calculer_Debut_Periode(teSourceDate.Mois, t_Decalage);
                    t_NouvelleValeur = Convertir_Date_En_String_SQLvalue(t_Date_A, t_Decalage2, t_SourceDate, teSourceDate.Mois);
                    break;
                case "MOIS_FIN": // Fin de la période
                    t_Date_A = Calculer_Fin_Periode(teSourceDate.Mois, t_Decalage, ref t_Decalage2, t_SourceDate);
                    t_NouvelleValeur = Convertir_Date_En_String_SQLvalue(t_Date_A, t_Decalage2, t_SourceDate, teSourceDate.Mois);
                    break;
                case "TRIMESTRE_DEBUT": // Début de la période
                    t_Date_A = Calculer_Debut_Periode(teSourceDate.Trimestre, t_Decalage);
                    t_NouvelleValeur = Convertir_Date_En_String_SQLvalue(t_Date_A, t_Decalage2, t_SourceDate, teSourceDate.Trimestre);
                    break;
                case "TRIMESTRE_FIN": // Fin de la période
                    t_Date_A = Calculer_Fin_Periode(teSourceDate.Trimestre, t_Decalage, ref t_Decalage2, t_SourceDate);
                    t_NouvelleValeur = Convertir_Date_En_String_SQLvalue(t_Date_A, t_Decalage2, t_SourceDate, teSourceDate.Trimestre);
                    break;
                case "ANNEE_DEBUT": // Début de la période
                    t_Date_A = Calculer_Debut_Periode(teSourceDate.Annee, t_Decalage);
                    t_NouvelleValeur = Convertir_Date_En_String_SQLvalue(t_Date_A, t_Decalage2, t_SourceDate, teSourceDate.Annee);
                    break;
                case "ANNEE_DEBUT_DERNIERE": // Début de l'année du mois précédent
                    t_Date_A = Calculer_Debut_Periode(teSourceDate.Annee, t_Decalage, 1);
                    t_NouvelleValeur = Convertir_Date_En_String_SQLvalue(t_Date_A, t_Decalage2, t_SourceDate, teSourceDate.Annee);
                    break;
                case "ANNEE_FIN": // Fin de la période
                    t_Date_A = Calculer_Fin_Periode(teSourceDate.Annee, t_Decalage, ref t_Decalage2, t_SourceDate);
                    t_NouvelleValeur = Convertir_Date_En_String_SQLvalue(t_Date_A, t_Decalage2, t_SourceDate, teSourceDate.Annee);
                    break;
                case "ANNEE_DEBUT_CELAANNEECI": // Début de l'exercice
                    t_Date_A = Calculer_Debut_Exercice(t_Decalage);
                    t_NouvelleValeur = Convertir_Date_En_String_SQLvalue(t_Date_A, t_Decalage2, t_SourceDate, teSourceDate.Annee);
                    break;
                case "MOIS_DEBUT_DERNIER": // Début de l'exercice du mois précédent
                    t_Date_A = Calculer_Debut_Exercice(t_Decalage, 1);
                    t_NouvelleValeur = Convertir_Date_En_String_SQLvalue(t_Date_A, t_Decalage2, t_SourceDate, teSourceDate.Annee);
                    break;
                case "MOIS_DEBUT_CEMOISCI": // Fin de l'exercice
                    t_Date_A = Calculer_Fin_Exercice(t_Decalage, ref t_Decalage2, t_SourceDate);
                    t_NouvelleValeur = Convertir_Date_En_String_SQLvalue(t_Date_A, t_Decalage2, t_SourceDate, teSourceDate.Annee);
                    break;
                case "VAL_SEMAINE": // La semaine de l'année
                    t_Date_A = Ajuster_Date_Source(m_Date_Reference, t_Decalage2, t_SourceDate, teSourceDate.Semaine);
                    t_NouvelleValeur = DateTimeTools.GetWeekOfYear(t_Date_A).ToString();
                    break;
                case "VAL_MOIS": // Le mois de l'année
                    t_Date_A = Ajuster_Date_Source(m_Date_Reference, t_Decalage2, t_SourceDate, teSourceDate.Mois);
                    t_NouvelleValeur = t_Date_A.Month.ToString();
                    break;
                case "VAL_TRIMESTRE": // Le trimestre de l'année
                    t_Date_A = Ajuster_Date_Source(m_Date_Reference, t_Decalage2, t_SourceDate, teSourceDate.Trimestre);
                    t_NouvelleValeur = DateTimeTools.GetQuarter(t_Date_A).ToString();
                    break;
                case "VAL_ANNEE": // L'année calendaire
                    t_Date_A = Ajuster_Date_Source(m_Date_Reference, t_Decalage2, t_SourceDate, teSourceDate.Annee);
                    t_NouvelleValeur = t_Date_A.Year.ToString();
                    break;
                case "NB_MOIS_DEPUISDEBUT": // Part de l'année écoulée en mois depuis le début de l'année
                    t_Date_A = Calculer_Date_Aujourdhui(t_Decalage);
                    t_Date_B = Calculer_Debut_Periode(teSourceDate.Annee, t_Decalage);
                    t_NouvelleValeur = Comparer_Deux_Dates(t_Date_A, t_Date_B, teSourceDate.Mois);
                    break;
                case "NB_MOIS": // Part de l'année écoulée en mois depuis le début de l'exercice
                    t_Date_A = Calculer_Date_Aujourdhui(t_Decalage);
                    t_Date_B = Calculer_Debut_Exercice(t_Decalage);
                    t_NouvelleValeur = Comparer_Deux_Dates(t_Date_A, t_Date_B, teSourceDate.Mois);
                    break;
                case "NB_JOURS_DEPUISDEBUT": // Part de l'année écoulée en jours depuis le début de l'année
                    t_Date_A = Calculer_Date_Aujourdhui(t_Decalage);
                    t_Date_B = Calculer_Debut_Periode(teSourceDate.Annee, t_Decalage);
                    t_NouvelleValeur = Comparer_Deux_Dates(t_Date_A, t_Date_B, teSourceDate.Jour);
                    break;
                case "NB_JOURS": // Part de l'année écoulée en jours depuis le début de l'exercice
                    t_Date_A = Calculer_Date_Aujourdhui(t_Decalage);
                    t_Date_B = Calculer_Debut_Exercice(t_Decalage);
                    t_NouvelleValeur = Comparer_Deux_Dates(t_Date_A, t_Date_B, teSourceDate.Jour);
                    break;
            }

            if (t_NouvelleValeur.Length > 0)
            {
                Remplacer_PartieCentrale(ref r_ChaineSQL, p_MotCleSource, t_NouvelleValeur);
            }
        }

        private DateTime Appliquer_Decalage(DateTime p_DateBase, int p_Decalage, teSourceDate p_UniteSource)
        {
            DateTime t_Date = p_DateBase;
            if (p_Decalage != 0)
            {
                switch (p_UniteSource)
                {
                    case teSourceDate.Jour:
                        t_Date = t_Date.AddDays(p_Decalage);
                        break;
                    case teSourceDate.Semaine:
                        t_Date = t_Date.AddDays(p_Decalage * 7);
                        break;
                    case teSourceDate.Mois:
                        t_Date = t_Date.AddMonths(p_Decalage);
                        break;
                    case teSourceDate.Trimestre:
                        t_Date = t_Date.AddMonths(p_Decalage * 3);
                        break;
                    case teSourceDate.Annee:
                        t_Date = t_Date.AddYears(p_Decalage);
                        break;
                }
            }
            return t_Date;
        }

        /// <summary>
        /// Méthode permettant de ramener une date au début de l'unité.
        /// Par exemple si l'unité correspond aux mois alors cela retourne la date au 1er du mois de la date transmise
        /// </summary>
        /// <param name="p_Date"></param>
        /// <param name="p_UniteSource"></param>
        /// <returns></returns>
        private DateTime Convertir_Date_MatchRapModele(DateTime p_Date, teSourceDate p_UniteSource)
        {
            DateTime t_Date = p_Date;
            switch (p_UniteSource)
            {
                case teSourceDate.Jour:
                    t_Date = p_Date.Date;
                    break;
                case teSourceDate.Semaine:
                    t_Date = DateTimeTools.GetFirstDayOfWeek(p_Date);
                    break;
                case teSourceDate.Mois:
                    t_Date = DateTimeTools.GetFirstDayOfMonth(p_Date);
                    break;
                case teSourceDate.Trimestre:
                    t_Date = DateTimeTools.GetFirstDayOfQuarter(p_Date);
                    break;
                case teSourceDate.Annee:
                    t_Date = DateTimeTools.GetFirstDayOfYear(p_Date);
                    break;
            }
            return t_Date;
        }

        /// <summary>
        /// Fonction retournant la date de référence décalée d'un nombre d'années.
        /// Si la source est l'année et qu'un deuxième décalage est transmis, celui-ci est appliqué puis remis à 0
        /// </summary>
        /// <param name="p_Decalage">Décalage en nombre d'années en arrière</param>
        /// <param name="r_Decalage2">Deuxième décalage, remis à 0 une fois consommé</param>
        /// <param name="p_SourceDate"></param>
        /// <returns></returns>
        private DateTime Calculer_Date_Base(int p_Decalage, ref int r_Decalage2, teSourceDate p_SourceDate)
        {
            DateTime t_Date = new DateTime();
            if (p_SourceDate == teSourceDate.Annee && r_Decalage2 != 0)
            {
                t_Date = Appliquer_Decalage(m_Date_Reference, r_Decalage2 - p_Decalage, teSourceDate.Annee);
                r_Decalage2 = 0;
            }
            else
            {
                t_Date = Appliquer_Decalage(m_Date_Reference, -p_Decalage, teSourceDate.Annee);
            }
            return t_Date;
        }

        /// <summary>
        /// Fonction retournant le dernier instant de la période (unité) contenant la date.
        /// Si la source est le mois, le trimestre ou l'année, le deuxième décalage y est appliqué puis remis à 0
        /// </summary>
        private DateTime Calculer_Fin_Periode_Date(DateTime p_Date, teSourceDate p_Unite, ref int r_Decalage2, teSourceDate p_SourceDate)
        {
            DateTime t_Date = Convertir_Date_MatchRapModele(Appliquer_Decalage(p_Date, 1, p_Unite), p_Unite);
            if ((p_SourceDate == teSourceDate.Mois || p_SourceDate == teSourceDate.Trimestre || p_SourceDate == teSourceDate.Annee) && r_Decalage2 != 0)
            {
                t_Date = Appliquer_Decalage(t_Date, r_Decalage2, p_SourceDate);
                r_Decalage2 = 0;
            }
            return DateTimeTools.GetDayBeforeAtMidnight(t_Date);
        }

        /// <summary>
        /// Applique le deuxième décalage à la date, dans l'unité source ou à défaut dans l'unité cible
        /// </summary>
        private DateTime Ajuster_Date_Source(DateTime p_Date, int p_Decalage2, teSourceDate p_SourceDate, teSourceDate p_UniteCible)
        {
            return Appliquer_Decalage(p_Date, p_Decalage2, p_SourceDate == teSourceDate.Undefined ? p_UniteCible : p_SourceDate);
        }

        private DateTime Calculer_Debut_Semaine(int p_Decalage, ref int r_Decalage2, teSourceDate p_SourceDate)
        {
            DateTime t_Date = Calculer_Date_Base(p_Decalage, ref r_Decalage2, p_SourceDate);
            return Convertir_Date_MatchRapModele(t_Date, teSourceDate.Semaine);
        }

        private DateTime Calculer_Fin_Semaine(int p_Decalage, ref int r_Decalage2, teSourceDate p_SourceDate)
        {
            DateTime t_Date = Calculer_Date_Base(p_Decalage, ref r_Decalage2, p_SourceDate);
            return Calculer_Fin_Periode_Date(t_Date, teSourceDate.Semaine, ref r_Decalage2, p_SourceDate);
        }

        private DateTime Calculer_Fin_Annee(int p_Decalage, ref int r_Decalage2, teSourceDate p_SourceDate)
        {
            DateTime t_Date = Calculer_Date_Base(p_Decalage, ref r_Decalage2, p_SourceDate);
            return Calculer_Fin_Periode_Date(t_Date, teSourceDate.Annee, ref r_Decalage2, p_SourceDate);
        }

        /// <summary>
        /// Fonction retournant la date actuelle (ou la date de référence) décalée d'un nombre d'années en arrière
        /// </summary>
        /// <param name="p_Decalage">Décalage en nombre d'années</param>
        /// <returns></returns>
        private DateTime Calculer_Date_Aujourdhui(int p_Decalage)
        {
            DateTime t_DateRetour = new DateTime();
            // Dans le cas où la date de référence est différente d'aujourd'hui on calcul par rapport à la date de référence sinon sur la date en cours
            if (m_Date_Reference == DateTime.Today)
            {
                t_DateRetour = Appliquer_Decalage(DateTime.Now, -p_Decalage, teSourceDate.Annee);
            }
            else
            {
                t_DateRetour = Appliquer_Decalage(m_Date_Reference, -p_Decalage, teSourceDate.Annee);
            }
            return t_DateRetour;
        }

        /// <summary>
        /// Fonction retournant la date au début de la période demandée dans l'unité demandée
        /// </summary>
        /// <param name="p_UniteRetour"></param>
        /// <param name="p_Decalage">Décalage en nombre d'années en arrière</param>
        /// <returns></returns>
        private DateTime Calculer_Debut_Periode(teSourceDate p_UniteRetour, int p_Decalage)
        {
            return Calculer_Debut_Periode(p_UniteRetour, p_Decalage, 0);
        }

        /// <summary>
        /// Fonction retournant la date au début de la période demandée dans l'unité demandée
        /// </summary>
        /// <param name="p_UniteRetour"></param>
        /// <param name="p_Decalage">Décalage en nombre d'années en arrière</param>
        /// <param name="p_DecalageMois">Décalage complémentaire en nombre de mois en arrière</param>
        /// <returns></returns>
        private DateTime Calculer_Debut_Periode(teSourceDate p_UniteRetour, int p_Decalage, int p_DecalageMois)
        {
            DateTime t_Date = m_Date_Reference.AddYears(-p_Decalage);
            if (p_DecalageMois > 0)
            {
                t_Date = t_Date.AddMonths(-p_DecalageMois);
            }
            return Convertir_Date_MatchRapModele(t_Date, p_UniteRetour);
        }

        /// <summary>
        /// Fonction calculant la date de fin de la période demandée
        /// </summary>
        /// <param name="p_UniteRetour"></param>
        /// <param name="p_Decalage"></param>
        /// <param name="r_Decalage2"></param>
        /// <param name="p_SourceDate"></param>
        /// <returns></returns>
        private DateTime Calculer_Fin_Periode(teSourceDate p_UniteRetour, int p_Decalage, ref int r_Decalage2, teSourceDate p_SourceDate)
        {
            // Date de base
            DateTime t_DateBase = new DateTime();

            if (p_SourceDate == teSourceDate.Undefined)
            {
                p_SourceDate = p_UniteRetour;
            }
            if (p_Decalage == 0)
            {
                return Calculer_Fin_Periode_Date(m_Date_Reference, p_UniteRetour, ref r_Decalage2, p_SourceDate);
            }
            if (p_UniteRetour == teSourceDate.Annee)
            {
                return Calculer_Fin_Annee(p_Decalage, ref r_Decalage2, p_SourceDate);
            }
            t_DateBase = Appliquer_Decalage(m_Date_Reference, -p_Decalage, teSourceDate.Annee);
            return Calculer_Fin_Periode_Date(t_DateBase, p_UniteRetour, ref r_Decalage2, p_SourceDate);
        }

        private DateTime Calculer_Debut_Exercice(int p_Decalage)
        {
            return Calculer_Debut_Exercice(p_Decalage, 0);
        }

        /// <summary>
        /// Fonction retournant la date de début de l'exercice en tenant compte du mois d'exercice
        /// </summary>
        /// <param name="p_Decalage">Décalage en nombre d'années en arrière</param>
        /// <param name="p_DecalageMois">Décalage complémentaire en nombre de mois en arrière</param>
        /// <returns></returns>
        private DateTime Calculer_Debut_Exercice(int p_Decalage, int p_DecalageMois)
        {
            DateTime t_Date = new DateTime();
            if (m_Exercice_Mois == 0)
            {
                return Calculer_Debut_Periode(teSourceDate.Annee, p_Decalage, p_DecalageMois);
            }
            t_Date = Appliquer_Decalage(m_Date_Reference, -p_Decalage, teSourceDate.Annee);
            if (p_DecalageMois > 0)
            {
                t_Date = t_Date.AddMonths(-p_DecalageMois);
            }
            // On retire le parametre d'exercice pour se placer dans l'année de l'exercice
            t_Date = Appliquer_Decalage(t_Date, -m_Exercice_Mois, teSourceDate.Mois);
            t_Date = Convertir_Date_MatchRapModele(t_Date, teSourceDate.Annee);
            // On ajoute le parametre d'exercice
            return Appliquer_Decalage(t_Date, m_Exercice_Mois, teSourceDate.Mois);
        }

        /// <summary>
        /// Fonction retournant la date de fin de l'exercice en tenant compte du mois d'exercice
        /// </summary>
        /// <param name="p_Decalage">Décalage en nombre d'années en arrière</param>
        /// <param name="r_Decalage2">Deuxième décalage, remis à 0 une fois consommé</param>
        /// <param name="p_SourceDate"></param>
        /// <returns></returns>
        private DateTime Calculer_Fin_Exercice(int p_Decalage, ref int r_Decalage2, teSourceDate p_SourceDate)
        {
            DateTime t_Date = new DateTime();
            if (m_Exercice_Mois == 0)
            {
                return Calculer_Fin_Periode(teSourceDate.Annee, p_Decalage, ref r_Decalage2, p_SourceDate);
            }
            if (p_SourceDate == teSourceDate.Undefined)
            {
                p_SourceDate = teSourceDate.Annee;
            }
            t_Date = Appliquer_Decalage(m_Date_Reference, 1 - p_Decalage, teSourceDate.Annee);
            t_Date = Appliquer_Decalage(t_Date, -m_Exercice_Mois, teSourceDate.Mois);
            t_Date = Convertir_Date_MatchRapModele(t_Date, teSourceDate.Annee);
            if (p_SourceDate == teSourceDate.Mois && r_Decalage2 != 0)
            {
                t_Date = Appliquer_Decalage(t_Date, m_Exercice_Mois + r_Decalage2, teSourceDate.Mois);
                r_Decalage2 = 0;
            }
            else if ((p_SourceDate == teSourceDate.Trimestre || p_SourceDate == teSourceDate.Annee) && r_Decalage2 != 0)
            {
                t_Date = Appliquer_Decalage(t_Date, m_Exercice_Mois, teSourceDate.Mois);
                t_Date = Appliquer_Decalage(t_Date, r_Decalage2, p_SourceDate);
                r_Decalage2 = 0;
            }
            else
            {
                t_Date = Appliquer_Decalage(t_Date, m_Exercice_Mois, teSourceDate.Mois);
            }
            return DateTimeTools.GetDayBeforeAtMidnight(t_Date);
        }

        /// <summary>
        /// Fonction retournant la part écoulée de l'année entre 2 dates, en jours ou en mois, au format décimal
        /// </summary>
        /// <param name="p_DateA"></param>
        /// <param name="p_DateB"></param>
        /// <param name="p_Unite"></param>
        private String Comparer_Deux_Dates(DateTime p_DateA, DateTime p_DateB, teSourceDate p_Unite)
        {
            // Le but est d'avoir un résultat au format décimal
            int nb_Elements = 0;
            int nb_JoursDansPeriode = 0;
            float t_Resultat = 0f;
            TimeSpan t_Difference;

            switch (p_Unite)
            {
                case teSourceDate.Jour: // Différence entre date en nb de jours rapportée à la durée d'une année
                    t_Difference = p_DateA - p_DateB;
                    nb_Elements = t_Difference.Days;
                    t_Difference = p_DateB.AddYears(1) - p_DateB;
                    nb_JoursDansPeriode = t_Difference.Days;
                    break;
                case teSourceDate.Mois: // Différence entre date en nb de mois rapportée à 12 mois
                    nb_Elements = p_DateA.Month - p_DateB.Month;
                    if (nb_Elements < 0)
                        nb_Elements += 12;
                    nb_JoursDansPeriode = 12;
                    break;
                default:
                    nb_JoursDansPeriode = 1;
                    break;
            }
            t_Resultat = (float)((double)nb_Elements / (double)nb_JoursDansPeriode);
            return t_Resultat.ToString("0.####", System.Globalization.CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// Remplacement d'une expression dans la chaine totalement par une autre 
        /// </summary>
        /// <param name="r_Chaine"></param>
        /// <param name="p_OldPart"></param>
        /// <param name="p_NewPart"></param>
        private void Remplacer_PartieCentrale(ref string r_Chaine, string p_OldPart, string p_NewPart)
        {
            // Si l'ancienne expression est bien présente alors on la remplace
            if (r_Chaine.Contains(p_OldPart))
            {
                r_Chaine = r_Chaine.Replace(p_OldPart, p_NewPart);
            }
        }

        /// <summary>
        /// Méthode permettant de convertir un string en un enum teSourceDate pour faciliter les autres méthodes
        /// Retourne un type undefined si la chaine n'est pas reconnue
        /// </summary>
        /// <param name="p_SourceDate"></param>
        /// <returns></returns>
        private teSourceDate Convertir_String_EnDate(string p_SourceDate)
        {
            switch (p_SourceDate)
            {
                case "J":
                    return teSourceDate.Jour;
                case "S":
                    return teSourceDate.Semaine;
                case "M":
                    return teSourceDate.Mois;
                case "T":
                    return teSourceDate.Trimestre;
                case "A":
                    return teSourceDate.Annee;
                default:
                    break;
            }
            return teSourceDate.Undefined;
        }

        /// <summary>
        /// Méthode permettant de détécter et d'extraire la partie centrale qui détermine la fonction à appliquer sur la date pour le SQL
        /// Retourne dans les parametres passés en ref les valeurs extraites depuis la chaine p_ParametreSource_Avec_Delimiteurs
        /// </summary>
        private void Detecter_et_Extraire_Partie_Definition_Variable(ref string p_ParametreSource_Avec_Delimiteurs, ref string p_PartieCentrale, ref int p_Decalage, ref int p_Decalage2, ref teSourceDate r_SourceDate)
        {
            Match m = null;
            p_PartieCentrale = "";
            p_Decalage = 0;
            p_Decalage2 = 0;
            r_SourceDate = teSourceDate.Undefined;
            p_ParametreSource_Avec_Delimiteurs = p_ParametreSource_Avec_Delimiteurs.Trim().ToUpper();
            m = m_rx.Match(p_ParametreSource_Avec_Delimiteurs);
            if (m.Success && m.Groups.Count >= 6)
            {
                p_PartieCentrale = m.Groups[1].ToString();
                if (!int.TryParse(m.Groups[3].ToString(), out p_Decalage)) { p_Decalage = 0; }
                if (!int.TryParse(m.Groups[5].ToString(), out p_Decalage2))
                {
                    p_Decalage2 = 0;
                }
                r_SourceDate = Convertir_String_EnDate(m.Groups[7].ToString());
            }
        }

        /// <summary>
        /// Construction de la requête pour récupérer les valeurs distinctes de l'axe temporel en prenant compte des paramètre du criteres date
        /// </summary>
        public String Construire_SQL_Select_Axe_Temporel()
        {
            String t_Requete = null;
            String t_Axe = null;

            // On pré-remplie le critère
            if (string.IsNullOrWhiteSpace(TextNull_AxeTemporel))
            {
                t_Axe = this.NomSQL_AxeTemporel;
            }
            else
            {
                t_Axe = "CASE WHEN [" + this.NomSQL_AxeTemporel + "] IS NULL THEN '" + this.TextNull_AxeTemporel.Replace("'", "''") + "' ELSE [" + this.NomSQL_AxeTemporel + "] END";
            }
            if (this.Criteres.ChargerUniquement_Annee_AxeTemporel)
            {
                t_Requete = string.Format("(SELECT DISTINCT CAST(YEAR({0}) AS INTEGER) AS X_ORDRE FROM #FILMS)", t_Axe);
            }
            else if (this.Criteres.ChargerUniquement_Mois_AxeTemporel)
            {
                t_Requete = string.Format("(SELECT DISTINCT CAST(MONTH({0}) AS INTEGER) AS X_ORDRE FROM #FILMS)", t_Axe);
            }
            else
            {
                t_Requete = "(SELECT DISTINCT '1' AS X_ORDRE FROM " + t_Axe;
            }

            return t_Requete;
        }

        /// <summary>
        /// Construction des conditions de filtre sur l'axe temporel en prenant compte des paramètre du criteres date
        /// </summary>
        public String Construire_SQL_Where_Axe_Temporel()
        {
            // Ajout éventuel des critères date
            String t_Where = "";
            String t_Axe = "";
            String t_AxeCalcul = "";

            // Ajout d'un exercice différent du mois civil
            if (Exercice_Mois == 0)
            {
                t_Axe = this.NomSQL_AxeTemporel;
            }
            else
            {
                t_Axe = "DATEADD(MONTH, " + (-Exercice_Mois).ToString() + ", " + this.NomSQL_AxeTemporel + " )"; ;
            }
            if (Criteres.Filtre_AnneeDeb.Length > 0)
            {
                t_Where = t_Where + " AND YEAR(" + t_Axe + ") >= " + Valeur_SQL_Entiere(Criteres.Filtre_AnneeDeb);
            }
            if (Criteres.Filtre_AnneeFin.Length > 0)
            {
                t_Where = t_Where + " AND YEAR(" + t_Axe + ") <= " + Valeur_SQL_Entiere(Criteres.Filtre_AnneeFin);
            }
            if (Criteres.Filtre_TrimestreDeb.Length > 0)
            {
                int t_Int = 0;
                if (Int32.TryParse(Criteres.Filtre_TrimestreDeb, out t_Int))
                {
                    t_Int = ((t_Int - 1) * 3) + 1;
                    t_Where = t_Where + " AND MONTH(" + t_Axe + ") >= " + t_Int.ToString();
                }
            }
            if (Criteres.Filtre_TrimestreFin.Length > 0)
            {
                int t_Int = 0;
                if (Int32.TryParse(Criteres.Filtre_TrimestreFin, out t_Int))
                {
                    t_Int = t_Int * 3;
                    t_Where = t_Where + " AND MONTH(" + t_Axe + ") <= " + t_Int.ToString();
                }
            }
            if (Criteres.Filtre_MoisDeb.Length > 0)
            {
                t_Where = t_Where + " AND MONTH(" + t_Axe + ") >= " + Valeur_SQL_Entiere(Criteres.Filtre_MoisDeb);
            }
            if (Criteres.Filtre_MoisFin.Length > 0)
            {
                t_Where = t_Where + " AND MONTH(" + t_Axe + ") <= " + Valeur_SQL_Entiere(Criteres.Filtre_MoisFin);
            }
            if (Criteres.Filtre_JourMoisDeb.Length > 0)
            {
                t_Where = t_Where + " AND DAY(" + NomSQL_AxeTemporel + ") >= " + Valeur_SQL_Entiere(Criteres.Filtre_JourMoisDeb);
            }
            if (Criteres.Filtre_JourMoisFin.Length > 0)
            {
                t_Where = t_Where + " AND DAY(" + NomSQL_AxeTemporel + ") <= " + Valeur_SQL_Entiere(Criteres.Filtre_JourMoisFin);
            }
            if (Criteres.Filtre_JourAnDeb.Length > 0)
            {
                t_Where = t_Where + " AND DATEPART(DayOfYear, " + NomSQL_AxeTemporel + ") >= " + Valeur_SQL_Entiere(Criteres.Filtre_JourAnDeb);
            }
            if (Criteres.Filtre_JourAnFin.Length > 0)
            {
                t_Where = t_Where + " AND DATEPART(DayOfYear, " + NomSQL_AxeTemporel + ") <= " + Valeur_SQL_Entiere(Criteres.Filtre_JourAnFin);
            }
            if (Criteres.AnneeACeJour_Actif == true)
            {
                t_AxeCalcul = "((MONTH(" + this.NomSQL_AxeTemporel + ") < " + Criteres.Date_AnneeACeJour.Month.ToString() + ") OR (MONTH(" + this.NomSQL_AxeTemporel + ") = " + Criteres.Date_AnneeACeJour.Month.ToString() + " AND DAY(" + this.NomSQL_AxeTemporel + ") <= " + Criteres.Date_AnneeACeJour.Day.ToString() + "))";
                if (Exercice_Mois == 0)
                {
                    t_Where = t_Where + " AND " + t_AxeCalcul;
                }
                else if (Exercice_Mois < 0)
                {
                    int t_int = 12 + Exercice_Mois;
                    if (Criteres.Date_AnneeACeJour.Month > 12 + Exercice_Mois)
                    {
                        t_Where = t_Where + " AND (MONTH(" + this.NomSQL_AxeTemporel + ") >= " + t_int.ToString() + " AND " + t_AxeCalcul + ")";
                    }
                    else
                    {
                        t_Where = t_Where + " AND (MONTH(" + this.NomSQL_AxeTemporel + ") >= " + t_int.ToString() + " OR " + t_AxeCalcul + ")";
                    }
                }
                // Calcul de l'exercice standard
                else
                {
                    if (Criteres.Date_AnneeACeJour.Month > Exercice_Mois)
                    {
                        t_Where = t_Where + " AND (MONTH(" + this.NomSQL_AxeTemporel + ") >= " + Exercice_Mois.ToString() + " AND " + t_AxeCalcul + ")";
                    }
                    else
                    {
                        t_Where = t_Where + " AND (MONTH(" + this.NomSQL_AxeTemporel + ") >= " + Exercice_Mois.ToString() + " OR " + t_AxeCalcul + ")";
                    }
                }
            }
            if (Criteres.Filtre_DateDeb > DateTime.MinValue)
            {
                t_Where = t_Where + " AND " + NomSQL_AxeTemporel + ">=" + m_ClaDataObjectProvider.SQLvalue_Date(Criteres.Filtre_DateDeb);
            }
            if (Criteres.Filtre_DateFin < DateTime.MaxValue)
            {
                t_Where = t_Where + " AND " + NomSQL_AxeTemporel + "<" + m_ClaDataObjectProvider.SQLvalue_Date(Criteres.Filtre_DateFin.AddDays(1));
            }
            return t_Where;
        }

        /// <summary>
        /// Retourne la valeur entière d'un critère pour l'insérer dans une requête SQL
        /// </summary>
        private static string Valeur_SQL_Entiere(string p_Valeur)
        {
            int t_Valeur;
            if (int.TryParse(p_Valeur, out t_Valeur))
            {
                return t_Valeur.ToString();
            }
            return "NULL";
        }

        private String Convertir_Date_En_String_SQLvalue(DateTime p_Date, int p_Decalage2, teSourceDate p_SourceDate, teSourceDate p_UniteCible)
        {
            DateTime t_Date = Ajuster_Date_Source(p_Date, p_Decalage2, p_SourceDate, p_UniteCible);
            return m_ClaDataObjectProvider.SQLvalue_DateTime(t_Date);
        }

        #endregion
    }
}
