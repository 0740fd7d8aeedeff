namespace ReflexClient.AppLayer
{
    /// <summary>Champs de la liste paramétrable des tâches (noms des champs de sa configuration).</summary>
    public static class TACHE
    {
        public const string dt_DateDebut_Local = "dt_DateDebut_Local";
        public const string Sujet = "Sujet";
        public const string Classification = "Classification";
        public const string TacheType = "TacheType";
        public const string Nom_Users_Destinataire = "Nom_Users_Destinataire";
        public const string Nom_Users_Relatif = "Nom_Users_Relatif";
        public const string PriorityTache = "PriorityTache";
        public const string StatusTache = "StatusTache";
        public const string DateDebut = "DateDebut";
    }

    /// <summary>Champs de la liste paramétrable des sociétés (noms des champs de sa configuration).</summary>
    public static class SOCIE
    {
        public const string ID_SOCIETE = "ID_SOCIETE";
        public const string SO_Id = "SO_Id";
        public const string SO_Societe = "SO_Societe";
        public const string SO_PaysRegion = "SO_PaysRegion";
        public const string SO_Telephone = "SO_Telephone";
        public const string SO_Fax = "SO_Fax";
        public const string SO_Portable = "SO_Portable";
        public const string SO_Website = "SO_Website";
    }
}
