/*
 * Opens and deletes groups from the main view through the single default frmDetailGroupe form.
 * Groupe_Ouvrir_Detail checks the CRM lock and plugs the form, creating it when needed and handing
 * it the company and contact lists. It then fills the form's navigation list, configures it for a
 * new or an existing record, and shows it. Groupe_Supprimer unloads that form when it shows a
 * group being deleted, then deletes each selected group with a fresh claAppGroupe.
 */
using System;
using System.Linq;
using ReflexClient.Common;
using ReflexClient.WinForm;

namespace ReflexClient
{
    public partial class MainViewModel
    {        
        public void Groupe_plug_formulaire_detail()
        {
            if (frmDetailGroupe.DefInstance == null)
            {
                new frmDetailGroupe().Formulaire_Initialiser(_oBag, WinUser, _oBaseCliente);
            }
            // The list datasets are reassigned on every call, so a reused form also gets the
            // current lists.
            frmDetailGroupe.DefInstance.ds_ListeSociete = ds_ListeSociete;
            frmDetailGroupe.DefInstance.ds_ListeContact = ds_ListeContact;            
        }
        
        /// <summary>
        /// Must run after Groupe_plug_formulaire_detail, because DefInstance is read here without a
        /// null check. A minimized form is restored instead of shown, and either way it is brought
        /// to the front.
        /// </summary>
        public void Groupe_show_formulaire_detail()
        {            
            if (frmDetailGroupe.DefInstance.WindowState == System.Windows.Forms.FormWindowState.Minimized)
            {
                frmDetailGroupe.DefInstance.WindowState = System.Windows.Forms.FormWindowState.Normal;
            }
            else
            {
                frmDetailGroupe.DefInstance.Show();
            }
            frmDetailGroupe.DefInstance.BringToFront();
        }
        
        public void Groupe_Ouvrir_Detail(ActionRequestEventArgs p_Selection)
        {
            int Pos_Groupe;

            if (Synchronisation_Controler_Verrou_CRM(false) == false) return;
                                
            //Plugage formulaire de détail
            Groupe_plug_formulaire_detail();
         
            //Préparation navigation...
            switch (p_Selection.Action)
            {
                // No action means a new record: the navigation is emptied and the form opens in
                // new-record mode.
                case eActionRequest.None:
                    frmDetailGroupe.DefInstance._oNavigation.Reset(0);
                    if (frmDetailGroupe.DefInstance.Formulaire_Configurer(eModeSaisie.Nouvel_Enrg) == false) return;
                    Groupe_show_formulaire_detail();
                    return;
                default:
                    frmDetailGroupe.DefInstance._oNavigation.Reset(p_Selection.ItemList.Count);
                    // Pos_Groupe counts from zero, so for ids 4, 7, 9 with 7 selected, Index ends
                    // at 1. If an id occurs twice the last match wins, and if none matches Index
                    // keeps what Reset left.
                    Pos_Groupe = -1;
                    if (p_Selection.ItemList.Count > 0)
                    {
                        foreach (claElement oRow in p_Selection.ItemList)
                        {
                            Pos_Groupe++;
                            frmDetailGroupe.DefInstance._oNavigation.Add(oRow.Id);
                            if (oRow.Id == p_Selection.Id_Selected)
                            {
                                frmDetailGroupe.DefInstance._oNavigation.Index = Pos_Groupe;
                            }
                        }
                    }
                    else
                    {
                        // An empty list still navigates to the selected id alone.
                        frmDetailGroupe.DefInstance._oNavigation.Add(p_Selection.Id_Selected);
                        frmDetailGroupe.DefInstance._oNavigation.Index = 0;
                    }
                    break;
            }
            if (frmDetailGroupe.DefInstance.Formulaire_Configurer(eModeSaisie.Consultation) == false) return;
            
            Groupe_show_formulaire_detail();
        }
        
        public void Groupe_Supprimer(ActionRequestEventArgs p_Selection)
        {
            if (Synchronisation_Controler_Verrou_CRM(false) == false) return;
            if (frmDetailGroupe.DefInstance != null)
            {                
                // The open form is unloaded first when it shows one of the groups about to be
                // deleted.
                if (p_Selection.ItemList.Contains(frmDetailGroupe.DefInstance.Id_Groupe_Courant))
                {
                    frmDetailGroupe.UnloadDefInstance(true);
                }                
            }

            _appGroupe = new AppLayer.claAppGroupe(_oBag);
            foreach (claElement oRow in p_Selection.ItemList)
            {
                Suppression_Groupe(oRow);
            }
            _appGroupe = null;            
        }
    }
}
