/*
 * Loads the profile list into a dataset, exposes it to the view through a DataView over its
 * crmp_profil table, and deactivates a profile after a Yes/No confirmation. Charger_vue must run
 * before dv_Liste shows any rows; until then it is the empty DataView made by the constructor.
 * Deactivation goes from Action_Desactiver_Profil to Model_Desactiver, which calls the application
 * layer and reports the outcome by an error box or a success toast.
 */
using System;
using System.Data;
using System.Windows;
using CalreVo.Kernel;

using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.Fenetres;
using System.Windows.Controls;
using ReflexCube;
using MahApps.Metro.IconPacks;

namespace ReflexClient.ViewModels
{
	public class VM_AdminListeProfil : ViewModelBase
	{

		ReflexClient.AppLayer.claAppProfil _oAppLayer;

		ReflexClient.Common.dsProfil1 _ds_Liste;
		/// <summary>
		/// Set to an empty view in the constructor and replaced once, on the first Charger_vue, by
		/// a view on the loaded table; that replacement writes the field directly, so no change
		/// notification is raised for it.
		/// </summary>
		DataView _dv_Liste;
		
		string _Titre_Liste = string.Empty;
		bool _Edition_ligne_est_autorisee = true;

		#region Constructeur
		public VM_AdminListeProfil(ReflexClient.Common.claBag p_oBag, ClaAppLayer p_oBaseCliente = null) : base(p_oBag, p_oBaseCliente)
		{
			_oAppLayer = new ReflexClient.AppLayer.claAppProfil(_oBag);
			_dv_Liste = new DataView();
		}
		#endregion

		#region Propriétés
		public ReflexClient.Common.dsProfil1 ds_Liste
		{
			get { return _ds_Liste; }
			set { _ds_Liste = value; }
		}

		public DataView dv_Liste
		{
			get { return _dv_Liste; }
			set { _dv_Liste = value; }
		}

		public string Titre_Liste
		{
			get { return _Titre_Liste; }
			set { SetProperty(ref _Titre_Liste, value); }
		}

		public bool Edition_ligne_est_autorisee
		{
			get { return _Edition_ligne_est_autorisee; }
			set { SetProperty(ref _Edition_ligne_est_autorisee, value); }
		}

		#endregion

		#region Méthodes


		public void Charger_vue()
		{
			if (_ViewModel_est_Initialise == false)
			{
				ds_Liste = new dsProfil1();
				_oAppLayer.Fill_Liste_Profil(ds_Liste, false);
				_ViewModel_est_Initialise = true;

				// Built after the fill so the view wraps the populated crmp_profil table; later
				// calls refill the same dataset, so this view stays bound to it.
				_dv_Liste = new DataView(ds_Liste.crmp_profil);
				_dv_Liste.Sort = "";
				_dv_Liste.RowFilter = "";
			}
			else
				_oAppLayer.Fill_Liste_Profil(ds_Liste, false);
		}

		#region suppression

		/// <summary>
		/// Désactivation d'un profil après confirmation (comme celle d'une restriction)
		/// </summary>
		public bool Action_Desactiver_Profil(int p_id_profil, string p_lib_profil)
		{
			string l_titre = _oLocal.GetText(Asy.IdRes, "Désactivation d'un profil", "Profile deactivation");
			string l_msg = _oLocal.GetText(Asy.IdRes, "Souhaitez-vous désactiver le profil {0} ?", "Do you want to deactivate the profile {0}?", p_lib_profil);

			// The default answer is No, and answering No returns false without touching the
			// profile.
			if (MessageBox_Show(l_msg, l_titre, MessageBoxImage.Question, MessageBoxButton.YesNo, MessageBoxResult.No) == MessageBoxResult.No)
			{
				return false;
			}
			return Model_Desactiver(p_id_profil);
		}
		
		protected bool Model_Desactiver(int p_id_profil)
        {
            string l_titre;
            string l_msg;
			bool l_Result;

            l_Result = _oAppLayer.Desactiver_Profil(p_id_profil);

            if (l_Result == false)
            {
                l_titre = _oLocal.GetText(Asy.IdRes, "2c211c59-9e45-4b09-a513-f54e85eca934", "Action impossible");
                l_msg = _oLocal.GetText(Asy.IdRes, "bef50bb4-a7ed-492b-886c-64323a6f892b", "Données corrompues");
                // The application layer's ErrorMsg is appended after the localized text so the box
                // shows the cause of the failure.
                l_msg += " : " + _oAppLayer.ErrorMsg;
                MessageBox_Show_Error(l_msg, l_titre);
                return false;
            }
            else
            {
                Toaster_Send_Success(_oLocal.GetText(Asy.IdRes, "8804efdc-c3ae-45c7-8229-e302e46a76bc", "Action réalisée"),"");
                return true;
            }

        }
		#endregion

		/// Fonction utilitaire pour traiter les caractères spéciaux pour le filtrage
		public string Construire_Filtre_soundex(claSoundex p_oSoundex, string p_Texte_saisi)
		{
			string l_Filtre = string.Empty;
			// The filter starts empty and is built by reference from the soundex's Ref_Exactly
			// value against the Ref column.
			SqlTools.addLikeMidFilter(ref l_Filtre, p_oSoundex.Ref_Exactly, "Ref");
			return l_Filtre;
		}


	}

	#endregion

}
