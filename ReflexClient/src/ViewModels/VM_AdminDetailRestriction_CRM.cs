/*
 * Manages a data-restriction detail for the SOCIETE domain, which has two sub-domains: companies
 * and establishments. The key of _item_Sous_domaine picks the sub-domain. Catalogue loading fills
 * the group table, a copy of the reference field table and the schema table from the list class
 * that matches the sub-domain. Deserialisation loads the XML held in row_DetailRestriction.serial
 * into the model's filter list and advanced-filter settings. Serialisation does the reverse: it
 * asks for the current filters and SQL expression through request events, then stores the SQL in
 * requete_sql and the XML in serial. The syntax test builds the same filter and runs a list fill
 * against it.
 */
using System;
using System.Collections.Generic;
using System.Data;

using System.Windows;

using CalreVo.Kernel;
using CalreVo.Wpf;

using ReflexClient.Common;
using static ReflexClient.Common.dsListeConfig;
using ReflexClient.AppLayer;
using ReflexClient.Models;
using ReflexClient.Fenetres;

namespace ReflexClient.ViewModels
{
	public class VM_AdminDetailRestriction_CRM : VM_AdminDetailRestriction
	{
		public VM_AdminDetailRestriction_CRM(claBag p_oBag, ClaAppLayer p_oBaseCliente, byte p_id_env_admin)
			: base(p_oBag, p_oBaseCliente, p_id_env_admin)
		{
			_id_Domaine = eModuleReflex.SOCIETE;
			_lib_Domaine = _oLocal.GetText(Asy.IdRes, eLocal.MODULE_COMMERCIAL, "SOCIETE");
		}

		protected override void f_Charger_Catalogue_Heritage()
		{
			// The sub-domain key selects the list source; any other key leaves the group, field
			// and schema tables unchanged.
			byte local_id_Sous_Domaine = _item_Sous_domaine.Key;

			exp_VISIBILITE_est_visible = true;

			if (local_id_Sous_Domaine == eModuleSousDomaine.restriction_filtrage_donnees_societes)
			{
				claAppListeParamSocietes oListeSoc = new claAppListeParamSocietes(_oBag, _oBaseCliente);

				oListeSoc.Initialiser();

				_dt_Groupe = oListeSoc.Get_table_Groupes_Restrictions();

				// The field table is copied so the view model does not share rows with the list
				// object's data set; Copy is declared as returning DataTable, hence the cast.
				_dt_ChampRef = (dtListeChampDataTable)oListeSoc.dsListeConfig.dtListeChamp.Copy();

				_SchemaTable = _oBaseCliente.Schema.Tables[eSchemaTable.DP_LISTE_CONFIG_FILTRE_SOCIETE];
			}
			else if (local_id_Sous_Domaine == eModuleSousDomaine.restriction_filtrage_donnees_etablis)
			{
				claAppChampsRestrictionEtablis oListeEtablis = new claAppChampsRestrictionEtablis(_oBag, _oBaseCliente);

				_SchemaTable = _oBaseCliente.Schema.Tables[eSchemaTable.DP_LISTE_CONFIG_FILTRE_ETABLIS];

				// Initialiser runs before dsListeConfig is read, as in the companies branch.
				oListeEtablis.Initialiser();

				_dt_ChampRef = (dtListeChampDataTable)oListeEtablis.dsListeConfig.dtListeChamp.Copy();

				_dt_Groupe = oListeEtablis.Get_table_Groupes();
			}
		}

		protected override void f_Deserialiser_Filtres_Heritage()
		{
			claXMLBlocFiltres rxXMLBlocFiltres;

			// An empty or whitespace serial yields an empty filter block, so nothing is
			// deserialised.
			if (string.IsNullOrWhiteSpace(row_DetailRestriction.serial))
			{
				rxXMLBlocFiltres = new claXMLBlocFiltres();
			}
			else
			{
				claXmlStream oXML = new claXmlStream();
				// Deserialiser takes its target by ref as object, so the default instance is held
				// in an object variable and cast back afterwards.
				object oXMLTemp = new claXMLBlocFiltres();

				try
				{
					oXML.Deserialiser(row_DetailRestriction.serial, ref oXMLTemp);

					rxXMLBlocFiltres = (claXMLBlocFiltres)oXMLTemp;
				}
				catch(Exception ex)
				{
					// On failure the error is shown and an empty block is used, so the model ends
					// up with no filters and advanced-filter values from the new block.
					rxXMLBlocFiltres = new claXMLBlocFiltres();

					MessageBox_Show_Error(ex.Message, "Erreur de dsérialisation de la structure XML du détail de restriction");
				}
			}

			// The model's filter list is replaced wholesale, never merged.
			_Model.list_filtres_visibilite.Clear();

			foreach(claXMLListeFiltre rxFiltre in rxXMLBlocFiltres.Tableau_Filtres)
			{
				_Model.list_filtres_visibilite.Add(rxFiltre);
			}

			_Model.activer_filtre_avance = rxXMLBlocFiltres.Selection.activerfiltreavance;
			_Model.filtre_avance = rxXMLBlocFiltres.Selection.filtreavance;
		}

		protected override void f_Serialiser_Filtres_Heritage()
		{
			RequestEventArgs oArgs;
			claXmlStream oXML;

			claXMLBlocFiltres rxXMLBlocFiltres = new claXMLBlocFiltres();

			// The list is cleared before the request, so if it is not completed or its result is
			// not a List of claXMLListeFiltre, the saved block has no filters.
			_Model.list_filtres_visibilite.Clear();

			Raise_Demande_Liste_Filtres(oArgs = new RequestEventArgs());

			if (oArgs.Completed)
			{
				var lstFiltres = oArgs.Result as List<claXMLListeFiltre>;

				if (lstFiltres != null)
				{
					foreach (claXMLListeFiltre rxFiltre in lstFiltres)
					{
						_Model.list_filtres_visibilite.Add(rxFiltre);
					}
				}
			}

			rxXMLBlocFiltres.Header.Version = 1;

			rxXMLBlocFiltres.Tableau_Filtres.Clear();
			rxXMLBlocFiltres.Tableau_Filtres.AddRange(_Model.list_filtres_visibilite);

			rxXMLBlocFiltres.Selection.activerfiltreavance = _Model.activer_filtre_avance;

			// requete_sql is reset first so an old query is not kept when the expression request
			// returns a non-string result.
			row_DetailRestriction.requete_sql = "";

			Raise_Demande_Expression_Filtres(oArgs = new RequestEventArgs());

			if(oArgs.Completed)
			{
				string strSQL = oArgs.Result as string;

				if(strSQL != null)
				{
					row_DetailRestriction.requete_sql = strSQL;
				}
			}
			else
			{
				row_DetailRestriction.requete_sql = "";
			}

			rxXMLBlocFiltres.Selection.filtreavance = _Model.filtre_avance;

			// The advanced filter is joined with AND only when it is enabled and not blank, after
			// its comment lines are removed.
			if (_Model.activer_filtre_avance &&
				!string.IsNullOrWhiteSpace(_Model.filtre_avance))
			{
				string strSQL = row_DetailRestriction.requete_sql;

				SqlTools.addAnd(ref strSQL, StringTools.Retirer_Lignes_Commentaire(_Model.filtre_avance));

				row_DetailRestriction.requete_sql = strSQL;
			}

			// The XML is written last, once the model and requete_sql hold their final values.
			row_DetailRestriction.serial = (oXML = new claXmlStream()).Serialiser_brut(rxXMLBlocFiltres);
		}

		/// <summary>
		/// Returns false for an unknown sub-domain. Otherwise it returns whether filling the list
		/// with the built filter succeeded; any exception message is kept in _Msg_Test_Syntaxe.
		/// </summary>
		protected override bool f_Tester_Syntaxe_Heritage(eDemandeRequeteSQL p_Demande_Requete)
		{
			IAppListeParam rxListeParams;
			RequestEventArgs oArgs;
			byte local_id_Sous_Domaine = _item_Sous_domaine.Key;
			string strFiltre = "";

			_LastRequest = "";
			_Msg_Test_Syntaxe = "";

			if (local_id_Sous_Domaine == eModuleSousDomaine.restriction_filtrage_donnees_societes)
			{
				rxListeParams = new claAppSociete(_oBag);
			}
			else if (local_id_Sous_Domaine == eModuleSousDomaine.restriction_filtrage_donnees_etablis)
			{
				rxListeParams = new claAppEtablis(_oBag);
			}
			else
			{
				return false;
			}

			Raise_Demande_Expression_Filtres(oArgs = new RequestEventArgs());

			if (oArgs.Completed)
			{
				string strSQL = oArgs.Result as string;
				if (strSQL != null)
				{
					strFiltre = strSQL;
				}
			}
			else
			{
				// A non-completed request gives WHERE 1=2, which matches no rows, so the fill
				// still checks the syntax without returning data.
				strFiltre = "WHERE 1=2";
			}

			// Unlike serialisation, the advanced filter is added here without checking
			// activer_filtre_avance.
			SqlTools.addAnd(ref strFiltre, StringTools.Retirer_Lignes_Commentaire(Model.filtre_avance));

			rxListeParams.Filtre_DataBase = strFiltre;

			try
			{
				rxListeParams.Fill_Liste((DataSet)null, _dt_ChampRef, p_Demande_Requete);

				return (true);
			}
			catch (Exception ex)
			{
				_Msg_Test_Syntaxe = ex.Message;

				return (false);
			}
			finally
			{
				// The query that was run is recorded whether the fill succeeded or threw.
				_LastRequest = rxListeParams.LastRequest;
			}
		}
	}
}
