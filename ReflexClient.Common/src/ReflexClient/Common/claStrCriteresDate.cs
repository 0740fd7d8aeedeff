/*
 * Holds the date-filter criteria for a summary: whether and how to load the time axis, start and
 * end bounds at several granularities, and a year-to-date setting. The constructor leaves text
 * bounds empty, integer bounds at zero and the date range fully open, and
 * Filtre_Est_Sur_Annee_Unique reads the year bounds, then the date bounds, to decide whether the
 * filter spans one year.
 */
using System;

namespace ReflexClient.Common
{
    //Critères de date pour la synthèse
    public class claStrCriteresDate
    {
        public Boolean Charger_AxeTemporel; //pour savoir si on charge l'axe temporel ou non
        public Boolean ChargerUniquement_Annee_AxeTemporel;
        public Boolean ChargerUniquement_Mois_AxeTemporel;
        public String NomChamp_AxeTemporel; //échéance utilisée pour les filtres Dates (année_echéance, mois_échéance, semaine_echéance...

        public String Filtre_AnneeDeb, Filtre_AnneeFin, Filtre_TrimestreDeb, Filtre_TrimestreFin, Filtre_MoisDeb, Filtre_MoisFin;
        public Int32 Filtre_SemaineDeb, Filtre_SemaineFin, Filtre_JourSemDeb, Filtre_JourSemFin;
        public String Filtre_JourAnDeb, Filtre_JourAnFin, Filtre_JourMoisDeb, Filtre_JourMoisFin;
        public DateTime Filtre_DateDeb, Filtre_DateFin;

        public Boolean AnneeACeJour_Actif;
        public DateTime Date_AnneeACeJour;

        public claStrCriteresDate()
        {
            Charger_AxeTemporel = false;
            ChargerUniquement_Annee_AxeTemporel = false;
            ChargerUniquement_Mois_AxeTemporel = false;
            NomChamp_AxeTemporel = "";
            Filtre_AnneeDeb = "";
            Filtre_AnneeFin = "";
            Filtre_TrimestreDeb = "";
            Filtre_TrimestreFin = "";
            Filtre_MoisDeb = "";
            Filtre_MoisFin = "";
            Filtre_SemaineDeb = 0;
            Filtre_SemaineFin = 0;
            Filtre_JourSemDeb = 0;
            Filtre_JourSemFin = 0;
            Filtre_JourAnDeb = "";
            Filtre_JourAnFin = "";
            Filtre_JourMoisDeb = "";
            Filtre_JourMoisFin = "";
            Filtre_DateDeb = DateTime.MinValue;
            // Ends at MaxValue so that an unset end date excludes nothing.
            Filtre_DateFin = DateTime.MaxValue;
            AnneeACeJour_Actif = false;
            Date_AnneeACeJour = DateTime.MinValue;
        }

        /// <summary>
        /// Equal non-empty year strings return true; otherwise the date bounds decide by comparing
        /// their years, so leaving Filtre_DateFin at MaxValue (year 9999) gives false for any
        /// ordinary start date.
        /// </summary>
        public Boolean Filtre_Est_Sur_Annee_Unique()
        {
            if (Filtre_AnneeDeb.Length > 0)
            {
                if (Filtre_AnneeDeb == Filtre_AnneeFin)
                {
                    return true;
                }
            }
            // A start date still at MinValue counts as unset, so the result is false.
            if (Filtre_DateDeb > DateTime.MinValue)
            {
                if (Filtre_DateDeb.Year == Filtre_DateFin.Year)
                {
                    return true;
                }
                else
                {
                    return false;
                }
            }
            return false;   
        }
    }
}
