using System;
using ReflexClient.Common;

namespace ReflexClient.Classes
{
    /// <summary>Lookups on ListOfElement the client calls as members.</summary>
    public static class ListOfElementExtensions
    {
        /// <summary>The label of the element with this code (case ignored), when there is one.</summary>
        public static bool TryGetLibelle(this ListOfElement p_Liste, string p_Code, ref string p_Libelle)
        {
            foreach (claElement l_Element in p_Liste)
            {
                if (string.Compare(l_Element.Code, p_Code, StringComparison.OrdinalIgnoreCase) == 0)
                {
                    p_Libelle = l_Element.Libelle;
                    return true;
                }
            }
            return false;
        }
    }
}
