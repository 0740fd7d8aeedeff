using System.Windows;
using System.Windows.Controls;

using ReflexCube;
using ReflexClient.Fenetres;
using ReflexClient.Panels;

using WebResModuleParameters = ReflexClient.Asy.WebResParametersDico;

namespace ReflexClient.Views
{
    /// <summary>
    /// Classe correspondante aux vues calculées de type Configuration
    /// </summary>
    public class viewListeSocietesConfig : viewListeDonneesConfig
    {

        protected override void Controle_Initialiser_Heritage()
        {
            panFiltresRapides = new panFiltreRapideSocietes();
            this.panFiltresRapides.Initialiser(this);
        }

        protected override void Ajouter_Liste_Colonnes_Expert_Heritage(WinDialogEditeurSQL p_frm)
        {
            p_frm.AddColumnList(WebResModuleParameters.Get("ZLCUOYT")/*SRF_CAFP055 dbo*/, WebResModuleParameters.Get("GDOOGNM")/*Champs de la table*/, _oBaseCliente.Fill_Liste_Colonnes(WebResModuleParameters.Get("ZLCUOYT")/*SRF_CAFP055 dbo*/));
        }
    }

    /// <summary>
    /// Classe correspondante aux vues calculées de type Configuration
    /// </summary>
    public class viewListeContactsConfig : viewListeDonneesConfig
    {
        protected override void Controle_Initialiser_Heritage()
        {
            panFiltresRapides = new panFiltreRapideSocietes();
            this.panFiltresRapides.Initialiser(this);
        }

        protected override void Ajouter_Liste_Colonnes_Expert_Heritage(WinDialogEditeurSQL p_frm)
        {
            p_frm.AddColumnList(WebResModuleParameters.Get("ZATHEYT")/*SRF_CAFP061 dbo*/, WebResModuleParameters.Get("GAWKTYT")/*Champs de la table*/, _oBaseCliente.Fill_Liste_Colonnes(WebResModuleParameters.Get("ZATHEYT")/*SRF_CAFP061 dbo*/));
            p_frm.AddColumnList(WebResModuleParameters.Get("VBTVYT")/*SRF_CAFP018 dbo*/, WebResModuleParameters.Get("QBWPZBYT")/*Champs de la table*/, _oBaseCliente.Fill_Liste_Colonnes(WebResModuleParameters.Get("VBTVYT")/*SRF_CAFP018 dbo*/));
        }
    }

    /// <summary>
    /// Classe correspondante aux vues calculées de type Configuration
    /// </summary>
    public class viewListeGroupesConfig : viewListeDonneesConfig
    {
        protected override void Controle_Initialiser_Heritage()
        {
            panFiltresRapides = new panFiltreRapideGroupes();
            this.panFiltresRapides.Initialiser(this);
        }

        protected override void Ajouter_Liste_Colonnes_Expert_Heritage(WinDialogEditeurSQL p_frm)
        {
            p_frm.AddColumnList(WebResModuleParameters.Get("ZGCTEYT")/*SRF_CAFP053 dbo*/, WebResModuleParameters.Get("VAFLYT")/*Champs de la table*/, _oBaseCliente.Fill_Liste_Colonnes(WebResModuleParameters.Get("ZGCTEYT")/*SRF_CAFP053 dbo*/));
        }
    }

    /// <summary>
    /// Classe correspondante aux vues calculées de type Configuration
    /// </summary>
    public class viewListeOpportunitesConfig : viewListeDonneesConfig
    {
        protected override void Controle_Initialiser_Heritage()
        {
            panFiltresRapides = new panFiltreRapideOpportunites();
            this.panFiltresRapides.Initialiser(this);
        }

        protected override void Ajouter_Liste_Colonnes_Expert_Heritage(WinDialogEditeurSQL p_frm)
        {
            p_frm.AddColumnList(WebResModuleParameters.Get("VAFSYT")/*SRF_CAFP057 dbo*/, WebResModuleParameters.Get("QATZCYT")/*Champs de la table*/, _oBaseCliente.Fill_Liste_Colonnes(WebResModuleParameters.Get("VAFSYT")/*SRF_CAFP057 dbo*/));
            p_frm.AddColumnList(WebResModuleParameters.Get("XBEA")/*SRF_ETAT_AFFAIRE dbo*/, WebResModuleParameters.Get("XBBAYT")/*Champs de la table*/, _oBaseCliente.Fill_Liste_Colonnes(WebResModuleParameters.Get("XBEA")/*SRF_ETAT_AFFAIRE dbo*/));
        }
    }

    /// <summary>
    /// Classe correspondante aux vues calculées de type Configuration
    /// </summary>
    public class viewListeNotesConfig : viewListeDonneesConfig
    {
        protected override void Controle_Initialiser_Heritage()
        {
            panFiltresRapides = new panFiltreRapideNotes();
            this.panFiltresRapides.Initialiser(this);
        }

        protected override void Ajouter_Liste_Colonnes_Expert_Heritage(WinDialogEditeurSQL p_frm)
        {
            p_frm.AddColumnList(WebResModuleParameters.Get("GATAYT")/*SRF_CAFP051 dbo*/, WebResModuleParameters.Get("GAYWYT")/*Champs de la table*/, _oBaseCliente.Fill_Liste_Colonnes(WebResModuleParameters.Get("GATAYT")/*SRF_CAFP051 dbo*/));
        }
    }

    /// <summary>
    /// Classe correspondante aux vues calculées de type Configuration
    /// </summary>
    public class viewListeRdvConfig : viewListeDonneesConfig
    {
        protected override void Controle_Initialiser_Heritage()
        {
            panFiltresRapides = new panFiltreRapideRdv();
            this.panFiltresRapides.Initialiser(this);
        }

        protected override void Ajouter_Liste_Colonnes_Expert_Heritage(WinDialogEditeurSQL p_frm)
        {
            p_frm.AddColumnList(WebResModuleParameters.Get("GEEXYT")/*SRF_CAFP059 dbo*/, WebResModuleParameters.Get("XGJYT")/*Champs de la table*/, _oBaseCliente.Fill_Liste_Colonnes(WebResModuleParameters.Get("GEEXYT")/*SRF_CAFP059 dbo*/));
            p_frm.AddColumnList(WebResModuleParameters.Get("GFFBYT")/*SRF_CAFP023 dbo*/, WebResModuleParameters.Get("ZATCYT")/*Champs de la table*/, _oBaseCliente.Fill_Liste_Colonnes(WebResModuleParameters.Get("GFFBYT")/*SRF_CAFP023 dbo*/));
        }
    }

    /// <summary>
    /// Classe correspondante aux vues calculées de type Configuration
    /// </summary>
    public class viewListeTachesConfig : viewListeDonneesConfig
    {
        protected override void Controle_Initialiser_Heritage()
        {
            panFiltresRapides = new panFiltreRapideTaches();
            this.panFiltresRapides.Initialiser(this);
        }

        protected override void Ajouter_Liste_Colonnes_Expert_Heritage(WinDialogEditeurSQL p_frm)
        {
            p_frm.AddColumnList(WebResModuleParameters.Get("GGFQYT")/*SRF_CAFP049 dbo*/, WebResModuleParameters.Get("GGSJYT")/*Champs de la table*/, _oBaseCliente.Fill_Liste_Colonnes(WebResModuleParameters.Get("GGFQYT")/*SRF_CAFP049 dbo*/));
            p_frm.AddColumnList(WebResModuleParameters.Get("FCLYT")/*SRF_CAFP030 dbo*/, WebResModuleParameters.Get("RSYT")/*Champs de la table*/, _oBaseCliente.Fill_Liste_Colonnes(WebResModuleParameters.Get("FCLYT")/*SRF_CAFP030 dbo*/));
        }
    }

    /// <summary>
    /// Classe correspondante aux vues calculées de type Configuration
    /// </summary>
    public class viewListeAbsencesConfig : viewListeDonneesConfig
    {
        protected override void Controle_Initialiser_Heritage()
        {
            panFiltresRapides = new panFiltreRapideAbsences();
            this.panFiltresRapides.Initialiser(this);
        }

        protected override void Ajouter_Liste_Colonnes_Expert_Heritage(WinDialogEditeurSQL p_frm)
        {
            p_frm.AddColumnList(WebResModuleParameters.Get("GPOVYT")/*SRF_CAFP001 dbo*/, WebResModuleParameters.Get("UFYT")/*Champs de la table*/, _oBaseCliente.Fill_Liste_Colonnes(WebResModuleParameters.Get("GPOVYT")/*SRF_CAFP001 dbo*/));
        }
    }

    /// <summary>
    /// Classe correspondante aux vues calculées de type Configuration
    /// </summary>
    public class viewListeAnnoncesConfig : viewListeDonneesConfig
    {
        protected override void Controle_Initialiser_Heritage()
        {
            panFiltresRapides = new panFiltreRapideAnnonces();
            this.panFiltresRapides.Initialiser(this);
        }

        protected override void Ajouter_Liste_Colonnes_Expert_Heritage(WinDialogEditeurSQL p_frm)
        {
            p_frm.AddColumnList(WebResModuleParameters.Get("GBAPYT")/*SRF_CAFP008 dbo*/, WebResModuleParameters.Get("VHFWYT")/*Champs de la table*/, _oBaseCliente.Fill_Liste_Colonnes(WebResModuleParameters.Get("GBAPYT")/*SRF_CAFP008 dbo*/));
        }
    }
}
