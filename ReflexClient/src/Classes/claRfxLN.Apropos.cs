using System.Windows;
using CalreVo.Kernel;

namespace ReflexClient.Classes
{
    public partial class claRfxLN
    {
        /// <summary>
        /// The About dialog of CalreVo.Kernel over the licence manager; at the start it lets the
        /// user enter or change the licence (Modifiee then tells the caller).
        /// </summary>
        public void Afficher_Fenetre_Apropos(bool p_Demarrage_Application)
        {
            frmAProposDe v_Fenetre = new frmAProposDe(mykLicenceManager, p_Demarrage_Application);
            v_Fenetre.Texte_Copyright = "2005-2021";
            v_Fenetre.BackColorLogo = System.Drawing.Color.White;
            if (mykLicenceManager.Icon != null)
            {
                v_Fenetre.Logo = mykLicenceManager.Icon.ToBitmap();
                v_Fenetre.IconPng = v_Fenetre.Logo;
            }
            v_Fenetre.DicUrl.Add("ReflexClient", "www.editeur.example");
            v_Fenetre.RechercheMAJActivee = false;
            v_Fenetre.ShowDialog();
            v_Fenetre.Dispose();
        }
    }

    /// <summary>
    /// Made by claRfxLN with the bag and the session's base; nothing else of it is called.
    /// </summary>
    public class VoClaFenSpool
    {
        private readonly ReflexClient.Common.claBag mBag;
        private readonly ReflexClient.AppLayer.ClaAppLayer mBaseCliente;

        public VoClaFenSpool(ReflexClient.Common.claBag p_Bag, ReflexClient.AppLayer.ClaAppLayer p_BaseCliente)
        {
            mBag = p_Bag;
            mBaseCliente = p_BaseCliente;
        }
    }
}
