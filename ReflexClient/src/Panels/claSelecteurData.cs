namespace ReflexClient.Panels
{
    /// <summary>
    /// Elément de liste porté par la bulle de panListeStandard (DataRow de vswToolTip) : les actions
    /// de la bulle (ouvrir, supprimer, favori) le reçoivent en paramètre.
    /// </summary>
    public class claSelecteurData
    {
        public short Id_Table { get; set; }
        public int Id_Element { get; set; }
        public string Libelle { get; set; }
        public bool Est_Favori { get; set; }
        public int Id_Parent { get; set; }
    }
}
