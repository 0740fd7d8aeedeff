/*
 * Builds parts of the main window's bars: a status popup that lists the database, server,
 * versions, user and environment as text lines, and one application-bar radio button for each page
 * the view model says the user may open.
 */
using System.Windows;
using System.Windows.Controls;
using CalreVo.Wpf;
using MahApps.Metro.IconPacks;
using ReflexClient.Common;

namespace ReflexClient
{
    public partial class MainWindow
    {
        /// <summary>
        /// The base popup of the status bar: the database, its server and version, the program
        /// version and the connected user.
        /// </summary>
        private void Statut_Base_Charger()
        {
            // A new panel is built on each call and replaces the popup content, so repeated calls
            // do not duplicate lines.
            StackPanel oPanel = new StackPanel() { Margin = new Thickness(10) };

            Statut_Base_Ajouter(oPanel, _oLocal.GetText(Asy.IdRes, "Statut_Base_Description", "Base"), _oBaseCliente.Registry_Cli_Base_Description);
            Statut_Base_Ajouter(oPanel, _oLocal.GetText(Asy.IdRes, "Statut_Base_Nom", "Nom"), _oBaseCliente.Nom_BaseClient);
            Statut_Base_Ajouter(oPanel, _oLocal.GetText(Asy.IdRes, "Statut_Base_Serveur", "Serveur"), _oBaseCliente.Registry_Srv_Host);
            Statut_Base_Ajouter(oPanel, _oLocal.GetText(Asy.IdRes, "Statut_Base_Version", "Version de la base"), _oBaseCliente.Registry_Version_Base);
            Statut_Base_Ajouter(oPanel, _oLocal.GetText(Asy.IdRes, "Statut_Base_Application", "Version"), claGlobalInfo.Version_Produit);
            Statut_Base_Ajouter(oPanel, _oLocal.GetText(Asy.IdRes, "Statut_Base_Utilisateur", "Utilisateur"), _oBag.UserInfo.Nom_Prenom + " (" + _oBag.UserInfo.Login + ")");
            Statut_Base_Ajouter(oPanel, _oLocal.GetText(Asy.IdRes, "Statut_Base_Environnement", "Environnement"), _oBag.UserInfo.Lib_Env);

            _popup_base.Content = oPanel;
        }

        private static void Statut_Base_Ajouter(StackPanel p_Panel, string p_Libelle, string p_Valeur)
        {
            // Each line reads "label : value"; a null value is joined as empty text.
            p_Panel.Children.Add(new TextBlock() { Text = p_Libelle + " : " + p_Valeur, Margin = new Thickness(0, 2, 0, 2) });
        }

        /// <summary>
        /// One button of the application bar for each page the user may open (MainViewModel's
        /// pages); its key is the page, as OPP_AppBarRadioButton_CheckedChanged expects.
        /// </summary>
        private void OPP_Generer_Pages()
        {
            // Buttons are added in the order Pages_Utilisateur yields.
            foreach (global::ePage v_Page in _oMainViewModel.Pages_Utilisateur)
            {
                // The label is looked up under "Page_" plus the page name, with the page name
                // itself as default text; for example pageSociete uses the key "Page_pageSociete".
                MetroAppRadioButton v_Bouton = new MetroAppRadioButton() { Text = _oLocal.GetText(Asy.IdRes, "Page_" + v_Page.ToString(), v_Page.ToString(), new string[] { }), MinWidth = _iSizeMini_Metro_Ligth_Button };
                v_Bouton.SetValue(MetroBaseBar.KeyProperty, v_Page);
                v_Bouton.SetIcon(new PackIconMaterial() { Kind = PackIconMaterialKind.Hexagram, Width = _iSizeMini_OPP_Button, Height = _iSizeMini_OPP_Button });
                this._AppBar.LeftItems.Add(v_Bouton);
            }
        }
    }
}
