/*
 * Holds the audit columns shared by CRM entity models: who created and last modified a record,
 * with display names and timestamps, plus a cancelled flag. Every property carries
 * NoChangeControl, and none has logic of its own.
 */
using System;

namespace ReflexClient.Models.CRM
{
    public class modelEntiteBase : modelBase
    {
        public modelEntiteBase()
        {
        }

        #region ColumnsFromEntiteBase

        [NoChangeControl()]
        public int Id_user_creation { get; set; }
        [NoChangeControl()]
        public int Id_user_modif { get; set; }
        [NoChangeControl()]
        public string Prenom_nom_user_creation { get; set; }
        [NoChangeControl()]
        public string Prenom_nom_user_modif { get; set; }
        [NoChangeControl()]
        public DateTime Date_creation { get; set; }
        [NoChangeControl()]
        public DateTime Date_modif { get; set; }
        [NoChangeControl()]
        public bool Annule { get; set; }

        #endregion
    }
}
