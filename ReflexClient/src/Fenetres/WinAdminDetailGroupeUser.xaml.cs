/*
 * Edits a user group in a dialog with two lists fed by views of the view model: users available
 * and users selected. Buttons, double-clicks and drag-and-drop move users by changing a boolean
 * column on rows of the view model's user table, and then the counts under both lists are
 * refreshed. Search text is turned into a row filter for the available list by the view model with
 * a soundex helper. Charger must run after construction to load a new, opened or duplicated group,
 * and OK saves through the view model before closing with a true result.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.Controles;
using ReflexClient.ViewModels;
using CalreVo.Kernel;

namespace ReflexClient.Fenetres
{
    /// <summary>
    /// Logique d'interaction pour WinAdminDetailGroupeUser.xaml
    /// </summary>
    public partial class WinAdminDetailGroupeUser : WindowBase
    {
        /// <summary>
        /// Created in the constructor. It owns the dataset and both views that the window reads.
        /// </summary>
        private VM_AdminDetailGroupeUser _oVM;
        /// <summary>
        /// Screen point where the left button went down on an already selected item. Moves are
        /// measured from here to decide when a drag starts.
        /// </summary>
        private Point _Point_Drag;
        private byte _id_env_admin;
        private string _lib_env_admin;
        protected claSoundex _oSoundex;
        /// <summary>
        /// Set again each time a filter is built, from the soundex helper's result for the search
        /// text.
        /// </summary>
        protected bool _flag_Afficher_rang;

        public WinAdminDetailGroupeUser(claBag p_oBag, ClaAppLayer p_oBaseCliente, byte p_id_env_admin, string p_lib_env_admin)
            : base(p_oBag, p_oBaseCliente)
        {
            InitializeComponent();

            _id_env_admin = p_id_env_admin;
            _lib_env_admin = p_lib_env_admin;
            _oSoundex = new CalreVo.Kernel.claSoundex();
            _oVM = new VM_AdminDetailGroupeUser(_oBag, _oBaseCliente, p_id_env_admin);
            // Subscription comes before Initialiser runs, and DataContext is set only afterwards,
            // so bindings attach to an initialised view model.
            DialogService_Abonner(_oVM);
            _oVM.Initialiser();
            this.DataContext = _oVM;
            Initialiser_Titre();
        }

        /// <summary>Titre de la fenêtre et environnement du groupe</summary>
        private void Initialiser_Titre()
        {
            Title = _oLocal.GetText(Asy.IdRes, "DESIGN_GRPUTILISATEUR", "DESCRIPTION");
            lbl_lib_env.Content = _lib_env_admin;
        }

        #region Event
        /// <summary>
        /// Each change of the search text reapplies the available-list filter from scratch.
        /// </summary>
        private void txt_Rechercher_Filter_Changed(object sender, EventArgs e)
        {
            Afficher_Utilisateur_Dispo();
        }


        /// <summary>
        /// Pressing on an unselected item leaves the previous start point in place.
        /// </summary>
        private void ListViewItem_PreviewMouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            ListViewItem lstItem = sender as ListViewItem;
            if (lstItem != null && lstItem.IsSelected)
                _Point_Drag = e.GetPosition(null);
        }

        private void ListViewItem_PreviewMouseMove(object sender, MouseEventArgs e)
        {
            if (e.LeftButton != MouseButtonState.Pressed)
                return;

            Point position = e.GetPosition(null);
            Vector diff = _Point_Drag - position;
            // No drag starts until the pointer passes the system threshold on either axis. If the
            // threshold were 4 pixels, a move of 3 pixels right and 2 down would return here.
            if (!(Math.Abs(diff.X) > SystemParameters.MinimumHorizontalDragDistance
                || Math.Abs(diff.Y) > SystemParameters.MinimumVerticalDragDistance))
                return;

            ContentControl oContentControl = sender as ContentControl;
            if (oContentControl == null)
                return;

            DataRowView row = oContentControl.DataContext as DataRowView;
            if (row != null)
            {
                DataObject oData = new DataObject(c.d("\u270C\u069F\u24A1\u361F\u39CF\u795E\u6062\u5D8E\u5D3E", "\u54A0\u567C\u6874\u74F8\u7B7D"), row);
                // DoDragDrop blocks until the drop completes or is cancelled.
                DragDrop.DoDragDrop(oContentControl, oData, DragDropEffects.Move);
            }
        }

        /// <summary>
        /// A double-click moves just that one user, through the same toggle used by the buttons.
        /// </summary>
        private void ListViewItem_MouseDoubleClick(object sender, MouseEventArgs e)
        {
            ListViewItem oListViewItem = sender as ListViewItem;
            List<DataRowView> rows = new List<DataRowView>();

            if (oListViewItem == null)
                return;
            DataRowView oDataRowView = oListViewItem.Content as DataRowView;
            if (oDataRowView == null)
                return;
            rows.Add(oDataRowView);
            Transferer_Les_Users(rows);
        }

        /// <summary>
        /// Shared by both lists. The column gets true when the target is lvw_select and false
        /// otherwise, so the value depends only on where the row lands, not where it came from.
        /// </summary>
        private void lvw_Drop(object sender, DragEventArgs e)
        {
            // Drops that do not carry this data format are ignored.
            if (!e.Data.GetDataPresent(c.d("\uFCDD\u6C7A\u773A\u6BB2\u819C\u7E41\u7823\u5D8E\u5D3E", "\u4F83\u5A49\u9F3E\u5CA9\u8159")))
                return;
            DataRowView oDataRowView = e.Data.GetData(c.d("\uFCDD\u6C7A\u773A\u6BB2\u819C\u7E41\u7823\u5D8E\u5D3E", "\u4F83\u5A49\u9F3E\u5CA9\u8159")) as DataRowView;
            if (oDataRowView == null)
                return;
            oDataRowView.Row[c.d("\uFCDD\u6C7A\u773A\u6BB2\u819C\u7912\u783F\u0046\u5F97\u5C3C\u0045\u73BA\u5D94\u0054\u0041", "\u4F83\u5A49\u9F31\u5BAB\u0055\u5561\u5E38\u0057")] = sender == lvw_select;
            Rafraichir_Boutons();
        }

        private void btn_AllLeft_Click(object sender, RoutedEventArgs e)
        {
            // The "All" buttons pass every item of a list, while the single-arrow buttons pass
            // only its selection.
            Transferer_Les_Users(lvw_select.Items);
        }

        private void btn_Left_Click(object sender, RoutedEventArgs e)
        {
            Transferer_Les_Users(lvw_select.SelectedItems);
        }

        private void btn_Right_Click(object sender, RoutedEventArgs e)
        {
            Transferer_Les_Users(lvw_dispo.SelectedItems);
        }

        private void btn_AllRight_Click(object sender, RoutedEventArgs e)
        {
            Transferer_Les_Users(lvw_dispo.Items);
        }

        private void btn_OK_Click(object sender, RoutedEventArgs e)
        {
            // If saving fails, the window stays open and DialogResult is left unset.
            if (!_oVM.Saisie_Enregistrer(false))
                return;
            base.DialogResult = (bool?)true;
            this.Close();
        }
        #endregion

        /// <summary>
        /// Actions other than the three handled load nothing, but the search filter is still
        /// applied.
        /// </summary>
        public void Charger(ActionRequestEventArgs e)
        {
            switch (e.Action)
            {
                case eActionRequest.Nouveau:
                    _oVM.Action_Nouveau_Groupe();
                    break;

                case eActionRequest.Ouvrir:
                    _oVM.Action_Ouvrir_Groupe(e.Id_Selected);
                    break;

                case eActionRequest.Dupliquer:
                    _oVM.Action_Dupliquer_Groupe(e.Id_Selected);
                    break;
            }
            Afficher_Utilisateur_Dispo();
        }

        #region Métier
        /// <summary>
        /// Ids are collected before any row is changed, so the toggles do not alter the items being
        /// enumerated. Any item that is not a DataRowView makes the cast fail.
        /// </summary>
        private void Transferer_Les_Users(System.Collections.IList selectItems)
        {
            List<short> list = new List<short>();
            foreach (var oData in selectItems)
            {
                DataRowView oDataRowView = oData as DataRowView;
                list.Add((short)oDataRowView.Row[c.d("\uFCDD\u6C7A\u773B\u6C66\u7EA7\u69DE\u6792", "\u4F83\u5A49\u9F30\u681C\u72D2\u6AD9")]);
            }
            foreach (short id_user in list)
            {
                DataRow dataRow = _oVM.ds_Liste.crmp_user.FindByid_user(id_user);
                // The value is flipped, not set. An id that appears twice is toggled back to its
                // first value, and ids missing from the table are skipped.
                if (dataRow != null)
                    dataRow[c.d("\uFCDD\u6C7A\u773C\u5DB2\u840C", "\u4F83\u5A49\u9F32")] = !(bool)dataRow[c.d("\uFCDD\u6C7A\u773C\u5DB2\u840C", "\u4F83\u5A49\u9F32")];
            }
            Rafraichir_Boutons();
        }

        /// <summary>
        /// Only the two count labels are updated here.
        /// </summary>
        private void Rafraichir_Boutons()
        {
            lbl_nb_dispo.Text = _oDialogService.Construire_Texte_Nb_Elements(_oVM.dv_Liste_Dispo);
            lbl_nb_select.Text = _oDialogService.Construire_Texte_Nb_Elements(_oVM.dv_Liste_Select);
        }

        private void Afficher_Utilisateur_Dispo()
        {
            string text = string.Empty;
            // With no table, no columns or no rows, the filter and the counts are left as they
            // are.
            if (_oVM.ds_Liste == null
                || _oVM.ds_Liste.Tables.Count == 0
                || _oVM.ds_Liste.Tables[0].Columns.Count == 0
                || _oVM.ds_Liste.Tables[0].Rows.Count == 0)
                return;
            SqlTools.addAnd(ref text, Construire_Filtre_Recherche());
            try
            {
                _oVM.dv_Liste_Dispo.Table.CaseSensitive=false;
                // An invalid filter expression throws. The filter is then cleared, so every
                // available row shows.
                _oVM.dv_Liste_Dispo.RowFilter = text;
            }
            catch
            {
                _oVM.dv_Liste_Dispo.RowFilter = "";
            }
            Rafraichir_Boutons();
        }

        private string Construire_Filtre_Recherche()
        {
            // Ranking is prepared from the raw search text before the view model builds the filter
            // with the same helper.
            _flag_Afficher_rang = _oSoundex.InitSearchRank(txt_Rechercher.Text);
            return _oVM.Construire_Filtre_Users_Dispo(_oSoundex, txt_Rechercher.Text);
        }
        #endregion
    }
}
