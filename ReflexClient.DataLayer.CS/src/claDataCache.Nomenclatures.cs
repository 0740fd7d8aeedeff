/*
 * Loads code tables for the cache: the NAF entries of a division, one NAF label, NAF divisions,
 * legal forms and sales scenarios. Each is read by a fill adapter or a scalar command whose SQL is
 * joined from constants declared in the cache's query part. The list fills pass failures to
 * f_Catch_Error with an empty key and return false. The label lookup instead returns an empty
 * string. VoirAnnules is a plain get/set flag over _bVoirAnnules.
 */
using ReflexClient.Common;
using System.Data;
using System.Reflection;
using CalreVo.Data;

namespace ReflexClient.DataLayer
{
    public partial class claDataCache : claDataAccessUser
    {
        private bool _bVoirAnnules;
        public bool VoirAnnules
        {
            get { return _bVoirAnnules; }
            set { _bVoirAnnules = value; }
        }
        public bool Fill_Liste_Naf_ByDivision(dsNaf0 ds, string p_cod_naf_division)
        {
            CalreVo.Data.claDataAdapter t;

            f_Raz_Result();
            t = _oDataObjectProvider.NewFillAdapter();
            // The quoted division code is appended to a constant that ends in "= ", giving SELECT
            // * FROM crmp_naf WHERE cod_naf_division = <quoted code>.
            t.SelectText = SELECT_NAF_PAR_DIVISION + _oDataObjectProvider.SQLvalue_String(p_cod_naf_division);
            // Rows are mapped into the crmp_naf table of ds.
            t.AddTableMappings(TABLE_NAF);

            if (t.Fill(ds) == false)
            {
                f_Catch_Error(t.ErrorMsg, t.SelectText, MethodBase.GetCurrentMethod().Name, string.Empty);
                return false;
            }

            return true;
        }

        public string Get_Libelle_Naf(string p_code)
        {
            CalreVo.Data.claDataCommand t;
            f_Raz_Result();
            t = _oDataObjectProvider.NewDataCommand();
            // The code is quoted by SQLvalue_String and appended the same way, so the result is at
            // most one lib_naf.
            t.CommandText = SELECT_LIB_NAF + _oDataObjectProvider.SQLvalue_String(p_code);

            // A failed query and an unknown code both return string.Empty without calling
            // f_Catch_Error. A NULL label also ends as an empty string, since DBNull.ToString()
            // returns "".
            if (t.ExecuteScalar() == true)
            {
                if (t.NotFound == false)
                {
                    return t.Result.ToString();
                }
            }

            return string.Empty;
        }

        public bool Fill_Liste_CodeLibelle_NafDivision(System.Data.DataSet ds)
        {
            // The label column is the code, " - ", then the label, so code A with label X shows as
            // "A - X"; rows are ordered by code into crmp_naf_division.
            CalreVo.Data.claDataAdapter t = _oDataObjectProvider.NewFillAdapter();
            // initialisation
            {
                //création du libelle 
                t.SelectText = SELECT_COD_NAF_DIVISION;
                {
                    //faire la concat avec le code
                    t.SelectText += LIB_NAF_DIVISION_FROM_NAF_DIVISION;
                }
                t.AddTableMappings(TABLE_NAF_DIVISION);
            }

            if (t.Fill(ds) == false)
            {
                f_Catch_Error(t.ErrorMsg, t.SelectText, MethodBase.GetCurrentMethod().Name, string.Empty);
                return false;
            }
            return true;
        }

        // -- Gestion des SOURCES DES FORMES JURIDIQUES
        public bool Fill_Liste_CodeLibelle_FormeJuridi(System.Data.DataSet ds)
        {
            // Selects id_forme_juridique and lib_forme_juridi, ordered by label, into
            // crmp_forme_juridi.
            CalreVo.Data.claDataAdapter t = _oDataObjectProvider.NewFillAdapter();
            // initialisation
            {
                //création du libelle 
                t.SelectText = SELECT_ID_FORME_JURIDIQUE;
                {
                    //faire la concat avec le code
                    t.SelectText += LIB_FORME_JURIDI_FROM_FORME_JURIDI;
                }
                t.AddTableMappings(TABLE_FORME_JURIDI);
            }

            if (t.Fill(ds) == false)
            {
                f_Catch_Error(t.ErrorMsg, t.SelectText, MethodBase.GetCurrentMethod().Name, string.Empty);
                return false;
            }
            return true;
        }

        // -- Gestion des SOURCES DES SCÉNARIOS
        public bool Fill_Liste_CodeLibelle_ScenarioVent(System.Data.DataSet ds)
        {
            // Selects id_scenario_vente and lib_scenario_vente, ordered by label, into
            // crmp_scenario_vent.
            CalreVo.Data.claDataAdapter t = _oDataObjectProvider.NewFillAdapter();
            // initialisation
            {
                //libelle
                t.SelectText = SELECT_ID_SCENARIO_VENTE;
                {
                    //concat avec le code
                    t.SelectText += LIB_SCENARIO_VENTE_FROM_SCENARIO_VENT;
                }
                t.AddTableMappings(TABLE_SCENARIO_VENT);
            }

            if (t.Fill(ds) == false)
            {
                f_Catch_Error(t.ErrorMsg, t.SelectText, MethodBase.GetCurrentMethod().Name, string.Empty);
                return false;
            }
            return true;
        }
    }
}
