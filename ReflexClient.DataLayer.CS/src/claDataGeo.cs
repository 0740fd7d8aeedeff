/*
 * Looks up French geographic reference data: communes by postal-code prefix and/or name, a
 * department's neighbours, the department and region behind a postal code, and code/label lists
 * for departments, regions and countries. The constructor prepares one reader per lookup and three
 * fill adapters with fixed SQL and declared parameters. After that, each public method only sets
 * parameter values and executes, so an instance reuses its prepared commands. Reader lookups
 * report failure through f_Catch_Error and a false or empty result, while the Fill methods raise
 * through f_Throw_Error. Get_DepartementRegion and Get_DepartementsVoisins store their results in
 * fields that are read back through the properties.
 */
using System.Data;
using System.Collections;
using CalreVo.Kernel;
using CalreVo.Data;
using ReflexClient.Common;

namespace ReflexClient.DataLayer
{
	/// <summary>
	/// Description résumée de claDataGeo.
	/// </summary>
	public partial class claDataGeo: claDataAccess4
	{

		private claDataReader _oReaderDepartement;
		private claDataReader _oReaderDepartementsVoisins;
		private claDataAdapter _oDtaCommunesByCodePostal;
		private claDataAdapter _oDtaCommunesByNomCommune;
		private claDataAdapter _oDtaCommunesByCodePostalAndNomCommune;
		private string _Cod_Departement_Fr="";           // 2 premiers chiffres du code postal
		private string _Lib_Departement_Fr="";
		private string _Cod_Region_Fr="";
		private string _Lib_Region_Fr="";

		/// <summary>
		/// Filled by Get_DepartementsVoisins. The property returns this same instance, so a
		/// reference held by a caller is cleared and refilled by the next lookup.
		/// </summary>
		private ArrayList _cod_departement_voisins = new ArrayList();

		//---------------------------------------------------------------
		public claDataGeo(byte p_Id_env
			,claDataBaseReflex p_Base
			): base(p_Id_env
			,p_Base)
		{
			// The three Init methods use _oDataObjectProvider, so they rely on the base
			// constructor having set it up before they run.
			Init_DataReader();
			Init_DataReaderDepartementsVoisins();
			Init_DataAdapter();
		}
		//************************************************************
		public string Cod_departement_fr
		{ 
			get {return _Cod_Departement_Fr;}
		}
		//************************************************************
		public string Lib_departement_fr
		{ 
			get {return _Lib_Departement_Fr;}
		}
		//************************************************************
		public string Cod_region_fr
		{ 
			get {return _Cod_Region_Fr;}
		}
		//************************************************************
		public string Lib_region_fr
		{ 
			get {return _Lib_Region_Fr;}
		}
		//************************************************************
		public ArrayList Cod_departement_voisins
		{ 
			get {return _cod_departement_voisins;}
		}
		//************************************************************
		private void Init_DataReader()
		{
			_oReaderDepartement  = _oDataObjectProvider.NewDataReader();
			// Every commune of the department yields one row, ordered by commune name. The
			// readpast hint makes SQL Server skip rows locked by other transactions.
			_oReaderDepartement.CommandText = @"
select
 commune_fr.cod_departement_fr
,libelle_departement_fr
,Cod_Region_Fr
,libelle_Region_Fr
from commune_fr with (readpast)
where commune_fr.cod_departement_fr = @Cod_Departement_Fr
order by nom_commune
";
			_oReaderDepartement.AddParameter("@Cod_Departement_Fr", null, eDataType.String, false );
			_oReaderDepartement.AddParameter("@Cod_Departement_Fr2", null, eDataType.String, false );
		}
		//************************************************************
		private void Init_DataReaderDepartementsVoisins()
		{
			_oReaderDepartementsVoisins = _oDataObjectProvider.NewDataReader();
			// The union reads the neighbour relation in both directions, so a pair stored once as
			// (A, B) is found when asking for A or for B. Union also drops the duplicate when the
			// pair is stored both ways.
			_oReaderDepartementsVoisins.CommandText = @"
select cod_departement_voisin from departements_voisins where cod_departement_fr = @Cod_Departement_Fr
union
select cod_departement_fr from departements_voisins where cod_departement_voisin = @Cod_Departement_Fr2
";
			_oReaderDepartementsVoisins.AddParameter("@Cod_Departement_Fr", "cod_departement_fr", eDataType.String, false);
			_oReaderDepartementsVoisins.AddParameter("@Cod_Departement_Fr2", "cod_departement_voisin", eDataType.String, false);
		}
		//************************************************************
		private void Init_DataAdapter()
		{
			const string select = @"
select code_postal, nom_commune, commune_fr.cod_departement_fr, libelle_departement_fr, Cod_Region_Fr, libelle_Region_Fr
from commune_fr with (readpast)
";
			// Matches a name that starts with the text, or a word after a space that starts with
			// it. For example, 'Man' matches 'Manosque' and 'Le Mans'. A word after a hyphen is
			// reached only by the first clause, so it matches only when the whole name starts with
			// the text. The same value is bound twice because each placeholder has its own
			// parameter.
			const string ville = "(nom_commune like @Ville + '%' or nom_commune like '% ' + @Ville2 + '%')";

			_oDtaCommunesByCodePostal = _oDataObjectProvider.NewFillAdapter();
			// Prefix match: '13' returns every commune whose postal code starts with 13, while a
			// full five-digit code narrows the result to that code.
			_oDtaCommunesByCodePostal.SelectText = select + "where code_postal like @Code_Postal + '%' order by code_postal, nom_commune";
			_oDtaCommunesByCodePostal.AddSelectParameter("@Code_Postal", "code_postal", eDataType.String, false);
			// Filled rows go to the commune_fr table of the typed dataset passed to the Fill
			// methods.
			_oDtaCommunesByCodePostal.AddTableMappings("commune_fr");

			_oDtaCommunesByNomCommune = _oDataObjectProvider.NewFillAdapter();
			_oDtaCommunesByNomCommune.SelectText = select + "where " + ville + " order by nom_commune, code_postal";
			_oDtaCommunesByNomCommune.AddSelectParameter("@Ville", "nom_commune", eDataType.String, false);
			_oDtaCommunesByNomCommune.AddSelectParameter("@Ville2", "nom_commune", eDataType.String, false);
			_oDtaCommunesByNomCommune.AddTableMappings("commune_fr");

			_oDtaCommunesByCodePostalAndNomCommune = _oDataObjectProvider.NewFillAdapter();
			_oDtaCommunesByCodePostalAndNomCommune.SelectText = select + "where code_postal like @Code_Postal + '%' and " + ville + " order by code_postal, nom_commune";
			_oDtaCommunesByCodePostalAndNomCommune.AddSelectParameter("@Code_Postal", "code_postal", eDataType.String, false);
			_oDtaCommunesByCodePostalAndNomCommune.AddSelectParameter("@Ville", "nom_commune", eDataType.String, false);
			_oDtaCommunesByCodePostalAndNomCommune.AddSelectParameter("@Ville2", "nom_commune", eDataType.String, false);
			_oDtaCommunesByCodePostalAndNomCommune.AddTableMappings("commune_fr");
		}
		//************************************************************
		public bool Get_DepartementsVoisins(string p_Code_Postal)
		{
			f_Raz_Result();

			// The list is cleared before the input check, so a null or one-character code leaves
			// it empty and still returns true. Get_DepartementRegion returns false in the same
			// case.
			_cod_departement_voisins.Clear();

			if (p_Code_Postal==null || p_Code_Postal.Trim().Length < 2) return true;

			// The department is the first two characters after trimming: ' 13100 ' gives '13'.
			string sCod_Departement = p_Code_Postal.Trim().Substring(0, 2);
			_oReaderDepartementsVoisins.set_Parameters("@Cod_Departement_Fr",sCod_Departement);
			_oReaderDepartementsVoisins.set_Parameters("@Cod_Departement_Fr2",sCod_Departement);

			if (_oReaderDepartementsVoisins.ExecuteReader()==false) 
			{
				f_Catch_Error(_oReaderDepartementsVoisins.ErrorMsg,"","Get_DepartementsVoisins","");
				// The reused reader is closed on failure too, so it can execute again on the next
				// call.
				_oReaderDepartementsVoisins.Close();
				return false;
			}
			if (_oReaderDepartementsVoisins.HasRows) 
			{
				while (_oReaderDepartementsVoisins.Read())
				{
					// Each row adds one neighbouring department code from column 0.
					_cod_departement_voisins.Add(_oReaderDepartementsVoisins.GetString(0));
				}
			}

			_oReaderDepartementsVoisins.Close();
			return true;
		}
		//************************************************************
		public void Fill_Liste_Communes_ByCodePostal(dsCommuneFr1 ds, string p_Code_Postal)
		{
			f_Raz_Result();
			_oDtaCommunesByCodePostal.set_SelectParameters("@Code_Postal",p_Code_Postal);
			// A failed fill raises through f_Throw_Error instead of returning a status, so callers
			// see an exception rather than a false result.
			if (_oDtaCommunesByCodePostal.Fill(ds )==false) 
			{
				f_Throw_Error(_oDtaCommunesByCodePostal.ErrorMsg,"","Fill_Liste_Communes_ByCodePostal","");
			}
		}
		//************************************************************
		public void Fill_Liste_Communes_ByVille(dsCommuneFr1 ds, string p_Ville)
		{
			f_Raz_Result();
			// Both placeholders of the name condition must carry the same text.
			_oDtaCommunesByNomCommune.set_SelectParameters("@Ville",p_Ville);
			_oDtaCommunesByNomCommune.set_SelectParameters("@Ville2",p_Ville);
			if (_oDtaCommunesByNomCommune.Fill(ds )==false) 
			{
				f_Throw_Error(_oDtaCommunesByNomCommune.ErrorMsg,"","Fill_Liste_Communes_ByVille","");
			}
		}
		//************************************************************
		public void Fill_Liste_Communes_ByCode_Postal_Ville(dsCommuneFr1 ds, string p_Code_Postal, string p_Ville)
		{
			f_Raz_Result();
			// All three values are set on every call because the adapter keeps values from earlier
			// calls.
			_oDtaCommunesByCodePostalAndNomCommune.set_SelectParameters("@Code_Postal",p_Code_Postal);
			_oDtaCommunesByCodePostalAndNomCommune.set_SelectParameters("@Ville",p_Ville);
			_oDtaCommunesByCodePostalAndNomCommune.set_SelectParameters("@Ville2",p_Ville);
			if (_oDtaCommunesByCodePostalAndNomCommune.Fill(ds ) ==false) 
			{
				f_Throw_Error(_oDtaCommunesByCodePostalAndNomCommune.ErrorMsg,"","Fill_Liste_Communes_ByCode_Postal_Ville","");
			}

		}
		//************************************************************
		public void Fill_Liste_CodeLibelle_Departements(DataSet  ds)
		{
			claDataAdapter da;

			f_Raz_Result();
			
			// Unlike the commune adapters, this adapter is built on each call. Its rows are mapped
			// to the ReadOnlyMasterDetail1CodeLibelleDepartement table of the caller's DataSet.
			da = _oDataObjectProvider.NewDataAdapter();
			da.SelectText  = @"
select distinct cod_departement ,libelle_departement
from departements
order by cod_departement";

			da.AddTableMappings("ReadOnlyMasterDetail1CodeLibelleDepartement");

			if (da.Fill(ds )==false) 
			{
				f_Throw_Error(da.ErrorMsg,"","Fill_Liste_CodeLibelle_Departements","");
			}

		}
		//************************************************************
		public string Get_Libelle_Region(string p_code)
		{
			CalreVo.Data.claDataCommand cmd;

			f_Raz_Result();

			cmd =_oDataObjectProvider.NewDataCommand();
			// The code is placed into the SQL text through SQLvalue_String rather than through a
			// declared parameter.
			cmd.CommandText = "select libelle_Region " +
				"from REGIONS " +
				"where cod_region = " + _oDataObjectProvider.SQLvalue_String(p_code);
   
			// A failed command and an unknown code both return an empty string, so a caller cannot
			// tell them apart.
			if (false==cmd.ExecuteScalar()) 
				return "";

			if (cmd.NotFound)
				return "";

			return (string)cmd.Result;
		}


		/// <summary>Département (les deux premiers chiffres du code postal) et région d'un code postal : true s'ils sont trouvés.</summary>
		public bool Get_DepartementRegion(string p_Code_Postal)
		{
			bool l_Trouve = false;

			f_Raz_Result();
			// All four outputs are reset before any return path, so a rejected, failed or empty
			// lookup never leaves values from a previous call.
			_Cod_Departement_Fr = _Lib_Departement_Fr = _Cod_Region_Fr = _Lib_Region_Fr = "";
			if (p_Code_Postal == null || p_Code_Postal.Trim().Length < 2) return false;

			_oReaderDepartement.set_Parameters("@Cod_Departement_Fr", p_Code_Postal.Trim().Substring(0, 2));
			_oReaderDepartement.set_Parameters("@Cod_Departement_Fr2", p_Code_Postal.Trim().Substring(0, 2));
			if (_oReaderDepartement.ExecuteReader() == false)
			{
				f_Catch_Error(_oReaderDepartement.ErrorMsg, _oReaderDepartement.CommandText, "Get_DepartementRegion", p_Code_Postal);
				_oReaderDepartement.Close();
				return false;
			}
			// Only the first row in commune-name order is used. l_Trouve stays false when the
			// department has no commune, and NULL columns become empty strings.
			if (_oReaderDepartement.Read())
			{
				_Cod_Departement_Fr = _oReaderDepartement.IsDBNull(0) ? "" : _oReaderDepartement.GetString(0);
				_Lib_Departement_Fr = _oReaderDepartement.IsDBNull(1) ? "" : _oReaderDepartement.GetString(1);
				_Cod_Region_Fr = _oReaderDepartement.IsDBNull(2) ? "" : _oReaderDepartement.GetString(2);
				_Lib_Region_Fr = _oReaderDepartement.IsDBNull(3) ? "" : _oReaderDepartement.GetString(3);
				l_Trouve = true;
			}
			_oReaderDepartement.Close();
			return l_Trouve;
		}
		//************************************************************
		public void Fill_Liste_CodeLibelle_Regions(DataSet ds)
		{
			f_Raz_Result();
			// Follows the same code/label list pattern as the department list, but delegates
			// execution and error handling to fa_Remplir.
			fa_Remplir(ds, "Fill_Liste_CodeLibelle_Regions", "select distinct cod_region, libelle_region from regions order by cod_region",
				"ReadOnlyMasterDetail1CodeLibelleRegion");
		}
		//************************************************************
		public void Fill_Liste_CodeLibelle_Pays(DataSet ds)
		{
			f_Raz_Result();
			// Countries are ordered by label rather than by code, unlike the department and region
			// lists.
			fa_Remplir(ds, "Fill_Liste_CodeLibelle_Pays", "select cod_pays, lib_pays from crmp_pays order by lib_pays",
				"ReadOnlyMasterDetail1CodeLibellePays");
		}
		//************************************************************
		public bool Existe_Pays(string p_cod_pays)
		{
			// The result is true only when the count call succeeds and _Result_Count is above
			// zero, so a failed query also yields false.
			return fa_Compter("Existe_Pays", p_cod_pays, "select count(*) from crmp_pays where cod_pays = @cod_pays",
				("@cod_pays", eDataType.String, p_cod_pays)) && _Result_Count > 0;
		}
	}
}
