/*
 * A WPF tooltip panel that shows a task's details and offers up to three buttons for switching the
 * task's status. Each constructor runs the inherited initialisation, then builds a VM_DetailTache
 * from the tooltip arguments and loads the selected task with NouveauVisualiser. It then sets
 * header emphasis and date visibility, localises the labels, fills the status buttons, and finally
 * makes the view model the DataContext. Clicking a status button hands that button's status to the
 * view model and raises Pannel_Tache_Fermer_ToolTip.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.ViewModels;
using ReflexClient.Views;

namespace ReflexClient.Panels
{
    /// <summary>
    /// Logique d'interaction pour panToolTipTache.xaml
    /// </summary>
    public partial class panToolTipTache : PanelBase
    {
        #region Variable(s) global(e)s
		/// <summary>
		/// Created in the two-argument Initialiser; Charger, Mettre_a_Jour and ModifierStatut read
		/// it, so they only work after that call.
		/// </summary>
		VM_DetailTache c_FictViewModel_ToolTibTache;
		#endregion

		#region CONSTRUCTEUR(s)
		public panToolTipTache(viewBase p_viewBase, AppLayer.ClaAppLayer p_baseCliente, ToolTipRequestEventArgs p_args)
		{
            InitializeComponent();
			// The inherited initialisation comes first because the task initialisation reads the
			// inherited _oBag.
			Initialiser(p_viewBase, p_baseCliente);
			Initialiser(p_baseCliente, p_args );
		}

		public panToolTipTache(AppLayer.ClaAppLayer p_baseCliente, ToolTipRequestEventArgs p_args)
		{
			InitializeComponent();
			Initialiser(p_baseCliente);
			Initialiser(p_baseCliente, p_args );
		}
		#endregion
		#region INITIALISATION(s)
		private void Initialiser(AppLayer.ClaAppLayer pobjBase, ToolTipRequestEventArgs p_args)
		{
            Int16 wiidParent;
			// The parent id is narrowed to Int16 because the view model constructor takes it in
			// that form.
			wiidParent = (Int16)p_args.Id_Parent;

			c_FictViewModel_ToolTibTache = new VM_DetailTache( _oBag, pobjBase, wiidParent);
			c_FictViewModel_ToolTibTache.Initialiser();
			c_FictViewModel_ToolTibTache.NouveauVisualiser( p_args.Id_Selected );

			// These steps read the Model that NouveauVisualiser has just filled. DataContext is
			// assigned last, so the bindings see the loaded task.
			Charger();
			Localiser();
			Mettre_a_Jour();
			this.DataContext = c_FictViewModel_ToolTibTache;
        }

		public override void Initialiser(viewBase p_ParentView)
		{
			base.Initialiser(p_ParentView);
			_Panel_est_Initialise = true;
		}
		#endregion
		#region TRADUCTION
		public override void Localiser()
		{
			// Each label comes from the localisation resource under its key, with the French text
			// as fallback, and gets a trailing colon.
			txt_lib_date_planif.Text = _oLocal.GetText(Asy.IdRes, "panToolTipTache.xaml.cs_001", "Commençant le") + " :";
			txt_lib_date_echeance.Text = _oLocal.GetText(Asy.IdRes, "panToolTipTache.xaml.cs_002", "Finissant le") + " :";
			txt_lib_affecte.Text = _oLocal.GetText(Asy.IdRes, "panToolTipTache.xaml.cs_003", "Affecté à") + " :";
			txt_lib_statut.Text = _oLocal.GetText(Asy.IdRes, "panToolTipTache.xaml.cs_004", "Statut") + " :";

			txt_lib_prio.Text = _oLocal.GetText(Asy.IdRes, "panToolTipTache.xaml.cs_005", "Priorité") + " :";
		}
		#endregion
		#region CHARGEMENT
		public override void Charger()
		{
			// Only one header line is emphasised: the company name if there is one, otherwise the
			// task title.
			if( !string.IsNullOrEmpty( c_FictViewModel_ToolTibTache.Model.lib_societe ) )
			{
				txt_lib_societe.FontWeight = FontWeights.Bold;
				txt_lib_societe.FontSize = 14;
			}
			else
			{
				txt_titre_tache.FontWeight = FontWeights.Bold;
				txt_titre_tache.FontSize = 14;
			}

			if( string.IsNullOrEmpty( c_FictViewModel_ToolTibTache.Model.text_date_planif ) &&
				string.IsNullOrEmpty( c_FictViewModel_ToolTibTache.Model.text_date_echeance ) )
			{
				icon_dates_planif_echeance.Visibility = Visibility.Collapsed;
			}

			// The icon and the date grid move together. Both are collapsed when both dates are
			// empty, and both are shown when either date is present. For example, with only a due
			// date, both stay visible.
			if( string.IsNullOrEmpty( c_FictViewModel_ToolTibTache.Model.text_date_planif ) &&
				string.IsNullOrEmpty( c_FictViewModel_ToolTibTache.Model.text_date_echeance ) )
			{
				grid_dates_planif_echeance.Visibility = Visibility.Collapsed;
			}
			else
			{
				icon_dates_planif_echeance.Visibility = Visibility.Visible;
				grid_dates_planif_echeance.Visibility = Visibility.Visible;
			}
        }
		#endregion

		#region EVENEMENT(s)
		public event EventHandler Pannel_Tache_Fermer_ToolTip;
		protected void Raise_Pannel_Tache_Fermer_ToolTip( EventArgs e)
		{
			// Returns early so that raising the event with no subscriber does nothing instead of
			// throwing.
			if( Pannel_Tache_Fermer_ToolTip == null )
			{
				return;
			}
			Pannel_Tache_Fermer_ToolTip( this, e );
        }
        #endregion

        #region EVENEMENT(s) CONTROLE(s)
        private void BoutonModifStatutTache_Click(object sender, RoutedEventArgs e)
        {
			Button oButton = sender as Button;
			
			if( oButton != null )
			{
				// The Tag holds the status that Mettre_a_Jour stored on this button.
				this.ModifierStatut( ( eStatutTache )oButton.Tag );
            }
		}
        #endregion

        #region METHODE(s)
		/// <summary>
		/// Les trois boutons de statut proposent les statuts vers lesquels la tâche peut basculer.
		/// </summary>
		private void Mettre_a_Jour()
		{
			Button[] boutons = { btn_modif_statut_gauche, btn_modif_statut_milieu, btn_modif_statut_droite };
			MahApps.Metro.IconPacks.PackIconMaterial[] images = { img_btn_modif_statut_gauche, img_btn_modif_statut_milieu, img_btn_modif_statut_droite };
			TextBlock[] textes = { txt_btn_modif_statut_gauche, txt_btn_modif_statut_milieu, txt_btn_modif_statut_droite };
			var statuts = c_FictViewModel_ToolTibTache.Model.list_statut_basculable;
			for (int i = 0; i < boutons.Length; i++)
			{
				// With two switchable statuses, the left and middle buttons are shown and the
				// right one is collapsed. A null list collapses all three.
				if (statuts == null || i >= statuts.Count)
				{
					boutons[i].Visibility = Visibility.Collapsed;
					continue;
				}
				boutons[i].Tag = statuts[i];
				images[i].Kind = c_FictViewModel_ToolTibTache.Get_PackIcon_From_Id_Statut(statuts[i]);
				// Uses the cached label for the status, or the enum name when the cache has none.
				textes[i].Text = _oBaseCliente.Cache.LibFix_StatutTache.TryGetValue(statuts[i], out string libelle) ? libelle : statuts[i].ToString();
				boutons[i].Visibility = Visibility.Visible;
			}
		}

        private void ModifierStatut(eStatutTache p_value)
        {
			c_FictViewModel_ToolTibTache.Changer_Statut(p_value);
			// The view model changes the status first, then the owner is told to close the
			// tooltip, with null event arguments.
			this.Raise_Pannel_Tache_Fermer_ToolTip(null);
		}
        #endregion


        internal VM_DetailTache ViewModel { get { return c_FictViewModel_ToolTibTache; } }
    }
}
