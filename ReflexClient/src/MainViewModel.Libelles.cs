/*
 * Derives the main window's access flags and labels from the logged-in user, builds the theme and
 * accent menus, sets the window title, and switches pages. FormatterLibelles resets every Model
 * access flag and then sets them from the user's profile and privileges. AfficherPage reads those
 * same flags to decide whether a requested page may be shown. FormatterLibelles_Fenetre sets the
 * title and version label, then runs the theme setup and the messenger subscription in that order,
 * inside one trace section. The theme and accent menu actions share two captured locals and fall
 * back to the detected style whenever a lookup returns null.
 */
namespace ReflexClient
{
    using System;
    using System.Linq;
    using System.Runtime.CompilerServices;
    using System.Threading.Tasks;
    using System.Windows;
    using MahApps.Metro;
    using ReflexClient.Classes;
    using ReflexClient.Common;
    using ReflexClient.WinForm;
    using CalreVo.Wpf;
    using CalreVo.Wpf.Metro;

    public partial class MainViewModel : ViewModels.ViewModelBase
    {
        /// <summary>
        /// All access flags are reset first so a reload does not keep rights from the previous
        /// user. Id_User 0 gets only admin access and returns early with an empty environment
        /// label.
        /// </summary>
        private void FormatterLibelles()
        {
            //Module CRM
            Model.Acces_CRM = false;
            Model.Acces_Module_Opportunites = false;
            Model.Acces_Admin = false;
            Model.Acces_Admin_Profils = false;
            Model.Acces_Admin_Users = false;
            Model.Acces_Admin_Param = false;
            Model.Acces_Admin_Champs_param = false;

            //Acces Module Admin 
            if (_oBag.UserInfo.Id_User == (Int16)0)
            {
                Model.Acces_Admin = true;

                Model.Lib_User = _oBag.UserInfo.Nom_Prenom;
                Model.Lib_Login = _oLocal.GetText(Asy.IdRes, "Mode admin de ", "Administration") + " : " + _oBag.UserInfo.Login;
                Model.Lib_Env = "";
                return;
            }

            Model.Acces_CRM = _oBag.UserInfo.Profil_CRM_Acceder;
            if (_oBag.UserInfo.Profil_Autorise_Acces_Module(eModuleCRM.Opportunites))
            {
                Model.Acces_Module_Opportunites = true;
            }

            Model.Acces_Admin_Users = _oBag.UserInfo.Privilege.Get(ePrivilege.Admin_Users);
            // Profile administration follows user administration; no separate privilege is read
            // for it.
            Model.Acces_Admin_Profils = Model.Acces_Admin_Users;
            Model.Acces_Admin_Param = _oBag.UserInfo.Privilege.Get(ePrivilege.Admin_Parametres);
            // Field-parameter administration needs both the parameters privilege and WinUser's
            // admin-only option.
            Model.Acces_Admin_Champs_param = Model.Acces_Admin_Param && WinUser.Option_CRM_Acceder_Admin_Uniquement;
            // Either admin privilege opens the admin module. For example, Admin_Users false and
            // Admin_Parametres true give Acces_Admin true and Acces_Admin_Profils false.
            if ((Model.Acces_Admin_Users || Model.Acces_Admin_Param)) Model.Acces_Admin = true;

            //Module Geoloc 
            if (WinUser.Profil_Geolocalisation) _oBag.UserInfo.Privilege.Get(ePrivilege.Admin_Parametres);

            Model.Lib_User = _oBag.UserInfo.Nom_Prenom;
            Model.Lib_Login = _oLocal.GetText(Asy.IdRes, "Mode admin de ", "Administration") + " : " + _oBag.UserInfo.Login;

            Model.Lib_Env = _oBag.UserInfo.Lib_Env;

            // The mode label depends only on Modification_CRM_Autorisee: false shows the view-mode
            // text, and true shows the edit-mode text.
            if (_oBag.UserInfo.Modification_CRM_Autorisee == false)
            {
                Model.Lib_Mode_saisie = _oLocal.GetText(Asy.IdRes, "Mode consultation", "View mode");
            }
            else
            {
                Model.Lib_Mode_saisie = _oLocal.GetText(Asy.IdRes, "Mode modification", "Edit mode");
            }
        }

        //-----------------------------------------------------------------
        private void FormatterLibelles_Modules()
        {
            // Cube access needs a non-zero user with at least one cube. Cube sync additionally
            // needs consolidation off in the registry or environment 1. For example, with
            // consolidation on and Id_Env 2, cubes are shown but cube sync is not.
            Model.Acces_Cubes = false;
            Model.Acces_Synchro_Cubes = false;
            if (_oBag.UserInfo.Id_User != 0)
                if (WinUser.Liste_Cube_User.Count > 0)
                {
                    Model.Acces_Cubes = true;

                    //Acces Synchro Cube 
                    if (_oBaseCliente.Registry_Srv_Option_Consolidation == false || _oBag.UserInfo.Id_Env == 1) Model.Acces_Synchro_Cubes = true;
                }
        }

        //-----------------------------------------------------------------
        private void FormatterLibelles_Theme()
        {
            // Both menus' actions capture these two locals, so each action overwrites them before
            // applying a style.
            var _ActualTheme = (AppTheme)null;
            var _ActualAccent = (Accent)null;

            Classes.dicThemeColors _dicColor = new Classes.dicThemeColors(_oBag.Local);

            #region "Liste des themes, couleur principale"
            // Choosing a theme renames BaseLight to Light before the lookup. The accent comes from
            // the saved user setting rather than the current accent, and each null lookup falls
            // back to the detected style.
            Model.MetroThemes = Enumerable.Select(ThemeManager.AppThemes, t => new MetroThemeMenuData
            {
                Title = t.Name,
                ChangeAction = () => {
                    var _Style = ThemeManager.DetectAppStyle(Application.Current);

                    string _oLib = t.Name.Replace("BaseLight", "Light");
                    _ActualAccent = ThemeManager.GetAccent(_oBaseCliente.UserBaseSettings.Apparence_Couleur_Accent);
                    if (_ActualAccent == null) _ActualAccent = _Style.Item2;

                    _ActualTheme = ThemeManager.GetAppTheme(_oLib);
                    if (_ActualTheme == null) _ActualTheme = _Style.Item1;

                    ThemeManager.ChangeAppStyle(Application.Current, _ActualAccent, _ActualTheme);
                }
            }).ToList();
            #endregion

            #region "Liste des couleurs principales"
            // Choosing an accent always applies the BaseLight theme. Red and Green are swapped for
            // the Base Red and Base Green accents when those exist; otherwise the chosen accent is
            // kept.
            Model.MetroAccentColors = Enumerable.Select(ThemeManager.Accents, t => new MetroColorMenuData
            {
                Title = t.Name,
                ColorBrush = t.Resources["AccentColorBrush"] as System.Windows.Media.Brush,

                ChangeAction = () => {
                    var _Style = ThemeManager.DetectAppStyle(Application.Current);

                    _ActualAccent = t;

                    _ActualTheme = ThemeManager.GetAppTheme("BaseLight");
                    if (_ActualTheme == null) _ActualTheme = _Style.Item1;

                    string _cStr = t.Name;
                    if (_cStr == "Red") _ActualAccent = ThemeManager.GetAccent("Base Red");
                    else if (_cStr == "Green") _ActualAccent = ThemeManager.GetAccent("Base Green");
                    if (_ActualAccent == null) _ActualAccent = t;

                    ThemeManager.ChangeAppStyle(Application.Current, _ActualAccent, _ActualTheme);
                }
            }).ToList();
            #endregion

            // At startup, BaseLight and the saved accent are applied only when the detected theme
            // or accent differs. Exceptions are ignored, leaving the current style in place.
            var _Actual = ThemeManager.DetectAppStyle(Application.Current);

            if (_Actual.Item1.Name != "BaseLight" || _Actual.Item2.Name != _oBaseCliente.UserBaseSettings.Apparence_Couleur_Accent)
            {
                try
                {
                    _ActualTheme = ThemeManager.GetAppTheme("BaseLight");
                    if (_ActualTheme == null) _ActualTheme = _Actual.Item1;

                    _ActualAccent = ThemeManager.GetAccent(_oBaseCliente.UserBaseSettings.Apparence_Couleur_Accent);
                    if (_ActualAccent == null) _ActualAccent = _Actual.Item2;

                    ThemeManager.ChangeAppStyle(Application.Current, _ActualAccent, _ActualTheme);
                }
                catch { }
            }
        }

        //-----------------------------------------------------------------
        private void Entities_Charger()
        {
            Societe_Charger_Liste();
            Contact_Charger_Liste();
        }

        //-----------------------------------------------------------------
        private void FormatterLibelles_Fenetre()
        {
            string _oLibelle = "";

            _oBag.AddTraceIn("ExecutionApplication");

            // Demo bases append a localized word, add a module suffix only when exactly one of the
            // CRM and Cube demo flags is set, then add " Fin". For example, a CRM-only demo gives
            // " - description - <text> - CRM Fin".
            _oLibelle = " - " + _oBaseCliente.Registry_Cli_Base_Description;
            if (_oBaseCliente.Base_DEMO_CRM == true || _oBaseCliente.Base_DEMO_CUBE == true)
            {
                _oLibelle += " - " + _oLocal.GetText(Asy.IdRes, "version", "");
                if ((_oBaseCliente.Base_DEMO_CRM == true && _oBaseCliente.Base_DEMO_CUBE == false))
                {
                    _oLibelle += " - CRM";
                }
                if ((_oBaseCliente.Base_DEMO_CRM == false && _oBaseCliente.Base_DEMO_CUBE == true))
                {
                    _oLibelle += " - Analysis";
                }
                _oLibelle += " Fin";
            }

            ViewTitle = _oLibelle;
            Model.Lib_Version = _oLocal.GetText(Asy.IdRes, "Version", "Version") + " " + claGlobalInfo.Version_Produit;
            FormatterLibelles_Theme();
            Messenger_Abonner();
            _oBag.AddTraceOut("ExecutionApplication");
        }
            
        //Changement de page
        //-----------------------------------------------------------------
        private void AfficherPage(ePage page)
        {
            WpfHelper.GetOpenWindows();

            // The current page is terminated before the access check, so even a refused request
            // ends it and then falls back to _pageCourante.
            if (CurrentPageViewModel != null)
            {
                CurrentPageViewModel.Terminer();
            }

            bool _IsPageAutorisee;
            // Maps the requested page to the Model flags it needs. Pages not listed, such as
            // Page_Annonces or Page_Agenda, fall to default and are refused.
            switch (page)
            {
                case ePage.Page_Accueil:
                    _IsPageAutorisee = true;
                    break;

                case ePage.Page_Acc_CRM:
                case ePage.Page_CRM_Societe:
                case ePage.Page_CRM_Societe_List:
                case ePage.Page_CRM_Contact_List:
                case ePage.Page_CRM_Contact:
                case ePage.Page_CRM_Champs_Socie:
                case ePage.GROUPES:
                case ePage.NOTES:
                case ePage.AGENDA:
                case ePage.RDV:
                case ePage.TACHES:
                case ePage.ABSENCES:
                case ePage.ANNONCES:
                    _IsPageAutorisee = Model.Acces_CRM;
                    break;

                case ePage.Page_Adm_CRM_Champs_param:
                    _IsPageAutorisee = Model.Acces_CRM && Model.Acces_Admin_Champs_param;
                    break;

                case ePage.Page_CRM_Opportunite_List:
                case ePage.Page_CRM_Opportunite:
                case ePage.Page_Opportunite:
                    _IsPageAutorisee = Model.Acces_CRM && Model.Acces_Module_Opportunites;
                    break;

                case ePage.Page_Cubes:
                    _IsPageAutorisee = Model.Acces_Cubes;
                    break;

                default:
                    _IsPageAutorisee = false;
                    break;
            }

            // The page is shown only if it is both authorized and present in _pages; otherwise the
            // view model for _pageCourante is shown again.
            if (_IsPageAutorisee && _pages.ContainsKey(page))
            {
                CurrentPageViewModel = _pages[page];
            }
            else
            {
                CurrentPageViewModel = _pages[_pageCourante];
            }
        }

        /// <summary>
        /// Runs the forced sync on the thread pool. Being async void, it returns to the caller at
        /// the first await.
        /// </summary>
        public async void Action_Synchroniser_CRM_AutoStart()
        {
            await Task.Run(
                async () =>
                await ExecuterSynchroForceeAsync());

        }
    }

}
