using CalreVo.Kernel;

namespace ReflexClient
{
    /// <summary>
    /// Textes désignés par des numéros (clé et texte) : leur table n'est pas dans les sources, ils
    /// restent vides comme un texte numéroté sans texte (ClaLocalisation.GetText).
    /// </summary>
    internal static class claTextesNumerotes
    {
        /// <summary>Clé et texte numérotés, puis les paramètres.</summary>
        public static string GetText(this ClaLocalisation p_Local, int p_IdRes, int p_Cle, int p_Texte, params object[] p_Parametres)
        {
            return p_Local.GetText(p_IdRes, p_Cle, "", p_Parametres);
        }

        /// <summary>Clé et texte numérotés sans ressource.</summary>
        public static string GetText(this ClaLocalisation p_Local, int p_Cle, int p_Texte)
        {
            return p_Local.GetText(Asy.IdRes, p_Cle, "");
        }

        /// <summary>Texte numéroté d'un objet (eLibelleObjet), puis les paramètres.</summary>
        public static string GetText(this ClaLocalisation p_Local, int p_IdRes, int p_Cle, eLibelleObjet p_Objet, params object[] p_Parametres)
        {
            return p_Local.GetText(p_IdRes, p_Cle, "", p_Parametres);
        }

        /// <summary>Texte numéroté d'un objet et d'une rubrique, puis les paramètres.</summary>
        public static string GetText(this ClaLocalisation p_Local, int p_IdRes, int p_Cle, eLibelleObjet p_Objet, eLibelleRubrique p_Rubrique, params object[] p_Parametres)
        {
            return p_Local.GetText(p_IdRes, p_Cle, "", p_Parametres);
        }

        /// <summary>Clé et texte désignés par eLibelle : sans leur texte, la clé (son nom) comme GetText.</summary>
        public static string GetText(this ClaLocalisation p_Local, int p_IdRes, eLibelle p_Cle, eLibelle p_Texte, params object[] p_Parametres)
        {
            return p_Local.GetText(p_IdRes, p_Cle.ToString(), "", p_Parametres);
        }
    }
}
