using System;
using System.Collections;
using System.Data;
using System.Linq;

using ReflexClient.Common;
using CalreVo.Data;

namespace ReflexClient.DataLayer
{
    /// <summary>
    /// Gestion des données du Cube
    /// </summary>
    public partial class claDataCube : claDataAccess4
    {
        private claSchemaBase _oSchema;
        private dsCubeSchema _dsCubeSchema;
        private dsCubeSchema.dtCubeInfoRow _drCubeInfo;
        private claDataAdapter _oDataAdapter;

        protected string _NomTableBase = "";
        private ArrayList _al_NomColonnes = new ArrayList();
        private string _DernierNomTable_Update = "";

        /// <summary>
        /// Constructeur du Data Layer des données d'un cube avec l'id de l'environnement.
        /// </summary>
        public claDataCube(byte p_Id_env, claDataBase p_Base, dsCubeSchema p_dsCubeSchema, string p_NomTableBase)
            : base(p_Id_env, p_Base) 
            {
            _dsCubeSchema = p_dsCubeSchema;

            _NomTableBase = p_NomTableBase;

            _oSchema = new claSchemaBase();

            _drCubeInfo = (dsCubeSchema.dtCubeInfoRow)(_dsCubeSchema.dtCubeInfo.Rows[0]);
        }


        public string ClientDataBaseName
        {
            get
            {
                return _oCnx.DataBaseName;
            }
        }

        public void Init_Adapter_Insert_Bloc(DataSet ds, string p_nom_table)  
        {
            f_Raz_Result();
            _oDataAdapter = _oDataObjectProvider.NewDataAdapter();
            Set_Parameters_Ado_Pour_DataUpdates_Simple(ds, p_nom_table, _oDataAdapter);
        }

        private void Set_Parameters_Ado_Pour_DataUpdates_Simple(DataSet ds, string p_nom_table, claDataAdapter p_ado)
        {
            if (_DernierNomTable_Update != p_nom_table)
            {
                _oCnx.FillColumnList(p_nom_table, ref _al_NomColonnes, eDataLetterCase.ToUpper);

                _DernierNomTable_Update = p_nom_table;
            }

            f_Raz_Result();

            p_ado.AddTableMappings(p_nom_table);

            if (ds.Tables.Count != 0)
            {
                foreach (DataColumn oColonne in ds.Tables[0].Columns)
                {
                    if (_al_NomColonnes.Contains(oColonne.ColumnName.ToUpper()))
                        p_ado.AddInsertParameter("@" + oColonne.ColumnName, oColonne.ColumnName, claDataObjectProvider.Get_eDataType_DataColumn(oColonne), false);
                }
                p_ado.BuildWriteCommands();
            
            }
        }


        /// <summary>
        /// Mise à jour de la table de la liste générique 
        /// </summary>
        /// <param name="ds">Dataset contenant les données</param>
        /// <returns>Retourne vrai ou faux</returns>
        public bool Update_Liste_Generique(DataSet ds)
        {
            f_Raz_Result();

            if (!_oDataAdapter.Update(ds))
            {
                _ErrorMsg = _oDataAdapter.ErrorMsg;
                return false;
            }

            return true;
        }

        /// <summary>
        /// Compter le nombre d'enregistrements de la table.
        /// </summary>
        /// <param name="p_nom_table">Nom de la table à interroger.</param>
        /// <returns>Retourne le nombre d'enregistrements.</returns>
        public bool Count_NbEnr_Table(string p_nom_table)
        {
            claDataCommand _ocmd;

            f_Raz_Result();
            _ocmd = _oDataObjectProvider.NewDataCommand();
            _ocmd.CommandText = "Select Count(*) Nb From msrEXT_" + p_nom_table + " with (nolock) Where id_env=" + _Id_env.ToString();
            if (!_ocmd.ExecuteScalar())
            {
                f_Catch_Error(_ocmd.ErrorMsg, _ocmd.CommandText, "Compter les enr. de la table ", p_nom_table);
                return false;
            }
            if (_ocmd.NotFound)
                return true;

            _Result_Count = (int)_ocmd.Result;

            return true;
        }

        /// <summary>
        /// Compter le nombre d'enregistrements de la table soumise à la condition spécifiée.
        /// </summary>
        /// <param name="p_nom_table">Nom de la table à interroger.</param>
        /// <param name="p_nom_colonne">Nom de la colonne soumise à la condition spécifiée</param>
        /// <remarks>
        /// Issue de la propriété PropKeepYearOrQuarterOthBlank d'Objet d'étude.
        /// </remarks>
        /// <returns>Retourne le nombre d'enregistrements.</returns>
        public bool Count_NbEnrRenseigne_Colonne_Alpha(string p_nom_table, string p_nom_colonne)
        {
            claDataCommand _ocmd;

            f_Raz_Result();
            _ocmd = _oDataObjectProvider.NewDataCommand();
            _ocmd.CommandText = "Select Count(*) Nb From mSrEXT_" + p_nom_table + " with (nolock) Where id_env=" + _Id_env.ToString() + " And " + p_nom_colonne + " <> '' And ISNull(" + p_nom_colonne + ",'') <> ''";
            if (!_ocmd.ExecuteScalar())
            {
                f_Catch_Error(_ocmd.ErrorMsg, _ocmd.CommandText, "Compter les enr. renseignés de la table et colonne ", p_nom_table);
                return false;
            }
            if (_ocmd.NotFound)
                return true;

            _Result_Count = (int)_ocmd.Result;

            return true;
        }

        /// <summary>
        /// Compter le nombre d'enregistrements de la table soumise à la condition spécifiée.
        /// </summary>
        /// <param name="p_nom_table">Nom de la table à interroger.</param>
        /// <param name="p_nom_colonne">Nom de la colonne soumise à la condition spécifiée</param>
        /// <remarks>
        /// Issue de la propriété PropKeepYearOrQuarterOthBlank d'Objet d'étude.
        /// </remarks>
        /// <returns>Retourne le nombre d'enregistrements.</returns>
        public bool Count_NbEnrRenseigne_Colonne_Numerique(string p_nom_table, string p_nom_colonne)
        {
            claDataCommand _ocmd;

            f_Raz_Result();
            _ocmd = _oDataObjectProvider.NewDataCommand();
            _ocmd.CommandText = "Select Count(*) Nb From mSrEXT_" + p_nom_table + " with (nolock) Where id_env=" + _Id_env.ToString() + " And ISNull(" + p_nom_colonne + ",0) <> 0";
            if (!_ocmd.ExecuteScalar())
            {
                f_Catch_Error(_ocmd.ErrorMsg, _ocmd.CommandText, "Compter les enr. renseignés de la table et colonne ", p_nom_table);
                return false;
            }
            if (_ocmd.NotFound)
                return true;

            _Result_Count = (int)_ocmd.Result;

            return true;
        }

        /// <summary>
        /// Obtenir la date la plus ancienne.
        /// </summary>
        /// <param name="p_nom_table">Nom de la table à interroger.</param>
        /// <returns>Retourne la date la plus ancienne.</returns>
        public bool Get_Min_Date_Table(string p_nom_table)
        {
            claDataCommand _ocmd;

            f_Raz_Result();
            _ocmd = _oDataObjectProvider.NewDataCommand();
            _ocmd.CommandText = "Select Min(DtReel) DtMin From MSRext_" + p_nom_table + " with (nolock) Where Id_env=" + _Id_env.ToString();
            if (!_ocmd.ExecuteScalar())
            {
                f_Catch_Error(_ocmd.ErrorMsg, _ocmd.CommandText, "Rechercher la date la plus ancienne de la table ", p_nom_table);
                return false;
            }
            if (Convert.IsDBNull(_ocmd.Result))
                _Result_Date = DateTime.MinValue;
            else
                _Result_Date = (DateTime)_ocmd.Result;

            return true;
        }

        /// <summary>
        /// Obtenir la date la plus récente.
        /// </summary>
        /// <param name="p_nom_table">Nom de la table à interroger.</param>
        /// <returns>Retourne la date la plus récente.</returns>
        public bool Get_Max_Date_Table(string p_nom_table)
        {
            claDataCommand _ocmd;

            f_Raz_Result();
            _ocmd = _oDataObjectProvider.NewDataCommand();
            _ocmd.CommandText = "Select Max(DtReel) DtMax From MSRext_" + p_nom_table + " with (nolock)  Where Id_env=" + _Id_env.ToString();
            if (!_ocmd.ExecuteScalar())
            {
                f_Catch_Error(_ocmd.ErrorMsg, _ocmd.CommandText, "Rechercher la date la plus récente de la table ", p_nom_table);
                return false;
            }
            if (Convert.IsDBNull(_ocmd.Result))
                _Result_Date = DateTime.MinValue;
            else
                _Result_Date = (DateTime)_ocmd.Result;

            return true;
        }



        public bool   Reorganize_Or_rebuild_All_Indexes()
        {
            f_Raz_Result();

            CalreVo.Data.SQLServerTool.LoadScript_Reorganize_Or_rebuild_All_Indexes(_oCnx.DataBaseName);

            claDataCommand _ocmd = _oDataObjectProvider.NewDataCommand();

            foreach (object NomCommande in CalreVo.Data.SQLServerTool.al_ScriptTool)
            {
                _ocmd.CommandText = NomCommande.ToString();
                if (!_ocmd.ExecuteNonQuery())
                {
                    f_Catch_Error(_ocmd.ErrorMsg, _ocmd.CommandText, "Réorganiser/Recréer les  indexes", "");
                    return false;
                }
            }


            return true;
        }

        /// <summary>
        /// Remplit un dataset qui contient seulement 2 colonnes: le code et le libellé.
        /// </summary>
        /// <param name="ds">Dataset à remplir.</param>
        /// <param name="p_nom_table">Nom de la table pour le remplissage.</param>
        /// <param name="p_filtre">Filtre de la requête pour remplir le dataset.</param>
        public void Fill_Liste_CodeLibelle(ref DataSet ds, string p_Nom_Table, string p_Filtre)
        {
            string sNomCol = "";

            claDataAdapter _oad;
            _oad = _oDataObjectProvider.NewFillAdapter();

            sNomCol = p_Nom_Table.Substring(5);
            _oad.SelectText = "Select Code" + sNomCol + ", Lib" + sNomCol;

            if (string.IsNullOrEmpty(p_Filtre))
            {
                f_Raz_Result();
                _oad.SelectText = _oad.SelectText + " From " + p_Nom_Table + " with (nolock) Where Id_env=" + _Id_env.ToString();
            }
            else
                _oad.SelectText = _oad.SelectText + " " + p_Filtre;

            _oad.SelectText += " Order By Lib" + sNomCol + " COLLATE SQL_Latin1_General_CP1251_CI_AI";

            _oad.AddTableMappings(p_Nom_Table);

            if (!_oad.Fill(ds))
                f_Throw_Error(_oad.ErrorMsg, _oad.SelectText, "Remplir le dataset à partir de la table ", p_Nom_Table);
        }

        private string Get_Liste_PrimaryKeys_Select()
        {
            int n;
            string vstField;
            string retour = "";

            if (_drCubeInfo.PrimaryKeyTableCube.Length == 0)  return "";

            String[] vaSplit = _drCubeInfo.PrimaryKeyTableCube.Split(';'); 

            for (n = 0; n < (vaSplit.Length); n++)
            {
                vstField = vaSplit[n].ToString();
                if (retour.Length >0) retour += " + ';' ";
                retour += " + isnull(Cast(Select1." + vstField + " As VarChar)," + "''" + ")";
            }

            return retour;
        }

        /// <summary>
        /// Supprimer toutes les enregistrements de la table dont l'id_env est en corrélation.
        /// </summary>
        /// <returns>Retourne vrai ou faux.</returns>
        public bool Delete_Bloc_TableCube(string p_num_bloc_data, bool p_Delete_Aussi_Table_Jumelle = false)
        {
            claDataCommand _ocmd=null;

            f_Raz_Result();
            _ocmd = _oDataObjectProvider.NewDataCommand();

            _ocmd.CommandText = "Delete From " + _NomTableBase + " Where Id_env=" + _Id_env.ToString() + " And NumLigneBlocDonnee='" + (p_num_bloc_data ?? "").Replace("'", "''") + "'";

            if (!_ocmd.ExecuteNonQuery())
            {
                f_Catch_Error(_ocmd.ErrorMsg, _ocmd.CommandText, "Supprimer les enr. du bloc d'une table cube.", "");
                return false;
            }
            _Result_Count = _ocmd.RowCount;

            if (p_Delete_Aussi_Table_Jumelle)
            {
                _ocmd.CommandText = "Delete From " + _NomTableBase + " Where Id_env=" + _Id_env.ToString() + " And NumLigneBlocDonnee='" + (p_num_bloc_data ?? "").Replace("'", "''") + "'";

                if (!_ocmd.ExecuteNonQuery())
                {
                    f_Catch_Error(_ocmd.ErrorMsg, _ocmd.CommandText, "Supprimer les enr. du bloc d'une table cube.", "");
                    return false;
                }
            }

            return true;
        }


        /// <summary>
        /// Compter le nombre d enregistrements du bloc spécifiée de la table.
        /// </summary>
        /// <param name="p_num_bloc_data">Numéro du bloc à interroger.</param>
        /// <remarks>
        /// Issue de la propriété _Result_Count.
        /// </remarks>
        /// <returns></returns>
        public bool Count_NbEnr_Bloc_TableCube(string p_num_bloc_data)
        {
            claDataCommand _ocmd;

            f_Raz_Result();
            _ocmd = _oDataObjectProvider.NewDataCommand();
            _ocmd.CommandText = "Select Count(*) Nb From " + _NomTableBase + " with (nolock) Where Id_env=" + _Id_env.ToString() + " And NumLigneBlocDonnee='" + (p_num_bloc_data ?? "").Replace("'", "''") + "'";
            if (!_ocmd.ExecuteScalar())
            {
                f_Catch_Error(_ocmd.ErrorMsg, _ocmd.CommandText, "Compter les enr. du bloc d'une table cube .", "");
                return false;
            }

            if (_ocmd.NotFound)
                return true;

            _Result_Count = (int)_ocmd.Result;

            return true;
        }



        /// <summary>
        /// Calculer des sommes sur la table spécifiée.
        /// </summary>
        /// <param name="p_liste_select">Liste de champs et sommes sous forme de select  pour recuperer le résultat dans un enregistrement.</param>
        /// <param name="ds">Dataset dans lequel la requete va insérer un enregistrement qui contient les sommes.</param>
        /// <returns>Retourne vrai ou faux.</returns>
        public bool Calculer_Sum_TableCube(ref DataSet ds, string p_liste_select)
        {
            claDataAdapter _oad=null;

            f_Raz_Result();
            _oad = _oDataObjectProvider.NewDataAdapter();
            _oad.SelectText = "Select " + p_liste_select + " From " + _NomTableBase + " with (nolock) Where Id_env=" + _Id_env.ToString();

            if (!_oad.Fill(ds))
            {
                f_Catch_Error(_oad.ErrorMsg, _oad.SelectText, "Calculer les sommes sur la table cube.", "");
                return false;
            }
            return true;
        }



        /// <summary>
        /// Remplir un dataset à partir d'une table et une  colonne spéciale code.
        /// </summary>
        /// <param name="ds">Dataset dans lequel le select insert les enregistrements</param>
        /// <param name="p_NomTable">Nom de la table sur laquelle le select récupère les enregistrements</param>
        /// <param name="p_Col_Code">Nom de la colonne code</param>
        /// <param name="p_Avec_NonRenseigne">Insérer ou pas la ligne Code non renseigné</param>
        public bool Fill_Table(DataSet ds, string p_NomTable, string p_Col_Code, bool p_Avec_NonRenseigne)
        {
            claDataAdapter _oad = _oDataObjectProvider.NewDataAdapter();
            _oad.SelectText = "Select *,'' As " + p_Col_Code + " From " + p_NomTable + " with (nolock)  Where Id_env=" + _Id_env.ToString();

            if (!p_Avec_NonRenseigne)
                _oad.SelectText = _oad.SelectText + " Union Select *," + _oDataObjectProvider.SQLvalue_String("") + " From " + p_NomTable;

            _oad.AddTableMappings(p_NomTable);

            if (!_oad.Fill(ds))
            {
                f_Catch_Error(_oad.ErrorMsg, _oad.SelectText, "Remplir le dataset.", p_NomTable);
                return false;
            }
            return true;
        }

        /// <summary>
        /// Ramener les colonnes de la table (pour l'export Xml).
        /// </summary>
        /// <param name="p_SuffixeMesureERP_DansRegistre">Le nom du suffixe mesure Erp lue sur le regîstre pour aller chercher les données de la table si il a été défini.</param>
        /// <returns>Retourne la liste des noms de colonnes de la table globale.</returns>
        public ArrayList Get_Liste_Colonnes_TableCube(string p_SuffixeMesureERP_DansRegistre)
        {
            ArrayList al_Structure_TableCube;
            ArrayList _alColonnes = new ArrayList();
            int _ResultDeNbr = 0;

            _oCnx.FillColumnList(_NomTableBase, ref _alColonnes, eDataLetterCase.Unchanged);

            al_Structure_TableCube = new ArrayList();
            foreach (string sNomCol in _alColonnes)
            {
                al_Structure_TableCube.Add(sNomCol.ToLower());
            }
            _ResultDeNbr = Select_PlusHautNiveau_duNumero_MesureERP(p_SuffixeMesureERP_DansRegistre);
            for (int n = 1; n <= _ResultDeNbr; n++)
            {
                al_Structure_TableCube.Add("MesureErp" + n.ToString("00") );
            }


            return al_Structure_TableCube;
        }


        private int Select_PlusHautNiveau_duNumero_MesureERP(string p_SuffixeMesureERP_DansRegistre)
        {
            return Select_PlusHautNiveau_duNumero_MesureERP(_Id_env, p_SuffixeMesureERP_DansRegistre);
        }

        private int Select_PlusHautNiveau_duNumero_MesureERP(int p_idenv, string p_SuffixeMesureERP_DansRegistre)
        {
            int _ResultDeNbr = 0;
            string _NomColonne = "";
            CalreVo.Data.claDataCommand _ocmd=null;

            f_Raz_Result();

            //-- Existe t il un ???? dernier numero dans le regitsre ???
             if (String.IsNullOrWhiteSpace(p_SuffixeMesureERP_DansRegistre) )  return 0;

               //-- Sinon aller chercher la colonne la plus haute niveau 
                _ocmd = _oDataObjectProvider.NewDataCommand();
                _ocmd.CommandText = "Select Max (CAST (NumLigneBlocDonnee AS INT))  As dernier_numero_colonne_max  From " + _NomTableBase + " with (nolock)  Where Id_env=" + p_idenv.ToString().Trim();
            if (!_ocmd.ExecuteScalar())
                 {
                     f_Throw_Error(_ocmd.ErrorMsg, _ocmd.CommandText, "Rechercher la colonne la plus haute niveau (avec la proprité xml exclure) de la table.", "");
                     return _ResultDeNbr;
                 }

           if (!(Convert.IsDBNull (_ocmd.Result) )) _ResultDeNbr  =  (int)_ocmd.Result;

           return _ResultDeNbr;
        
        }



        /// <summary>
        /// Update les colonnes de la table avec une valeur.
        /// </summary>
        /// <param name="p_nom_colonne">Nom de la colonne à updater.</param>
        /// <param name="p_valeur">Valeur à mettre pour la colonne choisie.</param>
        /// <param name="p_condition">Condition SQL pour modifier la combinaison colonne/valeur.</param>
        /// <param name="p_demande">Voir l'eNum de la fenêtre fcubeg.</param>
        public void Update_Colonne_Configurable_TableCube(string p_nom_colonne, string p_valeur, string p_condition, eDemandeRequeteSQL p_demande)
        {
            claDataCommand _ocmd;
            f_Raz_Result();
            _ocmd = _oDataObjectProvider.NewDataCommand();
            _ocmd.CommandText = "Update " + _NomTableBase + " Set " + p_nom_colonne + "=" + p_valeur + "  From " + _NomTableBase + "  WHERE ";

            if (p_valeur.ToLower().Contains("setnull"))
                        p_condition = p_condition.Trim();             //--> p_condition peut avoir des blancs ou $Distinct

            if ( (p_valeur.ToLower().Contains("setnull"))  ||  (p_condition.ToLower().Contains("setnull")) )
            {_ocmd.CommandText += Get_Liste_PrimaryKeys_Select() + " IN (Select  " + Get_Liste_PrimaryKeys_Select() + " From  " + _NomTableBase + "  Where "; }
            


            _ocmd.CommandText += " Id_env = " + _Id_env.ToString();
            if (p_condition.Length > 3)
            {
                if (p_condition.ToUpper().StartsWith("AND") == true)     _ocmd.CommandText += " " + p_condition;
                else                                                     _ocmd.CommandText += " AND " + p_condition;
            }
            //-- Mémorise le dernier pour le Log
            _LastRequest = _ocmd.CommandText;


            if (p_demande == eDemandeRequeteSQL.SimulerCommande)   
                return;

            if (p_demande == eDemandeRequeteSQL.ExecuterCommande)   
                { _ocmd.CommandText = _ocmd.CommandText + " ; Select @@Rowcount; ";  }  // l'execution va retourner le nombre de ligne mises a jour


            if (!_ocmd.ExecuteScalar())
            {
                f_Throw_Error(_ocmd.ErrorMsg, _ocmd.CommandText, "Modifier les résultats à partir d'une expression à condition sur le cube.", "");
            }
            return;

        }





 
        /// <summary>
        /// Supprimer un enregistrement de la table.
        /// </summary>
        /// <param name="p_where">Condition spécifique pour le where de la requête concernant la suppréssion d'un enregistrement.</param>
        /// <returns>Retourne vrai ou faux.</returns>
        public bool Delete_Record_TableCube(string p_where, bool p_Delete_Aussi_Table_Jumelle = false)
        {
            claDataCommand _ocmd;

            f_Raz_Result();
            _ocmd = _oDataObjectProvider.NewDataCommand();

            _ocmd.CommandText = "Update  " + _NomTableBase + " set EST_SUPPRIME = 1 Where Id_env=" + _Id_env.ToString() + " And " + p_where;

            //--mémo
            _LastRequest = _ocmd.CommandText;

            if (!_ocmd.ExecuteNonQuery())
            {
                f_Catch_Error(_ocmd.ErrorMsg, _ocmd.CommandText, "Supprimer un enr. du cube.", "");
                return false;
            }
            _Result_Count = _ocmd.RowCount ;





            if (p_Delete_Aussi_Table_Jumelle)
            {
                _ocmd.CommandText = "Update  " + _NomTableBase + " set EST_SUPPRIME = 1 Where ID_env=" + _Id_env.ToString() + " And " + p_where;

                //--mémo
                _LastRequest = _ocmd.CommandText;

                if (!_ocmd.ExecuteNonQuery())
                {
                    f_Catch_Error(_ocmd.ErrorMsg, _ocmd.CommandText, "Supprimer un enr. du cube.", "");
                    return false;
                }
                _Result_Count = _ocmd.RowCount;
            }


            return true;
        }

        /// <summary>
        /// Charger les données d'un fichier xml dans une table Reflex Data.
        /// </summary>
        /// <param name="p_nom_table">Nom de la table à alimenter(attention sans le mSrEXT).</param>
        /// <param name="p_nom_fichier_xml">Nom du fichier XML</param>
        /// <remarks>
        /// Issue de la propriété DataXMLdoc.
        /// </remarks>
        /// <returns></returns>
        public bool InitDataTableCube_viaXML(string p_nom_table, string p_nom_fichier_xml)
        {
            DataSet ds = new DataSet();
            claDataAdapter _oad;

            try
            {
                ds.ReadXml(p_nom_fichier_xml, XmlReadMode.ReadSchema);
            }
            catch (Exception exc)
            {
                f_Catch_Error(exc.Message, "", "Charger les données dans une table depuis le fichier xml.", "");
                return false;
            }


            _oad = _oDataObjectProvider.NewDataAdapter();
            Set_Parameters_Ado_Pour_DataUpdates_Simple(ds, p_nom_table, _oad);

            if (!_oad.Update(ds))
            {
                f_Catch_Error(_oad.ErrorMsg, "", "Charger les données dans une table depuis le fichier xml.", "");
                return false;
            }
            return true;
        }





        internal static int Get_intNivColonne_From_intNivLigne(int p_intNivLigne)
        {
            switch (p_intNivLigne)
            {
                case 73:
                    return -125;
                case 65:
                    return -127;
                case 77:
                    return -114;
                case 72:
                    return -115;
                case 74:
                    return -126;
                case 70:
                    return -116;
                case 75:
                    return -122;
                case 76:
                    return -117;
                case 81:
                    return -20;
                case 85:
                    return -28;
                case 79:
                    return -24;
                default:
                    return -1;
            }
        }




        /// <summary>Suffixe du nom de la table jumelle d'une table de cube.</summary>
        public const string c_Suffixe_Table_Jumelle = "_J";

        /// <summary>
        /// Supprimer les enregistrements de l'environnement d'une table (et de sa table jumelle si demandé).
        /// </summary>
        /// <remarks>Nombre d'enregistrements supprimés dans _Result_Count.</remarks>
        public bool Delete_Table(string p_nom_table, bool p_Delete_Aussi_Table_Jumelle = false)
        {
            f_Raz_Result();
            foreach (string l_Table in p_Delete_Aussi_Table_Jumelle ? new[] { p_nom_table, p_nom_table + c_Suffixe_Table_Jumelle } : new[] { p_nom_table })
            {
                claDataCommand l_Cmd = fa_Commande("Delete From [" + l_Table.Replace("]", "]]") + "] Where Id_env=@id_env", ("@id_env", eDataType.Tinyint, _Id_env));
                if (!l_Cmd.ExecuteNonQuery())
                {
                    f_Catch_Error(l_Cmd.ErrorMsg, l_Cmd.CommandText, "Supprimer les enr. d'une table.", l_Table);
                    return false;
                }
                if (l_Table == p_nom_table) _Result_Count = l_Cmd.RowCount;
            }
            return true;
        }

        /// <summary>Les blocs de données de la table du cube avec leur nombre d'enregistrements (num_bloc_data, nb_enr).</summary>
        public bool Fill_Liste_Bloc_TableCube(DataSet ds)
        {
            f_Raz_Result();
            return fa_Remplir_Detail(ds, "Lire la liste des blocs de la table cube.", "",
                "Select NumLigneBlocDonnee As num_bloc_data, Count(*) As nb_enr From " + _NomTableBase + " with (nolock) Where Id_env=@id_env"
                + " Group By NumLigneBlocDonnee Order By NumLigneBlocDonnee", "listebloc", ("@id_env", eDataType.Tinyint, _Id_env));
        }

        /// <summary>
        /// Ecrire les enregistrements de l'environnement d'une table dans un fichier xml avec son schéma (relu par
        /// InitDataTableCube_viaXML) ; une table vide est une erreur.
        /// </summary>
        public bool ExportDataTableCube_versXML(string p_nom_table, string p_nom_fichier_xml)
        {
            DataSet ds = new DataSet();

            f_Raz_Result();
            fa_Remplir(ds, "Exporter les données d'une table vers le fichier xml.",
                "Select * From [" + p_nom_table.Replace("]", "]]") + "] Where Id_env=@id_env", p_nom_table, ("@id_env", eDataType.Tinyint, _Id_env));
            if (ds.Tables.Count == 0 || ds.Tables[0].Rows.Count == 0)
                f_Throw_Error("pas de donnees pour la table " + p_nom_table, "", "Exporter les données d'une table vers le fichier xml.", p_nom_table);

            ds.WriteXml(p_nom_fichier_xml, XmlWriteMode.WriteSchema);
            return true;
        }

        /// <summary>
        /// Supprime un enreg par rapport a son code.
        /// Pour les tables d'axes : passer le code clé de filtre en paramètre 1 ;
        /// pour les tables faits : le code clé de base en paramètre 1 et de filtre en paramètre 2.
        /// </summary>
        public bool Delete_Record_Table(claSchemaTable p_SchemaTable, string p_Code1, string p_Code2)
        {
            string _Table = p_SchemaTable.Nom_Table.Substring(5);
            string _TableParent = p_SchemaTable.Col_Cle_Parent;
            claDataCommand CmdDelete;

            p_Code1 = p_Code1.Replace("", "");
            p_Code2 = p_Code2.Replace("", "");
            f_Raz_Result();

            CmdDelete = _oDataObjectProvider.NewDataCommand();
            CmdDelete.CommandText = "delete from " + p_SchemaTable.Nom_Table + " where Id_env=" + _Id_env;

            if (!string.IsNullOrEmpty(_TableParent))
                CmdDelete.CommandText += " and exists (select * from " + _TableParent + "" + p_Code1 + "" + _Table + "" + p_Code2 + "";
            else
                CmdDelete.CommandText += "" + _Table + "" + p_Code1 + "";

            if (!CmdDelete.ExecuteNonQuery())
            {
                f_Catch_Error(CmdDelete.ErrorMsg, CmdDelete.CommandText, "Suppression d'un enregistrement de la table", p_SchemaTable.Nom_Table);
                return false;
            }
            _Result_Count = CmdDelete.RowCount;
            return true;
        }

        /// <summary>Chargement du bloc de données d'un cube dans un dataset.</summary>
        public bool Fill_Bloc(DataSet ds, dsCubeSchema.dtCubeInfoRow p_CubeInfo, string p_num_bloc_data, DateTime p_DateMin, string p_ListeColonnesSelect, bool p_TableJumelleAGerer)
        {
            claDataAdapter a_Fill = _oDataObjectProvider.NewDataAdapter();
            f_Raz_Result();

            a_Fill.SelectText = "select " + p_ListeColonnesSelect + " from " + p_CubeInfo.NomTableCube + "";

            if (p_TableJumelleAGerer)
                a_Fill.SelectText += " and exists (select 1 from " + p_CubeInfo.NomTableCube + " t where " + ClauseWhere_Cle_TableCube() + ")";
            a_Fill.SelectText += " and Id_env=" + _Id_env;

            a_Fill.SelectText += " and l.NumLigneBlocDonnee='" + (p_num_bloc_data ?? "").Replace("'", "''") + "'";

            if (p_DateMin > default(DateTime))
                a_Fill.SelectText += " and l.MesureERP_DateTime >=" + _oDataObjectProvider.SQLvalue_DateTime(p_DateMin);

            a_Fill.AddTableMappings("RPTTABLE");
            _LastRequest = a_Fill.SelectText;

            if (!a_Fill.Fill(ds))
            {
                f_Catch_Error(a_Fill.ErrorMsg, a_Fill.SelectText, "Remplissage du dataset spécifique", "");
                return false;
            }
            return true;
        }

        private string ClauseWhere_Cle_TableCube()
        {
            string Res = "";

            if (_drCubeInfo.PrimaryKeyTableCube.Length == 0) return "";

            foreach (string p_code in _drCubeInfo.PrimaryKeyTableCube.Split(';'))
            {
                if (Res.Length > 0) Res += " And ";
                Res += "" + p_code + "=" + p_code;
            }
            return Res;
        }

        /// <summary>Retourne la plus grande date d'un bloc (dans Result_Date).</summary>
        public bool Max_Date_Bloc_TableCube(string p_num_bloc_data)
        {
            claDataCommand CmdRead;
            f_Raz_Result();

            CmdRead = _oDataObjectProvider.NewDataCommand();
            CmdRead.CommandText = "select MAX(MesureERP_DateTime) from " + _NomTableBase + " where Id_env=" + _Id_env + " and NumLigneBlocDonnee='" + (p_num_bloc_data ?? "").Replace("'", "''") + "'";

            if (!CmdRead.ExecuteScalar())
            {
                f_Catch_Error(CmdRead.ErrorMsg, CmdRead.CommandText, "Determination de la date minimum pour le bloc de données du cube", "");
                return false;
            }
            _Result_Date = CmdRead.NotFound || Convert.IsDBNull(CmdRead.Result) ? DateTime.MinValue : (DateTime)CmdRead.Result;
            return true;
        }

        /// <summary>Retourne la liste des colonnes de la table du cube avec pivotement des mesures.</summary>
        public string Get_Liste_Colonnes_TableCube_Synchro(int p_id_env_local, bool p_Remplacer_env, bool p_Contexte_Passerelle_Consolidation, string p_SuffixeMesureERP_DansRegistre)
        {
            string Result = "";
            int _Max_OrderMultiMesure = 0;
            ArrayList _list_col = new ArrayList();

            if (!p_Contexte_Passerelle_Consolidation && !p_Remplacer_env && string.IsNullOrWhiteSpace(p_SuffixeMesureERP_DansRegistre))
                return "DArsflexfin_BI_UNI.dbo.dm_env.Id_Env";

            _oCnx.FillColumnList(_NomTableBase, ref _list_col, eDataLetterCase.ToLower);

            if (!string.IsNullOrWhiteSpace(p_SuffixeMesureERP_DansRegistre))
            {
                if (p_Contexte_Passerelle_Consolidation)
                    _Max_OrderMultiMesure = Get_Nb_Bloc_Mesures_Env(1, p_SuffixeMesureERP_DansRegistre);
                else
                    _Max_OrderMultiMesure = Get_Nb_Bloc_Mesures_Env(_Id_env, p_SuffixeMesureERP_DansRegistre);
            }

            foreach (string _col in _list_col)
            {
                if (_col.StartsWith("mesureerp") || _col.StartsWith("mesuresco")) continue;
                if (_col == "mesureerp_libevt" && !p_Contexte_Passerelle_Consolidation) continue;

                if (_col == "id_env")
                    Result += ", " + p_id_env_local + "";
                else
                    Result += ", " + _col;
            }

            for (int _Verrou_Rupture_Compteur = 1; _Verrou_Rupture_Compteur <= _Max_OrderMultiMesure; _Verrou_Rupture_Compteur++)
                Result += "," + _Verrou_Rupture_Compteur.ToString("");

            return Result.TrimStart(' ', ',');
        }

        /// <summary>Retourne le nombre de blocs de colonnes de pivotement des mesures d'un environnement.</summary>
        private int Get_Nb_Bloc_Mesures_Env(int p_Id_env, string p_SuffixeMesureERP_DansRegistre)
        {
            claDataCommand CmdRead;
            f_Raz_Result();

            if (string.IsNullOrWhiteSpace(p_SuffixeMesureERP_DansRegistre)) return 0;

            CmdRead = _oDataObjectProvider.NewDataCommand();
            CmdRead.CommandText = "" + p_Id_env.ToString().Trim() + "" + p_SuffixeMesureERP_DansRegistre + "";

            if (!CmdRead.ExecuteScalar())
                f_Throw_Error(CmdRead.ErrorMsg, CmdRead.CommandText, "", "");

            return CmdRead.NotFound || Convert.IsDBNull(CmdRead.Result) ? 0 : Convert.ToInt32(CmdRead.Result);
        }
    }
}
