/*
 * Reads and writes establishment records. The constructor builds four adapters once (detail
 * read/write, company list, geocode read/write, criteria fill), and the public methods reuse them:
 * they set select parameters, then call Fill or Update. Each public method calls f_Raz_Result to
 * reset the inherited result state. On failure it either records the error with f_Catch_Error and
 * returns false, or raises it through f_Throw_Error. Scalar lookups leave their value in inherited
 * fields (_Result_Libelle, _Result_Count, _Result_Id), which callers read after a true return.
 * Query texts are assembled from string table entries, some with ids concatenated straight into
 * the text.
 */
using System;
using System.Collections.Generic;
using CalreVo.Data;
using System.Data;
using System.Data.SqlClient;
using ReflexClient.Common;

namespace ReflexClient.DataLayer
{
// Etablissement data accessor.
public partial class claDataEtablis : claDataEntity
{
   /// <summary>
   /// Adapter for the establishments of one company, built in Construire_SQL_Select and filled by
   /// Fill_Liste_Etablis with a company id.
   /// </summary>
   private claDataAdapter      _oDA_Liste;
   /// <summary>
   /// Adapter that reads one establishment by id and carries the insert and update commands
   /// compiled in Construire_SQL_Ligne_Detail.
   /// </summary>
   private claDataAdapter      _oDA_Detail;
   /// <summary>
   /// Fill adapter, created with NewFillAdapter rather than NewDataAdapter, whose text and
   /// parameters depend on the list or fiche mode recorded in _bolFicheEtab.
   /// </summary>
   private claDataAdapter      _oDA_Critere;
   /// <summary>
   /// Adapter that reads and writes only an establishment's latitude and longitude.
   /// </summary>
   private claDataAdapter      _oDA_Geocodage;
   bool        _bolFicheEtab;


   //--- Constructor ---//
   #region Constructor
   // Initialize an Etablissement accessor object 
   // and build its data adapters.
   //
   public claDataEtablis(byte p_Id_env, claUserInfo p_UserInfo, claDataBaseReflex p_Base) : 
      base(p_Id_env, p_UserInfo, p_Base, eSchemaTable.ENTRP_ETABLISSEMENTS)
   {
      // The four builders run once per instance, so every public method below finds its adapter
      // already configured.
      Construire_SQL_Ligne_Detail();
      Construire_SQL_Select();
      Construire_Requete_Geocodage();
      // Passing false selects the list-of-establishments criteria variant rather than the fiche
      // variant.
      Construire_Select_Critere_Etablissements(false);
   }
   #endregion // Constructor

   //********************************************//   
   //--------------- Implementation -------------//
   //********************************************//   

   // Build Selectors for Select Requests 
   // for Entity : Etablissement
   //
   //******************************************//
   private void Construire_SQL_Select()
   {
      //--------------------------//
      string lib_Champs_For_Where = "";

      //---- Select ----//
      _oDA_Liste = _oDataObjectProvider.NewDataAdapter();

      //---- List ----//
      //                        
      _oDA_Liste.SelectText = StringTable.Get("", 60063);
      // The list query is the concatenation of these entries in this fixed order, so inserting or
      // reordering one changes the SQL text.
      _oDA_Liste.SelectText += StringTable.Get("", 60274);
      _oDA_Liste.SelectText += StringTable.Get("", 60817);
      _oDA_Liste.SelectText += StringTable.Get("", 57719);
      _oDA_Liste.SelectText += StringTable.Get("", 57795);

      // Additional Filters
      lib_Champs_For_Where = StringTable.Get("", 63338);
      // The inherited helper receives the where fragment by ref and may extend it before it is
      // wrapped between two further string table entries.
      fa_Construire_SQL_Restriction_Mes_Etablissements(ref lib_Champs_For_Where, false);
      _oDA_Liste.SelectText = _oDA_Liste.SelectText + StringTable.Get("", 62165) + lib_Champs_For_Where + StringTable.Get("", 59694);

      // The integer select parameter registered next is given its value at call time by
      // Fill_Liste_Etablis from p_Id_Societe.
      _oDA_Liste.AddTableMappings(StringTable.Get("", 58067));
      _oDA_Liste.AddSelectParameter(StringTable.Get("", 58020), StringTable.Get("", 59680), eDataType.Integer, false);
      //--------------------------//
   }

   // Geocodage : lecture et écriture du géocode d'un établissement
   //
   //******************************************//
   private void Construire_Requete_Geocodage()
   {
      _oDA_Geocodage = _oDataObjectProvider.NewDataAdapter();
      _oDA_Geocodage.AddTableMappings("crmd_etablissement");
      // The parameter name comes from the same string table entry used at registration and in
      // Fill_Geocodage, and all three must stay identical for the value to bind.
      _oDA_Geocodage.SelectText = "select id_etablissement, latitude, longitude from crmd_etablissement where id_etablissement = @" + StringTable.Get("", 59430);
      _oDA_Geocodage.AddSelectParameter(StringTable.Get("", 59430), "id_etablissement", eDataType.Integer, false);
      // Only latitude and longitude are written, matched on id_etablissement, so an update through
      // this adapter leaves every other column unchanged.
      _oDA_Geocodage.AddWriteParameter("latitude", "latitude", eDataType.Decimal, false);
      _oDA_Geocodage.AddWriteParameter("longitude", "longitude", eDataType.Decimal, false);
      _oDA_Geocodage.AddWhereParameter("id_etablissement", "id_etablissement", eDataType.Integer, false);
      // Compiles the write commands from the parameters registered above, so it must run after
      // them; any parameter added later would not be part of the commands.
      _oDA_Geocodage.BuildWriteCommands();
   }

   // Detail : Build Selectors for Detail and Write Requests 
   // for Entity : Etablissement
   //
   //******************************************//
   private void Construire_SQL_Ligne_Detail()
   {
      // A typed table instance used here only to supply column definitions to the parameter
      // methods; it never holds data.
      dsEtablissement0.crmd_etablissementDataTable dtEtablis = new dsEtablissement0.crmd_etablissementDataTable();

      //---- Detail ----//
      _oDA_Detail = _oDataObjectProvider.NewDataAdapter();
      _oDA_Detail.AddTableMappings(StringTable.Get("", 61190));

      // Create Reading Parameters
      _oDA_Detail.AddSelectParameter(dtEtablis.id_etablissementColumn, false);
      // Read parameter and select text are registered before the write parameters; the select is
      // driven by id_etablissement.
      _oDA_Detail.SelectText = StringTable.Get("", 59592);

      // Write Parameters
      _oDA_Detail.AddWriteParameter(dtEtablis.annuleColumn, false);
      // Write parameters are the columns sent on both insert and update, including the geocode
      // fields, so a detail update also rewrites latitude and longitude.
      _oDA_Detail.AddWriteParameter(dtEtablis.cod_etablis_erpColumn, false);
      _oDA_Detail.AddWriteParameter(dtEtablis.lib_etablisColumn, false);
      _oDA_Detail.AddWriteParameter(dtEtablis.id_type_etablisColumn, false);
      _oDA_Detail.AddWriteParameter(dtEtablis.adresse_1Column, false);
      _oDA_Detail.AddWriteParameter(dtEtablis.adresse_2Column, false);
      _oDA_Detail.AddWriteParameter(dtEtablis.adresse_3Column, false);
      _oDA_Detail.AddWriteParameter(dtEtablis.code_postalColumn, false);
      _oDA_Detail.AddWriteParameter(dtEtablis.code_departem_frColumn, false);
      _oDA_Detail.AddWriteParameter(dtEtablis.code_region_frColumn, false);
      _oDA_Detail.AddWriteParameter(dtEtablis.villeColumn, false);
      _oDA_Detail.AddWriteParameter(dtEtablis.etat_provinceColumn, false);
      _oDA_Detail.AddWriteParameter(dtEtablis.cod_paysColumn, false);
      _oDA_Detail.AddWriteParameter(dtEtablis.teleph_principColumn, false);
      _oDA_Detail.AddWriteParameter(dtEtablis.teleph_secondColumn, false);
      _oDA_Detail.AddWriteParameter(dtEtablis.faxColumn, false);
      _oDA_Detail.AddWriteParameter(dtEtablis.emailColumn, false);
      _oDA_Detail.AddWriteParameter(dtEtablis.id_ambianceColumn, false);
      _oDA_Detail.AddWriteParameter(dtEtablis.id_sect_geoColumn, false);
      _oDA_Detail.AddWriteParameter(dtEtablis.cod_fin_siretColumn, false);
      _oDA_Detail.AddWriteParameter(dtEtablis.effectifColumn, false);
      _oDA_Detail.AddWriteParameter(dtEtablis.id_mode_reglemColumn, false);
      _oDA_Detail.AddWriteParameter(dtEtablis.id_echeanceColumn, false);
      _oDA_Detail.AddWriteParameter(dtEtablis.id_statut_geocodColumn, false);
      _oDA_Detail.AddWriteParameter(dtEtablis.longitudeColumn, false);
      _oDA_Detail.AddWriteParameter(dtEtablis.latitudeColumn, false);
      _oDA_Detail.AddWriteParameter(dtEtablis.cod_geo_area_1Column, false);
      _oDA_Detail.AddWriteParameter(dtEtablis.lib_geo_area_1Column, false);
      _oDA_Detail.AddWriteParameter(dtEtablis.cod_geo_area_2Column, false);
      _oDA_Detail.AddWriteParameter(dtEtablis.lib_geo_area_2Column, false);
      _oDA_Detail.AddWriteParameter(dtEtablis.cod_geo_area_3Column, false);
      _oDA_Detail.AddWriteParameter(dtEtablis.lib_geo_area_3Column, false);
      _oDA_Detail.AddWriteParameter(dtEtablis.id_user_modifColumn, false);
      _oDA_Detail.AddWriteParameter(dtEtablis.date_modifColumn, false);
      _oDA_Detail.AddWriteParameter(dtEtablis.date_consultationColumn, false);

      // Insert Parameters
      _oDA_Detail.AddInsertParameter(dtEtablis.id_envColumn, false);
      // These columns (environment, company, id, creator, creation date) are registered only as
      // insert parameters, unlike the write list above.
      _oDA_Detail.AddInsertParameter(dtEtablis.id_societeColumn, false);
      _oDA_Detail.AddInsertParameter(dtEtablis.id_etablissementColumn, false);
      _oDA_Detail.AddInsertParameter(dtEtablis.id_user_creationColumn, false);
      _oDA_Detail.AddInsertParameter(dtEtablis.date_creationColumn, false);

      // Where Parameters
      _oDA_Detail.AddWhereParameter(dtEtablis.id_etablissementColumn, false);
      //Compile commands Insert, Update, Delete
      _oDA_Detail.BuildWriteCommands();
   }

   //*********************************************//   
   // Creation des Adaptateurs pour remplir Tableau de critères : avec Etablissements ou  Fiche Etablissements
   //**************************************************//   
   private void Construire_Select_Critere_Etablissements(bool p_bolListEtab_FicheEtab)
   {
      // Text starts null and is replaced by the first string table entry before any append.
      string strSelectText = null;

      // The mode is kept in the field so the parameter choice below follows the same flag as the
      // text.
      _bolFicheEtab = p_bolListEtab_FicheEtab;

      //---- Select ---- //
      _oDA_Critere = _oDataObjectProvider.NewFillAdapter();

      //---- Fill et AddSelect ---- //
      strSelectText = StringTable.Get("", 62273);
      strSelectText += StringTable.Get("", 63426);
      strSelectText += StringTable.Get("", 60468);
      strSelectText += StringTable.Get("", 57662);
      strSelectText += StringTable.Get("", 61573);
      strSelectText += StringTable.Get("", 57673);
      strSelectText += StringTable.Get("", 63043);
      strSelectText += StringTable.Get("", 61777);
      strSelectText += StringTable.Get("", 62678);
      // The environment id of this instance is concatenated directly into the criteria text, so
      // the adapter is bound to that environment.
      strSelectText += StringTable.Get("", 61344) + _Id_env.ToString() + StringTable.Get("", 58228);
      // true appends the fiche-establishment ending, false the list ending; the constructor always
      // passes false.
      if (p_bolListEtab_FicheEtab == true)  // critere pour fiche etablissement
         strSelectText += StringTable.Get("", 60701);
      else                                  // critere pour liste etablissement
         strSelectText += StringTable.Get("", 62426);

      _oDA_Critere.SelectText = strSelectText;
      // The integer parameter differs by mode to match the text chosen above, while the string
      // parameter registered afterwards is common to both modes.
      if (_bolFicheEtab == true)
         _oDA_Critere.AddSelectParameter(StringTable.Get("", 63129), StringTable.Get("", 58360), eDataType.Integer, false);
      else
         _oDA_Critere.AddSelectParameter(StringTable.Get("", 62015), StringTable.Get("", 61224), eDataType.Integer, false);
      _oDA_Critere.AddSelectParameter(StringTable.Get("", 58528), StringTable.Get("", 62683), eDataType.String, false);

      // Mapping is added after parameters; the table name comes from the string table like the
      // rest of the text.
      _oDA_Critere.AddTableMappings(StringTable.Get("", 59872));

   }

   // Detail : Fill d'un Objet Etablissement à partir de son  Id_Etabissement
   //
   //**********************************************//
   public bool Fill_Detail_Etablis(dsEtablissement0 ds, int p_id_etablissement)
   {
      // Resets the shared result state so an error from an earlier call is not read as this one.
      f_Raz_Result();

      // Binds the requested id to the select parameter registered from id_etablissementColumn in
      // Construire_SQL_Ligne_Detail.
      _oDA_Detail.set_SelectParameters(StringTable.Get("", 60235), p_id_etablissement);

      // A failed fill records the message, query text and id through f_Catch_Error and returns
      // false instead of throwing.
      if (_oDA_Detail.Fill(ds) == false)
      {
         f_Catch_Error(_oDA_Detail.ErrorMsg, _oDA_Detail.SelectText, StringTable.Get("", 61538),
               p_id_etablissement.ToString());
         return false;
      }

      return true;
   }

   // Ecriture d'un Etablissement (Insert / Update)
   //**************************************************//   
   public bool Update_Detail_Etablis(dsEtablissement0 ds)
   {
      f_Raz_Result();

      // Sends the dataset's pending changes through the insert and update commands compiled at
      // construction.
      if (_oDA_Detail.Update(ds) == false)
      {
         // The id in the error context is read from the first crmd_etablissement row, so on
         // failure the dataset must contain at least one row in that table.
         f_Catch_Error(_oDA_Detail.ErrorMsg, "",
            StringTable.Get("", 61854),
            ds.crmd_etablissement[0].id_etablissement.ToString());
         return false;
      }
      return true;
   }

   // Envoi de la Liste des Etablissement d'une Societe
   //**************************************************//   
   public void Fill_Liste_Etablis(dsEtablissement1 ds, int p_Id_Societe)
   {
      f_Raz_Result();

      // Binds the company id to the integer select parameter registered in Construire_SQL_Select.
      _oDA_Liste.set_SelectParameters(StringTable.Get("", 60594), p_Id_Societe);

      // Unlike the detail methods, a failed list fill is raised through f_Throw_Error and nothing
      // is returned.
      if (_oDA_Liste.Fill(ds) == false)
      {
         f_Throw_Error(_oDA_Liste.ErrorMsg, _oDA_Liste.SelectText,
                       StringTable.Get("", 62813), "");
      }
   }

   // Envoi de la Liste des Etablissement avec restrictions Sociétés (droits)
   // et eventuellement avec restriction utilisateurs
   //**************************************************//   
   public void Fill_Liste_Etablis_avec_Societe(dsEtablissement1 ds,
         string p_Where)
   {
      f_Raz_Result();
      //---- Critères ---- //
      claDataAdapter oLocal_DataAdapter = _oDataObjectProvider.NewDataAdapter();

      // A new adapter is built on each call because the where clause comes from the caller and
      // differs between calls.
      oLocal_DataAdapter.SelectText = StringTable.Get("", 61827);
      oLocal_DataAdapter.SelectText = oLocal_DataAdapter.SelectText + StringTable.Get("", 58699);
      oLocal_DataAdapter.SelectText = oLocal_DataAdapter.SelectText + StringTable.Get("", 61681);
      oLocal_DataAdapter.SelectText = oLocal_DataAdapter.SelectText + StringTable.Get("", 58817);
      oLocal_DataAdapter.SelectText = oLocal_DataAdapter.SelectText + StringTable.Get("", 60211);
      oLocal_DataAdapter.SelectText = oLocal_DataAdapter.SelectText + StringTable.Get("", 62781);
      oLocal_DataAdapter.SelectText = oLocal_DataAdapter.SelectText + StringTable.Get("", 58812);
      oLocal_DataAdapter.SelectText = oLocal_DataAdapter.SelectText + StringTable.Get("", 62778);
      oLocal_DataAdapter.SelectText = oLocal_DataAdapter.SelectText + StringTable.Get("", 59389);

      // Where
      fa_Construire_SQL_Restriction_Mes_Etablissements(ref p_Where, false);
      // The final text is the select entries, a joining entry, then the extended where text, with
      // nothing added after it.
      oLocal_DataAdapter.SelectText = oLocal_DataAdapter.SelectText + StringTable.Get("", 60284) + p_Where;

      oLocal_DataAdapter.AddTableMappings(StringTable.Get("", 60900));

      //---- Fill ---- //
      if (oLocal_DataAdapter.Fill(ds) == false)
      {
         f_Throw_Error(oLocal_DataAdapter.ErrorMsg, oLocal_DataAdapter.SelectText,
                         StringTable.Get("", 59134), "");
      }
   }

   // Lecture du Géocode d'un Etablissement
   //**************************************************//   

   public void Fill_Geocodage(ref dsGeocodage ds, int p_id_etablissement)
   {
      f_Raz_Result();

      // Same string table entry as the parameter name in Construire_Requete_Geocodage, which is
      // required for the id to bind.
      _oDA_Geocodage.set_SelectParameters(StringTable.Get("", 59430), p_id_etablissement);

      // The dataset is passed by ref, but the method only fills it and never replaces the
      // reference.
      if (_oDA_Geocodage.Fill(ds) == false)
      {
         f_Throw_Error(_oDA_Geocodage.ErrorMsg, _oDA_Geocodage.SelectText,
                     StringTable.Get("", 57633), p_id_etablissement.ToString());
      }
   }

   // Mise à jour des données de geocode d'un Etablissement
   //**************************************************//   

   public bool Update_Geocodage(dsGeocodage ds)
   {
      f_Raz_Result();

      // Writes only latitude and longitude for rows keyed by id_etablissement, per the adapter
      // built in Construire_Requete_Geocodage.
      if (_oDA_Geocodage.Update(ds) == false)
      {
         f_Catch_Error(_oDA_Geocodage.ErrorMsg, "",
                           StringTable.Get("", 63602), "");
         return false;
      }
      return true;
   }

   // Getlibelle: Recuperer le libelle(raison sociale)
   // de la table Etablissement pour un Id_Etablissement donnée
   //
   //***********************************************************//
   public bool GetLib_ByIdEtablissement(int p_id_Etablissement)
   {
      claDataCommand cmd = _oDataObjectProvider.NewDataCommand();
      f_Raz_Result();

      // The id is appended as text to the query entry; the scalar command returns a single value.
      cmd.CommandText = StringTable.Get("", 58691) + p_id_Etablissement.ToString();

      if (cmd.ExecuteScalar() == false)
      {
         f_Catch_Error(cmd.ErrorMsg, "",
                   StringTable.Get("", 61954),
                   p_id_Etablissement.ToString());
         return false;
      }

      // A missing row still returns true and leaves _Result_Libelle as reset, so callers cannot
      // tell found from not found by the return value alone.
      if (cmd.NotFound == true) return true;

      // The scalar is cast to string, so the query must return a string value.
      this._Result_Libelle = (string)cmd.Result;
      return true;
   }


   // Getlibelle: Recuperer le code_pays
   // de la table Etablissement pour un Id_Etablissement donnée
   //
   //***********************************************************//
   public bool GetPays_ByIdEtablissement(int p_id_Etablissement)
   {
      claDataCommand cmd = _oDataObjectProvider.NewDataCommand();

      f_Raz_Result();

      cmd.CommandText = StringTable.Get("", 59519) + p_id_Etablissement.ToString();

      if (cmd.ExecuteScalar() == false)
      {
         f_Catch_Error(cmd.ErrorMsg, "",
                   StringTable.Get("", 61894),
                   p_id_Etablissement.ToString());
         return false;
      }

      if (cmd.NotFound == true) return true;

      // The country code goes into the same _Result_Libelle field used by
      // GetLib_ByIdEtablissement, so each call overwrites the other's result.
      this._Result_Libelle = (string)cmd.Result;
      return true;
   }

   // Compter le  nb d'Etablissement d'une Societe
   //
   //**************************************//
   public bool Count_ByIdSociete(int p_id_Societe)
   {
      claDataCommand cmd = _oDataObjectProvider.NewDataCommand();

      f_Raz_Result();

      // The company id sits between two entries, so the count query has both a prefix and a suffix
      // around it.
      cmd.CommandText = StringTable.Get("", 62133) + p_id_Societe.ToString() + StringTable.Get("", 59841);

      if (cmd.ExecuteScalar() == false)
      {
         f_Catch_Error(cmd.ErrorMsg, "",
                    StringTable.Get("", 59434),
                     p_id_Societe.ToString());
         return false;
      }

      // There is no NotFound check here; the scalar is cast directly to int into _Result_Count.
      this._Result_Count = (int)cmd.Result;
      return true;
   }

   //Recuperation Id Etablissement par Libelle Etablissement : avec l'Id Societe
   //*********************************************************//
   public bool GetId_ByLibelle(int p_id_Societe, string Lib_Etablis)
   {
      claDataCommand cmd = _oDataObjectProvider.NewDataCommand();

      f_Raz_Result();

      // The label is upper-cased and passed through SQLvalue_String before being embedded, so the
      // lookup works on the upper-case form, for example "Paris Nord" becomes "PARIS NORD".
      cmd.CommandText = StringTable.Get("", 58245) + p_id_Societe.ToString()
      + StringTable.Get("", 60743) + _oDataObjectProvider.SQLvalue_String(Lib_Etablis.ToUpper())
      + StringTable.Get("", 59885);

      if (cmd.ExecuteScalar() == false)
      {
         f_Catch_Error(cmd.ErrorMsg, "",
                  StringTable.Get("", 58053),
                  p_id_Societe.ToString());
         return false;
      }

      // As with the other lookups, no match returns true with _Result_Id left as reset.
      if (cmd.NotFound == true) return true;

      _Result_Id = (int)cmd.Result;
      return true;
   }

   /// **La fonction doit construire la requete en fonction des parametrages client
   /// ** puis se connecter au serveur pour récupérer les données demandé.

   public void Fill_Liste_Parametrable_Etablissements(DataSet ds, eDemandeRequeteSQL p_Demande_Requete)
   {
      //Declaration des variables
      claRequeteSQL oLocalRequeteSQL = new claRequeteSQL();
      // List passed to the simple-field builder below.
      List<string> ls_oLocal_colId = new List<string>();
      // Empty typed table giving the builder the establishment column schema.
      DataTable dtLocal = new dsEtablissement0.crmd_etablissementDataTable();

      f_Raz_Result();
      // The base join is added before any field, so later optional joins follow it in the built
      // query.
      oLocalRequeteSQL.AddJoin(StringTable.Get("", 62983));

      // Adds the simple fields chosen in _dt_Champs, qualified with this entity's table alias.
      oLocalRequeteSQL.ListeParam_Ajouter_Champs_Simples(_dt_Champs, dtLocal, ls_oLocal_colId, _oSchemaTable.Alias_Table);

      // The company-related fields are added by the shared helper with the same alias, so they
      // line up with the base join.
      claDataSocieteHelper.Construire_Requete_Champs_Societe(_dt_Champs, ref oLocalRequeteSQL, _oSchemaTable.Alias_Table);

      // Adds the parts shared by all parameterised lists before the establishment-specific
      // optional columns.
      fa_ListeParam_Construire_SQL_Commun(ref oLocalRequeteSQL);

      // Each optional field adds its select column and its join as a pair, so a column is never
      // added without the join it needs, and an unchecked field adds neither.
      if (_dt_Champs.FieldChecked(StringTable.Get("", 59407)) == true)
      {
         oLocalRequeteSQL.AddSelect(StringTable.Get("", 62377));
         oLocalRequeteSQL.AddJoin(StringTable.Get("", 61642));
      }

      if (_dt_Champs.FieldChecked(StringTable.Get("", 62550)) == true)
      {
         oLocalRequeteSQL.AddSelect(StringTable.Get("", 60140));
         oLocalRequeteSQL.AddJoin(StringTable.Get("", 58584));
      }
      if (_dt_Champs.FieldChecked(StringTable.Get("", 57609)) == true)
      {
         oLocalRequeteSQL.AddSelect(StringTable.Get("", 61122));
         oLocalRequeteSQL.AddJoin(StringTable.Get("", 63218));
      }

      if (_dt_Champs.FieldChecked(StringTable.Get("", 63443)) == true)
      {
         oLocalRequeteSQL.AddSelect(StringTable.Get("", 61217));
         oLocalRequeteSQL.AddJoin(StringTable.Get("", 61229));
      }

      //Lancement de la Requete
      fa_ListeParam_Lancer_Requete(ds, p_Demande_Requete, oLocalRequeteSQL);
   }
}
}
