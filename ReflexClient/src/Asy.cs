namespace ReflexClient
{
    public class Asy
    {
        // ReSharper disable once UnusedMember.Global
        public static int IdRes { get; }

        // Hidden-string helpers: the resource id of the numbered texts "on the line", and the name of
        // the notes' soundex column. They decode nothing: the id is the default one, the name is
        // the member's own.
        public static int SurLaLigne { get; }
        public const string stESP = "stESP";

        // Text keys of the synchronisation messages (MainViewModel.SynchroEtapes): GetText shows the text given
        // beside the key while the resource has none.
        public const string XML_SU = "XML_SU";
        public const string XML_UoY = "XML_UoY";
        public const string XML_PoFIU = "XML_PoFIU";
        public const string XML_doooRIU = "XML_doooRIU";
        public const string XML_IUoYo = "XML_IUoYo";
        public const string XML_SYoYOk = "XML_SYoYOk";
        public const string XML_SAoYOk = "XML_SAoYOk";
        public const string XML_SAioAT = "XML_SAioAT";
        public const string XML_SAoAScs = "XML_SAoAScs";
        public const string XML_SAsStSCrAoAC = "XML_SAsStSCrAoAC";

        // Text given beside a key whose text is not in the sources: none, so GetText shows the key.
        public const string Valeur = "";

        // Hidden-string helper: WebResParametersDico.Get(code) stands for a text hidden under a
        // code. It decodes nothing: it returns its argument unchanged.
        public static class WebResParametersDico
        {
            public static string Get(string p_Code)
            {
                return p_Code;
            }
        }
    }
}
