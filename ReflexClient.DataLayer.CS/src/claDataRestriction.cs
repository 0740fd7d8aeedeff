/*
 * Reads, writes and lists restriction rows, and looks up or deactivates a restriction with direct
 * SQL commands. One shared adapter selects a crmp_restriction row by id_restriction and writes
 * that table back. The client-side constructor builds this adapter at once, and it is otherwise
 * built on first use. Each public method calls f_Raz_Result first. The detail fill, the update,
 * the lookup and the deactivation hand failures to f_Catch_Error and return false, while the list
 * fill uses f_Throw_Error.
 */
using System;
using System.Linq;
using System.Data.SqlClient;
using CalreVo.Data;
using ReflexClient.Common;

namespace ReflexClient.DataLayer
{
	public partial class claDataRestriction : claDataAccess4
	{
		/// <summary>
		/// Sub-domain id passed to stp_Restriction_List; it stays 0 with the client-side
		/// constructor.
		/// </summary>
		byte mIdSousDomaine;
		/// <summary>
		/// Reused by every detail fill and update; null until Init_DataAdapter_RestrictionDetail
		/// runs.
		/// </summary>
		claDataAdapter mDataAdapter_RestrictionDetail = null;


		/// <summary>
		/// Constructor for client side
		/// </summary>
		/// <param name="p_Base"></param>
		public claDataRestriction(claDataBase p_Base) : base(0, p_Base)
		{
			mIdSousDomaine = 0;

			// The server-side constructor skips this, so the detail methods create the adapter
			// lazily.
			Init_DataAdapter_RestrictionDetail();
		}

		/// <summary>
		/// Contructor for server side
		/// </summary>
		/// <param name="p_Base"></param>
		/// <param name="p_Id_Sous_Domaine"></param>
		public claDataRestriction(claDataBase p_Base, byte p_Id_Sous_Domaine)
			: base(0, p_Base)
		{
			mIdSousDomaine = p_Id_Sous_Domaine;
		}


		/// <summary>
		/// Lecture et écriture d'une restriction (table crmp_restriction de dsRestriction0) par son identifiant
		/// </summary>
		private void Init_DataAdapter_RestrictionDetail()
		{
			dsRestriction0.crmp_restrictionDataTable dt = new dsRestriction0.crmp_restrictionDataTable();

			mDataAdapter_RestrictionDetail = _oDataObjectProvider.NewDataAdapter();
			mDataAdapter_RestrictionDetail.AddTableMappings(dt.TableName);
			// Declares the @id_restriction parameter used in SelectText; set_SelectParameters
			// gives it a value before each Fill.
			mDataAdapter_RestrictionDetail.AddSelectParameter(dt.id_restrictionColumn, false);
			mDataAdapter_RestrictionDetail.SelectText = "SELECT * FROM " + dt.TableName + " WHERE id_restriction = @id_restriction";
			mDataAdapter_RestrictionDetail.AddWriteParameter(dt.lib_restrictionColumn, false);
			mDataAdapter_RestrictionDetail.AddWriteParameter(dt.requete_sqlColumn, false);
			mDataAdapter_RestrictionDetail.AddWriteParameter(dt.serialColumn, false);
			mDataAdapter_RestrictionDetail.AddWriteParameter(dt.actifColumn, false);
			// id_restriction is sent on insert and is the WHERE key for the write commands, so an
			// update changes only the four write columns.
			mDataAdapter_RestrictionDetail.AddInsertParameter(dt.id_restrictionColumn, false);
			mDataAdapter_RestrictionDetail.AddWhereParameter(dt.id_restrictionColumn, false);
			mDataAdapter_RestrictionDetail.BuildWriteCommands();
		}

		public bool Fill_Detail_Restriction(dsRestriction0 ds, int p_id_restriction)
		{
			///////
			/// Step 0
			///////
			f_Raz_Result();

			///////
			/// Step1
			///////
			if (mDataAdapter_RestrictionDetail == null)
				Init_DataAdapter_RestrictionDetail();

			///////
			/// Step2
			///////
			mDataAdapter_RestrictionDetail.set_SelectParameters("@id_restriction", p_id_restriction);

			///////
			/// Step3
			///////
			if (!mDataAdapter_RestrictionDetail.Fill(ds)) {
				f_Catch_Error(mDataAdapter_RestrictionDetail.ErrorMsg, mDataAdapter_RestrictionDetail.SelectText, "Fill_Detail_Restriction", p_id_restriction.ToString());
				return false;
			}

			return true;
		}

		public bool Update_Detail_Restriction(dsRestriction0 ds)
		{
			///////
			/// Step 0
			///////
			f_Raz_Result();

			///////
			/// Step1
			///////
			if (mDataAdapter_RestrictionDetail == null)
				Init_DataAdapter_RestrictionDetail();

			///////
			/// Step2
			///////
			if (!mDataAdapter_RestrictionDetail.Update(ds))
			{
				// The id of the first crmp_restriction row is the argument recorded in the error
				// report.
				f_Catch_Error(mDataAdapter_RestrictionDetail.ErrorMsg, "", "Update_Detail_Restriction", ds.crmp_restriction[0].id_restriction.ToString());
				return false;
			}

			return true;
		}

		public void Fill_Liste_Restriction(dsRestriction0 ds)
		{
			///////
			/// Step0
			///////
			claDataAdapter _data_adapter = _oDataObjectProvider.NewDataAdapter();

			///////
			/// Step1
			///////
			_data_adapter.SelectText = string.Format("exec stp_Restriction_List '{0}'", mIdSousDomaine);

			///////
			/// Step2
			///////
			f_Raz_Result();

			///////
			/// Step3
			///////
			_data_adapter.AddTableMappings(ds.crmp_restriction.TableName);
			// Rows go to ds.crmp_restriction through the mapping added just above.
			if (!_data_adapter.Fill(ds)) {
				// Unlike the other methods, this one returns no status and hands failure to
				// f_Throw_Error.
				f_Throw_Error(_data_adapter.ErrorMsg, _data_adapter.SelectText, // Sql
					"Fill_Liste_Restriction", "");
			}
		}

		/// <summary>
		/// Compares the upper-cased label with lib_restriction_key, so "abc" is looked up as 'ABC'.
		/// Returns false only when the command fails.
		/// </summary>
		public Boolean GetId_ByLibRestriction(String p_Lib_Restriction)
		{
			///////
			/// Step0
			///////
			claDataCommand _data_Command = _oDataObjectProvider.NewDataCommand();

			///////
			/// Step1
			///////
			f_Raz_Result();

			///////
			/// Step2
			///////
			_data_Command.CommandText = "select id_restriction from crmt_restriction where lib_restriction_key = " + _oDataObjectProvider.SQLvalue_String(p_Lib_Restriction.ToUpper());

			///////
			/// Step3
			///////
			if (!_data_Command.ExecuteScalar()) {
				f_Catch_Error(_data_Command.ErrorMsg, _data_Command.CommandText, "GetId_ByLibRestriction", p_Lib_Restriction);
				return false;
			}

			///////
			/// Step4
			///////
			if (_data_Command.NotFound)
				return true;

			// Reached only when a row was found, and the cast expects an int scalar. When nothing
			// matches, the method still returns true and _Result_Id keeps whatever f_Raz_Result
			// left.
			_Result_Id = (int)_data_Command.Result;
			return true;
		}

		/// <summary>
		/// Sets validation_restriction of the given row to 1 January 2000, with the date formatted
		/// by SQLvalue_DateTime.
		/// </summary>
		public bool Desactiver_Restriction(int p_id_restriction)
		{
			///////
			/// Step0
			///////
			claDataCommand _data_Command = _oDataObjectProvider.NewDataCommand();

			///////
			/// Step1
			///////
			f_Raz_Result();

			///////
			/// Step2
			///////
			_data_Command.CommandText = "Update crmt_restriction set validation_restriction = " + _oDataObjectProvider.SQLvalue_DateTime(new DateTime(2000, 1, 1))
				+ " where id_restriction = " + p_id_restriction.ToString();

			///////
			/// Step3
			///////
			if (!_data_Command.ExecuteNonQuery()) {
				f_Catch_Error(_data_Command.ErrorMsg, _data_Command.CommandText, "Desactiver_Restriction", p_id_restriction.ToString());
				return false;
			}

			return true;
		}
	}
}
