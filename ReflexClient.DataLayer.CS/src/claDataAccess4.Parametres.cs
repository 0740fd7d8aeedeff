/*
 * Builds parameterised commands, readers and fill adapters from SQL text and (name, type, value)
 * tuples, then runs them through small helpers that choose how a failure is reported. Each builder
 * registers and values every tuple in order, and stores the SQL in _LastRequest. fa_Remplir passes
 * a failed fill to f_Throw_Error. fa_Remplir_Detail, fa_Executer and fa_Lire_Valeur pass failures
 * to f_Catch_Error and return false. fa_Compter and fa_Lire_Id call f_Raz_Result, then build on
 * fa_Lire_Valeur to store an integer in _Result_Count or _Result_Id.
 */
using System;
using System.Data;
using CalreVo.Data;

namespace ReflexClient.DataLayer
{
    // Commandes, lecteurs et adaptateurs dont les valeurs passent en paramètres (@nom dans le texte SQL).
    public abstract partial class claDataAccess4
    {
        /// <summary>
        /// Only builds the command and does not execute it; the caller runs it. With no tuples the
        /// SQL goes out exactly as given.
        /// </summary>
        protected claDataCommand fa_Commande(string p_Sql, params (string Nom, eDataType Type, object Valeur)[] p_Parametres)
        {
            claDataCommand oCommand = _oDataObjectProvider.NewDataCommand();
            oCommand.CommandText = p_Sql;
            foreach (var p in p_Parametres)
            {
                // The name is passed twice: once in full and once without its leading @. For
                // example, "@id_enreg" is registered as id_enreg and then given its value under
                // "@id_enreg".
                oCommand.AddParameter(p.Nom, p.Nom.TrimStart('@'), p.Type, false);
                // The ?? turns a C# null into DBNull.Value, so a null tuple value reaches the
                // command as a database null.
                oCommand.set_Parameters(p.Nom, p.Valeur ?? DBNull.Value);
            }
            // Only the SQL text is kept in _LastRequest; the parameter values are not part of it.
            _LastRequest = p_Sql;
            return oCommand;
        }

        /// <summary>
        /// Same parameter handling as fa_Commande, applied to a reader; nothing is executed here.
        /// </summary>
        protected claDataReader fa_Lecteur(string p_Sql, params (string Nom, eDataType Type, object Valeur)[] p_Parametres)
        {
            claDataReader oReader = _oDataObjectProvider.NewDataReader();
            oReader.CommandText = p_Sql;
            foreach (var p in p_Parametres)
            {
                oReader.AddParameter(p.Nom, p.Nom.TrimStart('@'), p.Type, false);
                oReader.set_Parameters(p.Nom, p.Valeur ?? DBNull.Value);
            }
            _LastRequest = p_Sql;
            return oReader;
        }

        /// <summary>
        /// p_Table is the table mapping that filled rows go into, and the tuples become select
        /// parameters of the adapter.
        /// </summary>
        protected claDataAdapter fa_Adaptateur_Lecture(string p_Sql, string p_Table, params (string Nom, eDataType Type, object Valeur)[] p_Parametres)
        {
            claDataAdapter oAdapter = _oDataObjectProvider.NewFillAdapter();
            oAdapter.SelectText = p_Sql;
            oAdapter.AddTableMappings(p_Table);
            foreach (var p in p_Parametres)
            {
                oAdapter.AddSelectParameter(p.Nom, p.Nom.TrimStart('@'), p.Type, false);
                oAdapter.set_SelectParameters(p.Nom, p.Valeur ?? DBNull.Value);
            }
            _LastRequest = p_Sql;
            return oAdapter;
        }

        /// <summary>Remplit ds par la requête, ou lève l'erreur de l'action.</summary>
        protected void fa_Remplir(DataSet ds, string p_Action, string p_Sql, string p_Table, params (string Nom, eDataType Type, object Valeur)[] p_Parametres)
        {
            claDataAdapter oAdapter = fa_Adaptateur_Lecture(p_Sql, p_Table, p_Parametres);
            // On a failed Fill, the adapter's message and SelectText go to f_Throw_Error with an
            // empty key.
            if (!oAdapter.Fill(ds)) f_Throw_Error(oAdapter.ErrorMsg, oAdapter.SelectText, p_Action, "");
        }

        /// <summary>Remplit ds par la requête; en erreur, le message est gardé et false rendu.</summary>
        protected bool fa_Remplir_Detail(DataSet ds, string p_Action, string p_Cle, string p_Sql, string p_Table, params (string Nom, eDataType Type, object Valeur)[] p_Parametres)
        {
            claDataAdapter oAdapter = fa_Adaptateur_Lecture(p_Sql, p_Table, p_Parametres);
            // On failure, the caller's key p_Cle goes to f_Catch_Error along with the adapter's
            // SelectText.
            if (oAdapter.Fill(ds)) return true;
            f_Catch_Error(oAdapter.ErrorMsg, oAdapter.SelectText, p_Action, p_Cle);
            return false;
        }

        /// <summary>Exécute la commande; en erreur, le message est gardé et false rendu.</summary>
        protected bool fa_Executer(string p_Action, string p_Cle, string p_Sql, params (string Nom, eDataType Type, object Valeur)[] p_Parametres)
        {
            claDataCommand oCommand = fa_Commande(p_Sql, p_Parametres);
            if (oCommand.ExecuteNonQuery()) return true;
            f_Catch_Error(oCommand.ErrorMsg, oCommand.CommandText, p_Action, p_Cle);
            return false;
        }

        /// <summary>Lit une valeur (Nothing si aucune ligne); en erreur, le message est gardé et false rendu.</summary>
        protected bool fa_Lire_Valeur(out object p_Valeur, string p_Action, string p_Cle, string p_Sql, params (string Nom, eDataType Type, object Valeur)[] p_Parametres)
        {
            claDataCommand oCommand = fa_Commande(p_Sql, p_Parametres);
            // Setting p_Valeur to null first gives the out parameter a value on every path,
            // including the early failure return.
            p_Valeur = null;
            if (!oCommand.ExecuteScalar())
            {
                f_Catch_Error(oCommand.ErrorMsg, oCommand.CommandText, p_Action, p_Cle);
                return false;
            }
            // A missing row (NotFound) and a database NULL both leave p_Valeur null. For example,
            // a MAX over no rows returns DBNull and ends as null.
            if (!oCommand.NotFound && !Convert.IsDBNull(oCommand.Result)) p_Valeur = oCommand.Result;
            return true;
        }

        /// <summary>Compte les lignes rendues par la requête dans Result_Count.</summary>
        protected bool fa_Compter(string p_Action, string p_Cle, string p_Sql, params (string Nom, eDataType Type, object Valeur)[] p_Parametres)
        {
            f_Raz_Result();
            // The count is zeroed after f_Raz_Result, so a failed query or a null scalar leaves 0.
            // Convert.ToInt32 accepts any numeric scalar: a COUNT(*) of 5 gives 5, and a value
            // above Int32.MaxValue throws OverflowException.
            _Result_Count = 0;
            if (!fa_Lire_Valeur(out object oValeur, p_Action, p_Cle, p_Sql, p_Parametres)) return false;
            if (oValeur != null) _Result_Count = Convert.ToInt32(oValeur);
            return true;
        }

        /// <summary>Lit un identifiant dans Result_Id (0 si aucune ligne).</summary>
        protected bool fa_Lire_Id(string p_Action, string p_Cle, string p_Sql, params (string Nom, eDataType Type, object Valeur)[] p_Parametres)
        {
            f_Raz_Result();
            // Same pattern as fa_Compter, applied to _Result_Id: a failure, no row or a NULL
            // leaves 0, and a numeric scalar such as 17 gives 17.
            _Result_Id = 0;
            if (!fa_Lire_Valeur(out object oValeur, p_Action, p_Cle, p_Sql, p_Parametres)) return false;
            if (oValeur != null) _Result_Id = Convert.ToInt32(oValeur);
            return true;
        }
    }
}
