/*
 * Keeps a page id fixed at construction, along with a settable name, a refresh flag and a loaded
 * flag. Load uses the loaded flag so that activation happens once. Valeur is a static lookup from
 * integer codes to fixed negative numbers.
 */
namespace ReflexClient.ViewModels
{
	public class VM_PageAccueil : CalreVo.Wpf.ObservableObject, IViewModelPage
	{
		/// <summary>
		/// Assigned only in the constructor, since Id_Page exposes no setter.
		/// </summary>
		protected global::ePage _Id_Page;

		private bool _Page_doit_etre_raffraichie;

		private string _Nom_page;

		private bool _VM_charge;
		public global::ePage Id_Page
		{
			get
			{
				return _Id_Page;
			}
		}

		public bool Page_doit_etre_raffraichie
		{
			get
			{
				return _Page_doit_etre_raffraichie;
			}
			set
			{
				_Page_doit_etre_raffraichie = value;
			}
		}

		public string Nom_page
		{
			get
			{
				return _Nom_page;
			}
			set
			{
				_Nom_page = value;
			}
		}

		public bool _VM_est_charge
		{
			get
			{
				return _VM_charge;
			}
			set
			{
				_VM_charge = value;
			}
		}
		public VM_PageAccueil(global::ePage p_Id_Page)
		{
			_Id_Page = p_Id_Page;
		}

		public void Load()
		{
			bool deja_charge = _VM_est_charge;
			if (deja_charge)
				return;

			// The flag is set before Activer runs, so only the first Load call reaches Activer and
			// every later call returns at once.
			_VM_est_charge = true;

			Activer();
		}

		public void Activer()
		{
		}

		public void Charger_vue()
		{
		}

		public void Reafficher_vue()
		{
		}

		public void Raffraichir_page_courante()
		{
		}

		public void Terminer()
		{
		}

		internal static int Valeur(int code)
		{
			int cle = code;
			// The code's offset from 88 picks the result: code 95 gives offset 7 and returns -64,
			// while a code with no matching case, such as 89, returns -1.
			switch (cle - 88)
			{
				case 7:
					return -64;
				case 2:
					return -63;
				case 3:
					return -58;
				case 6:
					return -59;
				case 0:
					return -56;
				case 9:
					return -55;
				case 4:
					return -51;
				case 16:
					return -49;
				case 13:
					return -52;
				case 17:
					return -54;
				case 21:
					return -53;
				case 18:
					return -50;
				case 12:
					return -45;
				default:
					return -1;
			}
		}
	}
}
