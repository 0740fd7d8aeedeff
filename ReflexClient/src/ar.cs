// Hidden-string helper: the first commit's calls ar.a(text, code) stand for texts hidden under a
// code. This helper decodes nothing: it returns its text argument unchanged.
// ReSharper disable once InconsistentNaming
internal static class ar
{
    public static string a(string p_Texte, int p_Code)
    {
        return p_Texte;
    }
}
