/*
 * Builds the SQL filter clauses and the status text that describe a cube read.
 * Tableau_Actualiser_Caption clears the status text and every category's filter flags before a
 * read. Cube_Charger_Filtre turns each selected filter into an expression in
 * list_Filtre_Selection, adds it to the status and marks its category as filtered.
 * ApplyOpportunityFilters sets the opportunity state, step and probability filters. The status
 * helpers share _Texte_Statut: the first line written adds a heading, and each later one starts
 * after a line break.
 */
using System;
using System.Collections.Generic;
using ReflexClient.Common;

namespace ReflexClient.ViewModels
{
    public partial class VM_Cube : ViewModelBase
    {
        private void ResetCategoryFilters()
        {
            // Both flags are cleared on every category row so Init_Axis_Level does not see filters
            // from a previous read.
            foreach (dsCubeConfig.dtCubeCategorieRow row in _dt_CatRef.Rows)
            {
                row.IsFiltered = false;
                row.FilterContainsOneValue = false;
            }
        }

        /// <summary>
        /// Avant une lecture : le texte des filtres repart à vide et aucune catégorie n'est filtrée
        /// </summary>
        private void Tableau_Actualiser_Caption()
        {
            _Texte_Statut = "";
            ResetCategoryFilters();
        }

        /// <summary>
        /// Filtre d'une zone de sélection (catégorie, texte saisi) : "n_a" lit les valeurs vides, "&lt;&gt; n_a" les
        /// autres, sinon le texte est traduit en filtre SQL. Faux si le texte n'est pas conforme.
        /// </summary>
        private bool Cube_Charger_Filtre(KeyValuePair<string, string> p_Filtre)
        {
            string fieldName = p_Filtre.Key;
            string text = p_Filtre.Value;
            string filter;
            bool containsOneValue = false;

            // Comparisons ignore case, and the negated form also ignores spaces, so "N_A" and "<>
            // n_a" both match.
            if (text.ToLower() == "n_a")
                filter = GetColumnExpression(fieldName) + " IS NULL";
            else if (text.ToLower().Replace(" ", "") == "<>n_a")
                filter = GetColumnExpression(fieldName) + " IS NOT NULL";
            else if (!FilterHelper.BuildFilterExpression(new claXMLListeFiltre { FieldName = fieldName, FilterText = text }, _dt_CatRef, _dt_AxeTemporel, out filter, out containsOneValue))
            {
                // On failure the error text names the category, and nothing is added to the filter
                // list or the status.
                _lastLoadError = _oLocal.GetText(Asy.IdRes, "_#0834", "La sélection sur la catégorie %1 n'est pas conforme.", _App_Cube.Get_Libelle_Categorie(fieldName));
                return false;
            }

            // The filter is registered first, then shown in the status with its raw text, and then
            // the category is flagged.
            _App_Cube.list_Filtre_Selection.Add(new claElement(fieldName, filter, false));
            AppendStatusDetail(_App_Cube.Get_Libelle_Categorie(fieldName), text, "");
            SetCategoryFilter(fieldName, text, containsOneValue);
            return true;
        }

        /// <summary>
        /// Resolves the SQL column expression for a field. A field that is not a category is looked
        /// up on the time axis and qualified with its join alias, or with a fixed prefix when it
        /// has none; an unknown field gives an empty string. For categories, field-name patterns
        /// are tested in order and the first match wins. After those, a category with SQLSelect is
        /// wrapped around that select, and any other uses its join alias (or a default one) with
        /// CodColumn or the field name.
        /// </summary>
        private string GetColumnExpression(string fieldName)
        {
            dsCubeConfig.dtCubeCategorieRow category = _dt_CatRef.FindByFieldName(fieldName);
            string alias = null;
            string column = null;
            dsCubeConfig.dtCubeAxeTemporelRow axis = null;

            if (category == null)
            {
                axis = _dt_AxeTemporel.FindByFieldName(fieldName);
                if (axis == null) return "";
                if (string.IsNullOrEmpty(axis.JoinAlias)) return ar.a("", 58449) + fieldName;
                return axis.JoinAlias + ar.a("", 62078) + fieldName;
            }

            alias = string.IsNullOrEmpty(category.JoinAlias) ? ar.a("", 61736) : category.JoinAlias;
            column = string.IsNullOrEmpty(category.CodColumn) ? fieldName : category.CodColumn;

            if (fieldName.ToLower().Contains(ar.a("", 62162))) return category.DisplayAlias + ar.a("", 60499);
            if (fieldName.ToLower().Contains(ar.a("", 60305))) return category.DisplayAlias + ar.a("", 60839);
            if (fieldName.ToLower().Contains(ar.a("", 62789))) return ar.a("", 59160);
            if (fieldName.ToLower().Contains(ar.a("", 60817))) return ar.a("", 57960);
            if (fieldName.ToLower().Contains(ar.a("", 61730))) return ar.a("", 62473);
            // These two patterns insert the part of the name after the last separator. When the
            // separator is absent, LastIndexOf gives -1 and the whole name is used.
            if (fieldName.ToLower().Contains(ar.a("", 63153)))
                return ar.a("", 58221) + fieldName.Substring(fieldName.LastIndexOf(ar.a("", 61344)) + 1) + ar.a("", 62232);
            if (fieldName.ToLower().Contains(ar.a("", 63669)))
                return ar.a("", 58221) + fieldName.Substring(fieldName.LastIndexOf(ar.a("", 61344)) + 1) + ar.a("", 58655);
            if (!string.IsNullOrEmpty(category.SQLSelect))
                return ar.a("", 61848) + category.SQLSelect + ar.a("", 59631);

            return alias + ar.a("", 62078) + column;
        }

        /// <summary>
        /// The state filter applies only when at least one of the four state boxes is unchecked.
        /// Each checked state appends its code and label, and Substring(1) removes the first
        /// character of each list. If none is checked, text stays empty and no state status line is
        /// written.
        /// </summary>
        private void ApplyOpportunityFilters()
        {
            string text = null;
            if (!_Model.Doc.Tableau.chk_Opport_Ouvert || !_Model.Doc.Tableau.chk_Opport_Gagne || !_Model.Doc.Tableau.chk_Opport_Perdu || !_Model.Doc.Tableau.chk_Opport_Abandon)
            {
                text = "";
                if (_Model.Doc.Tableau.chk_Opport_Ouvert) { _App_Cube.FiltreSpecif_Opport_Etat = ar.a("", 62209); text = ar.a("", 61378) + _oLocal.GetText(Asy.IdRes, ar.a("", 57604), ar.a("", 62353)); }
                if (_Model.Doc.Tableau.chk_Opport_Gagne) { _App_Cube.FiltreSpecif_Opport_Etat += ar.a("", 59489); text = text + ar.a("", 61378) + _oLocal.GetText(Asy.IdRes, ar.a("", 60931), ar.a("", 60818)); }
                if (_Model.Doc.Tableau.chk_Opport_Perdu) { _App_Cube.FiltreSpecif_Opport_Etat += ar.a("", 61575); text = text + ar.a("", 61378) + _oLocal.GetText(Asy.IdRes, ar.a("", 63368), ar.a("", 62869)); }
                if (_Model.Doc.Tableau.chk_Opport_Abandon) { _App_Cube.FiltreSpecif_Opport_Etat += ar.a("", 58900); text = text + ar.a("", 61378) + _oLocal.GetText(Asy.IdRes, ar.a("", 63224), ar.a("", 62778)); }
                if (text.Length > 0)
                {
                    _App_Cube.FiltreSpecif_Opport_Etat = _App_Cube.FiltreSpecif_Opport_Etat.Substring(1);
                    AppendStatusLine(_oLocal.GetText(Asy.IdRes, ar.a("", 59504), ar.a("", 58414)) + ar.a("", 58172) + text.Substring(1));
                }
            }

            int step = 0;
            // A step that is not a number counts as 0. Only steps above 1 add a step filter, a
            // status line with the step's label, and the category to ListeCat when it is missing.
            if (!int.TryParse(_Model.Doc.Tableau.cbo_Opport_Etape, out step)) step = 0;
            if (step > 1)
            {
                _App_Cube.FiltreSpecif_Opport_Etape = ar.a("", 60050) + step.ToString();
                string stepLabel = _oBaseCliente.Cache.Get_Lib_EtapeVente_ByNumOrdre(step);
                AppendStatusLine(_oLocal.GetText(Asy.IdRes, ar.a("", 58484), ar.a("", 60308), stepLabel));
                if (!_App_Cube.ListeCat.Contains(ar.a("", 60612))) _App_Cube.ListeCat.Add(ar.a("", 60612));
            }

            if (_Model.Doc.Tableau.trk_Opport_Probabilite > 0)
            {
                // Integer division rounds down to a multiple of 5; for example, 37 / 5 * 5 gives
                // 35. Values 1 to 4 give 0 but still add a filter, because the test is on the raw
                // value.
                int probability = _Model.Doc.Tableau.trk_Opport_Probabilite / 5 * 5;
                text = probability.ToString();
                _App_Cube.FiltreSpecif_Opport_Probabilite = ar.a("", 60125) + text;
                AppendStatusLine(_oLocal.GetText(Asy.IdRes, ar.a("", 61058), ar.a("", 62308)) + ar.a("", 62466) + text);
            }
        }

        /// <summary>
        /// Unknown or non-filterable categories are left untouched; any other category is flagged.
        /// With no pending AutoFilterNew, the old auto filter is cleared. When AutoFilterNew equals
        /// the applied text, both auto-filter values are cleared, and a different pending value is
        /// kept.
        /// </summary>
        private void SetCategoryFilter(string fieldName, string filterValue, bool containsOneValue)
        {
            var category = (dsCubeConfig.dtCubeCategorieRow)_dt_CatRef.Rows.Find(fieldName);
            if (category == null || !category.IsFilterable) return;

            category.IsFiltered = true;
            category.FilterContainsOneValue = containsOneValue;
            if (string.IsNullOrEmpty(category.AutoFilterNew))
            {
                category.AutoFilterOld = "";
                return;
            }
            if (category.AutoFilterNew != filterValue) return;

            category.AutoFilterNew = "";
            category.AutoFilterOld = "";
        }

        #region utilitaire

        /// <summary>
        /// Joins four parts with the same separator, trimming trailing spaces from the first and
        /// third. The first call starts the status with a localized heading instead of a line
        /// break.
        /// </summary>
        private void AppendStatusDetail(string part1, string part2, string part3, string part4)
        {
            if (_Texte_Statut.Length > 0)
                _Texte_Statut += Environment.NewLine;
            else
                _Texte_Statut = _oLocal.GetText(Asy.IdRes, ar.a("", 60958), ar.a("", 58000)) + ar.a("", 62773);

            _Texte_Statut = _Texte_Statut + part1.TrimEnd() + ar.a("", 61529) + part2 + ar.a("", 61529) + part3.TrimEnd() + ar.a("", 61529) + part4;
        }

        private void AppendStatusDetail(string label, string values, string text)
        {
            // An empty value list leaves the second part empty; otherwise the list is formatted by
            // FormatValueList and shown in brackets.
            AppendStatusDetail(label, values.Length == 0 ? "" : "[" + FormatValueList(values) + "]", text, "");
        }

        private void AppendStatusLine(string line)
        {
            if (_Texte_Statut.Length > 0)
                _Texte_Statut += Environment.NewLine;
            else
                _Texte_Statut = _oLocal.GetText(Asy.IdRes, ar.a("", 61650), ar.a("", 58907)) + ar.a("", 61615);

            _Texte_Statut += line;
        }

        private string FormatValueList(string values)
        {
            string[] parts = values.Split(';');
            // Values are split on ';'. More than five are replaced by a single localized
            // placeholder between fixed delimiters. Otherwise each value is trimmed before
            // joining, so "a; b ;c" becomes three values joined by the output separator.
            if (parts.Length > 5) return ar.a("", 59090) + _oLocal.GetText(Asy.IdRes, ar.a("", 62083), ar.a("", 59356)) + ar.a("", 59090);

            for (int i = 0; i < parts.Length; i++)
                parts[i] = parts[i].Trim();

            return string.Join(ar.a("", 59487), parts);
        }
        #endregion
    }
}
