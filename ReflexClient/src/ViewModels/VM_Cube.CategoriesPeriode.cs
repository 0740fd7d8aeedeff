using Microsoft.Win32;
using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.Fenetres;
using ReflexClient.Models;
using System;
using System.Globalization;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Threading;
using CalreVo.Kernel;
using CalreVo.Wpf;

namespace ReflexClient.ViewModels
{
    public partial class VM_Cube : ViewModelBase
    {
        /// <summary>
        /// Indique si la catégorie est seule sur l'axe des colonnes ou sur l'axe des lignes
        /// </summary>
        private bool Cube_COL_contient(string p_FieldName)
        {
            if (_Model.Doc.AxeCol.Cat[0].FieldName == p_FieldName)
                return string.IsNullOrEmpty(_Model.Doc.AxeCol.Cat[1].FieldName) &&
                            string.IsNullOrEmpty(_Model.Doc.AxeCol.Cat[2].FieldName);

            if (_Model.Doc.AxeRow.Cat[0].FieldName == p_FieldName)
                return string.IsNullOrEmpty(_Model.Doc.AxeRow.Cat[1].FieldName) &&
                            string.IsNullOrEmpty(_Model.Doc.AxeRow.Cat[2].FieldName);

            return false;
        }

        /// <summary>
        /// Indique si l'une des catégories en colonne est réservée au graphique
        /// </summary>
        private bool Colonnes_contiennent_categorie_graphique()
        {
            return Est_categorie_graphique(_Model.Doc.AxeCol.Cat[0].FieldName) ||
                   Est_categorie_graphique(_Model.Doc.AxeCol.Cat[1].FieldName) ||
                   Est_categorie_graphique(_Model.Doc.AxeCol.Cat[2].FieldName);
        }

        /// <summary>
        /// Indique si la catégorie est réservée au graphique
        /// </summary>
        private bool Est_categorie_graphique(string p_FieldName)
        {
            return p_FieldName == "PER" ||
                   p_FieldName.StartsWith("PRC") ||
                   p_FieldName.StartsWith("DEVT") ||
                   p_FieldName.StartsWith("GRAPH");
        }

        private bool Existe_categorie()
        {
            //Catégories "Cumul écoulé", "Evolution" ou "CA appro."
            //Réservé au mode "Comparaison N/N-1"
            if (_Model.Doc.Existe_Categorie("EVOL") ||
                _Model.Doc.Existe_Categorie("CE") ||
                _Model.Doc.Existe_Categorie("CAA"))
                return true;

            //Filtre de dates portant sur une seule année
            if (_App_Cube.Criteres_Date.Filtre_Est_Sur_Annee_Unique())
                return true;

            return false;
        }

        /// <summary>
        /// Méthode permettant de définir la période de consultation pour chaque mode de consultation,
        /// à partir de l'année courante ou de l'année de référence si elle est définie.
        /// </summary>
        /// <param name="S1"></param>
        /// <param name="S2"></param>
        /// <returns> True si la période est supérieure à 0 sinon False</returns>
        private bool DefinirPeriodeConsultation(out int S1, out int S2)
        {
            int AnneeN = 0;
            S1 = 0;
            S2 = 0;

            // --mise à jour afin de prendre en compte l'année de référence définie par l'utilisateur
            if (_Model.Doc.ConfigTableau.AnneeRef_Forcee)
                AnneeN = _Model.Doc.ConfigTableau.AnneeRef;
            else
            {
                DateTime date_courante = _oBaseCliente.UserBaseSettings.Date_jour_base;
                AnneeN = date_courante.Year;
            }

            if (Existe_categorie() == false)
            {
                S1 = AnneeN - 2;
                S2 = AnneeN;
            }
            else if (_Model.Doc.Existe_Categorie("EXO"))
            {
                //Mode NvsN-1
                S1 = AnneeN - 1;
                S2 = AnneeN;
            }
            else if (_Model.Doc.Existe_Categorie("EVEXO"))
            {
                //Si la catégorie "EVEXO" est sélectionnée, on réserve le calcul au choix "Evol. Exercice (24 mois)"
                //Mode Histo 24 mois
                S1 = AnneeN;
                S2 = AnneeN;
            }
            else if (_Model.Doc.Existe_Categorie("EXON"))
            {
                //Si la catégorie "EXON" est sélectionnée, on réserve le calcul au choix "Exo. N et suiv."
                //Mode Nvs N et suivent
                S1 = AnneeN - 1;
                S2 = AnneeN - 1;
            }
            else if (_Model.Doc.Existe_Categorie("NEVOL"))
            {
                //Si la catégorie "NEVOL" est sélectionnée, on réserve le calcul au choix "Evol. N/N-1"
                // Mode NvsN-1 évol
                S1 = AnneeN - 2;
                S2 = AnneeN - 2;
            }

            if (_Model.Doc.ConfigTableau.Exercice_Mois > 0)
            {
                S1--;
            }
            else if (_Model.Doc.ConfigTableau.Exercice_Mois < 0)
            {
                S2++;
            }

            return S1 > 0 ? true : false;
        }

        private void setBackParameters()
        {
            // ---------Récup des réglages numériques Perso---------
            // remise à Jeu des num Dec
            _Export_FormatNombre = "0.00";

            _Export_PointDecimal = NumberFormatInfo.CurrentInfo.NumberDecimalSeparator;
            _Export_SepMilliers = NumberFormatInfo.CurrentInfo.NumberGroupSeparator;
        }


    }
}
