/*
 * Reads and writes modification records through the claDataAccess4 base. The constructor prepares
 * one shared adapter and one shared command. The adapter writes a dsModif0 dataset with an
 * auto-increment key and seven insert parameters. The command returns one id for a given table,
 * key and column. Every public method first calls f_Raz_Result. Update_Liste_Modif reports failure
 * by returning false, while the lookup and fill methods use f_Throw_Error.
 */
using  ReflexClient.Common;
using  CalreVo.Data;
namespace  ReflexClient.DataLayer
{
  public  class  claDataModif:claDataAccess4
  {
    private  claDataAdapter _Conseil_Ajout_Modif;
    private  claDataCommand _Cmd_Get_Id;
		/// <summary>
		/// Both define steps run here, so the shared adapter and command exist before any public
		/// method uses them.
		/// </summary>
		public  claDataModif(claDataBase p_Base):base(0, p_Base)
		{
            _Define_Ajout_Modif();
            _Define_Cmd_Get_Id();
		}
		private  void  _Define_Ajout_Modif()
		{
			_Conseil_Ajout_Modif = _oDataObjectProvider.NewDataAdapter();
			_Conseil_Ajout_Modif.AddTableMappings(c.ng("",59210));
			_Conseil_Ajout_Modif.SelectText= c.ng("",62205);
			_Conseil_Ajout_Modif.SetAutoIncrementOn (c.ng("",57346),c.ng("",63458),true);
			_Conseil_Ajout_Modif.AddInsertParameter (c.ng("",59693),c.ng("",58203),(eDataType)3, false);
			_Conseil_Ajout_Modif.AddInsertParameter (c.ng("",58160),c.ng("",61009),(eDataType)5, false);
			_Conseil_Ajout_Modif.AddInsertParameter (c.ng("",62001),c.ng("",58512),(eDataType)3, false);
			_Conseil_Ajout_Modif.AddInsertParameter (c.ng("",63713),c.ng("",63625),(eDataType)5, false);
			_Conseil_Ajout_Modif.AddInsertParameter (c.ng("",62914),c.ng("",58778),(eDataType)9, false);
			_Conseil_Ajout_Modif.AddInsertParameter (c.ng("",57704),c.ng("",62267),(eDataType)1, false);
			_Conseil_Ajout_Modif.AddInsertParameter (c.ng("",62403),c.ng("",57825),(eDataType)1, false);
			// Write commands are built only after the auto-increment setting and all insert
			// parameters are in place, so they include them.
			_Conseil_Ajout_Modif.BuildWriteCommands();
		}

		private  void  _Define_Cmd_Get_Id()
		{
			_Cmd_Get_Id = _oDataObjectProvider.NewDataCommand();
			
			_Cmd_Get_Id.CommandText= c.ng("",58979);
			_Cmd_Get_Id.AddParameter (c.ng("",62981),c.ng("",62520),(eDataType)3, false);
			_Cmd_Get_Id.AddParameter (c.ng("",59018),c.ng("",62415),(eDataType)5, false);
			_Cmd_Get_Id.AddParameter (c.ng("",58568),c.ng("",61973),(eDataType)3, false);
		}

	public 	bool  Update_Liste_Modif(ReflexClient.Common.dsModif0 ds)
		{
			f_Raz_Result();

			// A failed update is reported with the adapter's own error message and returns false
			// instead of throwing.
			if(!this._Conseil_Ajout_Modif.Update(ds))
			{
				f_Catch_Error(this._Conseil_Ajout_Modif.ErrorMsg,"",c.ng("",57656),"");
				return false;
			}
			return true;
		}

	public 	long  GetId_Modif(int p_id_table, int p_id_cle_table, int p_id_colonne)
		{
			f_Raz_Result();

			// The command is shared between calls, so each call sets all three parameters again
			// before executing.
			_Cmd_Get_Id.set_Parameters(c.ng("",62944),p_id_colonne);
			_Cmd_Get_Id.set_Parameters(c.ng("",61349),p_id_table);
			_Cmd_Get_Id.set_Parameters(c.ng("",60510),p_id_cle_table);
			if(!this._Cmd_Get_Id.ExecuteScalar())
			{
				f_Throw_Error(this._Cmd_Get_Id.ErrorMsg,"",c.ng("",57652),"");
				return 0;
			}
			
			// A missing row also yields 0, so 0 means no id was found for these inputs.
			if(this._Cmd_Get_Id.NotFound) return 0;
			return(long)this._Cmd_Get_Id.Result;
		}

	public 	void  Fill_Liste_Modif(ReflexClient.Common.dsModif2 ds, int p_id_table, int p_id_colonne, int p_id_cle_table)
		{
			string strWhere="";
			f_Raz_Result();
			// The column expression is set on the dataset before either fill runs.
			ds.crms_modif_e.Columns[c.ng("",59765)].Expression=c.ng("",58144);
			// The filter is built only when p_id_table is positive; otherwise strWhere stays empty
			// and both selects run unfiltered. Example: table 3, column 7, key 0 adds the table
			// and column clauses but skips the key clause. Column 250 gets its own fixed clause
			// instead.
			if(p_id_table>0)
			{
				strWhere =c.ng("",61739)+ p_id_table.ToString();
				if(p_id_colonne==250)
				{
					strWhere=strWhere+c.ng("",59456);
				}
				else
				{		if(p_id_colonne>0)
					{
						strWhere=strWhere+c.ng("",58086)+p_id_colonne.ToString();
					}
				}		
				if(p_id_cle_table>0)  strWhere=strWhere+c.ng("",60208)+ p_id_cle_table.ToString();
			}

			claDataAdapter Da;

			//################ SELECT
			Da = _oDataObjectProvider.NewDataAdapter();
			Da.SelectText= c.ng("",63706)
				+c.ng("",63360)
				+strWhere
				+ c.ng("",60567);
			
			Da.AddTableMappings (c.ng("",60621));

			if(!Da.Fill(ds)) f_Throw_Error(Da.ErrorMsg, Da.SelectText,c.ng("",61204),"");

		
			// The second select uses a fresh adapter but the same strWhere, so both tables are
			// filtered alike.
			Da = _oDataObjectProvider.NewDataAdapter();
			Da.SelectText= c.ng("",61954)
				+c.ng("",61701)
				+c.ng("",58175)
				+c.ng("",63360)
				+strWhere
				+ c.ng("",57781);
			
			Da.AddTableMappings (c.ng("",61831));
			if(!Da.Fill(ds))  f_Throw_Error(Da.ErrorMsg, Da.SelectText,c.ng("",61652),"");

      	}


	/// <summary>Les colonnes des tables tenues par référence à l'ERP (table et colonne).</summary>
	public 	void  Fill_Liste_ReferenceERP(ReflexClient.Common.dsReferenceERP1 ds)
		{
			f_Raz_Result();
			fa_Remplir(ds, "Fill_Liste_ReferenceERP", "SELECT * FROM crms_reference_erp ORDER BY id_table, id_colonne", "crms_reference_erp");
		}
  }
}
