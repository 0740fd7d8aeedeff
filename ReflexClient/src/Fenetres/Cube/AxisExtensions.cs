using System.Windows;
using LiveCharts.Wpf;

namespace ReflexClient.Fenetres.Cube
{
    public static class AxisExtensions
    {
        /// <summary>Décale le titre de l'axe vers la gauche (marge gauche de l'axe, négative vers la gauche).</summary>
        public static void SetTitleLeft(this Axis p_Axe, double p_Gauche)
        {
            p_Axe.Margin = new Thickness(p_Gauche, p_Axe.Margin.Top, p_Axe.Margin.Right, p_Axe.Margin.Bottom);
        }
    }
}
