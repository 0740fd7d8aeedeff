/*
 * Command handlers on the main view model for announcements and tasks: deleting a selection of
 * announcements or tasks, opening a task's detail window, and routing an open request to the
 * detail handler for its table. Both delete handlers follow the same sequence. They stop if the
 * CRM or agenda synchronisation check fails, take the agenda operation lock, check and confirm,
 * delete item by item with one SUPPRESSION message per deleted item, and then release the lock.
 * Every early return after the lock releases it first, so keep the lock and Deverrouiller calls
 * paired when editing.
 */
using System.Windows;
using CalreVo.Wpf;
using CalreVo.Kernel;
using ReflexClient.Common;

namespace ReflexClient
{
    public partial class MainViewModel
    {
        #region Annonce
        public void Annonce_Supprimer(ReflexClient.Common.ActionRequestEventArgs p_Selection)
        {
            string xcontent;
            string xcaption = _oLocal.GetText(Asy.IdRes, "I003_86", "I003_86");

            // Both checks run before the lock is taken, so returning here needs no unlock.
            if ((Synchronisation_Controler_Verrou_CRM(false) == false))
            {
                return;
            }

            if ((Synchronisation_Controler_Verrou_Agenda(false) == false))
            {
                return;
            }

            // From this point every exit path must call Deverrouiller_Operation_en_cours.
            _synchroAgenda.Verrouiller_Operation_en_cours();

            string message = xcaption;

            var appal = new ReflexClient.AppLayer.claAppAnnonce(_oBag);
            // Only a single selection is checked with Can_Remove_Annonce before the confirmation.
            // A multiple selection goes straight to the confirmation, and so does an empty list,
            // with the count "0" and nothing removed.
            if (p_Selection.ItemList.Count == 1)
            {
                // ----------------------------------------
                // -- On peut supprimer cet élément
                // ----------------------------------------
                if (appal.Can_Remove_Annonce(p_Selection.ItemList[0].Id) == false)
                {
                    message = _oLocal.GetText(Asy.IdRes, "I003_100", "I003_100");
                    xcontent = _oLocal.GetText(Asy.IdRes, "I003_84", "I003_84", p_Selection.ItemList[0].Libelle) + "\r\n";
                    StringTools.ConcatNewLine(ref xcontent, appal.ErrorMsg);
                    // The error text is the item name and a line break, followed by the layer's
                    // ErrorMsg appended through ConcatNewLine.
                    MessageBox_Show(xcontent, message, MessageBoxImage.Error, MessageBoxButton.OK, MessageBoxResult.None, MessageBoxOptions.None);
                    _synchroAgenda.Deverrouiller_Operation_en_cours();
                    return;
                }

                // The confirmation for a single item names the announcement by its Libelle.
                xcontent = _oLocal.GetText(Asy.IdRes, "I003_85", "I003_85", p_Selection.ItemList[0].Libelle);
            }
            else
            {
                // ----------------------------------------
                // -- On peut supprimer ces éléments (tous).
                // ----------------------------------------
                xcontent = _oLocal.GetText(Asy.IdRes, "I003_87", "I003_87", p_Selection.ItemList.Count.ToString());
            }

            StringTools.ConcatNewLine(ref xcontent, _oLocal.GetText(Asy.IdRes, "I003_88", "I003_88"));

            // Only an explicit No cancels; any other result goes on to the deletion.
            if ((MessageBox_Show(xcontent, message, MessageBoxImage.Warning, MessageBoxButton.YesNo, MessageBoxResult.None, MessageBoxOptions.None) == MessageBoxResult.No))
            {
                _synchroAgenda.Deverrouiller_Operation_en_cours();
                return;
            }

            // ------------------------------------------------------------------
            // -- Suppression des éléments
            // ------------------------------------------------------------------
            foreach (claElement xelem in p_Selection.ItemList)
            {
                // The loop stops at the first failure: items already removed stay removed and have
                // already been announced, and later items are not attempted.
                if (appal.Remove_Annonce(xelem.Id, false) == false)
                {   // Ne devrait pas avoir lieu à priori
                    message = _oLocal.GetText(Asy.IdRes, "I003_100", "I003_100");
                    xcontent = _oLocal.GetText(Asy.IdRes, "I003_84", "I003_84", xelem.Libelle) + "\r\n";
                    StringTools.ConcatNewLine(ref xcontent, appal.ErrorMsg);
                    MessageBox_Show(xcontent, message, MessageBoxImage.Error, MessageBoxButton.OK, MessageBoxResult.None, MessageBoxOptions.None);
                    break;
                }

                // Notification de la suppression
                Messenger.Default.Send<claMessengerSelection>(new claMessengerSelection(eSchemaTable.ANNONCE, xelem.Id), 
                                                              eMessengerContext.SUPPRESSION);
            }

            // This is reached after confirmation whether or not every removal succeeded, so the
            // flag on _timer is set even after a partial failure.
            _synchroAgenda.Deverrouiller_Operation_en_cours();

            _timer.Declenchement_Agenda_Eclair = true;
        }
        #endregion

        #region Tache
        public void Tache_Ouvrir_Detail(ReflexClient.Common.ActionRequestEventArgs p_Selection)
        {
            ReflexClient.Fenetres.WinDetailTache wMonEdition;

            // The detail window opens without taking the agenda operation lock; only the two
            // synchronisation checks control it.
            if ((Synchronisation_Controler_Verrou_CRM(false) == false))
                    {
                        return;
            }

            if ((Synchronisation_Controler_Verrou_Agenda(false) == false))
                    {
                        return;
            }

            Preparer_Ouverture_Detail();

            ReflexClient.Common.AgendaRequestEventArgs oAgenda = null;

            // Id_Parent is cast to short and passed to the window as the agenda user id.
            wMonEdition = new ReflexClient.Fenetres.WinDetailTache(_oBag, _oBaseCliente, (short)p_Selection.Id_Parent);
            // Subscribed before Charger, so Raise_Window(p_Selection) runs whenever this window
            // later closes.
            wMonEdition.Closed += (sender, args) => Raise_Window(p_Selection);
            oAgenda = p_Selection as ReflexClient.Common.AgendaRequestEventArgs;

            // Only agenda requests carry an initial company, contact, opportunity and dates. They
            // are set before Charger so the view model has them when it creates or loads the task.
            if (oAgenda != null)
            {
                wMonEdition.Init_societe = oAgenda.Init_societe;
                wMonEdition.Init_contact = oAgenda.Init_contact;
                wMonEdition.Init_opport = oAgenda.Init_opport;
                wMonEdition.Init_dates = oAgenda.Init_dates;
            }
            // If loading fails, the window is never shown and the method returns.
            if (wMonEdition.Charger(p_Selection) == false)
            {
                return;
            }
            // Show is modeless, so this method returns while the window stays open; Activate
            // brings the window to the front.
            wMonEdition.Show();
            wMonEdition.Activate();


        }
        #endregion
        #region Tache
        public void Tache_Supprimer(ReflexClient.Common.ActionRequestEventArgs p_Selection)
        {
            string xcontent;
            string xcaption = _oLocal.GetText(Asy.IdRes, "I003_68", "I003_68");

            if ((Synchronisation_Controler_Verrou_CRM(false) == false))
            {
                return;
            }

            if ((Synchronisation_Controler_Verrou_Agenda(false) == false))
            {
                return;
            }

            _synchroAgenda.Verrouiller_Operation_en_cours();

            string message = xcaption;

            // Unlike claAppAnnonce, the task layer is also given the client base.
            var appal = new ReflexClient.AppLayer.claAppTache(_oBag, _oBaseCliente);
            if (p_Selection.ItemList.Count == 1)
            {
                // ----------------------------------------
                // -- On peut supprimer cet élément
                // ----------------------------------------
                if (appal.Can_Remove_Tache(p_Selection.ItemList[0].Id) == false)
                {
                    // This caption is the same I003_68 text already held in message, so the title
                    // does not change for this error.
                    message = _oLocal.GetText(Asy.IdRes, "I003_68", "I003_68");
                    xcontent = _oLocal.GetText(Asy.IdRes, "I003_93", "I003_93", p_Selection.ItemList[0].Libelle) + "\r\n";
                    StringTools.ConcatNewLine(ref xcontent, appal.ErrorMsg);
                    MessageBox_Show(xcontent, message, MessageBoxImage.Error, MessageBoxButton.OK, MessageBoxResult.None, MessageBoxOptions.None);
                    // The lock was taken above, so it is released before returning.
                    _synchroAgenda.Deverrouiller_Operation_en_cours();
                    return;
                }
                // A task with no label gets the generic single-item text, which does not include a
                // name.
                if ((string.IsNullOrEmpty(p_Selection.ItemList[0].Libelle) == false))
                {
                    xcontent = _oLocal.GetText(Asy.IdRes, "I003_54", "I003_54", p_Selection.ItemList[0].Libelle);
                }
                else
                {
                    xcontent = _oLocal.GetText(Asy.IdRes, "I003_67", "I003_67");
                }
            }
            else
            {
                // ----------------------------------------
                // -- On peut supprimer ces éléments (tous).
                // ----------------------------------------
                xcontent = _oLocal.GetText(Asy.IdRes, "I003_65", "I003_65", p_Selection.ItemList.Count.ToString());
            }

            StringTools.ConcatNewLine(ref xcontent, _oLocal.GetText(Asy.IdRes, "I003_69", "I003_69"));

            // As with announcements, only No cancels, and the lock is released before returning.
            if ((MessageBox_Show(xcontent, message, MessageBoxImage.Warning, MessageBoxButton.YesNo, MessageBoxResult.None, MessageBoxOptions.None) == MessageBoxResult.No))
            {
                _synchroAgenda.Deverrouiller_Operation_en_cours();
                return;
            }

            // ------------------------------------------------------------------
            // -- Suppression des éléments
            // ------------------------------------------------------------------
            foreach (claElement xelem in p_Selection.ItemList)
            {
                // The same rule applies as for announcements: stop at the first failed removal.
                if (appal.Remove_Tache(xelem.Id, false) == false)
                {   // Ne devrait pas avoir lieu à priori
                    message = _oLocal.GetText(Asy.IdRes, "I003_68", "I003_68");
                    xcontent = _oLocal.GetText(Asy.IdRes, "I003_93", "I003_93", xelem.Libelle) + "\r\n";
                    StringTools.ConcatNewLine(ref xcontent, appal.ErrorMsg);
                    MessageBox_Show(xcontent, message, MessageBoxImage.Error, MessageBoxButton.OK, MessageBoxResult.None, MessageBoxOptions.None);
                    break;
                }

                // Notification de la suppression
                Messenger.Default.Send<claMessengerSelection>(new claMessengerSelection(eSchemaTable.TACHE, xelem.Id), 
                                                              eMessengerContext.SUPPRESSION);
            }

            _synchroAgenda.Deverrouiller_Operation_en_cours();

            // Set once per run, after the lock has been released.
            _timer.Declenchement_Agenda_Eclair = true;
        }
        #endregion
        /// <summary>
        /// On essaie d'ouvrir l'élément en fonction du type de la table.
        /// </summary>
        public void Messenger_Ouvrir_Fenetre_Detail(ReflexClient.Common.ActionRequestEventArgs p_Selection)
        {
            // Tables not listed here match no case, so the request is silently ignored.
            switch (p_Selection.Id_SchemaTable)
            {
                case eSchemaTable.CONTACT: { Contact_Ouvrir_Detail(p_Selection); break; }
                case eSchemaTable.SOCIETE: { Societe_Ouvrir_Detail(p_Selection); break; }
                case eSchemaTable.GROUPE: { Groupe_Ouvrir_Detail(p_Selection); break; }
                case eSchemaTable.OPPORT: { Opport_Ouvrir_Detail(p_Selection); break; }
                case eSchemaTable.RDV: { Rdv_Ouvrir_Detail(p_Selection); break; }
                case eSchemaTable.ABSENCE: { Absence_Ouvrir_Detail(p_Selection); break; }
                case eSchemaTable.ANNONCE: { Annonce_Ouvrir_Detail(p_Selection); break; }
                case eSchemaTable.TACHE: { Tache_Ouvrir_Detail(p_Selection); break; }
                case eSchemaTable.MEMO: { Memo_Ouvrir_Detail(p_Selection); break; }
            }
        }
    }
}
