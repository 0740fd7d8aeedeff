/*
 * Turns user actions on the notes list into navigation requests. The XAML wires a grid
 * double-click and two buttons to the private handlers. Each handler reads the selected DataRow
 * from pan_ListeStandard.Grid, builds an ActionRequestEventArgs for EditierFiche and sends it
 * through Messenger.Default on the FavoriNavigate context. The target depends on the action: the
 * note itself, the company in r_societe, or the record that r_schematable and id_cle_table point
 * to. When no row is selected, each path does nothing.
 */
using ReflexClient.Common;
using ReflexClient.Panels;
using ReflexClient.ViewModels;
using System;
using System.Data;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Markup.Localizer;
using CalreVo.Wpf;

namespace ReflexClient.Views
{
    /// <summary>
    /// Logique d'interaction pour viewListeNotes.xaml
    /// </summary>
    public class viewListeNotes : viewListeDonnees
    {
        #region private void fb_grid_mouseDoubleClick(object pobj_sender, MouseButtonEventArgs e)
        /// <summary>
        /// The double-click is acted on only when the pointer is over a data row, so clicks on
        /// headers or empty space still reach other handlers.
        /// </summary>
        private void fb_grid_mouseDoubleClick(object pobj_sender, MouseButtonEventArgs e) // from XAML
        {
            if (pan_ListeStandard.Grid.IsMouseOverRow(e))
            {
                // The target comes from the grid's current column. If that column is not an
                // IvswDataGridColumn, no navigation happens and the event is left unhandled.
                IvswDataGridColumn oColonne = pan_ListeStandard.Grid.CurrentColumn as IvswDataGridColumn;

                if (oColonne != null)
                {
                    switch (oColonne.FieldName)
                    {
                        // Clicking the description or contact column opens the attached record.
                        // For a note on a contact, that record becomes the contact's company, as
                        // chosen in fa_editer_description.
                        case "description":
                        case "r_contact":
                            fa_editer_description();
                            break;
                        case "r_societe":
                            fa_editer_societe();
                            break;
                        // Any other column, the date for instance, opens the note itself.
                        default:
                            fa_editer_note();
                            break;
                    }
                    // The event is marked handled only after one of the navigation paths has run,
                    // so the grid does not also apply its own double-click behaviour.
                    e.Handled = true;
                }
            }
        }
        #endregion private void fb_grid_mouseDoubleClick(object pobj_sender, MouseButtonEventArgs e)

        #region private void fb_buttonEdit_click(object pobj_sender, RoutedEventArgs e)
        private void fb_buttonEdit_click(object pobj_sender, RoutedEventArgs e) // from XAML
        {
            fa_editer_note();
        }
        #endregion private void fb_buttonEdit_click(object pobj_sender, RoutedEventArgs e)

        #region private void fb_buttonDescription_click(object pobj_sender, RoutedEventArgs e)
        private void fb_buttonDescription_click(object pobj_sender, RoutedEventArgs e) // from XAML
        {
            fa_editer_description();
        }
        #endregion private void fb_buttonDescription_click(object pobj_sender, RoutedEventArgs e)

        #region private void fa_editer_note()
        /// <summary>
        /// sélectionne la note et demande son affichage en mode édition
        /// </summary>
        private void fa_editer_note()
        {
            // The selected row must hold r_schematable, id_cle_table and id_cle_table_parente. The
            // two key columns are unboxed with a direct (int) cast, so they must contain Int32
            // values and not DBNull.
            System.Data.DataRow oRow = pan_ListeStandard.Grid.GetSelectedRow();

            if (oRow != null)
            {
                // The schema code goes through Convert.ToInt16 before the enum cast, so a numeric
                // value of another width stored in the column is accepted.
                eSchemaTable eSchemaTable = (eSchemaTable)System.Convert.ToInt16(oRow["r_schematable"]);
                int nIdCleTable = (int)oRow["id_cle_table"];
                ActionRequestEventArgs oArgs = new ActionRequestEventArgs(eActionRequest.EditierFiche, eSchemaTable.Activite_Note, nIdCleTable);

                // After construction, the request also receives the parent key and the row's own
                // schema table as the associated table, telling the receiver which record owns the
                // note.
                oArgs.Id_Cle_Table = (int)oRow["id_cle_table_parente"];
                oArgs.Id_SchemaTable_Associee = eSchemaTable;
                Messenger.Default.Send<ActionRequestEventArgs>(oArgs, eMessengerContext.FavoriNavigate);
            }
        }
        #endregion private void fa_editer_note()

        #region private void fa_editer_societe()
        /// <summary>
        /// sélectionne la note et demande l'affichage de la société associée
        /// </summary>
        private void fa_editer_societe()
        {
            System.Data.DataRow oRow = pan_ListeStandard.Grid.GetSelectedRow();

            // With no selection, the method returns without sending anything.
            if (oRow == null) return;

            // r_societe is read as the company key and must be a non-null Int32.
            int parId = (int)oRow["r_societe"];
            ActionRequestEventArgs oArgs = new ActionRequestEventArgs(eActionRequest.EditierFiche, eSchemaTable.Annuaire_Societe, parId);
            Messenger.Default.Send<ActionRequestEventArgs>(oArgs, eMessengerContext.FavoriNavigate);
        }
        #endregion private void fa_editer_societe()

        #region private void fa_editer_description()
        /// <summary>
        /// sélectionne la note et demande l'affichage de la fiche à laquelle elle est rattachée
        /// </summary>
        private void fa_editer_description()
        {
            System.Data.DataRow oRow = pan_ListeStandard.Grid.GetSelectedRow();

            if (oRow == null) return;

            // The row's schema code chooses the target table. By default the request opens that
            // table's record with id_cle_table.
            eSchemaTable id_schematable = (eSchemaTable)Convert.ToInt16(oRow["r_schematable"]);
            int id_cle_table;

            // Example: a row with r_schematable equal to Annuaire_Contact and r_societe equal to
            // 42 sends EditierFiche for Annuaire_Societe with key 42. Any other schema sends its
            // own table with id_cle_table.
            if (id_schematable != eSchemaTable.Annuaire_Contact)
            {
                id_cle_table = (int)oRow["id_cle_table"];
            }
            else
            {
                id_schematable = eSchemaTable.Annuaire_Societe;
                id_cle_table = (int)oRow["r_societe"];
            }

            ActionRequestEventArgs oArgs = new ActionRequestEventArgs(eActionRequest.EditierFiche, id_schematable, id_cle_table);
            Messenger.Default.Send<ActionRequestEventArgs>(oArgs, eMessengerContext.FavoriNavigate);
        }
        #endregion private void fa_editer_description()
    }
}
