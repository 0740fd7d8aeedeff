namespace ReflexClient.Common
{
    /// <summary>Resource id passed to the translation calls of the parts (no resource file in the sources: 0).</summary>
    public static class Asy
    {
        public static int IdRes { get; set; } = 0;
    }

    /// <summary>Codes of the messages shown through claLangue.GetText.</summary>
    public enum eCode
    {
        NS06302_Erreur_deserialisation_fichier_vehicule
    }

    /// <summary>The application's shared translator.</summary>
    public static class claLangue
    {
        public static CalreVo.Kernel.ClaLocalisation Instance { get; set; } = new CalreVo.Kernel.ClaLocalisation();

        /// <summary>Text of a message code (no translation table in the sources: the code's own name, underscores as spaces, without its number).</summary>
        public static string GetText(eCode p_Code)
        {
            string v_Name = p_Code.ToString();
            int v_Pos = v_Name.IndexOf('_');
            return (v_Pos >= 0 ? v_Name.Substring(v_Pos + 1) : v_Name).Replace('_', ' ');
        }
    }

    /// <summary>Progress of a long treatment (synchronisation, consolidation).</summary>
    public delegate void ProcessingStepEventHandler(object sender, ref ProcessingStepEventArgs e);

    /// <summary>Column names of the list of documents.</summary>
    public static class dsListeDoc_Const
    {
        public const string strColId_doc = "id_doc";
    }

    /// <summary>Cube cell styles.</summary>
    public static class cCubeStyle
    {
        public enum EStyle
        {
            Numerique, Monetaire, Clustering, PourCent, Compteur, Date, Decimal, SousTotal, TauxParticipation, Temps
        }
    }
}
