/*
 * Runs the checks that come before deleting a contact, then deletes it. Supprimer_Contact loads
 * the contact's detail to find its company and tests the user's profile against that company's
 * relation type. It then asks for confirmation, calls Remove_Contact, and broadcasts the removed
 * id through the messenger. It returns true only when the removal succeeds. A refused permission
 * or a failed removal is reported in a message box before returning false, while a failed load
 * returns false silently.
 */
using System;
using ReflexClient.Common;
using ReflexClient.WinForm;
using CalreVo.Kernel;
using CalreVo.Wpf;


namespace ReflexClient
{
    public partial class MainViewModel
    { 
        /// <summary>
        /// Prélable à la suppression d'un contact
        /// </summary>
        private bool Supprimer_Contact(claElement p_Element)
        {
            string strMessage;
            string strTitle;

            dsContact0 dsC = new dsContact0();
            dsMetaData0 dsM = new dsMetaData0();
            int id_Societe;

            // Any exception while loading the detail or reading the first contact row, an empty
            // contact table included, makes the method return false without a message.
            try
            {
                _appContact.Fill_Detail_Contact(dsC, dsM, p_Element.Id);
                id_Societe = ((dsContact0.crmd_contactRow)(dsC.crmd_contact).Rows[0]).id_societe;
            }
            catch (Exception)
            {
                return false;
            }

            // A company id of zero or less skips the permission check, so such contacts go
            // straight to confirmation.
            if (id_Societe > 0)
            {
                eSchemaTypeRelation eType = _appSociete.Get_Type_Relation(id_Societe);
                // Permission depends on the relation type of the contact's company, not on the
                // contact itself.
                if (WinUser.Profil.TestRegistre_Suppression_Contact(eType) == false)
                {
                    strTitle = _oLocal.GetText(Asy.IdRes, "$7_Title_MsgBox--61442", "Suppression", new string[0]);
                    strMessage = _oLocal.GetText(Asy.IdRes, "$7_SupErreur--61395", "Le contact ne peut pas être supprimé !", new string[] { p_Element.Libelle }) + "\n";
                    StringTools.ConcatNewLine(ref strMessage, _oLocal.GetText(Asy.IdRes, "$7_DesAutorise--62144", "Vous n'êtes pas autorisé à supprimer ce contact !", new string[0]));
                    MessageBox_Show(strMessage, strTitle, System.Windows.MessageBoxImage.Stop);                    
                    return false;
                }
            }

            strTitle = _oLocal.GetText(Asy.IdRes, "$7_Title_MsgBox--61442", "Suppression", new string[0]);
            strMessage = _oLocal.GetText(Asy.IdRes, "", "", new string[] { p_Element.Libelle });
            StringTools.ConcatNewLine(ref strMessage, _oLocal.GetText(Asy.IdRes, "$7_Sup_Item?--60967", "Etes-vous certain de vouloir supprimer le contact suivant :", new string[0]));
            if (MessageBox_Show(strMessage, strTitle, System.Windows.MessageBoxImage.Warning, System.Windows.MessageBoxButton.YesNo) == System.Windows.MessageBoxResult.No)
            {
                return false;
            }

            // When removal fails, the application layer's ErrorMsg is appended so the user sees
            // the reason.
            if (_appContact.Remove_Contact(p_Element.Id) == false)
            {
                strTitle = _oLocal.GetText(Asy.IdRes, "$7_Title_MsgBox--61442", "Suppression", new string[0]);
                strMessage = _oLocal.GetText(Asy.IdRes, "$7_SupErreur--61395", "Le contact ne peut pas être supprimé !", new string[] { p_Element.Libelle }) + "\n";
                StringTools.ConcatNewLine(ref strMessage, _appContact.ErrorMsg);
                MessageBox_Show(strMessage, strTitle, System.Windows.MessageBoxImage.Stop);                
                return false;
            }

            // Other views are notified in the ContactListeSuppressionCurrentItem context, with the
            // table and the contact id, only after a successful removal.
            Messenger.Default.Send(new claMessengerSelection(eSchemaTable.Contact, p_Element.Id), eMessengerContext.ContactListeSuppressionCurrentItem);

            return true;
        }

  
    }
}
