using System.Linq;
using System.Windows.Controls;

namespace ReflexClient
{
    public static class ContextMenuExtensions
    {
        /// <summary>Option du menu portant ce nom (null si aucune).</summary>
        public static MenuItem GetItemByName(this ItemsControl p_Menu, string p_Nom)
        {
            return p_Menu.Items.OfType<MenuItem>().FirstOrDefault(m => m.Name == p_Nom);
        }
    }
}
