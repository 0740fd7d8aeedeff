/*
 * Loads the restriction list for administration, exposes it sorted by num_ordre through a
 * DataView, and deletes a restriction after a confirmation that warns of lost usage history. The
 * constructor builds two lookup sources up front, a cube list from the server's cubes and a
 * filtered environment view, so they are ready before Charger_vue fills the main dataset.
 * Deactivation goes from Action_Desactiver_Restriction to Model_Desactiver, which reports the
 * application layer's result by an error box or a success toast.
 */
using System;
using System.Collections.Generic;
using System.Data;

using ReflexClient.Common;
using ReflexClient.AppLayer;
using System.Windows;
using MahApps.Metro.IconPacks;
using System.Linq;
using CalreVo.Kernel;

namespace ReflexClient.ViewModels
{
	public class VM_AdminListeRestriction : ViewModelBase
	{

		ReflexClient.AppLayer.claAppRestriction _oAppLayer;

		ReflexClient.Common.dsRestriction0 _ds_Liste;
		DataView _dv_Liste;
		ReflexClient.Common.dsEnv0 _ds_ListeEnv;
		/// <summary>
		/// Pairs of cube type, narrowed to byte, and display label, filled once in the constructor.
		/// </summary>
		List<KeyValuePair<byte, string>> _liste_Cubes;
		string _Titre_Liste = string.Empty;
		bool _Edition_ligne_est_autorisee = true;

		#region Constructeur
		public VM_AdminListeRestriction(claBag p_oBag, ClaAppLayer p_oBaseCliente = null) : base(p_oBag, p_oBaseCliente)
		{
			_oAppLayer = new ReflexClient.AppLayer.claAppRestriction(_oBag);

			Charger_listeCube();
			Charger_listeEnv();
			_dv_Liste = new DataView();
		}
		#endregion

		#region Propriétés
		public ReflexClient.Common.dsRestriction0 ds_Liste
		{
			get { return _ds_Liste; }
			set { _ds_Liste = value; }
		}

		public DataView dv_Liste
		{
			get { return _dv_Liste; }
			set { _dv_Liste = value; }
		}

		public DataView dv_ListeEnv
		{
			// Returns the table's DefaultView, which carries the RowFilter set in
			// Charger_listeEnv, so only rows passing that filter are seen.
			get { return _ds_ListeEnv.crmp_env.DefaultView; }
		}

		public List<KeyValuePair<byte, string>> liste_Cubes
		{
			get { return _liste_Cubes; }
			set { _liste_Cubes = value; }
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

		private void Charger_listeEnv()
		{
			ReflexClient.AppLayer.claAppEnv l_oAppLayerEnv = new ReflexClient.AppLayer.claAppEnv(_oBag);
			_ds_ListeEnv = new ReflexClient.Common.dsEnv0();
			l_oAppLayerEnv.Fill_Liste_Env(_ds_ListeEnv, true);
			// Keeps only rows whose type_env_mae is below 100: a row at 50 stays visible, one at
			// 150 is hidden.
			_ds_ListeEnv.crmp_env.DefaultView.RowFilter = "type_env_mae<100";
		}

		private void Charger_listeCube()
		{
			var l_dtCube =  ReflexCube.claAppCubeProvider.dt_CubeInfoLicence ;
			_liste_Cubes = new List<KeyValuePair<byte, string>>();
			// Each cube type reported by the server is looked up in the licence cube table by its
			// short value and stored under its byte value.
			foreach (var ea in _oBaseCliente.Liste_Cube_Serveur)
			{
				var l_strNomCube =  l_dtCube.FindByTypeCube((short)ea);
				// The label is the literal prefix followed by the cube's NomCube; a cube of type 3
				// named X gives key 3 and label "générique (X".
				_liste_Cubes .Add(new KeyValuePair<byte, string>((byte)ea,string.Concat (@"générique (",l_strNomCube .NomCube)));
			}
		}
	

		public void Charger_vue()
		{
			if (_ViewModel_est_Initialise == false)
			{
				ds_Liste = new dsRestriction0();
				_oAppLayer.Fill_Liste_Restriction_Admin(ds_Liste);
				_ViewModel_est_Initialise = true;

				_dv_Liste = new DataView(ds_Liste.crmp_restriction);
				// Rows come back ordered by num_ordre ascending, with no row filter.
				_dv_Liste.Sort = "num_ordre ASC";
				_dv_Liste.RowFilter = "";
				

			}
			else
			{
				// Refills the same dataset, so the view created on the first load keeps showing
				// its table.
				_oAppLayer.Fill_Liste_Restriction_Admin(ds_Liste);
			}

		
		}


	

		#region suppression
		/// <summary>
		/// En cas de restriction : On demande avertissement danger (restauration possible) 
		/// </summary>
		public bool Action_Desactiver_Restriction(int p_id_restriction, string p_lib_restriction)
		{
            string l_titre = _oLocal.GetText(Asy.IdRes, "be519c48-708f-43ca-aa71-7fb6c5a82e09", "Suppression d'une restriction");
            string l_msg;

			l_msg = _oLocal.GetText(Asy.IdRes, "f08b19b2-4c20-4c16-b680-1596e13f9e19", "Souhaitez-vous supprimer la restriction {0} ?", p_lib_restriction);
			// Adds the history-loss warning on its own line under the question.
			StringTools.ConcatNewLine(ref l_msg, _oLocal.GetText(Asy.IdRes, "dec76d57-f4bd-4999-aeca-e97d58ee0e00", "perte de l'historique d'utilisation par les utilisateurs"));

			// The default is No; answering No returns false and nothing is changed.
			if (MessageBox_Show(l_msg, l_titre, MessageBoxImage.Question, MessageBoxButton.YesNo, MessageBoxResult.No) == MessageBoxResult.No)
			{
				return false;
			}
			else
			{
				return Model_Desactiver(p_id_restriction);
			}
		}

		protected bool Model_Desactiver(int p_id_restriction)
		{
            string l_titre;
            string l_msg;
			bool l_Result;

            l_Result = _oAppLayer.Desactiver_Restriction(p_id_restriction);

            if (l_Result == false)
            {
                l_titre = _oLocal.GetText(Asy.IdRes, "ccdf5fd0-b133-464b-9aae-b9fe7b72fafd", "Action impossible");
                l_msg = _oLocal.GetText(Asy.IdRes, "3cadac70-a5dc-4ddc-9e67-948508bdb8dc", "Données corrompues");
                l_msg += " : " + _oAppLayer.ErrorMsg;
                MessageBox_Show_Error(l_msg, l_titre);
                return false;
            }
            else
            {
                Toaster_Send_Success(_oLocal.GetText(Asy.IdRes, "0cc5ae39-649d-44e6-aa92-77a019497e4e", "Action réalisée"), "");
                return true;
            }

        }

		#endregion

		/// <summary>
		/// Fonction utilitaire pour traiter les caractères spéciaux pour le filtrage
		/// </summary>
		public string Construire_Filtre_soundex(claSoundex p_oSoundex, string p_Texte_saisi)
		{
			string l_Filtre = string.Empty;

			// Starts from an empty filter built by reference from Ref_Exactly against the Lib
			// column.
			SqlTools.addLikeMidFilter(ref l_Filtre, p_oSoundex.Ref_Exactly, "Lib");

			return l_Filtre;
		}


	}

	#endregion

}
