/*
 * Code-behind of a page that lists cubes in a grid fed by its view model. On load it takes the
 * view model from DataContext, copies its bag, localisation and client layer into the base fields,
 * hooks the window's dialog service and the view model's two refresh events, and then asks the
 * view model to load. When a refresh starts, the grid is emptied; when it ends, the columns are
 * rebuilt and the grid is rebound to the view model's data view and selection. Double-clicking a
 * row runs the view model's model-list command with that row's document id, and unload removes the
 * subscriptions.
 */
using System;
using System.Data;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using CalreVo.Wpf;
using ReflexClient.AppLayer;
using ReflexClient.ViewModels;
using ReflexClient.Common;
using ReflexClient.Classes;

namespace ReflexClient.Views
{
    /// <summary>
    /// Ecran Module Liste des Cube
    /// </summary>
    public partial class PageCubes : viewBase
    {
        #region Declarations

        #region Propriétés / forçage
        /// <summary>
        /// Set in UserControl_Loaded and null before it, so every handler below assumes Loaded has
        /// already run.
        /// </summary>
        VM_PageCubes _vmPage_Cubes;
        #endregion

        #endregion

        #region Constructeur

        public PageCubes()
        {
            InitializeComponent();
        }

        #endregion

        #region Declenchement

        #region UserControl

        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            // The cast throws if DataContext is not a VM_PageCubes.
            _vmPage_Cubes = (VM_PageCubes)DataContext;
            _oBag = _vmPage_Cubes.Bag;
            _oLocal = _oBag.Local;
            _oBaseCliente = _vmPage_Cubes.BaseCliente;

            // Subscriptions are made before Charger_vue is called, so any refresh or dialog events
            // it raises during the load reach this view.
            DialogService_Abonner(_vmPage_Cubes);
            _vmPage_Cubes.ListeCubes_Actualisation += ListeCubes_Actualisation;
            _vmPage_Cubes.ListeCubes_est_Actualisee += ListeCubes_est_Actualisee;

            _vmPage_Cubes.Charger_vue();
        }

        private void UserControl_Unloaded(object sender, RoutedEventArgs e)
        {
            // Exceptions are swallowed, for instance when _vmPage_Cubes is still null because
            // Loaded never ran.
            try
            {
                DialogService_Desabonner(_vmPage_Cubes);

                _vmPage_Cubes.ListeCubes_Actualisation -= ListeCubes_Actualisation;
                _vmPage_Cubes.ListeCubes_est_Actualisee -= ListeCubes_est_Actualisee;
            }
            catch { }
        }

        #endregion

        #region _vmPage_Cubes

        void _vmPage_Cubes_TerminerTraitement()
        {
            
        }

        void ListeCubes_Actualisation(object sender, EventArgs e)
        {
            // The event may come from another thread; the handler re-enters itself on the UI
            // thread through a blocking Invoke, because columns and ItemsSource may only be
            // changed there.
            if (!Dispatcher.CheckAccess())
            {
                Dispatcher.Invoke((Action)(() => ListeCubes_Actualisation(sender, e)));
                return;
            }

            //Effacer les anciennes valeurs de la liste avant une actualisation
            _Grid.Columns.Clear();
            // The grid stays empty from here until ListeCubes_est_Actualisee rebinds it.
            _Grid.ItemsSource = null;
        }

        void ListeCubes_est_Actualisee(object sender, EventArgs e)
        {
            if (!Dispatcher.CheckAccess())
            {
                Dispatcher.Invoke((Action)(() => ListeCubes_est_Actualisee(sender, e)));
                return;
            }

            // Columns are rebuilt before the source is set, and the selection is set last so it
            // refers to an item of the new source.
            _Mise_A_Jour_colonnes();
            _Grid.ItemsSource = _vmPage_Cubes.dv_ListeCubes;
            _Grid.SelectedItem = _vmPage_Cubes.SelectedItem;
        }
        #endregion

        #region _Grid

        private void _Grid_PreviewMouseDoubleClick(object sender, MouseButtonEventArgs e)
        {
            // Double-clicks outside a row, as judged by IsMouseOverRow, are ignored and left
            // unhandled.
            if (!_Grid.IsMouseOverRow(e))
                return;

            ChargerListerModelesCube();
            e.Handled = true;
        }

        private void _Grid_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            // Up and Down are marked handled in the preview stage, so the grid does not move its
            // selection with the arrow keys.
            if (e.Key == Key.Up || e.Key == Key.Down)
                e.Handled = true;
        }

        private void _Grid_KeyDown(object sender, KeyEventArgs e)
        {
            // The same keys are also stopped at the bubbling stage.
            if (e.Key == Key.Up || e.Key == Key.Down)
                e.Handled = true;
        }

        private void ChargerListerModelesCube()
        {
            // Nothing happens when no row is selected.
            DataRow l_lignedt = _Grid.GetSelectedRow();
            if (l_lignedt == null)
                return;

            // The id column is cast to int, and the cast throws on DBNull or a non-int value;
            // CanExecute is checked with the same id before Execute.
            if (_vmPage_Cubes.cmd_Charger_Liste_Modeles.CanExecute((int)l_lignedt[dsListeDoc_Const.strColId_doc]))
            {
                _vmPage_Cubes.cmd_Charger_Liste_Modeles.Execute((int)l_lignedt[dsListeDoc_Const.strColId_doc]);
            }
        }

        #endregion

        #endregion

        #region Methode privées

        ///<summary>
        /// Evolution des colonnes de la liste en fonction des informations de description du dataset
        ///</summary> 
        private void _Mise_A_Jour_colonnes()
        {
            Common.dsListeDoc l_dscubes = _vmPage_Cubes.ds_ListeCubes;
            // With no dataset or no table, no columns are added, so the grid stays as
            // ListeCubes_Actualisation left it.
            if (l_dscubes == null)
                return;
            if (_vmPage_Cubes.ds_ListeCubes.Tables.Count == 0)
                return;

            CalreVo.Wpf.vswDataGridTextColumn dgtcol_code;

            //Actualiser les colonnes de la liste
            vswDataGridTemplateColumn dgtcol_info_publique = new vswDataGridTemplateColumn("info_publique")
            {
                CanUserReorder = false,
                CanUserSort = true,
                MinWidth = 30
            };

            // Text column bound to libelle_doc; its star width gives it all the space the info
            // column does not take.
            dgtcol_code = new vswDataGridTextColumn("libelle_doc");

            dgtcol_code.Width = new DataGridLength(1, DataGridLengthUnitType.Star);

            dgtcol_info_publique.SortMemberPath = "info_publique";

            dgtcol_code.Header = "";

            dgtcol_info_publique.Header = "";

            // The info template column comes first and the label column second; both have empty
            // headers.
            _Grid.Columns.Add(dgtcol_info_publique);
            _Grid.Columns.Add(dgtcol_code);

            // TryFindResource returns null when the resource is missing, so the column then has no
            // cell template instead of throwing.
            dgtcol_info_publique.CellTemplate = (DataTemplate)_Grid.TryFindResource("DgTemplate_Cube_Info") ;
            dgtcol_info_publique.Width = new DataGridLength(1, DataGridLengthUnitType.Auto);
        }

        #endregion

        
    }
}
