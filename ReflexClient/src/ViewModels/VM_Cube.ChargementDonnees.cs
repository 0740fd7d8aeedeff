/*
 * Prepares the _App_Cube query object from the current document, then asks it to fill the cube.
 * Cube_Charger_Dataset_Donnees copies the filled axis categories, the measure selection, the state
 * filters and every date filter from _Model.Doc into _App_Cube and its Criteres_Date. For each
 * active filter it appends a readable caption through AppendStatusLine or AppendStatusDetail. It
 * then clamps the year range with DefinirPeriodeConsultation and the date range with the
 * last-n-periods and year-to-date options, and derives the time-axis loading flags. A Donnees
 * request fills a new ds_Cube; any other request only builds the query text into
 * _lastExtractorRequest, and a failure returns false with the message stored.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Forms;
using System.Xml.Serialization;
using ICSharpCode.AvalonEdit;
using ICSharpCode.AvalonEdit.Highlighting;
using ICSharpCode.AvalonEdit.Highlighting.Xshd;
using LiveCharts;
using MahApps.Metro.Controls;
using Microsoft.VisualBasic;
using ReflexClient.Common;
using ReflexClient.Views;
using CalreVo.Kernel;

namespace ReflexClient.ViewModels
{
    public partial class VM_Cube : ViewModelBase
    {

        /// <summary>
        /// Effectue les requêtes SQL des données Cube
        /// </summary>
        /// <param name="p_demande_requete"></param>
        /// <returns></returns>
        public bool Cube_Charger_Dataset_Donnees(eDemandeRequeteSQL p_demande_requete)
        {
            // v_date_base is the base's current day and anchors the last-n-periods computation
            // further down. v_Filtre_DateDeb and v_Filtre_DateFin collect the day-filter text,
            // which is routed later by Numerotation_Jours.
            DateTime v_date_base = _oBaseCliente.UserBaseSettings.Date_jour_base;
            DateTime v_date_debut; var v_Filtre_DateDeb = ""; var v_Filtre_DateFin = "";
            _App_Cube.Doc_v4 = _Model.Doc;

            // Paramètres couche logique SQL, sauf les filtres des cubes qui ne dépendent pas de la couche logique
            _App_Cube.ListeCat = new List<string>();
            // ListeCat and ListeMesuresConfidentielles are replaced by new lists on each call. The
            // confidential list is not filled in this method.
            _App_Cube.ListeMesuresConfidentielles = new List<string>();
            // Category names are collected columns first, then rows, each axis in slot order 0 to
            // 2, skipping unfilled slots. For example, columns A and B with row C give the list A,
            // B, C.
            for (int v_i = 0; v_i <= 2; v_i++)
                if (_Model.Doc.AxeCol.Cat[v_i].IsFilled) _App_Cube.ListeCat.Add(_Model.Doc.AxeCol.Cat[v_i].FieldName);
            for (int v_i = 0; v_i <= 2; v_i++)
                if (_Model.Doc.AxeRow.Cat[v_i].IsFilled) _App_Cube.ListeCat.Add(_Model.Doc.AxeRow.Cat[v_i].FieldName);

            // The date reference is taken from the document and the base's current day before the
            // date criteria object is rebuilt.
            _App_Cube.Set_Date_Reference(_Model.Doc, _oBaseCliente.UserBaseSettings.Date_jour_base);

            // Récupérer la liste des mesures depuis le schéma du cube 
            if (_flag_Calcul_Existe_Categorie_Mesures && p_demande_requete == eDemandeRequeteSQL.Donnees)
            {
                // When measure categories are computed and this is a data request, _App_Cube
                // shares the view model's own measure selection table. In every other case it gets
                // a new table on which the document's default measure is set.
                _App_Cube.dt_MesureSelectFull = _dt_MesureSelectFull;
            }
            else
            {
                _App_Cube.dt_MesureSelectFull = new dsCubeConfig.dtCubeMesureSelectDataTable();
                _App_Cube.dt_MesureSelectFull.SetDefaultMeasure(_Model.Doc.ConfigTableau.DefaultMeasure);
            }

            _App_Cube.NomMesureDefaut = _Model.Doc.ConfigTableau.DefaultMeasure;

            // Merging the external store applies only to data requests. Query-only requests always
            // run with this flag off.
            if (p_demande_requete == eDemandeRequeteSQL.Donnees)
                _App_Cube.flag_Calcul_Fusionner_Magasin_Externe = _flag_Calcul_Fusionner_Magasin_Externe;
            else
                _App_Cube.flag_Calcul_Fusionner_Magasin_Externe = false;

            // Paramètres sur les dates
            _App_Cube.Criteres_Date = new claStrCriteresDate();
            // Criteres_Date was just replaced by a new object. Each date filter below writes both
            // its start and end fields in either branch.
            _App_Cube.Exercice_Mois = _Model.Doc.ConfigTableau.Exercice_Mois;
            Tableau_Actualiser_Caption();

            // Filtres Selection
            _App_Cube.list_Filtre_Selection = new List<claElement>();
            // Ten text filter slots are checked. A slot with both a key and a value is loaded
            // through Cube_Charger_Filtre, and the first one that fails makes the method return
            // false before any query runs. Slots with an empty key or value are skipped.
            for (int v_i = 0; v_i <= 10 - 1; v_i++)
                if (!String.IsNullOrEmpty(_Model.Doc.tab_txt_filtre[v_i].Key) && !String.IsNullOrEmpty(_Model.Doc.tab_txt_filtre[v_i].Value) && !Cube_Charger_Filtre(_Model.Doc.tab_txt_filtre[v_i])) return false;

            // Filtres sur les états
            _App_Cube.FiltreSpecif_Cde_Commerciale = _Model.Doc.Tableau.chk_Cde_commerciale;
            _App_Cube.FiltreSpecif_Cde_Production = _Model.Doc.Tableau.chk_Cde_production;
            _App_Cube.FiltreSpecif_Cde_Autre = _Model.Doc.Tableau.chk_Cde_Autre;
            _App_Cube.FiltreSpecif_Prv_Dossier_Histo = _Model.Doc.Tableau.chk_Cde_dossier_histo;
            _App_Cube.FiltreSpecif_Prv_Dossier_Clos = _Model.Doc.Tableau.chk_Cde_dossier_clos;
            _App_Cube.FiltreSpecif_Dev_Acceptes = _Model.Doc.Tableau.chk_Devis_accepte;
            _App_Cube.FiltreSpecif_Dev_Renouvellement = _Model.Doc.Tableau.chk_Devis_renouvellement;
            _App_Cube.FiltreSpecif_Aff_Definitif = _Model.Doc.Tableau.chk_Aff_Definitif;

            // Mise en forme du filtre caption (comportement général : commandes = mesure cde ferme)
            if (_App_Cube.Config_FiltreCommandes)
            {
                // Etats = Commandes clients
                if (_App_Cube.FiltreSpecif_Cde_Commerciale)
                {
                    // Each combination of the three order flags appends at most one caption line.
                    // The one exception is commercial, production and other all set together: that
                    // combination appends no line at all.
                    if (_App_Cube.FiltreSpecif_Cde_Production)
                    {
                        if (!_App_Cube.FiltreSpecif_Cde_Autre)
                            AppendStatusLine(_oLocal.GetText(Asy.IdRes, "Langue_Cube_lbl/RESSOURCE_FILTRE_CDE_COMMERCIALE_PLAN", "Commandes commerciales et production") + ", " + _oLocal.GetText(Asy.IdRes, "Langue_Cube_lbl/RESSOURCE_FILTRE_CDE_INTER_ACHAT", "inter-achat") + ", " + _oLocal.GetText(Asy.IdRes, "Langue_Cube_lbl/RESSOURCE_FILTRE_CDE_FERMES", "fermes"));
                    }
                    else if (_App_Cube.FiltreSpecif_Cde_Autre)
                        AppendStatusLine(_oLocal.GetText(Asy.IdRes, "Langue_Cube_lbl/RESSOURCE_FILTRE_CDE_COMMERCIALE_PLAN", "Commandes commerciales et production") + ", " + _oLocal.GetText(Asy.IdRes, "Langue_Cube_lbl/RESSOURCE_FILTRE_CDE_INTER_ACHAT", "inter-achat") + ", " + _oLocal.GetText(Asy.IdRes, "Langue_Cube_lbl/RESSOURCE_FILTRE_CDE_AVEC_DEVIS", "avec devis"));
                    else
                        AppendStatusLine(_oLocal.GetText(Asy.IdRes, "Langue_Cube_lbl/RESSOURCE_FILTRE_CDE_COMMERCIALE_PLAN", "Commandes commerciales et production"));
                }
                else if (_App_Cube.FiltreSpecif_Cde_Production)
                {
                    // Without the commercial flag, production and other together give a combined
                    // line, production alone gives a single line, and other alone is handled by
                    // the last branch.
                    if (_App_Cube.FiltreSpecif_Cde_Autre)
                        AppendStatusLine(_oLocal.GetText(Asy.IdRes, "Langue_Cube_lbl/RESSOURCE_FILTRE_CDE_FERMES", "fermes") + ", " + _oLocal.GetText(Asy.IdRes, "Langue_Cube_lbl/RESSOURCE_FILTRE_CDE_INTER_ACHAT", "inter-achat") + ", " + _oLocal.GetText(Asy.IdRes, "Langue_Cube_lbl/RESSOURCE_FILTRE_CDE_AVEC_DEVIS", "avec devis"));
                    else
                        AppendStatusLine(_oLocal.GetText(Asy.IdRes, "Langue_Cube_lbl/RESSOURCE_FILTRE_CDE_FERMES", "fermes"));
                }
                else if (_App_Cube.FiltreSpecif_Cde_Autre)
                    AppendStatusLine(_oLocal.GetText(Asy.IdRes, "Langue_Cube_lbl/RESSOURCE_FILTRE_CDE_AVEC_DEVIS", "avec devis"));
            }

            // Etats = Prix de revient
            if (_App_Cube.Config_FiltrePrixRevient)
            {
                // Cost-price states work the same way. History with closed gives a combined line,
                // history alone gives the dossier line, closed alone gives its own line, and
                // neither flag adds nothing.
                if (_App_Cube.FiltreSpecif_Prv_Dossier_Histo)
                {
                    if (_App_Cube.FiltreSpecif_Prv_Dossier_Clos)
                        AppendStatusLine(_oLocal.GetText(Asy.IdRes, "Langue_Cube_lbl/RESSOURCE_FILTRE_PRV_DOSSIER", "Achat dossier") + ", " + _oLocal.GetText(Asy.IdRes, "Langue_Cube_lbl/RESSOURCE_FILTRE_CDE_INTER_ACHAT", "inter-achat") + ", " + _oLocal.GetText(Asy.IdRes, "Langue_Cube_lbl/RESSOURCE_FILTRE_CDE_SEULEMENT_CLOS", "clos seulement"));
                    else
                        AppendStatusLine(_oLocal.GetText(Asy.IdRes, "Langue_Cube_lbl/RESSOURCE_FILTRE_PRV_DOSSIER", "Achat dossier"));
                }
                else if (_App_Cube.FiltreSpecif_Prv_Dossier_Clos)
                    AppendStatusLine(_oLocal.GetText(Asy.IdRes, "Langue_Cube_lbl/RESSOURCE_FILTRE_PRV_DOSSIER_CLOS", "Achat dossier clos seulement"));
            }

            // Etats = Affrètements
            if (_App_Cube.Config_FiltreAffretement && _App_Cube.FiltreSpecif_Aff_Definitif)
                AppendStatusLine(_oLocal.GetText(Asy.IdRes, "Langue_Cube_lbl/RESSOURCE_FILTRE_AFF_DEFINITIF", "Affrètement définitif"));

            // Etats - Opportunités
            _App_Cube.FiltreSpecif_Opport_Etat = "";
            // The opportunity criteria are emptied first, so they stay empty when
            // Config_FiltreOpport is off and ApplyOpportunityFilters is skipped.
            _App_Cube.FiltreSpecif_Opport_Etape = "";
            _App_Cube.FiltreSpecif_Opport_Probabilite = "";
            if (_App_Cube.Config_FiltreOpport) ApplyOpportunityFilters();

            // Filtre Année
            var v_Filtre_AnneeDeb = 0;
            var v_Filtre_AnneeFin = 0;
            // Text that does not parse as an integer counts as 0, which means no bound. The year
            // filter is active when either bound is positive.
            if (!int.TryParse(_Model.Doc.Tableau.txt_FiltreAnneeDeb, out v_Filtre_AnneeDeb)) v_Filtre_AnneeDeb = 0;
            if (!int.TryParse(_Model.Doc.Tableau.txt_FiltreAnneeFin, out v_Filtre_AnneeFin)) v_Filtre_AnneeFin = 0;
            if (v_Filtre_AnneeDeb > 0 || v_Filtre_AnneeFin > 0)
            {
                // The raw text is stored, not the parsed number, and "0000" becomes an empty
                // bound. For example, a start of 2022 with an end of 0000 stores "2022" and "",
                // which produces the "≥ 2022" caption below.
                _App_Cube.Criteres_Date.Filtre_AnneeDeb = _Model.Doc.Tableau.txt_FiltreAnneeDeb;
                if (_App_Cube.Criteres_Date.Filtre_AnneeDeb == "0000") _App_Cube.Criteres_Date.Filtre_AnneeDeb = "";
                _App_Cube.Criteres_Date.Filtre_AnneeFin = _Model.Doc.Tableau.txt_FiltreAnneeFin;
                if (_App_Cube.Criteres_Date.Filtre_AnneeFin == "0000") _App_Cube.Criteres_Date.Filtre_AnneeFin = "";
                SetCategoryFilter("Année", _Model.Doc.Tableau.txt_FiltreAnneeDeb, _Model.Doc.Tableau.txt_FiltreAnneeDeb == _Model.Doc.Tableau.txt_FiltreAnneeFin);

                // There are four caption cases: equal bounds show one value, an empty end shows "≥
                // start", an empty start shows "≤ end", and anything else shows a from/to pair.
                if (_App_Cube.Criteres_Date.Filtre_AnneeDeb == _App_Cube.Criteres_Date.Filtre_AnneeFin)
                    AppendStatusDetail(_App_Cube.Get_Libelle_Categorie_Singulier("Année"), "", _App_Cube.Criteres_Date.Filtre_AnneeDeb);
                else if (_App_Cube.Criteres_Date.Filtre_AnneeFin.Length == 0)
                    AppendStatusDetail(_App_Cube.Get_Libelle_Categorie_Singulier("Année"), "", "≥ " + _App_Cube.Criteres_Date.Filtre_AnneeDeb);
                else if (_App_Cube.Criteres_Date.Filtre_AnneeDeb.Length == 0)
                    AppendStatusDetail(_App_Cube.Get_Libelle_Categorie_Singulier("Année"), "", "≤ " + _App_Cube.Criteres_Date.Filtre_AnneeFin);
                else
                    AppendStatusDetail(_oLocal.GetText(Asy.IdRes, "Langue_Cube_lbl/RESSOURCE_FILTRE_DE", "de"), _App_Cube.Criteres_Date.Filtre_AnneeDeb, _oLocal.GetText(Asy.IdRes, "Langue_Cube_lbl/RESSOURCE_A", "à"), _App_Cube.Criteres_Date.Filtre_AnneeFin);
            }
            else
            {
                _App_Cube.Criteres_Date.Filtre_AnneeDeb = "";
                _App_Cube.Criteres_Date.Filtre_AnneeFin = "";
            }
            var v_Limite_AnneeDeb_0000 = 0;
            var v_Limite_AnneeFin_3333 = 0;
            // DefinirPeriodeConsultation gives the allowed year window. When its start is
            // positive, an empty or earlier start year is raised to it and an empty or later end
            // year is lowered to it. For example, a window of 2021 to 2023 with a filter of 2019
            // to empty becomes 2021 to 2023. With a window start of 0 or less, the entered years
            // are kept.
            if (DefinirPeriodeConsultation(out v_Limite_AnneeDeb_0000, out v_Limite_AnneeFin_3333))
            {
                if (_App_Cube.Criteres_Date.Filtre_AnneeDeb == "")
                    _App_Cube.Criteres_Date.Filtre_AnneeDeb = v_Limite_AnneeDeb_0000.ToString();
                else if (Convert.ToInt32(_App_Cube.Criteres_Date.Filtre_AnneeDeb) < v_Limite_AnneeDeb_0000)
                    _App_Cube.Criteres_Date.Filtre_AnneeDeb = v_Limite_AnneeDeb_0000.ToString();
                if (_App_Cube.Criteres_Date.Filtre_AnneeFin == "")
                    _App_Cube.Criteres_Date.Filtre_AnneeFin = v_Limite_AnneeFin_3333.ToString();
                else if (Convert.ToInt32(_App_Cube.Criteres_Date.Filtre_AnneeFin) > v_Limite_AnneeFin_3333)
                    _App_Cube.Criteres_Date.Filtre_AnneeFin = v_Limite_AnneeFin_3333.ToString();
            }

            // Filtre Trimestre
            var v_Filtre_TrimestreDeb = 0;
            var v_Filtre_TrimestreFin = 0;
            if (!int.TryParse(_Model.Doc.Tableau.txt_FiltreTrimestreDeb, out v_Filtre_TrimestreDeb)) v_Filtre_TrimestreDeb = 0;
            if (!int.TryParse(_Model.Doc.Tableau.txt_FiltreTrimestreFin, out v_Filtre_TrimestreFin)) v_Filtre_TrimestreFin = 0;
            // Quarter bounds follow the same storage, "0000" and caption rules as the year bounds.
            if (v_Filtre_TrimestreDeb > 0 || v_Filtre_TrimestreFin > 0)
            {
                _App_Cube.Criteres_Date.Filtre_TrimestreDeb = _Model.Doc.Tableau.txt_FiltreTrimestreDeb;
                if (_App_Cube.Criteres_Date.Filtre_TrimestreDeb == "0000") _App_Cube.Criteres_Date.Filtre_TrimestreDeb = "";
                _App_Cube.Criteres_Date.Filtre_TrimestreFin = _Model.Doc.Tableau.txt_FiltreTrimestreFin;
                if (_App_Cube.Criteres_Date.Filtre_TrimestreFin == "0000") _App_Cube.Criteres_Date.Filtre_TrimestreFin = "";
                SetCategoryFilter("Trimestre", _Model.Doc.Tableau.txt_FiltreTrimestreDeb, _Model.Doc.Tableau.txt_FiltreTrimestreDeb == _Model.Doc.Tableau.txt_FiltreTrimestreFin);
                // The combined year-quarter category is filtered only when a year filter is also
                // active. It uses the two start texts joined by "-", so year text 2023 with
                // quarter 2 gives "2023-2". It counts as a single value only when both the year
                // bounds and the quarter bounds are equal.
                if (v_Filtre_AnneeDeb > 0 || v_Filtre_AnneeFin > 0)
                    SetCategoryFilter("AnneeTrimestre", _Model.Doc.Tableau.txt_FiltreAnneeDeb + "-" + _Model.Doc.Tableau.txt_FiltreTrimestreDeb, _Model.Doc.Tableau.txt_FiltreAnneeDeb == _Model.Doc.Tableau.txt_FiltreAnneeFin && _Model.Doc.Tableau.txt_FiltreTrimestreDeb == _Model.Doc.Tableau.txt_FiltreTrimestreFin);

                if (_App_Cube.Criteres_Date.Filtre_TrimestreDeb == _App_Cube.Criteres_Date.Filtre_TrimestreFin)
                    AppendStatusDetail(_App_Cube.Get_Libelle_Categorie_Singulier("Trimestre"), "", _App_Cube.Criteres_Date.Filtre_TrimestreDeb);
                else if (_App_Cube.Criteres_Date.Filtre_TrimestreFin.Length == 0)
                    AppendStatusDetail(_App_Cube.Get_Libelle_Categorie_Singulier("Trimestre"), "", "≥ " + _App_Cube.Criteres_Date.Filtre_TrimestreDeb);
                else if (_App_Cube.Criteres_Date.Filtre_TrimestreDeb.Length == 0)
                    AppendStatusDetail(_App_Cube.Get_Libelle_Categorie_Singulier("Trimestre"), "", "≤ " + _App_Cube.Criteres_Date.Filtre_TrimestreFin);
                else
                    AppendStatusDetail(_oLocal.GetText(Asy.IdRes, "Langue_Cube_lbl/RESSOURCE_FILTRE_DU", "du"), _App_Cube.Criteres_Date.Filtre_TrimestreDeb, _oLocal.GetText(Asy.IdRes, "Langue_Cube_lbl/RESSOURCE_FILTRE_AU", "au"), _App_Cube.Criteres_Date.Filtre_TrimestreFin);
            }
            else
            {
                _App_Cube.Criteres_Date.Filtre_TrimestreDeb = "";
                _App_Cube.Criteres_Date.Filtre_TrimestreFin = "";
            }

            // Filtre Mois
            var v_Filtre_MoisDeb = 0;
            var v_Filtre_MoisFin = 0;
            if (!int.TryParse(_Model.Doc.Tableau.txt_FiltreMoisDeb, out v_Filtre_MoisDeb)) v_Filtre_MoisDeb = 0;
            if (!int.TryParse(_Model.Doc.Tableau.txt_FiltreMoisFin, out v_Filtre_MoisFin)) v_Filtre_MoisFin = 0;
            // Month bounds follow the same rules as the quarters, including the combined
            // year-month category when a year filter is active.
            if (v_Filtre_MoisDeb > 0 || v_Filtre_MoisFin > 0)
            {
                _App_Cube.Criteres_Date.Filtre_MoisDeb = _Model.Doc.Tableau.txt_FiltreMoisDeb;
                if (_App_Cube.Criteres_Date.Filtre_MoisDeb == "0000") _App_Cube.Criteres_Date.Filtre_MoisDeb = "";
                _App_Cube.Criteres_Date.Filtre_MoisFin = _Model.Doc.Tableau.txt_FiltreMoisFin;
                if (_App_Cube.Criteres_Date.Filtre_MoisFin == "0000") _App_Cube.Criteres_Date.Filtre_MoisFin = "";
                SetCategoryFilter("Mois", _Model.Doc.Tableau.txt_FiltreMoisDeb, _Model.Doc.Tableau.txt_FiltreMoisDeb == _Model.Doc.Tableau.txt_FiltreMoisFin);
                if (v_Filtre_AnneeDeb > 0 || v_Filtre_AnneeFin > 0)
                    SetCategoryFilter("AnneeMois", _Model.Doc.Tableau.txt_FiltreAnneeDeb + "-" + _Model.Doc.Tableau.txt_FiltreMoisDeb, _Model.Doc.Tableau.txt_FiltreAnneeDeb == _Model.Doc.Tableau.txt_FiltreAnneeFin && _Model.Doc.Tableau.txt_FiltreMoisDeb == _Model.Doc.Tableau.txt_FiltreMoisFin);

                if (_App_Cube.Criteres_Date.Filtre_MoisDeb == _App_Cube.Criteres_Date.Filtre_MoisFin)
                    AppendStatusDetail(_App_Cube.Get_Libelle_Categorie_Singulier("Mois"), "", _App_Cube.Criteres_Date.Filtre_MoisDeb);
                else if (_App_Cube.Criteres_Date.Filtre_MoisFin.Length == 0)
                    AppendStatusDetail(_App_Cube.Get_Libelle_Categorie_Singulier("Mois"), "", "≥ " + _App_Cube.Criteres_Date.Filtre_MoisDeb);
                else if (_App_Cube.Criteres_Date.Filtre_MoisDeb.Length == 0)
                    AppendStatusDetail(_App_Cube.Get_Libelle_Categorie_Singulier("Mois"), "", "≤ " + _App_Cube.Criteres_Date.Filtre_MoisFin);
                else
                    AppendStatusDetail(_oLocal.GetText(Asy.IdRes, "Langue_Cube_lbl/RESSOURCE_FILTRE_DE", "de"), _App_Cube.Criteres_Date.Filtre_MoisDeb, _oLocal.GetText(Asy.IdRes, "Langue_Cube_lbl/RESSOURCE_A", "à"), _App_Cube.Criteres_Date.Filtre_MoisFin);
            }
            else
            {
                _App_Cube.Criteres_Date.Filtre_MoisDeb = "";
                _App_Cube.Criteres_Date.Filtre_MoisFin = "";
            }

            // Filtre Semaine
            var v_Filtre_SemaineDeb = 0;
            var v_Filtre_SemaineFin = 0;
            if (!int.TryParse(_Model.Doc.Tableau.txt_FiltreSemDeb, out v_Filtre_SemaineDeb)) v_Filtre_SemaineDeb = 0;
            if (!int.TryParse(_Model.Doc.Tableau.txt_FiltreSemFin, out v_Filtre_SemaineFin)) v_Filtre_SemaineFin = 0;
            if (v_Filtre_SemaineDeb > 0 || v_Filtre_SemaineFin > 0)
            {
                // Week bounds are stored as the parsed integers, so unparsable text becomes 0. The
                // caption tests therefore compare against 0 instead of an empty string.
                _App_Cube.Criteres_Date.Filtre_SemaineDeb = v_Filtre_SemaineDeb;
                _App_Cube.Criteres_Date.Filtre_SemaineFin = v_Filtre_SemaineFin;
                SetCategoryFilter("Semaine", _Model.Doc.Tableau.txt_FiltreSemDeb, _Model.Doc.Tableau.txt_FiltreSemDeb == _Model.Doc.Tableau.txt_FiltreSemFin);

                if (_App_Cube.Criteres_Date.Filtre_SemaineDeb == _App_Cube.Criteres_Date.Filtre_SemaineFin)
                    AppendStatusDetail(_App_Cube.Get_Libelle_Categorie_Singulier("Semaine"), "", _App_Cube.Criteres_Date.Filtre_SemaineDeb.ToString());
                else if (_App_Cube.Criteres_Date.Filtre_SemaineFin == 0)
                    AppendStatusDetail(_App_Cube.Get_Libelle_Categorie_Singulier("Semaine"), "", "≥ " + _App_Cube.Criteres_Date.Filtre_SemaineDeb.ToString());
                else if (_App_Cube.Criteres_Date.Filtre_SemaineDeb == 0)
                    AppendStatusDetail(_App_Cube.Get_Libelle_Categorie_Singulier("Semaine"), "", "≤ " + _App_Cube.Criteres_Date.Filtre_SemaineFin.ToString());
                else
                    AppendStatusDetail(_oLocal.GetText(Asy.IdRes, "Langue_Cube_lbl/RESSOURCE_FILTRE_DU", "du"), _App_Cube.Criteres_Date.Filtre_SemaineDeb.ToString(), _oLocal.GetText(Asy.IdRes, "Langue_Cube_lbl/RESSOURCE_FILTRE_AU", "au"), _App_Cube.Criteres_Date.Filtre_SemaineFin.ToString());
            }
            else
            {
                _App_Cube.Criteres_Date.Filtre_SemaineDeb = 0;
                _App_Cube.Criteres_Date.Filtre_SemaineFin = 0;
            }

            // Filtre jour
            var v_Filtre_JourDeb = 0;
            var v_Filtre_JourFin = 0;
            if (!int.TryParse(_Model.Doc.Tableau.txt_FiltreJourDeb, out v_Filtre_JourDeb)) v_Filtre_JourDeb = 0;
            if (!int.TryParse(_Model.Doc.Tableau.txt_FiltreJourFin, out v_Filtre_JourFin)) v_Filtre_JourFin = 0;
            // Day bounds stay in local text here. Which Criteres_Date fields receive them depends
            // on Numerotation_Jours below.
            if (v_Filtre_JourDeb > 0 || v_Filtre_JourFin > 0)
            {
                v_Filtre_DateDeb = _Model.Doc.Tableau.txt_FiltreJourDeb;
                if (v_Filtre_DateDeb == "0000") v_Filtre_DateDeb = "";
                v_Filtre_DateFin = _Model.Doc.Tableau.txt_FiltreJourFin;
                if (v_Filtre_DateFin == "0000") v_Filtre_DateFin = "";
                SetCategoryFilter("Jour", _Model.Doc.Tableau.txt_FiltreJourDeb, _Model.Doc.Tableau.txt_FiltreJourDeb == _Model.Doc.Tableau.txt_FiltreJourFin);

                if (v_Filtre_DateDeb == v_Filtre_DateFin)
                    AppendStatusDetail(_App_Cube.Get_Libelle_Categorie_Singulier("Jour"), "", v_Filtre_DateDeb);
                else if (v_Filtre_DateFin.Length == 0)
                    AppendStatusDetail(_App_Cube.Get_Libelle_Categorie_Singulier("Jour"), "", "≥ " + v_Filtre_DateDeb);
                else if (v_Filtre_DateDeb.Length == 0)
                    AppendStatusDetail(_App_Cube.Get_Libelle_Categorie_Singulier("Jour"), "", "≤ " + v_Filtre_DateFin);
                else
                    AppendStatusDetail(_oLocal.GetText(Asy.IdRes, "Langue_Cube_lbl/RESSOURCE_FILTRE_DU", "du"), v_Filtre_DateDeb, _oLocal.GetText(Asy.IdRes, "Langue_Cube_lbl/RESSOURCE_A", "à"), v_Filtre_DateFin);
                // A value of 0 routes the day bounds to the day-of-year fields, 1 to the
                // day-of-month fields, and any other value to the day-of-week integers. The fields
                // of the other numberings are blanked in each case.
                switch (_Model.Doc.ConfigTableau.Numerotation_Jours)
                {
                    case 0: // Numérotation jours année
                        _App_Cube.Criteres_Date.Filtre_JourAnDeb = v_Filtre_DateDeb;
                        _App_Cube.Criteres_Date.Filtre_JourAnFin = v_Filtre_DateFin;
                        _App_Cube.Criteres_Date.Filtre_JourMoisDeb = "";
                        _App_Cube.Criteres_Date.Filtre_JourMoisFin = "";
                        _App_Cube.Criteres_Date.Filtre_JourSemDeb = 0;
                        _App_Cube.Criteres_Date.Filtre_JourSemFin = 0;
                        break;
                    case 1: // Numérotation jours mois
                        _App_Cube.Criteres_Date.Filtre_JourAnDeb = "";
                        _App_Cube.Criteres_Date.Filtre_JourAnFin = "";
                        _App_Cube.Criteres_Date.Filtre_JourMoisDeb = v_Filtre_DateDeb;
                        _App_Cube.Criteres_Date.Filtre_JourMoisFin = v_Filtre_DateFin;
                        _App_Cube.Criteres_Date.Filtre_JourSemDeb = 0;
                        _App_Cube.Criteres_Date.Filtre_JourSemFin = 0;
                        break;
                    default: // Numérotation jours semaine
                        _App_Cube.Criteres_Date.Filtre_JourAnDeb = "";
                        _App_Cube.Criteres_Date.Filtre_JourAnFin = "";
                        _App_Cube.Criteres_Date.Filtre_JourMoisDeb = "";
                        _App_Cube.Criteres_Date.Filtre_JourMoisFin = "";
                        // In the day-of-week numbering, text that does not parse gives 0. For
                        // example, an empty end bound leaves Filtre_JourSemFin at 0.
                        if (!int.TryParse(v_Filtre_DateDeb, out _App_Cube.Criteres_Date.Filtre_JourSemDeb)) _App_Cube.Criteres_Date.Filtre_JourSemDeb = 0;
                        if (!int.TryParse(v_Filtre_DateFin, out _App_Cube.Criteres_Date.Filtre_JourSemFin)) _App_Cube.Criteres_Date.Filtre_JourSemFin = 0;
                        break;
                }
            }
            else
            {
                _App_Cube.Criteres_Date.Filtre_JourAnDeb = "";
                _App_Cube.Criteres_Date.Filtre_JourAnFin = "";
                _App_Cube.Criteres_Date.Filtre_JourMoisDeb = "";
                _App_Cube.Criteres_Date.Filtre_JourMoisFin = "";
                _App_Cube.Criteres_Date.Filtre_JourSemDeb = 0;
                _App_Cube.Criteres_Date.Filtre_JourSemFin = 0;
            }

            // Filtre plage date
            if (_Model.Doc.Tableau.dat_FiltreDateDu > Constantes.ctDATE_MIN || _Model.Doc.Tableau.dat_FiltreDateAu > Constantes.ctDATE_MIN)
                SetCategoryFilter("PeriodeReportingDate", DateTimeTools.DateTimeToISO(_Model.Doc.Tableau.dat_FiltreDateDu), _Model.Doc.Tableau.dat_FiltreDateDu == _Model.Doc.Tableau.dat_FiltreDateAu);
            // A date not later than Constantes.ctDATE_MIN counts as unset and becomes an open
            // bound: DateTime.MinValue for the start and DateTime.MaxValue for the end. The later
            // steps and the caption test against these two values.
            if (_Model.Doc.Tableau.dat_FiltreDateDu > Constantes.ctDATE_MIN)
                _App_Cube.Criteres_Date.Filtre_DateDeb = _Model.Doc.Tableau.dat_FiltreDateDu;
            else
                _App_Cube.Criteres_Date.Filtre_DateDeb = DateTime.MinValue;
            if (_Model.Doc.Tableau.dat_FiltreDateAu > Constantes.ctDATE_MIN)
                _App_Cube.Criteres_Date.Filtre_DateFin = _Model.Doc.Tableau.dat_FiltreDateAu;
            else
                _App_Cube.Criteres_Date.Filtre_DateFin = DateTime.MaxValue;

            // Uniquement les "n" dernières périodes
            if (_Model.Doc.Tableau.chk_FiltreNbPeriodes)
            {
                // The period count is negated so that the AddYears, AddMonths and AddDays calls
                // below step backwards from the base date.
                int v_Nb_Periodes = (-Convert.ToInt32(_Model.Doc.Tableau.upd_FiltreNbPeriodes));
                switch (_Model.Doc.Tableau.cbo_FiltreNbPeriodes)
                {
                    case 0: // Années
                        // For years, the start is the first day of the year shifted forward by
                        // Exercice_Mois months, moved back one year if that lands after the base
                        // date, then moved back by the count. For example, a base date of 15 March
                        // with Exercice_Mois 6 and two periods gives 1 July, which is after 15
                        // March, so 1 July of the previous year, then two more years back.
                        v_date_debut = DateTimeTools.GetFirstDayOfYear(v_date_base);
                        if (_Model.Doc.ConfigTableau.Exercice_Mois != 0)
                            v_date_debut = v_date_debut.AddMonths(_Model.Doc.ConfigTableau.Exercice_Mois);
                        if (v_date_debut > v_date_base) v_date_debut = v_date_debut.AddYears(-1);
                        v_date_debut = v_date_debut.AddYears(v_Nb_Periodes);
                        break;
                    case 1: // Trimestres
                        v_date_debut = DateTimeTools.GetFirstDayOfQuarter(v_date_base);
                        // Quarters step back three months per period, and weeks step back seven
                        // days per period.
                        v_date_debut = v_date_debut.AddMonths(v_Nb_Periodes * 3);
                        break;
                    case 2: // Mois
                        v_date_debut = DateTimeTools.GetFirstDayOfMonth(v_date_base);
                        v_date_debut = v_date_debut.AddMonths(v_Nb_Periodes);
                        break;
                    case 3: // Semaines
                        v_date_debut = DateTimeTools.GetFirstDayOfWeek(v_date_base);
                        v_date_debut = v_date_debut.AddDays(v_Nb_Periodes * 7);
                        break;
                    default: // Jours
                        v_date_debut = v_date_base.AddDays(v_Nb_Periodes);
                        break;
                }
                // The computed start only narrows the range. It replaces an open start or one
                // earlier than itself, and a later start entered in the filter is kept.
                if (_App_Cube.Criteres_Date.Filtre_DateDeb == DateTime.MinValue || _App_Cube.Criteres_Date.Filtre_DateDeb < v_date_debut) _App_Cube.Criteres_Date.Filtre_DateDeb = v_date_debut;
                // Unless the current period is included, the end is capped at the day before the
                // current period starts. That start is computed as above, but without the backward
                // shift.
                if (!_Model.Doc.Tableau.chk_FiltrePeriodeEnCours)
                {
                    // Il faut aussi borner la date de fin sinon les données chargées iront jusqu'à l'infini   
                    switch (_Model.Doc.Tableau.cbo_FiltreNbPeriodes)
                    {
                        case 0: // Années
                            v_date_debut = DateTimeTools.GetFirstDayOfYear(v_date_base);
                            if (_Model.Doc.ConfigTableau.Exercice_Mois != 0)
                                v_date_debut = v_date_debut.AddMonths(_Model.Doc.ConfigTableau.Exercice_Mois);
                            if (v_date_debut > v_date_base) v_date_debut = v_date_debut.AddYears(-1);
                            break;
                        case 1: // Trimestres
                            v_date_debut = DateTimeTools.GetFirstDayOfQuarter(v_date_base);
                            break;
                        case 2: // Mois
                            v_date_debut = DateTimeTools.GetFirstDayOfMonth(v_date_base);
                            break;
                        case 3: // Semaines
                            v_date_debut = DateTimeTools.GetFirstDayOfWeek(v_date_base);
                            break;
                        default: // Jours
                            v_date_debut = v_date_base;
                            break;
                    }
                    // For example, with months and a base date in mid-month, this gives the last
                    // day of the previous month. An end that is already earlier than that is kept.
                    v_date_debut = v_date_debut.AddDays(-1);
                    if (_App_Cube.Criteres_Date.Filtre_DateFin == DateTime.MaxValue || _App_Cube.Criteres_Date.Filtre_DateFin > v_date_debut) _App_Cube.Criteres_Date.Filtre_DateFin = v_date_debut;
                }
            }

            // Filtre mise en forme Caption
            if (_App_Cube.Criteres_Date.Filtre_DateDeb > DateTime.MinValue)
            {
                // The caption describes the final date range: both bounds, only a start, or only
                // an end. When both bounds are open, nothing is appended.
                if (_App_Cube.Criteres_Date.Filtre_DateFin < DateTime.MaxValue)
                    AppendStatusDetail(_oLocal.GetText(Asy.IdRes, "Langue_Cube_lbl/RESSOURCE_FILTRE_DU", "du"), _oLocal.Format(_App_Cube.Criteres_Date.Filtre_DateDeb, "DATE"), _oLocal.GetText(Asy.IdRes, "Langue_Cube_lbl/RESSOURCE_FILTRE_AU", "au"), _oLocal.Format(_App_Cube.Criteres_Date.Filtre_DateFin, "DATE"));
                else
                    AppendStatusDetail(_oLocal.GetText(Asy.IdRes, "Langue_Cube_lbl/RESSOURCE_FILTRE_APARTIR", "à partir du"), "", _oLocal.Format(_App_Cube.Criteres_Date.Filtre_DateDeb, "DATE"));
            }
            else if (_App_Cube.Criteres_Date.Filtre_DateFin < DateTime.MaxValue)
                AppendStatusDetail(_oLocal.GetText(Asy.IdRes, "Langue_Cube_lbl/RESSOURCE_FILTRE_JUSQUAU", "jusqu'au"), "", _oLocal.Format(_App_Cube.Criteres_Date.Filtre_DateFin, "DATE"));

            // Limites de dates liées à "L'année à ce jour"
            if (_Model.Doc.Tableau.chk_AnneeACeJour)
            {
                // Year-to-date sets the flag and shows a calendar-year caption when Exercice_Mois
                // is 0, or a fiscal-year caption otherwise.
                _App_Cube.Criteres_Date.AnneeACeJour_Actif = true;
                _App_Cube.Criteres_Date.Date_AnneeACeJour = _Model.Doc.Tableau.dat_AnneeACeJour;
                if (_Model.Doc.ConfigTableau.Exercice_Mois == 0) // Année situation
                    AppendStatusDetail(_oLocal.GetText(Asy.IdRes, "Langue_Cube_lbl/RESSOURCE_FILTRE_AACJ1", "Année à ce jour"), "", _Model.Doc.Tableau.dat_AnneeACeJour.ToShortDateString());
                else  // Exercice différent
                    AppendStatusDetail(_oLocal.GetText(Asy.IdRes, "Langue_Cube_lbl/RESSOURCE_FILTRE_EACJ", "Exercice à ce jour"), "", _Model.Doc.Tableau.dat_AnneeACeJour.ToShortDateString());
                // The end date is capped at dat_AnneeACeJour when it is open or later, so
                // year-to-date can only shorten the range.
                if (_App_Cube.Criteres_Date.Filtre_DateFin == DateTime.MaxValue || _App_Cube.Criteres_Date.Filtre_DateFin > _App_Cube.Criteres_Date.Date_AnneeACeJour)
                    _App_Cube.Criteres_Date.Filtre_DateFin = _App_Cube.Criteres_Date.Date_AnneeACeJour;
            }
            else
                _App_Cube.Criteres_Date.AnneeACeJour_Actif = false;

            // Faut-il charger les données "AxeTemporel" ?
            _App_Cube.Criteres_Date.Charger_AxeTemporel = (_Model.Doc.Existe_Categorie_Date() || _App_Cube.Criteres_Date.Filtre_SemaineDeb != 0 || _App_Cube.Criteres_Date.Filtre_SemaineFin != 0 || _App_Cube.Criteres_Date.Filtre_JourSemDeb != 0 || _App_Cube.Criteres_Date.Filtre_JourSemFin != 0);
            // Charger_AxeTemporel, set just above, is true when the document has a date category
            // or any week or day-of-week bound is non-zero.
            _App_Cube.Criteres_Date.NomChamp_AxeTemporel = _Model.Doc.ConfigTableau.AxeTemporelName;
            // Lighter loading is considered only with a calendar year (Exercice_Mois 0) and no
            // week or day-of-week bound. Year-only loading needs no quarter, month, week, day or
            // reporting-date category. Month-level loading needs none of week, day or
            // reporting-date. For example, a layout whose only date category is Mois gives
            // year-only false and month-level true.
            if (_App_Cube.Criteres_Date.Charger_AxeTemporel && _Model.Doc.ConfigTableau.Exercice_Mois == 0 && _App_Cube.Criteres_Date.Filtre_SemaineDeb == 0 && _App_Cube.Criteres_Date.Filtre_SemaineFin == 0 && _App_Cube.Criteres_Date.Filtre_JourSemDeb == 0 && _App_Cube.Criteres_Date.Filtre_JourSemFin == 0)
            {
                _App_Cube.Criteres_Date.ChargerUniquement_Annee_AxeTemporel = !_Model.Doc.Existe_Categorie("Trimestre") && !_Model.Doc.Existe_Categorie("AnneeTrimestre") && !_Model.Doc.Existe_Categorie("Mois") && !_Model.Doc.Existe_Categorie("AnneeMois") && !_Model.Doc.Existe_Categorie("Semaine") && !_Model.Doc.Existe_Categorie("Jour") && !_Model.Doc.Existe_Categorie("PeriodeReportingDate");
                _App_Cube.Criteres_Date.ChargerUniquement_Mois_AxeTemporel = !_Model.Doc.Existe_Categorie("Semaine") && !_Model.Doc.Existe_Categorie("Jour") && !_Model.Doc.Existe_Categorie("PeriodeReportingDate");
            }
            else
            {
                _App_Cube.Criteres_Date.ChargerUniquement_Annee_AxeTemporel = false;
                _App_Cube.Criteres_Date.ChargerUniquement_Mois_AxeTemporel = false;
            }

            // Complement filtre SQL
            if (_Model.Doc.ConfigTableau.Activer_ComplementSQL && _Model.Doc.ConfigTableau.Filtre_ComplementSQL.Length > 0)
                AppendStatusLine("[" + _oLocal.GetText(Asy.IdRes, "Langue_Cube_lbl/RESSOURCE_FILTRE_COMPLEMENTSQL", "complément SQL") + "]");

            // A data request replaces ds_Cube with a new DataSet and fills it. A load error is
            // stored in _lastLoadError behind a localized prefix, and the method returns false.
            if (p_demande_requete == eDemandeRequeteSQL.Donnees)
            {
                // Remplissage du dataset
                ds_Cube = new DataSet();
                try { _App_Cube.Fill_Cube(ds_Cube, eDemandeRequeteSQL.Donnees); }
                catch (Exception p_ex) { _lastLoadError = _oLocal.GetText(Asy.IdRes, "Langue_Cube_msg/MSG_CUBE_ERR_CHGT", "Erreur lors de chargement du cube") + Environment.NewLine + p_ex.Message; return false; }
            }
            else
            {
                // Remplissage juste de la requête utilisée
                try { _App_Cube.Fill_Cube(null, p_demande_requete); }
                catch (Exception p_ex) { _lastExtractorRequest = p_ex.Message; return false; }
                // Other requests pass a null dataset, so only the query is built. On failure, the
                // exception message goes into _lastExtractorRequest; otherwise it receives the
                // query text from _App_Cube.
                _lastExtractorRequest = _App_Cube.LastExtractorRequest;
            }

            // Reaching this point means every text filter loaded and the fill did not throw.
            return true;
        }
    }
}
