/*
 * Shows a dialog for picking one or several persons from a person dataset, with a contacts tab and
 * a users tab. The caller constructs the window, sets ds_ListePersonne, Id_Societe and the
 * selection flags, then calls Charger. Charger sets up the tabs, builds the grid columns, and
 * binds one DataView per grid over the same dtPersonne table. Each tab has its own RowFilter,
 * which is rebuilt whenever a radio button or the group combo changes. On OK, single-selection
 * mode copies the chosen row into Id_Table_Choisie, Id_Choisi and Libelle_Choisi.
 * Multiple-selection mode leaves the choices in the "selected" column of the shared table rows.
 */
using System;
using System.Data;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using ReflexClient.ViewModels;
using ReflexClient.Common;
using ReflexClient.Controles;
using ReflexClient.AppLayer;

namespace ReflexClient.Fenetres
{
   /// <summary>
   /// Logique d'interaction pour WinPickerPersonne.xaml
   /// </summary>
   public partial class WinPickerPersonne : WindowBase
   {

      public WinPickerPersonne(ReflexClient.Common.claBag p_oBag, ReflexClient.AppLayer.ClaAppLayer p_oBaseCliente) : base(p_oBag, p_oBaseCliente)
      {
         // InitializeComponent must run first, because Initialiser_Libelle writes to the named
         // controls it creates.
         this.InitializeComponent();
         // Using the window as DataContext lets XAML bindings reach its own properties, such as
         // dv_Groupe_User and Id_groupe_user.
         this.DataContext = this;
         this.Initialiser_Libelle();
      }

      /// <summary>
      /// Must be set before Charger runs. Charger_Groupe_User, afficher_number and afficher_string
      /// all read its tables, and a null value makes Charger fail.
      /// </summary>
      public ReflexClient.Common.dsPersonne ds_ListePersonne { get; set; }
      public DataView dv_Groupe_User { get; set; }

      private DataView _dv_contact;
      private DataView _dv_user;

      private CalreVo.Wpf.vswDataGridCheckBoxColumn _col_select_contact;
      private CalreVo.Wpf.vswDataGridCheckBoxColumn _col_select_user;


      /// <summary>
      /// Holds the group id read from the société in Initialiser_Grille_Contact. The Groupe radio
      /// button filters contacts on this value, and it stays 0 when there is no société or when the
      /// société has no group.
      /// </summary>
      int _exclus_groupe_contact = 0;

      public bool SelectionUser { get; set; } = true;
      public bool SelectionContact { get; set; } = true;
      /// <summary>
      /// When true, both grids allow extended selection and get a "selected" check box column, and
      /// OK closes with true without reading a single row.
      /// </summary>
      public Boolean SelectionMultiplePermise { get; set; }
      /// <summary>
      /// When true, a row whose email is blank cannot be checked, either one at a time or through
      /// the check-all header.
      /// </summary>
      public Boolean Email_Obligatoire { get; set; }
      /// <summary>
      /// An expression fragment wrapped in parentheses and added to the users RowFilter. It must
      /// therefore use DataView expression syntax.
      /// </summary>
      public string Filtre_User { get; set; } = "";

      public int Id_Societe { get; set; }

      /// <summary>Libellé de l'item sélectionné</summary>
      public string Libelle_Choisi { get; set; } = "";


      /// <summary>Table des items sélectionné</summary>
      public Int16 Id_Table_Choisie { get; set; }

      /// <summary>Identifiant de l'item sélectionné</summary>
      public Int32 Id_Choisi { get; set; }

      /// <summary>
      /// The default is 0, but Charger_Groupe_User sets it to -1, and faire_triage_user only adds a
      /// group condition for values above 0. BindsTwoWayByDefault means a binding to it writes back
      /// without declaring a Mode.
      /// </summary>
      public static readonly DependencyProperty Id_groupe_userProperty = DependencyProperty.Register(nameof(Id_groupe_user), typeof(int), typeof(WinPickerPersonne), new FrameworkPropertyMetadata(0, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

      [System.ComponentModel.Category("Controle"), System.ComponentModel.Browsable(true), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible),
      System.ComponentModel.Description("Id_groupe_user")]
      public Int32 Id_groupe_user
      {
         get { return (Int32)GetValue(Id_groupe_userProperty); }
         set { SetValue(Id_groupe_userProperty, value); }
      }

      /// <summary>si des controles de la fenetres devaient etre initialisé , on le met là</summary>    
      private void Initialiser_Libelle()
      {
         // Texts below come from _oLocal by resource key, with the third argument passed alongside
         // the key.
         this.Title = "";

         ong_User.Header = " " + this._oLocal.GetText(Asy.IdRes, "23457", "Utilisateurs") + " ";

         this.lbl_user_groupe.Content = this._oLocal.GetText(Asy.IdRes, "28400", "Groupe") + " : ";
         this.bar_boutons.btn_Cancel.Content = this._oLocal.GetText(Asy.IdRes, "24613", "Annuler");

         ong_Contact.Header = " " + this._oLocal.GetText(Asy.IdRes, "22372", "Contacts") + " ";
         this.rad_contact_societe.Content = (this._oLocal.GetText(Asy.IdRes, "45363", "Société"));
         this.rad_contact_groupe.Content = (this._oLocal.GetText(Asy.IdRes, "45364", "Groupe"));
         this.rad_contact_tous.Content = (this._oLocal.GetText(Asy.IdRes, "3341" /* Tous */, "Tous")).ToLower();
         this.bar_boutons.btn_OK.Content = (this._oLocal.GetText(Asy.IdRes, "13075", "OK"));

         this.lbl_description.Content = "";
      }

      public void Charger()
      {
         // At least one list must be offered, so if both flags are false the contacts list is
         // forced on.
         if (!this.SelectionUser && !this.SelectionContact)
         {
            this.SelectionContact = true;
         }
         // When only one list is enabled, both tab items are collapsed so the user cannot switch
         // to the other list. The lines below still select the right tab.
         if (!this.SelectionUser || !this.SelectionContact)
         {
            this.ong_User.Visibility = Visibility.Collapsed;
            this.ong_Contact.Visibility = Visibility.Collapsed;
         }
         if (this.SelectionContact)
         {
            this.ong_Contact.IsSelected = true;
         }
         else
         {
            this.ong_User.IsSelected = true;
         }


         // Grids keep their default selection mode unless multiple selection is allowed.
         if (this.SelectionMultiplePermise)
         {
            this._Grid_User.SelectionMode = DataGridSelectionMode.Extended;
            this._Grid_Contact.SelectionMode = DataGridSelectionMode.Extended;
         }

         // Runs even when contacts are not shown, because it decides which contact radio button
         // starts checked and fills _exclus_groupe_contact.
         this.Initialiser_Grille_Contact();

         this.Charger_Groupe_User();

         if (this.SelectionContact)
         {
            // The order is fixed: columns are built, the view is created and bound, and only then
            // is the filter applied. faire_triage_contact writes to _dv_contact, which is null
            // until afficher_number runs.
            this.Initialiser_Colonnes_Grille_Contact();

            this.afficher_number();

            this.faire_triage_contact();

         }

         if (this.SelectionUser)
         {
            this.Initialiser_Colonnes_Grille_User();
            this.afficher_string();
            this.faire_triage_user();
         }
      }

      /// <summary>
      /// Reads the row selected in the grid of the active tab. It returns false when no tab or no
      /// row is selected, and that becomes the DialogResult.
      /// </summary>
      private bool validation()
      {
         DataRow drRow = null;
         TabItem oTab = this._tab_control.SelectedItem as TabItem;
         if (oTab != null)
         {
            if (oTab.Equals(ong_User))
            {
               drRow = this._Grid_User.GetSelectedRow();
            }
            else if (oTab.Equals(ong_Contact))
            {
               drRow = this._Grid_Contact.GetSelectedRow();
            }
         }

         if (drRow == null)
         {
            return false;
         }
         // The casts need non-null values of exactly Int16, Int32 and string. Any other type or
         // DBNull throws instead of returning false.
         this.Id_Table_Choisie = (Int16)drRow["cpe_IDX_TABLE"];

         this.Id_Choisi = (Int32)drRow["cpe_ID"];
         this.Libelle_Choisi = (string)drRow["cpe_NOM"];
         return true;
      }

      private void Initialiser_Grille_Contact()
      {
         // A société id of 0 or less means no société filter is possible. The filter panel is
         // hidden and "Tous" is checked, so contacts are filtered only by table.
         int lereglage = this.Id_Societe;
         if (lereglage <= 0)
         {
            this.pan_filtre_contact.Visibility = Visibility.Collapsed;
            this.rad_contact_tous.IsChecked = true;
            return;
         }
         this.rad_contact_groupe.Visibility = Visibility.Collapsed;
         // The société element supplies the group used by the Groupe option. That option is shown
         // only when the group id is positive.
         ReflexClient.Common.claElementSociete data = new ReflexClient.AppLayer.claAppSociete(this._oBag).Get_Element_Societe(lereglage);
         _exclus_groupe_contact = data.Id_groupe;
         if (_exclus_groupe_contact > 0)
         {
            this.rad_contact_groupe.Visibility = Visibility.Visible;
         }
         this.pan_filtre_contact.Visibility = Visibility.Visible;
         // Société is the default filter whenever a société is known.
         this.rad_contact_societe.IsChecked = true;


      }
      private void rd_all_users_Checked(object sender, RoutedEventArgs e)
      {
         // Events raised while the inherited _Fenetre_est_Initialisee flag is false are ignored,
         // so radio buttons checked in code during setup do not refilter a view that may not exist
         // yet.
         if (!this._Fenetre_est_Initialisee) return;
         this.faire_triage_contact();
      }
      private void rad_contact_societe_Checked(object sender, EventArgs e)
      {
         if (!this._Fenetre_est_Initialisee) return;
         this.faire_triage_contact();
      }

      private void rad_contact_tous_Checked(object sender, EventArgs e)
      {
         if (!this._Fenetre_est_Initialisee) return;
         this.faire_triage_contact();
      }

      protected virtual void _Grid_User_MouseDoubleClick(object sender, MouseButtonEventArgs e)
      {
         // Double-clicks on the header or on empty space are ignored. Only a double-click on a row
         // confirms, the same way OK does.
         if (!_Grid_User.IsMouseOverRow(e))
            return;
         btn_OK_Click(sender, new RoutedEventArgs());
      }

      protected virtual void _Grid_Contact_MouseDoubleClick(object sender, MouseButtonEventArgs e)
      {
         if (!_Grid_Contact.IsMouseOverRow(e))
            return;
         btn_OK_Click(sender, new RoutedEventArgs());
      }

      private void btn_OK_Click(object sender, RoutedEventArgs e)
      {
         // In multiple mode no row is validated: the caller reads the "selected" flags from
         // ds_ListePersonne.dtPersonne. Id_Choisi and the other result properties are left
         // unchanged.
         if (this.SelectionMultiplePermise)
         {
            this.DialogResult = true;
         }
         else
         {
            this.DialogResult = this.validation();
         }

         this.Close();
      }

      /// <summary>
      /// In multiple mode, any left click on a row toggles that row's "selected" flag.
      /// </summary>
      private void _Grid_PreviewMouseLeftButtonUp(object sender, MouseButtonEventArgs e)
      {
         if (!this.SelectionMultiplePermise)
         {
            return;
         }
         CalreVo.Wpf.vswDataGrid oGrid = sender as CalreVo.Wpf.vswDataGrid;
         if (oGrid == null)
         {
            return;
         }
         System.Data.DataRowView drv = oGrid.CurrentCell.Item as System.Data.DataRowView;
         if (drv == null)
         {
            return;
         }

         //Une personne sans courriel ne peut pas etre cochée si le courriel est obligatoire
         if (this.Email_Obligatoire && !(bool)drv.Row["selected"] && String.IsNullOrWhiteSpace((String)drv.Row["cpe_EMAIL"]))
         {
            string sMessage = this._oLocal.GetText(Asy.IdRes, "0", "Une adresse courriel est obligatoire pour cette personne");
            MessageBox.Show(sMessage, (string)this.lbl_description.Content);
            return;
         }

         drv.Row["selected"] = !(bool)drv.Row["selected"];
      }

      private void Initialiser_Colonnes_Grille_Contact()
      {
         System.Collections.ObjectModel.ObservableCollection<System.Windows.Controls.DataGridColumn> listColonnes = this._Grid_Contact.Columns;
         // Clearing first keeps repeated calls from adding the same columns twice.
         if (listColonnes.Count != 0)
         {
            listColonnes.Clear();
         }
         //*************************************************************************
         // Colonne MULTICHEK
         //*************************************************************************

         if (this.SelectionMultiplePermise)
         {
            // The check box column is bound to the "selected" field of the rows, which is where
            // multiple-selection results live.
            this._col_select_contact = this._Grid_Contact.AddCheckBoxColumn("selected");

            _col_select_contact.IsSelectColumn = true;
            _col_select_contact.MinWidth = 30;
            _col_select_contact.Header = "";
            this._col_select_contact.SetFormat(false);
            // FilterIsChecked is watched through a DependencyPropertyDescriptor because the column
            // exposes no change event for it. The handler applies the header's check-all state to
            // the filtered rows.
            System.ComponentModel.DependencyPropertyDescriptor.FromProperty(CalreVo.Wpf.vswDataGridCheckBoxColumn.FilterIsCheckedProperty, typeof(CalreVo.Wpf.vswDataGridCheckBoxColumn)).AddValueChanged(_col_select_contact, _col_select_contact_ControlFilterPropertyChanged);
         }

         //*************************************************************************
         // Colonne EMAIL
         //*************************************************************************

         CalreVo.Wpf.vswDataGridTextColumn ColonneEmail;
         // The contacts grid shows cpe_EMAIL_TEST, and SelectContactsFiltrees tests the same
         // field. The users grid shows cpe_EMAIL.
         ColonneEmail = this._Grid_Contact.AddTextColumn("cpe_EMAIL_TEST");
         ColonneEmail.Header = this._oLocal.GetText(Asy.IdRes, "13788", "Email");
         // A star width lets the email column take whatever width the fixed 150-unit columns
         // leave, but never less than 50.
         ColonneEmail.Width = new System.Windows.Controls.DataGridLength(1, DataGridLengthUnitType.Star);
         ColonneEmail.MinWidth = 50;
         ColonneEmail.SetFormat(CalreVo.Wpf.eVswDataType.dtText, "");

         //*************************************************************************
         // Colonne NOM
         //*************************************************************************
         CalreVo.Wpf.vswDataGridTextColumn ColonneLibelle;

         ColonneLibelle = this._Grid_Contact.AddTextColumn("cpe_NOM");
         ColonneLibelle.Header = this._oLocal.GetText(Asy.IdRes, "3108", "prénom");
         ColonneLibelle.Width = (double)150;
         ColonneLibelle.MinWidth = 50;
         ColonneLibelle.SetFormat(CalreVo.Wpf.eVswDataType.dtText, "");

         //*************************************************************************
         // Colonne PRENOM
         //*************************************************************************
         CalreVo.Wpf.vswDataGridTextColumn _ColonnePrenom;
         _ColonnePrenom = this._Grid_Contact.AddTextColumn("cpe_PRENOM");

         //-- NOM en entête de colonne
         _ColonnePrenom.Header = this._oLocal.GetText(Asy.IdRes, "15567", "nom");
         _ColonnePrenom.Width = (double)150;
         _ColonnePrenom.MinWidth = 50;
         _ColonnePrenom.SetFormat(CalreVo.Wpf.eVswDataType.dtText, "");
      }
      private void Initialiser_Colonnes_Grille_User()
      {
         System.Collections.ObjectModel.ObservableCollection<System.Windows.Controls.DataGridColumn> listColonnes = this._Grid_User.Columns;
         if (listColonnes.Count != 0)
         {
            listColonnes.Clear();
         }
         //*************************************************************************
         // Colonne MULTICHEK
         //*************************************************************************

         if (this.SelectionMultiplePermise)
         {
            // Same setup as the contacts check box column, wired to the user handler.
            this._col_select_user = this._Grid_User.AddCheckBoxColumn("selected");

            this._col_select_user.Header = "";
            this._col_select_user.MinWidth = 30;
            this._col_select_user.IsSelectColumn = true;
            this._col_select_user.SetFormat(false);
            System.ComponentModel.DependencyPropertyDescriptor.FromProperty(CalreVo.Wpf.vswDataGridCheckBoxColumn.FilterIsCheckedProperty, typeof(CalreVo.Wpf.vswDataGridCheckBoxColumn)).AddValueChanged(_col_select_user, _col_select_user_ControlFilterPropertyChanged);
         }

         //*************************************************************************
         // Colonne EMAIL
         //*************************************************************************

         CalreVo.Wpf.vswDataGridTextColumn _ColonneEmail;
         // The users grid shows only the email, plus the check box in multiple mode.
         _ColonneEmail = this._Grid_User.AddTextColumn("cpe_EMAIL");
         _ColonneEmail.Header = this._oLocal.GetText(Asy.IdRes, "13788", "Email");
         _ColonneEmail.Width = new System.Windows.Controls.DataGridLength(1, DataGridLengthUnitType.Star);
         _ColonneEmail.MinWidth = 250;
         _ColonneEmail.SetFormat(CalreVo.Wpf.eVswDataType.dtText, "");

      }
      /// <summary>
      /// Each grid gets its own DataView over the one dtPersonne table. Filters and sorts stay
      /// separate, while the rows and their "selected" flags are shared.
      /// </summary>
      private void afficher_number()
      {
         this._dv_contact = new DataView();
         this._dv_contact.Table = this.ds_ListePersonne.dtPersonne;
         this._Grid_Contact.ItemsSource = this._dv_contact;
      }
      private void afficher_string()
      {
         this._dv_user = new DataView();
         this._dv_user.Table = this.ds_ListePersonne.dtPersonne;
         this._Grid_User.ItemsSource = this._dv_user;
      }


      private void faire_triage_contact()
      {
         // Contacts are rows with cpe_IDX_TABLE equal to 2. The radio buttons then narrow this
         // further.
         String sCondition = String.Format("cpe_IDX_TABLE={0}", (byte)2);

         // The first checked radio button wins. With Société checked and Id_Societe 15,
         // cpe_IDX_SOCIETE=15 is joined to the table condition with addAnd. With "Tous" checked,
         // nothing is added.
         switch (true)
         {
            case true when this.rad_contact_societe.IsChecked == true:
               CalreVo.Kernel.SqlTools.addAnd(ref sCondition, string.Format("cpe_IDX_SOCIETE={0}", this.Id_Societe));
               break;
            case true when this.rad_contact_groupe.IsChecked == true:
               CalreVo.Kernel.SqlTools.addAnd(ref sCondition, string.Format("cpe_IDX_GROUPE_USER={0}", this._exclus_groupe_contact));
               break;
         }


         // This condition is added by plain concatenation, after the radio button choice, for
         // users who may not see every société.
         if (!this._oBag.UserInfo.Voir_Toutes_les_Societes)
         {
            sCondition += " and cpe_IDX_SOCIETE is null";
         }

         // The selection is cleared before the view changes. BuildFilter then produces the grid's
         // own filter expression, which is added only when SyntaxError is false.
         _Grid_Contact.UnselectAll();
         _Grid_Contact.BuildFilter();
         if (!_Grid_Contact.SyntaxError)
         {
            CalreVo.Kernel.SqlTools.addAnd(ref sCondition, _Grid_Contact.FilterExpression);
         }

         // DataView throws when RowFilter is not a valid expression. The fallback filter shows an
         // empty list instead, as long as no row has cpe_ID equal to -1.
         try
         {
            this._dv_contact.RowFilter = sCondition;
         }
         catch
         {
            this._dv_contact.RowFilter = "cpe_ID=-1";
         }


         if (this.SelectionMultiplePermise)
         {
            this._dv_contact.Sort = "cpe_NOM                   , cpe_PRENOM                ";
         }
         else
         {
            this._dv_contact.Sort = "cpe_NOM, cpe_PRENOM";
         }
         // Selecting the first row gives single-selection mode a default, so OK without a click
         // returns that row. When nothing matches, no row is selected and validation returns
         // false.
         if (this._dv_contact.Count > 0)
         {
            this._Grid_Contact.SelectedIndex = 0;
         }


      }

      private void faire_triage_user()
      {
         // Users are rows with cpe_IDX_TABLE equal to 42. The string ends with "and", so the next
         // step must always append an operand.
         String sCondition =
            String.Format("cpe_IDX_TABLE={0} and  ", (byte)42);

         if (!String.IsNullOrWhiteSpace(this.Filtre_User))
         {
            // With Filtre_User set to X, the condition becomes "cpe_IDX_TABLE=42 and  (X)". The
            // parentheses keep an "or" inside X from escaping. "1=1" fills the operand when there
            // is no filter.
            sCondition += "(" + this.Filtre_User + ")";
         }
         else
         {
            sCondition += "1=1";
         }

         if (this.Id_groupe_user > 0)
         {
            // The group condition is built by the dataset's group detail table and added only when
            // it is non-empty.
            String sFilterGroupeUser = ds_ListePersonne.crmp_groupe_user_det.Construire_SQL_users_by_groupe(this.Id_groupe_user);
            if (!String.IsNullOrEmpty(sFilterGroupeUser))
            {
               CalreVo.Kernel.SqlTools.addAnd(ref sCondition, sFilterGroupeUser);
            }

         }


         // The same steps as the contacts filter: clear the selection, merge the grid filter
         // unless it has a syntax error, and fall back to an empty list on a bad expression.
         _Grid_User.UnselectAll();
         _Grid_User.BuildFilter();
         if (!_Grid_User.SyntaxError)
         {
            CalreVo.Kernel.SqlTools.addAnd(ref sCondition, _Grid_User.FilterExpression);
         }

         try
         {
            this._dv_user.RowFilter = sCondition;
         }
         catch
         {
            //Si le filtre ne roule pas , on met un filtre bidon pour que ca roule quand meme
            this._dv_user.RowFilter = "cpe_ID=-1";
         }
         if (this.SelectionMultiplePermise)
         {
            this._dv_user.Sort = "cpe_NOM        , cpe_PRENOM        ";
         }
         else
         {
            this._dv_user.Sort = "cpe_NOM , cpe_PRENOM";

         }

         if (this._dv_user.Count > 0)
         {
            this._Grid_User.SelectedIndex = 0;
         }
      }
      /// <summary>
      /// Applies the header check-all state to the users list, once the window is initialized.
      /// </summary>
      private void _col_select_user_ControlFilterPropertyChanged(object sender, EventArgs e)
      {
         if (!this._Fenetre_est_Initialisee) return;
         this.SelectUsersFiltrees();
      }

      private void _col_select_contact_ControlFilterPropertyChanged(object sender, EventArgs e)
      {
         if (!this._Fenetre_est_Initialisee) return;
         this.SelectContactsFiltrees();
      }

      /// <summary>
      /// A change of group in the combo rebuilds the users filter. This relies on Id_groupe_user
      /// already holding the new value when the event fires.
      /// </summary>
      private void cbo_user_groupe_SelectionChanged(object sender, SelectionChangedEventArgs e)
      {
         if (!this._Fenetre_est_Initialisee) return;
         this.faire_triage_user();
      }

      private void btn_filtre_contact_Click(object sender, RoutedEventArgs e)
      {
         // Only toggles whether the grid's filter row is shown. The filter itself is applied by
         // faire_triage_contact.
         this._Grid_Contact.IsFilterVisible = !this._Grid_Contact.IsFilterVisible;
      }

      private void btn_filtre_user_Click(object sender, RoutedEventArgs e)
      {
         this._Grid_User.IsFilterVisible = !this._Grid_User.IsFilterVisible;
      }

      #region gestion_user

      private void Charger_Groupe_User()
      {
         // -1 starts with no group condition in faire_triage_user, which needs a value above 0.
         Id_groupe_user = -1;
         // The view sorted by cgu_NOM is exposed as a public property so the group combo can bind
         // to it through the DataContext.
         this.dv_Groupe_User = new DataView(this.ds_ListePersonne.crmp_groupe_user);
         this.dv_Groupe_User.Sort = "cgu_NOM";
      }



      #endregion
      /// <summary>
      /// Applies the check-all header to the users. Checked sets the flag, unchecked clears it, and
      /// the partial state (null) changes nothing.
      /// </summary>
      private void SelectUsersFiltrees()
      {
         bool newValue;

         //Si le nouvelle valeur du "Cocher Tous" est :
         //  Cochée            : =  true
         //  Non cochée        : =  false
         //  Partiellement cocée : = null 
         System.Nullable<bool> isAllSelected = this._col_select_user.FilterIsChecked;


         switch (true)
         {
            case true when isAllSelected == true:
               newValue = true;
               break;
            case true when isAllSelected == false:
               newValue = false;
               break;
            default:
               return;
         }
         if (newValue)
         {

            // Only rows visible through _dv_user's current filter are touched. Rows hidden by the
            // filter keep their flags.
            foreach (System.Data.DataRowView drv in this._dv_user)
            {
               ReflexClient.Common.dsPersonne.dtPersonneRow drow = (ReflexClient.Common.dsPersonne.dtPersonneRow)drv.Row;

               // When an email is required, rows with a blank cpe_EMAIL are skipped, so checking
               // all can leave some visible rows unchecked.
               if (!this.Email_Obligatoire || !String.IsNullOrWhiteSpace((String)drv.Row["cpe_EMAIL"]))
               {
                  drow.selected = true;
               }
            }
         }
         else
         {
            // Unchecking clears every visible row, including those without an email.
            foreach (System.Data.DataRowView drv in this._dv_user)
            {
               ReflexClient.Common.dsPersonne.dtPersonneRow drow = (ReflexClient.Common.dsPersonne.dtPersonneRow)drv.Row;
               drow.selected = false;
            }
         }
      }


      /// <summary>
      /// The contacts version of SelectUsersFiltrees: the same three header states, applied to the
      /// rows visible through _dv_contact.
      /// </summary>
      private void SelectContactsFiltrees()
      {
         bool newValue;

         //Si le nouvelle valeur du "Cocher Tous" est :
         //  Cochée            : =  true
         //  Non cochée        : =  false
         //  Partiellement cocée : = null 
         System.Nullable<bool> isAllSelected = this._col_select_contact.FilterIsChecked;


         switch (true)
         {
            case true when isAllSelected == true:
               newValue = true;
               break;
            case true when isAllSelected == false:
               newValue = false;
               break;
            default:
               return;
         }
         if (newValue)
         {

            foreach (System.Data.DataRowView drv in this._dv_contact)
            {
               ReflexClient.Common.dsPersonne.dtPersonneRow drow = (ReflexClient.Common.dsPersonne.dtPersonneRow)drv.Row;
               // This test reads cpe_EMAIL_TEST, the field shown in the contacts grid.
               if (!this.Email_Obligatoire || !string.IsNullOrWhiteSpace((String)drv.Row["cpe_EMAIL_TEST"]))
               {
                  drow.selected = true;
               }

               
            }
         }
         else
         {
            foreach (System.Data.DataRowView drv in this._dv_contact)
            {
               ReflexClient.Common.dsPersonne.dtPersonneRow drow = (ReflexClient.Common.dsPersonne.dtPersonneRow)drv.Row;
               drow.selected = false;
            }
         }
      }




   }
}
