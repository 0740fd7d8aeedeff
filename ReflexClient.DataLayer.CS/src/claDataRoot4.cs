using System;
using System.Windows;


namespace ReflexClient.DataLayer
{
    /// <summary>
    /// Data Root version 4
    /// </summary>
    public abstract class claDataRoot4
    {
        protected string _ErrorMsg;
        protected string _LastRequest;

        public claDataRoot4()
        {
        }

        #region Gestion des erreurs

        /// <summary>
        /// Message d'erreur de la dernière action effectuée en base de donnée
        /// </summary>
        public string ErrorMsg
        {
            get { return _ErrorMsg; }
        }

        /// <summary>
        /// Dernière action SQL effectuée en base de donnée
        /// </summary>
        public string LastRequest
        {
            get { return _LastRequest; }
        }

        /// <summary>
        /// Récupère un message d'erreur et prépare le retour en erreur de la fonction courante, en convertissant l'exception
        /// Sert à terminer la fonction d'appel en cours comportant le try (mais le finally est bien exécuté)
        /// </summary>
        /// <param name="p_ErrorMsg"></param>
        /// <param name="p_Key"></param>
        protected void f_Throw_Error(string p_ErrorMsg, string p_Request, string p_Action, string p_Key)
        {
            f_Catch_Error(p_ErrorMsg, p_Request, p_Action, p_Key);
            throw new Exception(_ErrorMsg);
        }

        protected void f_Catch_Error(string p_ErrorMsg, string p_Request, string p_Step, string p_Key)
        {
            this._ErrorMsg = this.GetType().ToString() + " >> " + p_Step + ":";
            this._LastRequest = p_Request;
            if (!String.IsNullOrEmpty(p_Key))
                this._ErrorMsg += " >> Clé de l'enregistrement : " + p_Key;
            if (!String.IsNullOrEmpty(this._LastRequest))
                this._ErrorMsg += System.Environment.NewLine + "Requête ayant généré l'erreur : " + this._LastRequest;
            this._ErrorMsg += System.Environment.NewLine + p_ErrorMsg;
        }

        /// <summary>
        /// Effacer les stocks de message d'erreur et de la dernière requete
        /// </summary>
        protected virtual void f_Raz_Result()
        {
            _ErrorMsg = "";
            _LastRequest = "";
        }
        #endregion
    }
}
