/*
 * Prepares the measure selection used by the cube view. Saved measures are deserialised into
 * _dt_MesureSelect and any whose field is unknown is dropped with a message; _dt_MesureSelectFull
 * is then a copy extended with hidden rows for every operand of a calculated measure, so each calc
 * can refer to its operands by cube name. The lookups rely on _dt_MesureRef, which
 * Mesure_Remplacer_MotsCles_Tables loads after setting the reference date.
 * Pfl_RenseignerCategoriesDefaut rebuilds the document's category list, and the Exists_ helpers
 * scan the selection for calculated or styled measures.
 */
using LiveCharts;
using ReflexClient.Common;
using static ReflexClient.Common.dsCubeConfig;
using static ReflexClient.Common.dsCubeSchema;
using ReflexClient.Fenetres;
using ReflexClient.Models;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using res = ReflexClient.Properties.Resources;

namespace ReflexClient.ViewModels
{
    public partial class VM_Cube : ViewModelBase
    {
        #region METHODES
        /// <summary>
        /// Rebuilds tab_cat from the reference categories, keyed by field name with the display
        /// mode as text; rows whose TitleDisplay is 0 are left out.
        /// </summary>
        private void Pfl_RenseignerCategoriesDefaut() {
            _Model.Doc.tab_cat.Clear();
            foreach (dtCubeCategorieRow ui_Row in _dt_CatRef.Rows) {
                //recuperation du mode d'affichage
                switch (ui_Row.TitleDisplay) {
                    // A display mode of 0 means the category is not listed.
                    case 0:
                        continue;
                    case 1:
                    default:
                        _Model.Doc.tab_cat.Add(ui_Row.FieldName, ui_Row.TitleDisplay.ToString());
                        break;
                }
            }
        }
        /// <summary>
        /// The loop runs over a copy because a rejected measure is removed from _dt_MesureSelect
        /// itself, which would break an enumeration of that table's rows; the generator is checked
        /// only when the type field passed, so a row is removed at most once.
        /// </summary>
        private void Pfl_RenseignerCategoriesCalculees() {
            // A fresh table replaces any previous selection before the saved measures are read
            // back.
            _dt_MesureSelect = new dtCubeMesureSelectDataTable();
            //     //on renomme la table
            _dt_MesureSelect.TableName = global::ar.a("小戳羗䠴㍶慹捺", 35939);
            //     //on renseigne les mesures enregistrées
            _dt_MesureSelect.Deserialiser(_Model.Doc.tab_Mesures);
            //     //on recupere une copie de la table renseignée
            dtCubeMesureSelectDataTable Ui_Dt = (dtCubeMesureSelectDataTable)_dt_MesureSelect.Copy();
            //     //on met à jour d'abord les opérations puis les générateurs (pour eviter les ambiguités)
            foreach (dtCubeMesureSelectRow uiRow in Ui_Dt.Rows)
                if (Pfl_ChargerMesureSelectPropertyOperation(Ui_Dt, uiRow.CubeName, uiRow.FieldName_Typ))
                    Pfl_ChargerMesureSelectPropertyOperation(Ui_Dt, uiRow.CubeName, uiRow.FieldName_Gen);
        }
        /// <summary>
        /// Vrai pour un nom de champ vide ou connu des mesures ; sinon la mesure p_CubeName est retirée de la sélection
        /// et un message le dit (un autre pour une mesure confidentielle). p_dt est la copie parcourue par l'appelant.
        /// </summary>
        private bool Pfl_ChargerMesureSelectPropertyOperation(dtCubeMesureSelectDataTable p_dt, string p_CubeName, string p_FieldName) {
            // An empty field name counts as valid, so rows without a generator or type pass this
            // check.
            if (p_FieldName.Length == 0 || _dt_MesureRef.FindByFieldName(p_FieldName) != null)
                return true;
            string titre = _oLocal.GetText(Asy.IdRes, "_#0143", "Ouverture d'un cube");
            string message;
            if (_App_Cube.ListeMesuresConfidentielles.Contains(p_FieldName))
                message = _oLocal.GetText(Asy.IdRes, "_#1612", "Ce modèle contient la mesure confidentielle '%1'%/que vous n'êtes pas habilité à consulter.", _App_Cube.Get_Libelle_Mesure(p_FieldName))
                        + Environment.NewLine + _oLocal.GetText(Asy.IdRes, "_#1613", "Merci de contacter votre administrateur.");
            else
                message = _oLocal.GetText(Asy.IdRes, "_#0566", "La mesure '%1'%/n'est pas définie sur votre poste et a été ignorée.", _App_Cube.Get_Libelle_Mesure(p_FieldName));
            // Removal targets _dt_MesureSelect by cube name, leaving the caller's copy untouched;
            // one message box is shown for each rejected field.
            _dt_MesureSelect.Rows.Remove(_dt_MesureSelect.FindByCubeName(p_CubeName));
            MessageBox_Show(message, titre, MessageBoxImage.Information);
            return false;
        }
        /// <summary>
        /// Writes the current selection back to the document in its serialised form.
        /// </summary>
        private void Ppr_EnregistrerCategoriesCalculees() => _Model.Doc.tab_Mesures = _dt_MesureSelect.Serialiser();
        private void Pfl_CorrigerGraphiqueMesureActuelle() {
            // A graph measure that is no longer in the selection is reset to an empty name.
            if (!_dt_MesureSelect.Exists_CubeName(_Model.Doc.ConfigGraphique.Mesure1))
                _Model.Doc.ConfigGraphique.Mesure1 = "";
        }
        /// <summary>
        /// The reference date is set before the tables are fetched, then keywords are replaced in
        /// the measure and group tables; the call takes the table by ref, so the field may be
        /// replaced.
        /// </summary>
        public void Mesure_Remplacer_MotsCles_Tables() {
            _App_Cube.Set_Date_Reference(_Model.Doc, _oBaseCliente.UserBaseSettings.Date_jour_base);
            _dt_MesureRef = _App_Cube.Get_table_Mesure(true);
            _App_Cube.Mesure_Remplacer_MotsCles_Table(ref _dt_MesureRef);
            _dt_CatGroupe = _App_Cube.Get_table_Groupe();
            _App_Cube.Mesure_Remplacer_MotsCles_Table(ref _dt_CatGroupe);
        }
        #region FUNCTIONS
        #region UTILES
        /// <summary>
        /// Rebuilds _dt_MesureSelectFull and resets both flags; without a measure category or with
        /// an empty selection it becomes an empty table and nothing else is prepared.
        /// </summary>
        public void Mesure_Preparer_Liste() {
            _flag_Calcul_Existe_Categorie_Mesures = _Model.Doc.Existe_Categorie_Mesure();
            _flag_Calcul_Existe_Mesure_Externe = false;
            if (!_flag_Calcul_Existe_Categorie_Mesures || _dt_MesureSelect.Count == 0) {
                _dt_MesureSelectFull = new dtCubeMesureSelectDataTable();
                return;
            }
            _dt_MesureSelectFull = (dtCubeMesureSelectDataTable)_dt_MesureSelect.Copy();
            // Select returns an array fixed at call time sorted by Position, so hidden operand
            // rows added during the loop are not visited here; they are prepared by the recursive
            // call instead.
            DataRow[] result_table = _dt_MesureSelectFull.Select("", _dt_MesureSelectFull.PositionColumn.ColumnName);
            for (int result_index = 0; result_index < result_table.Length; result_index++) {
                dtCubeMesureSelectRow mesureSelectedRow = (dtCubeMesureSelectRow)result_table[result_index];
                Mesure_Preparer_MesureSelect(mesureSelectedRow);
            }
        }
        /// <summary>
        /// Marks the row as a main calc when the first measure has an operator, else as a type calc
        /// when the second one has, resolves each operand to a cube name, then sets the external
        /// flags.
        /// </summary>
        public void Mesure_Preparer_MesureSelect(dtCubeMesureSelectRow p_row_mesure_select) {
            _dt_MesureRef.FindSelectedMeasures(p_row_mesure_select, out dtCubeMesureRow mesure1, out dtCubeMesureRow mesure2);
            if (mesure1.Operat.Length > 0) {
                p_row_mesure_select.IsCalc_Main = true;
                p_row_mesure_select.CubeName_OperandA = Mesure_Preparer_OperandeUI(ref p_row_mesure_select, mesure1.OperandA);
                p_row_mesure_select.CubeName_OperandB = Mesure_Preparer_OperandeUI(ref p_row_mesure_select, mesure1.OperandB);
            }
            else if (mesure2 != null && mesure2.Operat.Length > 0) {
                p_row_mesure_select.IsCalc_Typ = true;
                p_row_mesure_select.CubeName_OperandA = Mesure_Preparer_OperandeUI(ref p_row_mesure_select, mesure2.OperandA);
                p_row_mesure_select.CubeName_OperandB = Mesure_Preparer_OperandeUI(ref p_row_mesure_select, mesure2.OperandB);
            }
            // The first measure's external status takes precedence; ExternalDatamart is true only
            // when the measure has no SQL select text.
            if (mesure1.External) {
                _flag_Calcul_Existe_Mesure_Externe = true;
                p_row_mesure_select.External = true;
                p_row_mesure_select.ExternalDatamart = string.IsNullOrWhiteSpace(mesure1.SQLSelect);
                return;
            }
            else {
                if (mesure2 != null && mesure2.External) {
                    _flag_Calcul_Existe_Mesure_Externe = true;
                    p_row_mesure_select.External = true;
                    p_row_mesure_select.ExternalDatamart = string.IsNullOrWhiteSpace(mesure2.SQLSelect);
                    return;
                }
                p_row_mesure_select.External = false;
                p_row_mesure_select.ExternalDatamart = false;
            }
        }
        /// <summary>
        /// Returns the cube name of the selection row holding the operand AValue combined with the
        /// row's other field, adding a hidden row when none exists; it returns "" for an empty or
        /// unknown operand.
        /// </summary>
        private string Mesure_Preparer_OperandeUI(ref dtCubeMesureSelectRow p_row, string AValue) {
            if (AValue.Length == 0)
                return "";
            if (_dt_MesureRef.FindByFieldName(AValue) == null)
                return "";
            string fieldname_gen, fieldname_typ;
            // For a type calc the operand replaces the type and the generator is kept; otherwise
            // it replaces the generator when the row has one, else the type. For example, a main
            // calc row with generator G and operand X is looked up as type unchanged, generator X.
            if (p_row.IsCalc_Typ) {
                fieldname_gen = p_row.FieldName_Gen;
                fieldname_typ = AValue;
            }
            else {
                if (p_row.FieldName_Gen.Length > 0) {
                    fieldname_gen = AValue;
                    fieldname_typ = p_row.FieldName_Typ;
                }
                else {
                    fieldname_gen = "";
                    fieldname_typ = AValue;
                }
            }
            // Ajout des générateurs manquants
            List<dtCubeMesureSelectRow> liste;
            liste = _dt_MesureSelectFull.FindByFieldNames(fieldname_typ, fieldname_gen);
            string result;
            // An existing row with the same pair is reused (the first match), so an operand shared
            // by several calcs gets one hidden row.
            if (liste.Count <= 0) {
                result = _dt_MesureSelectFull.GetNewCubeName();
                // The new row is hidden and prepared recursively, so an operand that is itself a
                // calculated measure gets its own operand rows too.
                var new_row = _dt_MesureSelectFull.AddNewRow(result, -1);
                new_row.Visible = false;
                new_row.FieldName_Gen = fieldname_gen;
                new_row.FieldName_Typ = fieldname_typ;
                Mesure_Preparer_MesureSelect(new_row);
                return result;
            }
            else
                return liste[0].CubeName;
        }
        /// <summary>
        /// True as soon as one selected measure has an operator on its first measure or on its
        /// second one when present.
        /// </summary>
        private bool Exists_Mesures_Calculees() {
            bool result = false;
            dtCubeMesureRow mesure1 = null;
            dtCubeMesureRow mesure2;
            foreach (dtCubeMesureSelectRow selectedRow in _dt_MesureSelect.Rows) {
                _dt_MesureRef.FindSelectedMeasures(selectedRow, out mesure1, out mesure2);
                if (mesure1.Operat == "" && (mesure2 == null || mesure2.Operat == ""))
                    continue;
                result = true;
                break;
            }
            return result;
        }
        /// <summary>
        /// With a measure category, true when any selected measure's first measure has a style;
        /// without one, only the default measure's style is checked.
        /// </summary>
        private bool Exists_Mesures_Speciales() {
            bool result = false;
            dtCubeMesureRow mesure1 = null;
            dtCubeMesureRow mesure2;
            if (_Model.Doc.Existe_Categorie_Mesure()) {
                foreach (dtCubeMesureSelectRow selectedRow in _dt_MesureSelect.Rows) {
                    _dt_MesureRef.FindSelectedMeasures(selectedRow, out mesure1, out mesure2);
                    if (mesure1.id_Style == 0)
                        continue;
                    result = true;
                    break;
                }
                return result;
            }
            mesure1 = _dt_MesureRef.FindByFieldName(_Model.Doc.ConfigTableau.DefaultMeasure);
            if (mesure1.id_Style != 0)
                result = true;
            return result;
        }
        #endregion
        #endregion
        #endregion
    }
}
