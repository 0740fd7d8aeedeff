using System.Windows;
using System.Windows.Controls;
using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.ViewModels;
using ReflexClient.Views;

namespace ReflexClient.Panels
{
    /// <summary>
    /// Bulle d'une annonce de l'agenda : son titre, ses dates et sa description, lus par le modèle de
    /// vue de la fiche (comme la bulle d'un rendez-vous).
    /// </summary>
    public class panToolTipAnnonce : PanelBase
    {
        public panToolTipAnnonce(viewBase p_viewBase, ClaAppLayer p_baseCliente, ToolTipRequestEventArgs p_args)
        {
            Initialiser(p_viewBase, p_baseCliente);

            var oViewModel = new VM_DetailAnnonce(_oBag, p_baseCliente, (short)p_args.Id_Parent);
            oViewModel.OnLoad();
            if (!oViewModel.Initialiser_vers_Model(p_args.Id_Selected))
                return;

            Content = panToolTipAgenda.Lignes(oViewModel.Model.Titre, oViewModel.Model.TextDatesDebFin, oViewModel.Model.Description);
        }

        public override void Localiser() { }

        public override void Charger() { }
    }

    /// <summary>
    /// Bulle d'une absence de l'agenda : son complément public, ses dates et son titre privé, lus par
    /// le modèle de vue de la fiche.
    /// </summary>
    public class panToolTipAbsence : PanelBase
    {
        public panToolTipAbsence(viewBase p_viewBase, ClaAppLayer p_baseCliente, ToolTipRequestEventArgs p_args)
        {
            Initialiser(p_viewBase, p_baseCliente);

            var oViewModel = new VM_DetailAbsence(_oBag, p_baseCliente, (short)p_args.Id_Parent);
            oViewModel.New_Model_Absence();
            if (!oViewModel.New_Model(p_args.Id_Selected))
                return;

            Content = panToolTipAgenda.Lignes(oViewModel.Model.ComplementPublic, oViewModel.Model.TextDatesDebFin, oViewModel.Model.TitrePrive);
        }

        public override void Localiser() { }

        public override void Charger() { }
    }

    internal static class panToolTipAgenda
    {
        /// <summary>Les lignes de texte de la bulle, l'une sous l'autre</summary>
        public static StackPanel Lignes(params string[] p_Lignes)
        {
            var oPanel = new StackPanel { Margin = new Thickness(5) };
            foreach (string sLigne in p_Lignes)
            {
                if (!string.IsNullOrEmpty(sLigne))
                    oPanel.Children.Add(new TextBlock { Text = sLigne, TextWrapping = TextWrapping.Wrap });
            }
            return oPanel;
        }
    }
}
