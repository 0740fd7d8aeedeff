namespace ReflexClient.ViewModels
{
    /// <summary>
    /// Sous-domaines des restrictions CRM : ceux que la liste des restrictions propose (1 et 3).
    /// </summary>
    public static class eModuleSousDomaine
    {
        public const byte restriction_filtrage_donnees_societes = 1;
        public const byte restriction_filtrage_donnees_etablis = 3;
    }
}

namespace ReflexClient.Fenetres
{
    /// <summary>
    /// Sous-domaines de restriction des documents et de la comptabilité, que la liste des
    /// restrictions ne propose pas.
    /// </summary>
    public enum eModuleCube : byte
    {
        ged_doc = 2,
        comptabilite = 4
    }
}
