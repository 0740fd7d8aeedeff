/*
 * Reads, writes, deletes and counts metadata blocks for one schema table in one environment, using
 * adapters and commands from the inherited data object provider. The constructor fixes the table
 * identifier and builds three adapters once, and the public methods reuse them. Each public method
 * first resets the inherited result state with f_Raz_Result and then runs its query. A failure is
 * either recorded with f_Catch_Error and reported as false, or raised through f_Throw_Error.
 * Per-table view names are built from the numeric value of the table identifier.
 */
using System;
using CalreVo.Data;
using System.Data;
using ReflexClient.Common;
using System.Windows;

namespace ReflexClient.DataLayer
{
	/// <summary>
	/// Étapes nommées dans les messages d'erreur des accès aux métadonnées.
	/// </summary>
	internal static class claMessage
	{
		/// <summary>
		/// These labels are passed as the step name when f_Catch_Error or f_Throw_Error is called,
		/// next to the failing SQL text and the record key.
		/// </summary>
		public const string CST_DATA_ERROR_FILL_BY = "Lecture des métadonnées";
		public const string CST_DATA_ERROR_DATA_UPDATE = "Mise à jour des métadonnées";
		public const string CST_DATA_DELETE_BY = "Suppression des métadonnées";
		public const string CST_DATA_ERROR_SELCT_COUNT = "Comptage des blocs de métadonnées";
		public const string CST_DATA_ERROR_SEL_IDENV_OF_TABLE = "Lecture de l'environnement de l'enregistrement";
	}

	/// <summary>
	/// Each instance is bound to one table identifier for its whole life, because the adapter for a
	/// parent key bakes that identifier into its SQL text at construction.
	/// </summary>
	public class claDataMeta: claDataAccess4
	{
		private claDataAdapter _Adapter_Detail;
		private claDataAdapter _Adapter_Config_Grid;
		private claDataAdapter _Adapter_All_Of_Cle;
		private eSchemaTable _Id_Table;
		private claSchemaBase _Schema;

		//***************************************************************
		public claDataMeta(byte p_Id_env, eSchemaTable p_Id_Table, claDataBase p_Base) : base(p_Id_env, p_Base)
		{
			// This must be assigned before f_Configure_Adapter_For_Cle_Parent runs, because that
			// method reads it; for example, a table value of 12 gives the view vue_crmd_12_data.
			_Id_Table = p_Id_Table;
			_Schema = new claSchemaBase();
			f_Configure_Adapter_For_Meta_Data();
			f_Configure_Adapter_For_Col_Grid();
			f_Configure_Adapter_For_Cle_Parent();
		}

		//***************************************************************
		private void f_Configure_Adapter_For_Meta_Data()
		{
			_Adapter_Detail = _oDataObjectProvider.NewDataAdapter();
			_Adapter_Detail.AddTableMappings("VUE_CRMD_META_DATA");
			// The detail row is selected by both its RID and the instance environment, so a RID
			// that belongs to another environment is not returned.
			_Adapter_Detail.AddSelectParameter("RID", "RID", eDataType.Integer);
			_Adapter_Detail.AddSelectParameter("ID_ENV", "ID_ENV", eDataType.Tinyint);
			_Adapter_Detail.SelectText = "select * from VUE_CRMD_META_DATA where RID = @rid and ID_ENV = @id_env";

			// On writes, the rid parameter is bound to the id_meta_data column of the dataset row.
			_Adapter_Detail.AddWriteParameter("rid", "id_meta_data", eDataType.Integer);

			// The loop runs w_Iter from 1 to 100 and registers parameters cc1 to cc100, bound to
			// the columns nom_col_grid1 to nom_col_grid100.
			for(int w_Iter = 1;w_Iter <= 100;w_Iter++)
			{
				_Adapter_Detail.AddWriteParameter("cc" + w_Iter.ToString(), "nom_col_grid" + w_Iter.ToString(), eDataType.String);
			}
			
			// The environment, table, key and block number are registered as insert parameters
			// only, so updates leave them as they are.
			_Adapter_Detail.AddInsertParameter("ID_ENV", "ID_ENV", eDataType.Tinyint);
			
			_Adapter_Detail.AddInsertParameter("id_table","ID_TABLE",eDataType.Decimal);
			_Adapter_Detail.AddInsertParameter("id_cle_table","ID_CLE_TABLE",eDataType.Tinyint);
			_Adapter_Detail.AddInsertParameter("num_bloc","NUM_BLOC",eDataType.Tinyint);
			
			_Adapter_Detail.AddWhereParameter("ID_ENV", "ID_ENV", eDataType.Tinyint);
			
			// This is called last, after every select, write, insert and where parameter has been
			// registered on the adapter.
			_Adapter_Detail.BuildWriteCommands();
		}

		//***************************************************************
		private void f_Configure_Adapter_For_Col_Grid()
		{
			_Adapter_Config_Grid = _oDataObjectProvider.NewDataAdapter();
			
			_Adapter_Config_Grid.AddTableMappings("VUE_CRMD_COL_GRID");
			
			_Adapter_Config_Grid.AddSelectParameter("id_table","ID_TABLE",eDataType.Decimal);
			_Adapter_Config_Grid.AddSelectParameter("id_cle_table","ID_CLE_TABLE",eDataType.Tinyint);
			_Adapter_Config_Grid.AddSelectParameter("ID_ENV", "ID_ENV", eDataType.Tinyint);
			
			_Adapter_Config_Grid.SelectText = "select * from VUE_CRMD_COL_GRID where ID_TABLE = ? and ID_CLE_TABLE = ?";
		}

		//***************************************************************
		private void f_Configure_Adapter_For_Cle_Parent()
		{
			_Adapter_All_Of_Cle = _oDataObjectProvider.NewDataAdapter();
			
			_Adapter_All_Of_Cle.AddTableMappings("VUE_CRMD_DATA");
			_Adapter_All_Of_Cle.AddSelectParameter("id_cle_table","ID_CLE_TABLE",eDataType.Tinyint);
			// The view name depends on _Id_Table, so this adapter only ever reads the data view of
			// the table given to the constructor.
			_Adapter_All_Of_Cle.SelectText = "select * from vue_crmd_" + Convert.ToInt16(_Id_Table).ToString() + "_data where ID_CLE_TABLE = ?";
		}

		//***************************************************************
		public bool Fill_Detail_Meta_Data_ById(ReflexClient.Common.dsMetaData0 ds, int p_id_meta_data)
		{
			f_Raz_Result();

			_Adapter_Detail.set_SelectParameters("rid", p_id_meta_data);
			_Adapter_Detail.set_SelectParameters("id_env", _Id_env);

			// Fill returns false on failure; the error is recorded with the select text and the
			// requested id, and no exception is raised.
			if(!_Adapter_Detail.Fill(ds))
			{
				f_Catch_Error(_Adapter_Detail.ErrorMsg, _Adapter_Detail.SelectText, claMessage.CST_DATA_ERROR_FILL_BY, p_id_meta_data.ToString());
				return false;
			}
			return true;
		}
		//***************************************************************
		public void Fill_Liste_Meta_Data_ByCleParent(ReflexClient.Common.dsMetaData0 ds, int p_id_cle_table)
		{
			f_Raz_Result();

			_Adapter_All_Of_Cle.set_SelectParameters("id_cle_table", p_id_cle_table);

			// Unlike the detail fill, a failure here is raised through f_Throw_Error and the
			// method returns nothing.
			if(!_Adapter_All_Of_Cle.Fill(ds))
			{
				f_Throw_Error(_Adapter_All_Of_Cle.ErrorMsg, _Adapter_All_Of_Cle.SelectText, claMessage.CST_DATA_ERROR_FILL_BY, p_id_cle_table.ToString());
			}
		}
		//***************************************************************
		public bool Update_Detail_Meta_Data(dsMetaData0 ds)
		{
			f_Raz_Result();

			if(!_Adapter_Detail.Update(ds))
			{
				// The error detail reads id_meta_data from row 0, so ds must contain at least one
				// crmd_meta_data row whenever an update fails.
				f_Catch_Error(_Adapter_Detail.ErrorMsg, "", claMessage.CST_DATA_ERROR_DATA_UPDATE, ds.crmd_meta_data[0].id_meta_data.ToString());
				return false;
			}
			return true;
		}
		//***************************************************************
		public bool Delete_Meta_Data_ById(int p_id_meta_data)
		{
			claDataCommand w_Command = null;			
			string w_SQL;

			f_Raz_Result();	
			// The RID value is written into the statement as text rather than passed as a
			// parameter.
			w_SQL = "delete from VUE_CRMD_META_DATA where RID = " + p_id_meta_data.ToString();

			w_Command = _oDataObjectProvider.NewDataCommand();
			w_Command.CommandText = w_SQL;

			if(!w_Command.ExecuteNonQuery() )
			{				
				f_Catch_Error(w_Command.ErrorMsg, w_Command.CommandText, claMessage.CST_DATA_DELETE_BY, p_id_meta_data.ToString());
				return false;
			}

			return true;
		}
        //***************************************************************
        public int Get_Nb_Blocs_Data()
        {
            // The method counts the rows in the table's data view and returns how many blocks of
            // 100 rows they fill, rounded up.
            int w_Result = 0;
            claDataCommand w_Command = _oDataObjectProvider.NewDataCommand();

            f_Raz_Result();

            string w_SQL = "select count(*) from vue_crmd_" + Convert.ToInt16(_Id_Table).ToString() + "_data";

            w_Command.CommandText = w_SQL;
            
            if(!w_Command.ExecuteScalar() )
            {
                f_Throw_Error(w_Command.ErrorMsg, w_Command.CommandText, claMessage.CST_DATA_ERROR_SELCT_COUNT, "");
                // This line is reached only if f_Throw_Error returns without raising.
                return 0;
            }

            // A DBNull scalar is counted as zero rows.
            if(!Convert.IsDBNull(w_Command.Result))
            {
                w_Result = Convert.ToInt32(w_Command.Result);
            }
            else
                w_Result = 0;

            if(w_Result == 0)
            {
                return 0;
            }
            else
            {
                // Examples: 200 rows gives 200 % 100 = 0, so the result is 2; 201 rows gives 201 /
                // 100 + 1 = 3; 99 rows gives 0 + 1 = 1.
                if((w_Result % 100) == 0)
                {
                    return w_Result/100;
                }
                return (w_Result/100) + 1;
            }
        }

        /// <summary>
        /// The method finds the environment of the record that the metadata row points to and
        /// stores it in the inherited _Result_Id. It gets the table name and key column from the
        /// schema entry for id_table, then selects id_env where the key equals id_cle_table.
        /// </summary>
        public bool Get_Id_Env(dsMetaData0.crmd_meta_dataRow p_meta_dataRow)
        {
            claDataCommand w_Command = null;
            string w_CommandText;
            claSchemaTable w_SchemaTable;

            // The loop body runs at most once: break leaves after a successful query, and return
            // false leaves on failure.
            for (int iter = 0; iter < 1;)
            {
                f_Raz_Result();

                w_Command = _oDataObjectProvider.NewDataCommand();

                w_SchemaTable = _Schema.Find_Schema(Convert.ToInt16(p_meta_dataRow.id_table));
                w_CommandText = "select id_env from " + w_SchemaTable.Nom_Table + " where " + w_SchemaTable.Col_Cle + " = " + p_meta_dataRow.id_cle_table.ToString();
                w_Command.CommandText = w_CommandText;

                if(!w_Command.ExecuteScalar())
                {
                    f_Catch_Error(w_Command.ErrorMsg, w_Command.CommandText, claMessage.CST_DATA_ERROR_SEL_IDENV_OF_TABLE, p_meta_dataRow.id_meta_data.ToString());
                    return false;
                }
                break;
            }

            // When no record matches, _Result_Id is not assigned here and the method still returns
            // true.
            if (!w_Command.NotFound)
            {
                try
                {
                    _Result_Id = Convert.ToInt32(w_Command.Result);
                }
                catch (Exception ex)
                {
                    // If the scalar cannot be converted to an integer, _Result_Id is set to 0, the
                    // conversion error is recorded, and false is returned.
                    _Result_Id = 0;
                    f_Catch_Error(ex.Message, "", claMessage.CST_DATA_ERROR_SEL_IDENV_OF_TABLE, p_meta_dataRow.id_meta_data.ToString());
                    return false;
                }
            }

            return true;
        }

		/// <summary>Le bloc de données complémentaires d'une fiche : table, fiche et numéro de bloc (centaine).</summary>
		public bool Fill_Detail_Meta_Data_ByCleParent(dsMetaData0 ds, byte p_id_table, int p_id_cle_table, int p_num_bloc_centaine)
		{
			f_Raz_Result();
			// The arguments are, in order: the method name, the key as error detail, the SQL, the
			// target table name, and typed name/value tuples. The table id is cast to short to
			// match its Smallint type.
			return fa_Remplir_Detail(ds, "Fill_Detail_Meta_Data_ByCleParent", p_id_cle_table.ToString(),
				"select * from crmd_meta_data where id_table = @id_table and id_cle_table = @id_cle_table and num_bloc_centaine = @num_bloc_centaine",
				"crmd_meta_data",
				("@id_table", eDataType.Smallint, (short)p_id_table), ("@id_cle_table", eDataType.Integer, p_id_cle_table),
				("@num_bloc_centaine", eDataType.Integer, p_num_bloc_centaine));
		}
		//***************************************************************
		/// <summary>Annule (suppression logique) un bloc de données complémentaires.</summary>
		public bool Remove_Meta_Data_ById(int p_id_meta_data)
		{
			// Passing true sets the annule flag, so the row is kept and marked as cancelled rather
			// than deleted.
			return f_Annuler_Meta_Data(p_id_meta_data, true);
		}
		//***************************************************************
		/// <summary>Remet en service un bloc de données complémentaires annulé.</summary>
		public bool UnRemove_Meta_Data_ById(int p_id_meta_data)
		{
			// Passing false clears the annule flag on the same row.
			return f_Annuler_Meta_Data(p_id_meta_data, false);
		}

		private bool f_Annuler_Meta_Data(int p_id_meta_data, bool p_annule)
		{
			f_Raz_Result();
			// The update is filtered by id_meta_data only, so the environment is not checked here;
			// on failure, the update step label is reported.
			return fa_Executer(claMessage.CST_DATA_ERROR_DATA_UPDATE, p_id_meta_data.ToString(),
				"update crmd_meta_data set annule = @annule where id_meta_data = @id_meta_data",
				("@annule", eDataType.Boolean, p_annule), ("@id_meta_data", eDataType.Integer, p_id_meta_data));
		}
    }
}
