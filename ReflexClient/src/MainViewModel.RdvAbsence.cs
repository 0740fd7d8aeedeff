/*
 * Handles deleting appointments and absences, and opening the announcement detail window, from a
 * selection passed in ActionRequestEventArgs. Both deletions follow the same path: check the CRM
 * and agenda locks, take the agenda operation lock, validate and build a localized confirmation,
 * ask the user, delete item by item and broadcast each success over Messenger, then release the
 * lock and set the agenda timer flag. Every return taken after the operation lock is taken
 * releases it first, so any new exit path must do the same.
 */
using System;
using System.Collections.Generic;
using System.Windows;

using ReflexClient.AppLayer;
using ReflexClient.Classes;
using ReflexClient.Common;
using ReflexClient.Fenetres;

using CalreVo;
using CalreVo.Kernel;
using CalreVo.Wpf;

namespace ReflexClient
{
    public partial class MainViewModel : ReflexClient.ViewModels.ViewModelBase
    {
        /// <summary>
        /// Deletes the selected appointments after confirmation. With one item,
        /// Can_Remove_Rendezvous is checked up front and its ErrorMsg is shown on refusal; with
        /// several, the two counts from Count_Rdv_Recurrent decide whether deletion is refused or
        /// only annotated.
        /// </summary>
        public void Rdv_Supprimer(ActionRequestEventArgs p_Selection)
        {
            string szMessage;
            String sMessageTitre = _oLocal.GetText(Asy.IdRes, "Suppression", "Titre Message Erreur suppression");

            // Either lock check refusing ends the call before the operation lock is taken, so
            // nothing needs releasing here.
            if (!this.Synchronisation_Controler_Verrou_CRM(false)) return;
            if (!Synchronisation_Controler_Verrou_Agenda(false)) return;

            // From here on, every exit must call Deverrouiller_Operation_en_cours.
            _synchroAgenda.Verrouiller_Operation_en_cours();

            claAppRdv oApp = new claAppRdv(_oBag, _oBaseCliente);

            // si un seul enregistrement
            if (p_Selection.ItemList.Count == 1)
            {
                if (!oApp.Can_Remove_Rendezvous(p_Selection.ItemList[0].Id))
                {
                    sMessageTitre = _oLocal.GetText(Asy.IdRes, "Erreurs", "Titre Message Erreur suppression");

                    // The libellé fills the {0} placeholder, and the app layer's error text goes
                    // on its own line below it.
                    szMessage = _oLocal.GetText(Asy.IdRes, "Suppression du rendez-vous {0} impossible :", "Msg Erreur suppression impossible", new string[] { p_Selection.ItemList[0].Libelle });
                    szMessage += "\n";
                    StringTools.ConcatNewLine(ref szMessage, oApp.ErrorMsg);

                    MessageBox_Show(szMessage, sMessageTitre, MessageBoxImage.Hand, MessageBoxButton.OK);

                    _synchroAgenda.Deverrouiller_Operation_en_cours();

                    return;
                }

                szMessage = _oLocal.GetText(Asy.IdRes, "Rendez-vous {0}. Etes-vous sûr de vouloir le supprimer ?", "Msg de validation de suppression", new string[] { p_Selection.ItemList[0].Libelle });
            }
            else
            {
                List<int> oSelection = new List<int>();

                foreach (claElement oElement in p_Selection.ItemList)
                {
                    oSelection.Add(oElement.Id);
                }

                // Both counts are compared with the number of selected ids. Example with 3 items:
                // counts (0, 3) or (3, 0) refuse the whole deletion; (1, 0) or (0, 2) proceed with
                // a notice; (0, 0) gets the plain count message.
                Tuple<int, int> oCount = oApp.Count_Rdv_Recurrent(oSelection);

                // si tous les rendez-vous selectionnés sont récurrents
                if (oCount.Item1 == oSelection.Count || oCount.Item2 == oSelection.Count)
                {
                    sMessageTitre = _oLocal.GetText(Asy.IdRes, "Erreurs", "Titre Message Erreur suppression");

                    // The notice depends on which count matched; when both match, the Item1
                    // wording is used.
                    szMessage = _oLocal.GetText(Asy.IdRes, "Suppression impossible", "Titre Erreur suppression") + "\n";

                    // si un appel d'events
                    if (oCount.Item1 == oSelection.Count)
                        StringTools.ConcatNewLine(ref szMessage, _oLocal.GetText(Asy.IdRes, "! Il s'agit d'un appel d'events !", "Msg Info suppression"));
                    // sinon tous sont des appels d'events
                    else
                        StringTools.ConcatNewLine(ref szMessage, _oLocal.GetText(Asy.IdRes, "Tous les rendez-vous sélectionnés sont des appels d'events !", "Msg Info suppression"));

                    MessageBox_Show(szMessage, sMessageTitre, MessageBoxImage.Hand, MessageBoxButton.OK);

                    _synchroAgenda.Deverrouiller_Operation_en_cours();

                    return;
                }
                // si au moins un appel d'events
                else if (oCount.Item1 > 0 || oCount.Item2 > 0)
                {
                    // The number shown is the size of ItemList, which equals the number of ids
                    // collected above.
                    szMessage = _oLocal.GetText(Asy.IdRes, "{0} rendez-vous ont été sélectionné(s)", "Msg de Rappel", new string[] { p_Selection.ItemList.Count.ToString() });

                    // Each nonzero count adds its own notice line, so both notices can appear
                    // together.
                    if (oCount.Item1 > 0)
                        StringTools.ConcatNewLine(ref szMessage, _oLocal.GetText(Asy.IdRes, "! Il s'agit d'un appel d'events !", "Msg Info suppression"));
                    if (oCount.Item2 > 0)
                        StringTools.ConcatNewLine(ref szMessage, _oLocal.GetText(Asy.IdRes, "dont des appels d'events !", "Msg Info suppression"));

                }
                else
                    szMessage = _oLocal.GetText(Asy.IdRes, "{0} rendez-vous ont été sélectionné(s)", "Msg de Rappel", new string[] { p_Selection.ItemList.Count.ToString() });
            }

            // The closing question is appended to whichever message was built, including the
            // single-item one.
            StringTools.ConcatNewLine(ref szMessage, _oLocal.GetText(Asy.IdRes, " \n Etes-vous sûr de vouloir les supprimer ?", "Msg de Rappel"));

            // Only an explicit No cancels, and the lock is released before returning.
            if (MessageBox_Show(szMessage, sMessageTitre, MessageBoxImage.Exclamation, MessageBoxButton.YesNo) == MessageBoxResult.No)
            {
                _synchroAgenda.Deverrouiller_Operation_en_cours();

                return;
            }

            // Suppression
            foreach (claElement oElement in p_Selection.ItemList)
            {
                // Each success is announced on the ReflexSynchro context with the table and id.
                // Deletion stops at the first failure: items before it stay deleted, later ones
                // are left untouched, and the error names the failing item.
                if (!oApp.Remove_Rendezvous(oElement.Id, false))
                {
                    sMessageTitre = _oLocal.GetText(Asy.IdRes, "Erreurs", "Titre Message Erreur suppression");

                    szMessage = _oLocal.GetText(Asy.IdRes, "Suppression du rendez-vous {0} impossible :", "Msg Erreur suppression impossible", new string[] { oElement.Libelle });
                    szMessage += "\n";
                    StringTools.ConcatNewLine(ref szMessage, oApp.ErrorMsg);

                    MessageBox_Show(szMessage, sMessageTitre, MessageBoxImage.Hand, MessageBoxButton.OK);

                    break;
                }
                else
                    Messenger.Default.Send(new claMessengerSelection(eSchemaTable.Rendezvous, oElement.Id), eMessengerContext.ReflexSynchro);
            }

            // Reached after full, partial or failed deletion alike, so the timer flag is set in
            // each of those cases.
            _synchroAgenda.Deverrouiller_Operation_en_cours();

            _timer.Declenchement_Agenda_Eclair = true;
        }

        /// <summary>
        /// Same flow as Rdv_Supprimer but without a recurrence check. For several items the app
        /// layer is only consulted inside the deletion loop, where Remove_Absence may still refuse
        /// an item.
        /// </summary>
        public void Absence_Supprimer(ActionRequestEventArgs p_Selection)
        {
            String sMessageTitre = _oLocal.GetText(Asy.IdRes, "Suppression", "Titre Message Erreur suppression");
            string szMessage;

            if (!this.Synchronisation_Controler_Verrou_CRM(false)) return;
            if (!Synchronisation_Controler_Verrou_Agenda(false)) return;

           // Taken only after both lock checks pass; each later return releases it.
           _synchroAgenda.Verrouiller_Operation_en_cours();

            claAppAbsence oApp = new claAppAbsence(_oBag, _oBaseCliente);

            // si un seul enregistrement
            if (p_Selection.ItemList.Count == 1)
            {
                if (!oApp.Can_Remove_Absence(p_Selection.ItemList[0].Id))
                {
                    sMessageTitre = _oLocal.GetText(Asy.IdRes, "Erreurs", "Titre Message Erreur suppression");

                    szMessage = _oLocal.GetText(Asy.IdRes, "Suppression de l'absence {0} impossible :", "Msg Erreur suppression impossible", new string[] { p_Selection.ItemList[0].Libelle });
                    szMessage += "\n";
                    StringTools.ConcatNewLine(ref szMessage, oApp.ErrorMsg);

                    MessageBox_Show(szMessage, sMessageTitre, MessageBoxImage.Hand, MessageBoxButton.OK);

                    _synchroAgenda.Deverrouiller_Operation_en_cours();

                    return;
                }

                szMessage = _oLocal.GetText(Asy.IdRes, "Absence {0}. Etes-vous sûr de vouloir la supprimer ?", "Msg de validation de suppression", new string[] { p_Selection.ItemList[0].Libelle });
            }
            else
                szMessage = _oLocal.GetText(Asy.IdRes, "{0} absence(s) sélectionnée(s)", "Msg de Rappel", new string[] { p_Selection.ItemList.Count.ToString() });

            StringTools.ConcatNewLine(ref szMessage, _oLocal.GetText(Asy.IdRes, "\n Etes-vous sûr de vouloir les supprimer ?", "Msg de Rappel"));

            if (MessageBox_Show(szMessage, sMessageTitre, MessageBoxImage.Exclamation, MessageBoxButton.YesNo) == MessageBoxResult.No)
            {
                _synchroAgenda.Deverrouiller_Operation_en_cours();

                return;
            }

            // Suppression
            foreach (claElement oElement in p_Selection.ItemList)
            {
                // A failure stops the loop; absences removed before it have each already been
                // announced on the ReflexSynchro context.
                if (!oApp.Remove_Absence(oElement.Id, false))
                {
                    sMessageTitre = _oLocal.GetText(Asy.IdRes, "Erreurs", "Titre Message Erreur suppression");

                    szMessage = _oLocal.GetText(Asy.IdRes, "Suppression de l'absence {0} impossible :", "Msg Erreur suppression impossible", new string[] { oElement.Libelle });
                    szMessage += "\n";
                    StringTools.ConcatNewLine(ref szMessage, oApp.ErrorMsg);

                    MessageBox_Show(szMessage, sMessageTitre, MessageBoxImage.Hand, MessageBoxButton.OK);

                    break;
                }
                else
                    Messenger.Default.Send(new claMessengerSelection(eSchemaTable.Absence, oElement.Id), eMessengerContext.ReflexSynchro);
            }

            // Released, and the timer flag set, whether the loop finished or broke.
            _synchroAgenda.Deverrouiller_Operation_en_cours();

            _timer.Declenchement_Agenda_Eclair = true;
        }

        /// <summary>
        /// Opens an announcement detail window for the selection's parent id after the CRM and
        /// agenda lock checks; each call creates a new window.
        /// </summary>
        public void Annonce_Ouvrir_Detail(ActionRequestEventArgs p_Selection)
        {
            if (!this.Synchronisation_Controler_Verrou_CRM(false)) return;
            if (!this.Synchronisation_Controler_Verrou_Agenda(false)) return;

            this.AddTimeInfo();
            
            // Id_Parent is narrowed to short for the constructor. The Closed handler is attached
            // before loading, so it is in place however the window later closes.
            WinDetailAnnonce oWin = new WinDetailAnnonce(_oBag, _oBaseCliente, (short)p_Selection.Id_Parent);
            oWin.Closed += new EventHandler(OwinClosed);

            // Start dates are passed on only when the arguments are AgendaRequestEventArgs;
            // otherwise Init_dates is left as the window set it.
            AgendaRequestEventArgs e1 = p_Selection as AgendaRequestEventArgs;
            if (e1 != null)
                oWin.Init_dates = e1.Init_dates;
            
            // If Charger reports failure, the window is not shown.
            if (!oWin.Charger(p_Selection))
                return;
            
            oWin.Show();
            oWin.Activate();
        }
    }
}
