/*
 * Builds the content of an information tooltip for a model entity: the constructor stores the
 * entity and two optional extra lines, then Charger fills the text blocks. The modification and
 * creation lines come from looking up user ids in the cached person table and formatting them
 * through localized templates. Extra lines of the form "title:value" are split into a title and a
 * value that can be copied to the clipboard.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.Models.CRM;
using ReflexClient.Views;


namespace ReflexClient.Panels
{
	public partial class panToolTipAPropos : PanelBase
	{
		public modelEntiteBase ModelBase { get; }


		/// <summary>
		/// Raw extra lines; with the default empty string, both the title and value blocks for that
		/// line end up empty.
		/// </summary>
		string _ligneCompl1;
		string _ligneCompl2;

		public panToolTipAPropos(WindowBase p_parentWindow, ClaAppLayer p_baseCliente, modelEntiteBase p_modelBase, string p_ligneCompl1 = "", string p_ligneCompl2 = "")
			: base()
		{
			InitializeComponent();

			// PanelBase Init
			ParentWindow = p_parentWindow;

			// Runs before Charger, because the lookups there use the client cache and localizer
			// through inherited members.
			this.Initialiser(p_baseCliente);

			ModelBase = p_modelBase;

			_ligneCompl1 = p_ligneCompl1;
			_ligneCompl2 = p_ligneCompl2;

			// Bindings resolve against the panel itself, so ModelBase is reachable from the
			// markup.
			this.DataContext = this;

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
			// The modification line is always set; when Annule is true it carries the deletion
			// wording and the creation block is left as it was.
			txt_modification.Text = GetModifOuSuppr();
			if (!ModelBase.Annule)
			{
				txt_creation.Text = GetCreate();
			}

			if (_ligneCompl1.Contains(":"))
			{
				// A count of 2 keeps later colons in the value, e.g. "Ref: A:B" gives title "Ref
				// :" and value " A:B".
				string[] ligne_split = _ligneCompl1.Split(new char[] { ':' }, 2);
				txt_titre_compl_1.Text = ligne_split[0] + " :";
				btn_Copy_1.Visibility = Visibility.Visible;
				txt_ligne_compl_1.Text = ligne_split[1];

			}
			else
			{
				// Without a colon the whole line becomes the value with no title, and the copy
				// button's visibility is not changed here.
				txt_titre_compl_1.Text = "";
				txt_ligne_compl_1.Text = _ligneCompl1;
			}


			if (_ligneCompl2.Contains(":"))
			{
				string[] ligne_split = _ligneCompl2.Split(new char[] { ':' }, 2);
				txt_titre_compl_2.Text = ligne_split[0] + " :";
				btn_Copy_2.Visibility = Visibility.Visible;
				txt_ligne_compl_2.Text = ligne_split[1];
			}
			else
			{
				txt_titre_compl_2.Text = "";
				txt_ligne_compl_2.Text = _ligneCompl2;
			}

		}


		void btn_Copy_1_Click(object sender, RoutedEventArgs e)
		{
			// Copies only the value part, never the title.
			Clipboard.SetData(DataFormats.Text, txt_ligne_compl_1.Text);
		}


		void btn_Copy_2_Click(object sender, RoutedEventArgs e)
		{
			Clipboard.SetData(DataFormats.Text, txt_ligne_compl_2.Text);
		}


		string GetModifOuSuppr()
		{
			string text = "";

			dsPersonne.dtPersonneRow dr_user = _oBaseCliente.Cache.ds_Personne.dtPersonne.FindByid_tableid_enreg((short)42, ModelBase.Id_user_modif);

			// No matching cached person row leaves the text empty, so the block shows nothing.
			if (dr_user != null)
			{
				if (ModelBase.Annule)
				{
					// {0} is nom_prenom, {1} the date as day/month/year and {2} the time, each on
					// its own line through \r.
					text += _oLocal.GetText(Asy.IdRes, "iToolTipSuppr1", "Deleted by:\r{0}\r{1} - {2}",
					                        dr_user.nom_prenom,
					                        ModelBase.Date_modif.ToString("dd/MM/yyyy"),
					                        ModelBase.Date_modif.ToString("HH:mm:ss"));
				}
				else
				{
					text += _oLocal.GetText(Asy.IdRes, "iToolTipModif1", "Modified by:\r{0}\r{1} - {2}",
					                        dr_user.nom_prenom,
					                        ModelBase.Date_modif.ToString("dd/MM/yyyy"),
					                        ModelBase.Date_modif.ToString("HH:mm:ss"));
				}
			}

			return text;
		}


		string GetCreate()
		{
			string text = "";

			// Same lookup as for the modification, keyed on the creating user; an unknown user
			// yields an empty string.
			dsPersonne.dtPersonneRow dr_user = _oBaseCliente.Cache.ds_Personne.dtPersonne.FindByid_tableid_enreg((short)42, ModelBase.Id_user_creation);

			if (dr_user != null)
			{
				text += _oLocal.GetText(Asy.IdRes, "iToolTipCreate1", "Created by:\r{0}\r{1} - {2}",
				                        dr_user.nom_prenom,
				                        ModelBase.Date_creation.ToString("dd/MM/yyyy"),
				                        ModelBase.Date_creation.ToString("HH:mm:ss"));
			}

			return text;
		}
	}
}
