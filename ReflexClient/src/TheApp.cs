// Hidden-string helper: the first commit's calls TheApp.a(code) stand for texts hidden under a
// code, with no text beside it. This helper decodes nothing: it returns an empty text.
// ReSharper disable once InconsistentNaming
internal static class TheApp
{
    public static string a(int p_Code)
    {
        return "";
    }
}
