/*
 * Opens records in the single default frmDetailOpport form from the main view.
 * Opport_Ouvrir_Detail checks the CRM lock and plugs the form, creating it when needed and passing
 * it the company and contact lists. It then fills the navigation list, clears the three forced id
 * fields, configures the form for a new or an existing record, and shows it.
 * Opport_show_formulaire_detail needs the plug step first, since it reads DefInstance unchecked.
 */
using System;
using System.Linq;
using ReflexClient.Common;
using ReflexClient.WinForm;

namespace ReflexClient
{
    public partial class MainViewModel
    {
        public void Opport_plug_formulaire_detail()
        {
            if (frmDetailOpport.DefInstance == null)
            {
                new frmDetailOpport().Formulaire_Initialiser(_oBag, WinUser, _oBaseCliente);
            }
            // Reassigned on every call, so a reused form also sees the current list datasets.
            frmDetailOpport.DefInstance.ds_ListeSociete = ds_ListeSociete;
            frmDetailOpport.DefInstance.ds_ListeContact = ds_ListeContact;            
        }
        
        public void Opport_show_formulaire_detail()
        {            
            // A minimized form is restored rather than shown again, and either way it is brought
            // to the front.
            if (frmDetailOpport.DefInstance.WindowState == System.Windows.Forms.FormWindowState.Minimized)
            {
                frmDetailOpport.DefInstance.WindowState = System.Windows.Forms.FormWindowState.Normal;
            }
            else
            {
                frmDetailOpport.DefInstance.Show();
            }
            frmDetailOpport.DefInstance.BringToFront();
        }
        
        public void Opport_Ouvrir_Detail(ActionRequestEventArgs p_Selection)
        {
            int Pos_Opport;

            // When the CRM lock check fails, nothing is plugged or shown.
            if (Synchronisation_Controler_Verrou_CRM(false) == false) return;
                                
            //Plugage formulaire de détail
            Opport_plug_formulaire_detail();
         
            //Préparation navigation...
            switch (p_Selection.Action)
            {
                case eActionRequest.None:
                    frmDetailOpport.DefInstance._oNavigation.Reset(0);
                    // The forced ids are zeroed in both branches before Formulaire_Configurer, so
                    // values from an earlier call never carry over.
                    frmDetailOpport.DefInstance._Id_Societe_Forcee = 0;
                    frmDetailOpport.DefInstance._Id_Contact_Force = 0;
                    frmDetailOpport.DefInstance._Id_Etablis_Force = 0;
                    if (frmDetailOpport.DefInstance.Formulaire_Configurer(eModeSaisie.Nouvel_Enrg) == false) return;
                    Opport_show_formulaire_detail();
                    return;
                default:
                    frmDetailOpport.DefInstance._oNavigation.Reset(p_Selection.ItemList.Count);
                    // For ids 3, 8, 8 with 8 selected, Index ends at 2 because the last match
                    // wins. With no match, Index keeps what Reset left.
                    Pos_Opport = -1;
                    if (p_Selection.ItemList.Count > 0)
                    {
                        foreach (claElement oRow in p_Selection.ItemList)
                        {
                            Pos_Opport++;
                            frmDetailOpport.DefInstance._oNavigation.Add(oRow.Id);
                            if (oRow.Id == p_Selection.Id_Selected)
                            {
                                frmDetailOpport.DefInstance._oNavigation.Index = Pos_Opport;
                            }
                        }
                    }
                    else
                    {
                        frmDetailOpport.DefInstance._oNavigation.Add(p_Selection.Id_Selected);
                        frmDetailOpport.DefInstance._oNavigation.Index = 0;
                    }
                    frmDetailOpport.DefInstance._Id_Societe_Forcee = 0;
                    frmDetailOpport.DefInstance._Id_Etablis_Force = 0;
                    frmDetailOpport.DefInstance._Id_Contact_Force = 0;
                    break;
            }
            // A false result from configuration leaves the form plugged but not shown.
            if (frmDetailOpport.DefInstance.Formulaire_Configurer(eModeSaisie.Consultation) == false) return;

            Opport_show_formulaire_detail();
        }
    }
}
