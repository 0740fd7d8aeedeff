using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Dynamic;
using System.Linq;
using System.Windows;
using System.Windows.Input;
using System.Windows.Controls;
using System.Windows.Threading;
using CalreVo.Wpf;

using ReflexClient.Common;
using ReflexClient.ViewModels;

namespace ReflexClient.Views
{
	public partial class PageListeDocs : viewBase
	{
		#region " Ré-implémentions "
		
		VM_ListeCRM LeVM;
		#endregion

		#region " Constructeur "
			
		public PageListeDocs()
		{
			this.InitializeComponent();
		}
		#endregion

		#region " Chargement de la vue "
			
		private void UserControl_Loaded(object sender, RoutedEventArgs e)
		{
			if (DesignerProperties.GetIsInDesignMode(new DependencyObject())) return;
			
			this.LeVM = (VM_ListeCRM)this.DataContext;
			
			#region " Backstage "
			
			this._oBag = this.LeVM.Bag;
			
			#endregion

			#region " Locale, "
			
			this._oBaseCliente = this.LeVM.BaseCliente;
			this._oLocal = this._oBag.Local;
			
			#endregion

			this.DialogService_Abonner(this.LeVM);

			#region " Abonnements, événements "
			
			this.LeVM.ListeDocuments_Actualisation += new EventHandler(this.Charger_liste_AffichageVue);
			this.LeVM.ListeDocuments_Actualisee += new EventHandler(this.Nettoyer_Reinstaller_Liste_SelectionMessenger);
			
			#endregion
			#region " Chargement des libellés "
			
			this.Recalculer_Wording_libelles();
			
			#endregion

			this.LeVM.Activer_vue();
			this.LeVM.Charger_vue();

			#region " Synchro du visuel "
			
			this._View_est_Initialisee = true;
			
			#endregion
		}
		#endregion

		#region " Plomberie de mécanique interne "
			
		private void Recalculer_Wording_libelles()
		{
			try {
				ContextMenu MeRessource = (ContextMenu)this.Resources["PageListeDocs_ContextMenu"];
				MenuItem zOption = null;
				
				// Menu "Render" du grand DataGrid de la partie centrale
				zOption = MeRessource.GetItemByName("Messenger_Render");
				if ((zOption != null)) {
					zOption.Header = this._oLocal.GetText(Asy.IdRes, "1126", "../../../views/admin_usr/PageAdminUser.xaml.cs/Recalculer_variables_wording", new string[] {  });
				}
				
				// Menu "Marquer comme toutes mes documents" du grand DataGrid de la partie centrale
				zOption = MeRessource.GetItemByName("Messenger_SetFavorite");
				if ((zOption != null)) {
					zOption.Header = this._oLocal.GetText(Asy.IdRes, "763", "../../../views/admin_usr/PageAdminUser.xaml.cs/Recalculer_variables_wording", new string[] {  });
				}
				
				// Menu "Sélectionner les docs sélectionnés" du grand DataGrid de la partie centrale
				zOption = MeRessource.GetItemByName("Messenger_Checked");
				if ((zOption != null)) {
					zOption.Header = this._oLocal.GetText(Asy.IdRes, "1132", "../../../views/docs/PageListeDocs.xaml.cs/Recalculer_wording_libelles", new string[] {  });
				}
				
				// Menu "Rafraichir la liste" du grand DataGrid de la partie centrale
				zOption = MeRessource.GetItemByName("RafraichirListe");
				if ((zOption != null)) {
					zOption.Header = this._oLocal.GetText(Asy.IdRes, "168", "../../../views/docs/PageListeDocs.xaml.cs/Recalculer_wording_libelles", new string[] {  });
				}
				
				// Menu "Copier le Cube" du grand DataGrid de la partie centrale
				zOption = MeRessource.GetItemByName("CopierCube");
				if ((zOption != null)) {
					zOption.Header = this._oLocal.GetText(Asy.IdRes, "1197", "../../../views/docs/PageListeDocs.xaml.cs/Recalculer_wording_libelles", new string[] {  });
				}
				
				// Menu "Déplacer le Cube" du grand DataGrid de la partie centrale
				zOption = MeRessource.GetItemByName("DeplacerCube");
				if ((zOption != null)) {
					zOption.Header = this._oLocal.GetText(Asy.IdRes, "1078", "../../../views/docs/PageListeDocs.xaml.cs/Recalculer_wording_libelles", new string[] {  });
				}
				
				// Menu "Export CVS" du grand DataGrid de la partie centrale
				zOption = MeRessource.GetItemByName("ExportCVS");
				if ((zOption != null)) {
					zOption.Header = this._oLocal.GetText(Asy.IdRes, "179", "../../../views/admin_usr/PageAdminUser.xaml.cs/Recalculer_variables_wording", new string[] {  });
				}
			} catch (Exception ex) {
				// on intercepte les éventuelles erreurs
			}
		}
		#endregion

		#region " Rafraichissement de la Vue "
			
		private void Charger_liste_AffichageVue(object o, EventArgs e)
		{
			//delegate
			if (!this.Dispatcher.CheckAccess()) {
				this.Dispatcher.Invoke((Action)delegate {
					this.Charger_liste_AffichageVue( o, e);
				});
				return;
			}

			//Nettoyage de la grille
			_Grid.Columns.Clear();

			if (_Grid.ItemsSource != null)
            {
				ICollectionView collectionView = System.Windows.Data.CollectionViewSource.GetDefaultView(_Grid.ItemsSource);

				if (collectionView != null  )
					collectionView.GroupDescriptions.Clear();
				
				_Grid.ItemsSource = null;
            }
		}

		/// <summary>
		/// La liste des documents relue : la grille reprend la vue de la liste (ses colonnes sont
		/// celles de la liste)
		/// </summary>
		private void Nettoyer_Reinstaller_Liste_SelectionMessenger(object o, EventArgs e)
		{
			if (!this.Dispatcher.CheckAccess()) {
				this.Dispatcher.Invoke((Action)delegate {
					this.Nettoyer_Reinstaller_Liste_SelectionMessenger(o, e);
				});
				return;
			}

			_Grid.ItemsSource = LeVM.dv_ListeDoc;
		}

		/// <summary>
		/// Dialogue de partage du document (ou des documents) : le niveau et les utilisateurs choisis
		/// </summary>
		private bool mydialog_partage_docs(dsXmldoc0.crmd_xmldocRow p_doc, List<Tuple<short, int>> p_users, bool p_Plusieurs_Documents, out eNiveauPartageDoc p_niveau_part, out List<Tuple<short, int>> p_list_users)
		{
			var oDialogue = new ReflexClient.Fenetres.WinDialogXmldocPartage(_oBag, _oBaseCliente) { Owner = Window.GetWindow(this) };
			oDialogue.Charger((int)p_doc.id_user_prop, (eNiveauPartageDoc)p_doc.niveau_part, p_users, true, p_Plusieurs_Documents);
			bool bResultat = oDialogue.ShowDialog() == true;
			p_niveau_part = oDialogue.niveau_part;
			p_list_users = oDialogue.list_users_partage;
			return bResultat;
		}

		private void UserControl_PreviewKeyDown(object sender, KeyEventArgs eArg)
		{
			if (eArg.Key == Key.F5)
			{
				LeVM.Action_Charger_Liste_Documents();
			}
		}

		private void Option_de_votre_liste(object sender, RoutedEventArgs PlusArg)
		{
			if (this._ContextMenu_est_visible)
			{
				return;
			}

			int nb_selection = _Grid.SelectedItems.Count;
			if (nb_selection == 1)
			{
				LeVM.VM_Document.Suppression_est_autorisee = true;
				LeVM.VM_Document.Duplication_est_autorisee = true;
			}
			else if (nb_selection > 1)
			{
				LeVM.VM_Document.Suppression_est_autorisee = false;
				LeVM.VM_Document.Duplication_est_autorisee = false;
			}

			ContextMenu zMenu = this.FindResource(LeVM.Nom_Ressource_Menu) as ContextMenu;
			MetroToolButton zBouton = sender as MetroToolButton;
			if (zBouton == null)
			{
				return;
			}

			zMenu.PlacementTarget = zBouton;
			zMenu.Placement = System.Windows.Controls.Primitives.PlacementMode.Bottom;
			zMenu.IsOpen = true;
			this._ContextMenu_est_visible = true;
		}
		
		#endregion

		#region Cacher le "ContextuelMenu" lors de l'exportation
			
		bool _ContextMenu_est_visible = false;
		private void ContextMenu_visible(object sender, RoutedEventArgs e)
		{
			this._ContextMenu_est_visible = false;
		}
		#endregion

		#region " Lancement des éventuels évenements Click sur une action du Menu Contextuel "
			
		private void DataGrid_MouseDoubleClick(object sender, MouseButtonEventArgs e)
		{
			if (!_Grid.IsMouseOverRow(e)) {
				return;
			}
			if (Keyboard.IsKeyDown(Key.LeftCtrl) || Keyboard.IsKeyDown(Key.RightCtrl) || Keyboard.IsKeyDown(Key.LeftShift) || Keyboard.IsKeyDown(Key.RightShift))
			{
				return;
			}
			this.cmd_Ouvrir_Doc();
			
			e.Handled = true;
		}

		private void DataGrid_KeyDown(object sender, KeyEventArgs e)
		{
			switch (e.Key)
			{
				case Key.Up:
				case Key.Down:
					e.Handled = true;
					break;
			}

		}

		private void DataGrid_KeyUp(object sender, KeyEventArgs e)
		{
			switch (e.Key)
			{
				case Key.Up:
				case Key.Down:
					e.Handled = true;
					break;
			}
		}
		
		private void cmd_Ouvrir_Doc()
		{
			DataRow nouvelle_ligne = _Grid.GetSelectedRow();
			if (nouvelle_ligne == null) {
				return;
			}
			if (LeVM.cmd_Ouvrir_Document.CanExecute((int)nouvelle_ligne["id"])) {
				LeVM.cmd_Ouvrir_Document.Execute((int)nouvelle_ligne["id"]);
			}
		}
		#endregion

		#region " fonctions du menu contextuel "
		
		/// <summary>
		/// Executer la description du template de son choix, après l'avoir choisi dans la DataGrid
		/// </summary>
		private void Messenger_Render_Click(object sender, RoutedEventArgs e)
		{
			claMessengerSelection zSelectionMessenger = new claMessengerSelection(eSchemaTable.ModuleDefinition, -1);
			zSelectionMessenger.Id_Table = eSchemaTable.CrmDocument;
			zSelectionMessenger.Checked = false;
			
			foreach (DataRowView drv in _Grid.SelectedItems)
			{
				zSelectionMessenger.ItemList.Add((int)drv.Row["id"], "", false);
			}
			
			// Si on n'a aucune ligne sélectionnée, on ne fait rien
			if ((zSelectionMessenger.ItemList.Count == 0)) {
				return;
			}
			
			Messenger.Default.Send<claMessengerSelection>(zSelectionMessenger, eMessengerContext.Render);
			_Grid.UnselectAll();
		}
		
		/// <summary>
		/// Deplacer le cube d'un document dans l'arbre dossiers doc
		/// </summary>
		private void DeplacerCube_Click(object sender, RoutedEventArgs e)
		{
			SelectionCube(false);
		}
		
		/// <summary>
		/// Dupliquer le cube d'un document dans l'arbre dossiers doc
		/// </summary>
		private void CopierCube_Click(object sender, RoutedEventArgs e)
		{
			SelectionCube(true);
		}
		
		/// <summary>
		/// Sélectionner un cube sur un document dans l'arbre dossiers doc
		/// </summary>
		/// <param name="Dupliquer">True = duplication du cube de l'arbre vers la Grid , False = déplacement du cube de l'arbre vers la Grid</param>
		private void SelectionCube(bool Dupliquer)
		{
			ReflexClient.WinForm.frmDialogCopieCubeListe zfrmDialogCopieCube = new ReflexClient.WinForm.frmDialogCopieCubeListe();
			zfrmDialogCopieCube.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			zfrmDialogCopieCube.Titre_Fenetre = this._oLocal.GetText(Asy.IdRes, "1081", "../../../views/docs/PageListeDocs.xaml.cs/DeplacerCube", new string[] {  });
			zfrmDialogCopieCube.Titre_Fenetre += ": " + this.LeVM.ViewTitle;
			
			zfrmDialogCopieCube.ConvXml = LeVM.Get_New_Convertisseur_XmlDoc();
			zfrmDialogCopieCube.Formulaire_Configurer(this._oBag, this.LeVM.Id_Page, eTypeCube.Document, false, Dupliquer);
			if (zfrmDialogCopieCube.ShowDialog() == System.Windows.Forms.DialogResult.OK)
			{
				LeVM.Action_Charger_Liste_Documents();
			}
			zfrmDialogCopieCube.Dispose();
		}

		private void ExportCVS_Click(object sender, RoutedEventArgs e)
        {
			//Recuperation des id sélectionnées.
			List<int> l_id = new List<int>();
			
			foreach (object zItem in _Grid.SelectedItems)
			{
				DataRowView drv = zItem as DataRowView;
				if (drv == null)
				{
					continue;
				}
				int idDoc = (int) drv.Row["id"];
				l_id.Add(idDoc);
			}
			
			// Si plus d'un document sélectionné, alors il faut tous les mettre à jour
			if (l_id.Count > 1)
			{
				LeVM.Action_Charger_Detail_Document(l_id);
				dsXmldoc0.crmd_xmldocRow premier_doc = LeVM.DsXmldoc.crmd_xmldoc[0];

/// Vérifier que l'on peut bien changer le niveau de partage sur TOUS les documents sélectionnés.
				bool toustepareil = LeVM.DsXmldoc.crmd_xmldoc.All(dr => dr.niveau_part == premier_doc.niveau_part);
				bool meme_prop_user = LeVM.DsXmldoc.crmd_xmldoc.All(dr => dr.id_user_prop == premier_doc.id_user_prop);

				if (!toustepareil)
				{
					string la_chaine = _oLocal.GetText(Asy.IdRes, "90", "../../../views/docs/PageListeDocs.xaml.cs/ExportCVS", new string[] { });
					MessageBox_Show_Error(la_chaine, "");
					return;
				}
				if (!meme_prop_user)
				{
					string la_chaine = _oLocal.GetText(Asy.IdRes, "131", "../../../views/docs/PageListeDocs.xaml.cs/ExportCVS", new string[] { });
					MessageBox_Show_Error(la_chaine, "");
					return;
				}
				if (LeVM.Peut_Etre_Partage())
				{
					eNiveauPartageDoc zNiveauPartage;
					List<Tuple<short, int>> ztreeDialogCheck;

					if (mydialog_partage_docs(premier_doc, new List<Tuple<short, int>>(), true, out zNiveauPartage, out ztreeDialogCheck))
					{
						LeVM.Partager_plusieurs(zNiveauPartage, ztreeDialogCheck);
						_Grid.UnselectAll();
					}
				}
				else
				{
					string la_chaine = _oLocal.GetText(Asy.IdRes, "92", "../../../views/docs/PageListeDocs.xaml.cs/ExportCVS", new string[] { });
					MessageBox_Show_Error(la_chaine, "");
				}

			}
			else if(l_id.Count == 1)
            {
				LeVM.Action_Charger_Detail_Document(l_id);
				
				///Un seul document : on ouvre la dialogbox des paramètres de partage.
				dsXmldoc0.crmd_xmldocRow ligne_doc = LeVM.DsXmldoc.crmd_xmldoc[0];
				
				if (LeVM.Peut_Etre_Partage())
				{
					eNiveauPartageDoc zNiveauPartage;
					List<Tuple<short, int>> ztreeDialogCheck;
					
					if (mydialog_partage_docs(ligne_doc, LeVM.DsXmldoc.crmd_xmldoc_part.ToList_active_users(), false, out zNiveauPartage, out ztreeDialogCheck))
					{
						//Mets à jour les tables de partages.
						LeVM.Partager(zNiveauPartage, ztreeDialogCheck);
					}
				}
                else
                {
					string la_chaine = _oLocal.GetText(Asy.IdRes, "websiteintegration", "../../../views/docs/PageListeDocs.xaml.cs/ExportCVS", new string[] { });
					MessageBox_Show_Error(la_chaine, "");
				}
            }
		}
		#endregion
		
		#region Colonnes / fonctions de chargement des DataRow
		/// <summary>
		/// Création des colonnes pour les listes documents.
		/// </summary>
		private void Creer_colonnes()
        {
			//Protection.Sur la premiere Table.
			if (LeVM.ds_ListeDoc == null)
				return;

			if ( LeVM.ds_ListeDoc.Tables.Count == 0)
			{
				return;
			}
			// Icone des lignes de documents
			var zColonne_icone = new CalreVo.Wpf.vswDataGridTemplateColumn("icone_doc");
			zColonne_icone.CanUserReorder = false;
			zColonne_icone.CanUserSort = true;
			zColonne_icone.MinWidth = 30;

			
			zColonne_icone.Header = "";
			zColonne_icone.SortMemberPath = "titre";

			zColonne_icone.CellTemplateSelector = new ReflexClient.Classes.TemplateSelector_Datagrid_Icone_ligne_Doc(this._Grid);

			zColonne_icone.Width = new DataGridLength(1, DataGridLengthUnitType.Auto);

			_Grid.Columns.Add(zColonne_icone);

			var colonneTitre = new CalreVo.Wpf.vswDataGridTextColumn("titre");
			//Titre
			colonneTitre.Header = "Titre du document";
			colonneTitre.Width =  new DataGridLength( 1, DataGridLengthUnitType.Star);

			this._Grid.Columns.Add(colonneTitre);
		}

		#endregion
	}
}
