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
            t.SelectText = QIC0021 + _oDataObjectProvider.SQLvalue_String(p_cod_naf_division);
            t.AddTableMappings(DIC00001);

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
            t.CommandText = QIC0023 + _oDataObjectProvider.SQLvalue_String(p_code);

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
            CalreVo.Data.claDataAdapter t = _oDataObjectProvider.NewFillAdapter();
            // initialisation
            {
                //création du libelle 
                t.SelectText = QIC0027;
                {
                    //faire la concat avec le code
                    t.SelectText += QIC0028;
                }
                t.AddTableMappings(DIC00002);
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
            CalreVo.Data.claDataAdapter t = _oDataObjectProvider.NewFillAdapter();
            // initialisation
            {
                //création du libelle 
                t.SelectText = QIC0053;
                {
                    //faire la concat avec le code
                    t.SelectText += QIC0054;
                }
                t.AddTableMappings(DIC00003);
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
            CalreVo.Data.claDataAdapter t = _oDataObjectProvider.NewFillAdapter();
            // initialisation
            {
                //libelle
                t.SelectText = QIC0057;
                {
                    //concat avec le code
                    t.SelectText += QIC0058;
                }
                t.AddTableMappings(DIC00006);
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
