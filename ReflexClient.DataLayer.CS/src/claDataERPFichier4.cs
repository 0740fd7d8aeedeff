using System;
using System.Data;
using ReflexClient.DataLayer;
using ReflexClient.Common;
using CalreVo.Data;

namespace ReflexClient.DataLayer
{
	public class claDataERPFichier4 : claDataERPAbstract4
	{
		private claDataBulkCopy _Cnx_Write_To_Temp_Table;
		
		#region constructeurs
		public claDataERPFichier4(byte p_Id_Env_Distant) : base(p_Id_Env_Distant)
		{
			bChange_DB_For_Temp_Tables=true;
		}
		#endregion

		#region public methods
		public override bool Initialize_Cube_From_Cnx(ReflexClient.Common.claDataBaseInfo p_BaseInfo, claDataBase p_Base)
		{
			if(!base.Initialize_Cube_From_Cnx(p_BaseInfo, p_Base)) return false;
			
			_Cnx_Write_To_Temp_Table = _oDataObjectProvider.NewBulkCopy();
			
			return true;

		}

		#region methods : basics
		/// <summary>
		/// Creation d'une table temporaire
		/// </summary>
		public bool Creer_Table_Temporaire(DataTable dt)
		{
			if(_Cnx.bInTransaction)
			{
				// ne peut pas creer une table temporaire ERP dans une transaction
				// je la ferme	
				f_CommitTransaction();
			}	

			string stableName = this._Prefixe_Tables_Temporaires + dt.TableName;

			// on cree la table temporaire
			if(!_Cnx_Write_To_Temp_Table.Write_New_dbTempTable(dt,stableName))
			{
				this.f_Catch_Error(_Cnx_Write_To_Temp_Table.ErrorMsg,"","conversion de la table temporaire",stableName);
				return false;
			}

			return true;

		}

		/// <summary>
		/// Completer la table temporaire avec des donnees
		/// </summary>
		public bool Completer_Table_Temporaire(DataTable dt)
		{

			if(_Cnx.bInTransaction)
			{
				// ne peut pas ecrire dans la table temporaire personelle dans une transaction
				// je la ferme
				f_CommitTransaction();
			}	

			string stablename = this._Prefixe_Tables_Temporaires + dt.TableName;

			if(!_Cnx_Write_To_Temp_Table.Write(dt, stablename))
			{
				this.f_Catch_Error(_Cnx_Write_To_Temp_Table.ErrorMsg,"","conversion de la table temporaire",stablename);
				return false;
			}

			return true;
		}

		public void Detruire_Table_Temporaire(string p_TableName)
		{
			p_TableName = _Prefixe_Tables_Temporaires + p_TableName;
			_Cnx_Write_To_Temp_Table.Drop_dbTempTable(p_TableName);


		}
		#endregion

		/// <summary>
		/// Recherche du numero de mesure le plus grand (Max), pour un environement donné au travers du fichier
		/// T_ENV_MESURE_ERP_" + Environnement.Num_dbEnv_Distant
		/// </summary>
		/// <param name="p_SuffixeMesureERP_DansRegistre"></param>
		public int GetNumeroMesureERP_Max(string p_SuffixeMesureERP_DansRegistre)
		{	

			int iRetVal = 0;
			
			if(String.IsNullOrWhiteSpace(p_SuffixeMesureERP_DansRegistre))
			{
				return 0;
			}

			CalreVo.Data.claDataCommand iDataCommand = this._oDataObjectProvider.NewDataCommand();
			iDataCommand.CommandText = "SELECT MAX(ENV_MESURE_ERP_ID_MESURE) FROM " + "T_ENV_MESURE_ERP_" + this._Id_Env_Distant.ToString().Trim() +" WHERE REGISTRE = '"+p_SuffixeMesureERP_DansRegistre.Replace("'", "''") + "' AND ENV_MESURE_ERP_ID_MESURE>=0";
			
			if(!iDataCommand.ExecuteScalar())
			{
				base.f_Throw_Error(iDataCommand.ErrorMsg, iDataCommand.CommandText, "recherche du num de la derniere mesure", "");
				return 0;
			}


			if(Convert.IsDBNull(iDataCommand.Result))
			{
				return 0;
			}

			iRetVal = Convert.ToInt32(iDataCommand.Result);
	
			return iRetVal;
		}

		#endregion 
	}

}
