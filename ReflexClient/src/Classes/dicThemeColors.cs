/*
 * Maps the fixed set of theme color names used as keys to labels fetched from the ClaLocalisation
 * instance given to the constructor, all of them loaded once at construction. GetLabel turns a
 * stored color name into its label for display, and gives back any name it does not know
 * unchanged, so callers always get a displayable string.
 */
using System.Collections.Generic;
using ReflexClient.Properties;
using CalreVo.Kernel;
namespace ReflexClient.Classes
{ /// <summary> /// Association des couleurs de thèmes avec leurs libellés
  /// <para>Addition:22/11/2017</para>
  /// <para>Modification:22/11/2017</para>
  /// <para>Création:22/11/2017</para>
  /// </summary>
public class dicThemeColors:Dictionary<string, string>
{public dicThemeColors(ClaLocalisation p_oLocal)//constructeur
    {
        // Dictionary.Add throws ArgumentException on a key already present, so each new color must
        // use a name not yet listed; the text passed for each key is the English name with an
        // empty argument array.
        Add("Amber", p_oLocal.GetText(Asy.IdRes, "72021", "Amber", new string[] { }));
        Add("Blue", p_oLocal.GetText(Asy.IdRes, "37475", "Blue", new string[] { }));
        Add("Cobalt", p_oLocal.GetText(Asy.IdRes, "76245", "Cobalt", new string[] { }));
        Add("Crimson", p_oLocal.GetText(Asy.IdRes, "43239", "Crimson", new string[] { }));
        Add("Cyan", p_oLocal.GetText(Asy.IdRes, "41834", "Cyan", new string[] { }));
        Add("Emerald", p_oLocal.GetText(Asy.IdRes, "43325", "Emerald", new string[] { }));
        Add("Green", p_oLocal.GetText(Asy.IdRes, "38017", "Green", new string[] { }));
        Add("Indigo", p_oLocal.GetText(Asy.IdRes, "43191", "Indigo", new string[] { })); 
        Add("Lime", p_oLocal.GetText(Asy.IdRes, "37706", "Lime", new string[] { }));
        Add("Magenta", p_oLocal.GetText(Asy.IdRes, "73751", "Magenta", new string[] { })); 
        Add("Mauve", p_oLocal.GetText(Asy.IdRes, "73506", "Mauve", new string[] { }));
        Add("Olive", p_oLocal.GetText(Asy.IdRes, "40320", "Olive", new string[] { }));
        Add("Orange", p_oLocal.GetText(Asy.IdRes, "37285", "Orange", new string[] { }));
        Add("Pink", p_oLocal.GetText(Asy.IdRes, "41842", "Pink", new string[] { }));
        Add("Purple", p_oLocal.GetText(Asy.IdRes, "37959", "Purple", new string[] { }));
        Add("Red", p_oLocal.GetText(Asy.IdRes, "41835", "Red", new string[] { }));
        Add("Sienna", p_oLocal.GetText(Asy.IdRes, "72215", "Sienna", new string[] { }));
        Add("Steel", p_oLocal.GetText(Asy.IdRes, "39361", "Steel", new string[] { }));
        Add("Taupe", p_oLocal.GetText(Asy.IdRes, "40031", "Taupe", new string[] { }));
        Add("Teal", p_oLocal.GetText(Asy.IdRes, "42861", "Teal", new string[] { }));
        Add("Violet", p_oLocal.GetText(Asy.IdRes, "43954", "Violet", new string[] { }));
    }

        /// <summary>
        /// Fonction qui retourne le label de la couleur passée en paramètre / ou le paramètre s'il n'existe pas dans la liste
        /// <para>Addition:22/11/2017</para>
        /// <para>Modification:22/11/2017</para>
        /// <para>Création:22/11/2017</para>
        /// </summary>
        /// <param name="p_ColorName"></param>
        /// <returns>string</returns>
        public string GetLabel(string p_ColorName)
        {
            // The lookup uses the default case-sensitive string comparer, so GetLabel("amber")
            // returns "amber" and an unlisted name such as "Black" returns "Black"; a null name
            // makes ContainsKey throw ArgumentNullException.
            return this.ContainsKey(p_ColorName) ? this[p_ColorName] : p_ColorName;
        }
    }
}
