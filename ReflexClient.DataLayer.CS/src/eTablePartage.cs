namespace ReflexClient.DataLayer
{
    /// <summary>
    /// Table du bénéficiaire d'un partage (colonne id_table de crmd_xmldoc_part) : un utilisateur ou un groupe d'utilisateurs.
    /// </summary>
    public enum eTablePartage : byte
    {
        User = 1,
        Groupe_User = 2,
        eUser = User,
        eGroupe = Groupe_User
    }
}
