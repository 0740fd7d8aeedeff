/*
 * Shows a tooltip for the attachment whose id comes from the tooltip request. The constructor
 * builds a ViewModelPopupInfoPJ, prepares its data set, fills it for that id and makes it the data
 * context. Charger then writes the creator, creation date and file size, and the hyperlink passes
 * the same id to OpenPJCommand.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.ViewModels;
using ReflexClient.Views;


namespace ReflexClient.Panels
{
	public partial class panToolTipPJ : PanelBase
	{
		/// <summary>
		/// Registered as a dependency property so the command can be bound or assigned by the host.
		/// </summary>
		public static DependencyProperty OpenPJCommandProperty = DependencyProperty.Register("OpenPJCommand", typeof(ICommand), typeof(panToolTipPJ));

		public ICommand OpenPJCommand
		{
			get { return (ICommand)GetValue(OpenPJCommandProperty); }
			set { SetValue(OpenPJCommandProperty, value); }
		}

		int _id_pj_concerne;

		ViewModelPopupInfoPJ _vm_tooltip_pj;

		public panToolTipPJ(WindowBase p_parentWindow, ClaAppLayer p_baseCliente, ToolTipRequestEventArgs p_args, global::eSchemaTable p_tableConcerne)
			: base()
		{
			// Kept so the hyperlink can pass the same id to the command later.
			_id_pj_concerne = p_args.Id_Selected;

			InitializeComponent();

			// PanelBase Init
			ParentWindow = p_parentWindow;

			this.Initialiser(p_baseCliente);

			_vm_tooltip_pj = new ViewModelPopupInfoPJ(this._oBag, p_baseCliente, p_tableConcerne);

			DialogService_Abonner(_vm_tooltip_pj);

			_vm_tooltip_pj.Init_DataSet();

			// Must run before Charger, which reads the filled Model.
			_vm_tooltip_pj.Fill_PJ(_id_pj_concerne);
			this.DataContext = _vm_tooltip_pj;
			Charger();
			Localiser();
		}


		public override void Initialiser(viewBase p_ParentView)
		{
			base.Initialiser(p_ParentView);
			_Panel_est_Initialise = true;
		}


		public override void Localiser()
		{
		}


		public override void Charger()
		{
			string text = "";

			text = text + _vm_tooltip_pj.Model.prenom_nom_user_creation + " ";
			// The result is the creator's name, the lowercased localized label, then the date; the
			// "à" in the format string is copied literally.
			text = text + _oLocal.GetText(Asy.IdRes, "iCreatedBy", "Créé par").ToLower() + " ";
			text = text + _vm_tooltip_pj.Model.date_creation.ToString("dd/MM/yyyy à HH:mm");


			txt_user_date_creation.Text = text;
			// The size is shown as taille_origine_ko followed by " Ko", with no conversion.
			txt_taille_fichier.Text = _vm_tooltip_pj.Model.taille_origine_ko + " Ko";
		}


		void Hyperlink_Click(object sender, RoutedEventArgs e)
		{
			OpenPJCommand.Execute(_id_pj_concerne);
		}
	}
}
