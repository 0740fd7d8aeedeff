// Hidden-string helpers. Each call names its text by a number; the text itself is hidden.
// These classes decode nothing: they give back their text argument unchanged.

internal static class c
{
    public static string ng(string p_Text, int p_Id)
    {
        return p_Text;
    }
}

namespace ReflexClient.DataLayer
{
    internal static class StringTable
    {
        public static string Get(string p_Text, int p_Id)
        {
            return p_Text;
        }
    }
}
