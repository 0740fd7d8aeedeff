/*
 * Abstract base that reads the caller's claBag once at construction and keeps its localisation,
 * environment id and user id for derived classes. It offers small helpers: one clears the error
 * text exposed by ErrorMsg, one dumps a DataSet to an XML file, one stamps audit columns on a new
 * row, and one adds an image column to the first table.
 */
using System;
using System.Data;
using System.IO;
using ReflexClient.Common;
using CalreVo.Kernel;

namespace ReflexClient.AppLayer
{
	public abstract class claAppRoot4
	{
		protected claBag _oBag;
		protected ClaLocalisation _oLocal;

		protected string _ErrorMsg;

		protected byte _Id_env;
		protected int _Id_user;

		public claAppRoot4(claBag p_oBag)
		{
			this._oBag = p_oBag;
			this._Id_env = p_oBag.UserInfo.Id_Env;
			this._oLocal = p_oBag.Local;
			this._Id_user = p_oBag.UserInfo.Id_User;
		}

		public string ErrorMsg {
			get {
				return this._ErrorMsg;
			}
		}

		protected void f_Raz_indicateurs()
		{
			this._ErrorMsg = "";
		}

		protected string f_Dump_Dataset(DataSet ds, string p_Name)
		{
			string sPath;

			sPath = Path.Combine(claXmlIniManager.Get_UserAppData_Path(), "DUMP_" + p_Name + "_" + DateTimeTools.NowToFileNameString() + ".xml");
			try {
				ds.WriteXml(sPath);
			}
			catch (Exception ex) {
				// On a write failure the exception message is appended to the path instead of the
				// exception being rethrown, so the caller always gets a string back.
				sPath = sPath + "-ERROR- " + ex.Message;
			}

			return sPath;
		}

		protected void f_Set_tracabilite_datarow_ADD(DataRow p_Row)
		{
			// The time is read once, so all three date columns hold the same value.
			DateTime now = DateTimeTools.NowInSeconds();

			p_Row["Date_Creat"] = now;
			p_Row["Date_Modif"] = now;
			p_Row["Date_Maj"] = now;
			p_Row["Id_User_Creat"] = this._Id_user;
			p_Row["Id_User_Modif"] = this._Id_user;
		}
		protected virtual void f_Ajouter_colonne_icone_ligne(DataSet ds)
		{
			DataColumn col = new DataColumn("Ligne_image", Type.GetType("System.Byte[]"));

			if (ds.Tables[0].Columns.Contains("Alerte_image") && ds.Tables[0].Columns.Contains("Resa_commande_image") && ds.Tables[0].Columns.Contains("Resa_reception_image")) {
				col.Expression = "Alerte_image+Resa_commande_image+Resa_reception_image";
			}
			else if (ds.Tables[0].Columns.Contains("Resa_commande_image") && ds.Tables[0].Columns.Contains("Resa_reception_image")) {
				col.Expression = "Resa_commande_image+Resa_reception_image";
			}

			ds.Tables[0].Columns.Add(col);
		}

	}
}
