/*
 * Reads the settings of one remote ERP environment from a registry-style store reached through
 * _oRegistre, under a root path built from the environment id, and keeps the results in inherited
 * fields rather than return values. Get_Libelle_Parametre sets the active flag and label of one
 * parameter kind. Fill_Liste_Mesures_ERP loads every store entry of a cube, keeps those whose key
 * ends in "Code" and builds one measure row from each through f_MesureRow_Charger. The Init_*
 * methods and Initialize_Cube fill the version, company codes, environment label and versioning
 * index used when a cube is opened.
 */
using System;
using ReflexClient.Common;
using System.Data;
using CalreVo.Data;
using System.Collections.Generic;

namespace ReflexClient.DataLayer
{
    public class claDataERPPasserelle4 : claDataERPAbstract4
    {
        /// <summary>
        /// Root path of this environment, ending in a backslash so that sub-key names can be
        /// appended directly; for id 3 it ends in "Environment\3\".
        /// </summary>
        private string _CleRegistreEnv;

        public claDataERPPasserelle4(Byte p_Id_Env_Distant)
            : base(p_Id_Env_Distant)
        {
            _CleRegistreEnv = @"Software\VoluBI\Clients\Environment\" + p_Id_Env_Distant.ToString() + @"\";
            // Inherited flag telling the base class it runs in ERP mode.
            _bModeERP = true;      // Mode ERP
        }

        #region Init_à_partir_paramètres_locaux

        /// <summary>
        /// Resets the label and flag, then reads both for the chosen kind: the flag from a key
        /// written with a trailing backslash and the label from the same name without it. Only
        /// eFournis1, eFournis2, eClient1 and eUCD use p_Indice; for example eFournis2 with index 1
        /// reads "Fournis12\" and "Fournis12". Returns false for kinds that are not listed, with
        /// the fields left reset.
        /// </summary>
        public override bool Get_Libelle_Parametre(eParametreERP p_ParametreERP, Int32 p_Indice)
        {
            // déterminer si parametre actif à la ligne p_Indice}
            _bParametreActif = false;
            // The reset comes before the switch so that the default case leaves the flag false and
            // the label empty.
            _sLibelleParametre = "";
            switch (p_ParametreERP)
            {
                case eParametreERP.eFournis1:
                    // Convert.ToBoolean accepts only "true" or "false" in any case; any other
                    // stored text throws FormatException, which is not caught in this method.
                    _bParametreActif = Convert.ToBoolean(_oRegistre.ReadKey(_CleRegistreEnv + "Fournis" + p_Indice.ToString() + @"\", "false"));
                    _sLibelleParametre = _oRegistre.ReadKey(_CleRegistreEnv + "Fournis" + p_Indice.ToString(), "");
                    break;

                case eParametreERP.eFournis2:
                    _bParametreActif = Convert.ToBoolean(_oRegistre.ReadKey(_CleRegistreEnv + "Fournis" + p_Indice.ToString() + @"2\", "false"));
                    _sLibelleParametre = _oRegistre.ReadKey(_CleRegistreEnv + "Fournis" + p_Indice.ToString() + "2", "");
                    break;

                case eParametreERP.eArticle:
                    _bParametreActif = Convert.ToBoolean(_oRegistre.ReadKey(_CleRegistreEnv + @"Articles\", "false"));
                    _sLibelleParametre = _oRegistre.ReadKey(_CleRegistreEnv + "Articles", "");
                    break;

                case eParametreERP.eClient1:
                    _bParametreActif = Convert.ToBoolean(_oRegistre.ReadKey(_CleRegistreEnv + "Clients" + p_Indice.ToString() + @"\", "false"));
                    _sLibelleParametre = _oRegistre.ReadKey(_CleRegistreEnv + "Clients" + p_Indice.ToString(), "");
                    break;

                case eParametreERP.eClient2:
                    // Unlike eClient1, this case ignores p_Indice and always reads the fixed
                    // "Clients2" keys.
                    _bParametreActif = Convert.ToBoolean(_oRegistre.ReadKey(_CleRegistreEnv + @"Clients2\", "false"));
                    _sLibelleParametre = _oRegistre.ReadKey(_CleRegistreEnv + "Clients2", "");
                    break;

                case eParametreERP.eATrait:
                    // Only the label is read here, so the flag stays false even though the method
                    // returns true.
                    _sLibelleParametre = _oRegistre.ReadKey(_CleRegistreEnv + "ATraits", "");
                    break;

                case eParametreERP.ePro:
                    _bParametreActif = Convert.ToBoolean(_oRegistre.ReadKey(_CleRegistreEnv + @"Projets\", "false"));
                    _sLibelleParametre = _oRegistre.ReadKey(_CleRegistreEnv + "Projets", "");
                    break;

                case eParametreERP.eLot:
                    _bParametreActif = Convert.ToBoolean(_oRegistre.ReadKey(_CleRegistreEnv + @"Lots\", "false"));
                    _sLibelleParametre = _oRegistre.ReadKey(_CleRegistreEnv + "Lots", "");
                    break;

                case eParametreERP.eMesure:
                    _bParametreActif = Convert.ToBoolean(_oRegistre.ReadKey(_CleRegistreEnv + @"Mesures\", "false"));
                    _sLibelleParametre = _oRegistre.ReadKey(_CleRegistreEnv + "Mesures", "");
                    break;

                case eParametreERP.eDate0:
                    _bParametreActif = Convert.ToBoolean(_oRegistre.ReadKey(_CleRegistreEnv + @"Dates\", "false"));
                    _sLibelleParametre = _oRegistre.ReadKey(_CleRegistreEnv + "Dates", "");
                    break;

                case eParametreERP.eDevises:
                    _bParametreActif = Convert.ToBoolean(_oRegistre.ReadKey(_CleRegistreEnv + @"Devises\", "false"));
                    _sLibelleParametre = _oRegistre.ReadKey(_CleRegistreEnv + "Devises", "");
                    break;

                case eParametreERP.eSup:
                    _bParametreActif = Convert.ToBoolean(_oRegistre.ReadKey(_CleRegistreEnv + @"Sup\", "false"));
                    _sLibelleParametre = _oRegistre.ReadKey(_CleRegistreEnv + "Sup", "");
                    break;

                case eParametreERP.eMvtStock1:
                    _bParametreActif = Convert.ToBoolean(_oRegistre.ReadKey(_CleRegistreEnv + @"MvtStock\", "false"));
                    _sLibelleParametre = _oRegistre.ReadKey(_CleRegistreEnv + "MvtStock", "");
                    break;

                case eParametreERP.eMvtStock2:
                    _bParametreActif = Convert.ToBoolean(_oRegistre.ReadKey(_CleRegistreEnv + @"MvtStock2\", "false"));
                    _sLibelleParametre = _oRegistre.ReadKey(_CleRegistreEnv + "MvtStock2", "");
                    break;

                case eParametreERP.eCompta:
                    _bParametreActif = Convert.ToBoolean(_oRegistre.ReadKey(_CleRegistreEnv + @"Compta\", "false"));
                    _sLibelleParametre = _oRegistre.ReadKey(_CleRegistreEnv + "Compta", "");
                    break;

                case eParametreERP.eAdrLiv:
                    _bParametreActif = Convert.ToBoolean(_oRegistre.ReadKey(_CleRegistreEnv + @"AdrLivr\", "false"));
                    _sLibelleParametre = _oRegistre.ReadKey(_CleRegistreEnv + "AdrLivr", "");
                    break;

                case eParametreERP.eUCD:
                    _bParametreActif = Convert.ToBoolean(_oRegistre.ReadKey(_CleRegistreEnv + "UCD" + p_Indice.ToString() + @"\", "false"));
                    _sLibelleParametre = _oRegistre.ReadKey(_CleRegistreEnv + "UCD" + p_Indice.ToString(), "");
                    break;

                default:
                    return false;
            }
            return true;
        }

        #endregion

        #region Alimenter_CUBE

        /// <summary>
        /// Fills a measure row from keys formed by appending a suffix to p_Row.RacineCle, so
        /// RacineCle must be set before the call. A default applies when a key is absent. Numeric
        /// and boolean conversions throw on unreadable stored text. lKey only keeps the last key
        /// built.
        /// </summary>
        public void f_MesureRow_Charger(ref dsRegistre0 p_ds, ref dsMesureConfig.dtMesureRow p_Row)
        {
            String lKey;
            // FieldName is cleared here; Fill_Liste_Mesures_ERP sets it afterwards through
            // SetFieldName_Mesure_ERP.
            p_Row.FieldName = "";                                                      // Identifiant unique de la variables
            p_Row.Position = Convert.ToInt32(p_ds.ReadKey(lKey = p_Row.RacineCle + "Position", "0"));
            p_Row.FieldCode = p_ds.ReadKey(lKey = p_Row.RacineCle + "Code", "");                 // Identifiant unique de la variables
            p_Row.LongName = p_ds.ReadKey(lKey = p_Row.RacineCle + "Title", "");           // libellé long
            p_Row.ShortName = p_ds.ReadKey(lKey = p_Row.RacineCle + "ShortTitle", "");     // libellé court
            p_Row.GroupName = p_ds.ReadKey(lKey = p_Row.RacineCle + "GroupName", "");
            p_Row.Cube_Field = Convert.ToBoolean(p_ds.ReadKey(lKey = p_Row.RacineCle + "cCube", "true"));
            p_Row.List_Field = Convert.ToBoolean(p_ds.ReadKey(lKey = p_Row.RacineCle + "List", "true"));
            p_Row.List_SumVisible = Convert.ToBoolean(p_ds.ReadKey(lKey = p_Row.RacineCle + "SumVisible", "true"));
            // When the keys are absent, list width defaults to 10, list decimals to 2 and cube
            // decimals to 0.
            p_Row.List_Width = Convert.ToInt16(p_ds.ReadKey(lKey = p_Row.RacineCle + "lWidth", "10"));             // Largeur affichée en liste
            p_Row.List_DecimalDigits = Convert.ToInt16(p_ds.ReadKey(lKey = p_Row.RacineCle + "lDecimals", "2"));             // Nombre de décimales affichées en liste
            p_Row.Cube_DecimalDigits = Convert.ToInt16(p_ds.ReadKey(lKey = p_Row.RacineCle + "cDecimals", "0"));          // Nombre de décimales affichées    
            p_Row.id_Style = Convert.ToInt16(p_ds.ReadKey(lKey = p_Row.RacineCle + "id_Style", "0"));
            p_Row.Colorization = Convert.ToInt32(p_ds.ReadKey(lKey = p_Row.RacineCle + "Colorization", "0"));
            p_Row.OperandA = p_ds.ReadKey(lKey = p_Row.RacineCle + "OperandA", "");       // Définir les colonnes ou variables intervenant dans l'expression
            p_Row.OperandB = p_ds.ReadKey(lKey = p_Row.RacineCle + "OperandB", "");
            p_Row.Operat = p_ds.ReadKey(lKey = p_Row.RacineCle + "Operat", "");           // Code type valeur (N,Jn,Sn,Jw,Mn,An) ou Opérateur (+,-,*,^,/,S)
            // Expression comes from the key "Operand", which is distinct from "OperandA" and
            // "OperandB".
            p_Row.Expression = p_ds.ReadKey(lKey = p_Row.RacineCle + "Operand", "");          // Expression mathématique à calculer
        }

        // Alimente la totalité des colonnes d'analyse, à partir de REFLEX (paramètres locaux)
        public override bool Fill_Liste_Mesures_ERP(dsMesureConfig.dtMesureDataTable dt, String p_AbreviationTableCube, String p_AbreviationCube)
        {
            // Always returns true. When no entry matches, the table is left unchanged.
            String lCle;
            dsMesureConfig.dtMesureRow lRow;
            dsRegistre0.crms_registreRow[] lchsList;                 // registres décrivant les variables cube
            dsRegistre0 lds = new dsRegistre0();

            // Loads every entry under "MesureCube" + id + "\" + cube abbreviation; for id 3 and
            // cube "VT" the root is "MesureCube3\VT".
            _oRegistre.Fill_Liste_Registre(ref lds, lCle = @"MesureCube" + _Id_Env_Distant.ToString() + @"\" + p_AbreviationCube);        // Toutes les mesures de CUBE
            // LIKE '%Code' keeps only keys ending in "Code", which gives one entry for each
            // measure.
            lchsList = (dsRegistre0.crms_registreRow[])lds.crms_registre.Select(@"cle Like '%Code'");  // Tableau des héritages
            if (lchsList.Length > 0)
            {
                for (int i = 0; i < lchsList.Length; i++)
                {
                    lRow = dt.InitNewRow();
                    // The "Code" entry's value is parsed as the row index; a non-numeric value, or
                    // one outside the Int16 range, throws.
                    lRow.Index = Convert.ToInt16(lchsList[i].valeur);

                    //chargement de l'enregistrement Column]
                    lRow.RacineCle = lchsList[i].cle.Substring(0, lchsList[i].cle.Length - 4);    // tronquer la clé pour supprimer la rubrique d'accès "valeur"
                    // Reads the "Code" key again from this same root, so FieldCode receives the
                    // same text that was parsed as Index.
                    f_MesureRow_Charger(ref lds, ref lRow);
                    lRow.SetFieldName_Mesure_ERP();
                    dt.Rows.Add(lRow);
                }
            }
            return true;
        }

        #endregion

        #region Ouverture_CUBE

        #region Initialiser_version_ERP
        /// <summary>
        /// Stores the version text for this cube type, read from "Cubes\" plus the enum name;
        /// returns false when the key is absent or empty.
        /// </summary>
        public override Boolean Init_Version_ERP(eTypeCube p_TypeCube)
        {
            // VERSION ERP : lecture du paramètre local, sinon KO
            _VersionERP[p_TypeCube] = _oRegistre.ReadKey(_CleRegistreEnv + @"Cubes\" + p_TypeCube.ToString(), "");
            return (_VersionERP[p_TypeCube].Length > 0);
        } 
        #endregion

        #region Initialisation_code_societe_ERP
        /// <summary>
        /// Success depends only on lrs_soc_code; SocCodeERP may be empty and the method still
        /// returns true.
        /// </summary>
        public override bool Init_Societe_ERP(String p_Cod_Societe_ERP)
        {
            // Sélectionner la société ERP par défaut REFLEX
            _Cod_Societe = _oRegistre.ReadKey(_CleRegistreEnv + @"lrs_soc_code", "");
            // Definit le code de la société ERP sous REFLEX
            _Cod_Societe_ERP = _oRegistre.ReadKey(_CleRegistreEnv + @"SocCodeERP", "");
            return (_Cod_Societe.Length > 0);        // Dans Reflex la société par défaut doit toujours avoir été renseigné, lors du chois de l'appel voluCube
        }
        #endregion

        #region Initialiser_libellé_environnement

        /// <summary>
        /// Looks up the long name of the environment row with id_env = 0 for this remote id. On a
        /// command error it reports through f_Catch_Error and returns false; when no row is found
        /// it returns false. In both cases _LibelleEnvironnement stays empty.
        /// </summary>
        public override Boolean Init_Libelle_Environnement()
        {
            CalreVo.Data.claDataCommand lds;

            // CR-CAT-15/007 : description longue de l'environnement ERP apparait à la place de l'ID de l'environnement ERP

            //* données de cet environnement ERP
            Init_Eclatement_Requete();

            // Information environnent/ baseREFLEX
            _LibelleEnvironnement = "";
            //info relatif à l'environnement Reflex 
            lds = (_oDataObjectProvider.NewDataCommand());
            // The id is a Byte, so only its digits (0 to 255) go into the SQL text.
            lds.CommandText = @"Select Env_LongName From crm_Env Where id_env_distant = " + _Id_Env_Distant.ToString() + @" And id_env=0";
            if (!lds.ExecuteScalar())
            {
                f_Catch_Error(lds.ErrorMsg, lds.CommandText, @"Init_Libelle_Environnement", _Id_Env_Distant.ToString());    // Erreur de syste
                return false;
            }
            else
            {
                if (lds.NotFound)
                {
                    return false;    // Il n'y a pas de libellé env disponible
                }
            }
            // Reached only after a successful command that found a row.
            _LibelleEnvironnement = lds.Result.ToString();
            return true;
        }

        #endregion

        /// <summary>
        /// Runs the base initialisation first and returns false at once if it fails, without
        /// reading the versioning key.
        /// </summary>
        public override Boolean Initialize_Cube(claDataBaseInfo p_BaseInfo)
        {
            Boolean lbOk;
            lbOk = base.Initialize_Cube(p_BaseInfo);   // NE PAS SUPPRIMER : INITIALISE CORRECTEMENT LE CODE PIVOT SI LANCEMENT CUBE SANS PIVOT
            if (!lbOk)
                return false;
            //Versionnage CUBE : fonction de l'import ODBC. 0 = non actif (table SQUARE), 1 = actif (table Csq). 
            try
            {
                // Any failure in the read or the conversion falls back to 0; "1" gives 1, while
                // "300" overflows a Byte and "abc" is not numeric, so both end as 0.
                _IndiceVersionCube = Convert.ToByte(_oRegistre.ReadKey(_CleRegistreEnv + @"Versioning", "0"));
            }
            catch
            {
                _IndiceVersionCube = 0;
            }
            return lbOk;
        }

        #endregion

    }
}
