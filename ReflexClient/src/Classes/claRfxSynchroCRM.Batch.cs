/*
 * Runs a full unattended CRM synchronisation for batch mode and records the result in the batch
 * journal. A server connection test comes first; when it fails, only a warning is logged and
 * nothing is synchronised. One parameter bag in Batch mode then passes by ref through the optional
 * ERP dataset steps, the CRM step and the document step. Its error flags and report are copied to
 * the class fields at the end.
 */
namespace ReflexClient.Classes
{
    public partial class claRfxSynchroCRM
    {
        // ================================================
        // METHODE public Synchroniser_CRM_Batch()
        // synchronisation du mode batch : les bases ERP (option cubec4), le CRM, puis les
        // documents joints au niveau choisi (cubec1..3 : niveaux 0..2) ; le journal du batch reçoit
        // le compte rendu
        // ================================================
        public void Synchroniser_CRM_Batch()
        {
            ReflexClient.Common.dsBase0 dsBaseCliente = new ReflexClient.Common.dsBase0();
            claRfxSynchroCRMParameterBag oSynchroParameter;

            this.Raz_Synchro();
            fBag.AddTraceIn("claRfxSynchroCRM_Synchroniser_CRM_Batch");
            fBaseCliente.Ajouter_Info_Journal("AccueilData : Enter Synchroniser_CRM_Batch");
            if (!this.Tester_Connexion_Serveur(true))
            {
                fBag.Batch.Journal.AjouterWarning(fMessageJournal_session);
                fBag.AddTraceOut("claRfxSynchroCRM_Synchroniser_CRM_Batch");
                return;
            }

            oSynchroParameter = new claRfxSynchroCRMParameterBag(eModeSynchro.Batch);

            // ERP data is handled only when both the registry setting and the batch option allow
            // it; the first step fills dsBaseCliente, and the second runs on it only if the first
            // set no error.
            if (fBaseCliente.Registry_Cli_Sync_ERP && fBag.Batch.Synchronisation_CRM_ERP)
            {
                this.Synchroniser_Dataset_Interactif(ref dsBaseCliente, ref oSynchroParameter);
                if (!oSynchroParameter.Flag_Erreur)
                {
                    this.Synchroniser_Dataset(dsBaseCliente, ref oSynchroParameter);
                }
            }

            this.Synchroniser_CRM(ref oSynchroParameter);

            // A negative level skips the documents; 0 or more is passed on as the level.
            if (fBag.Batch.Synchronisation_CRM_Level >= 0)
            {
                this.Synchroniser_Documents(ref oSynchroParameter, fBag.Batch.Synchronisation_CRM_Level);
            }

            fRetour_Erreur_Grave = oSynchroParameter.Flag_Erreur_Grave;
            fRetour_Synchro_OK = !oSynchroParameter.Flag_Erreur;
            fMessageJournal_session = oSynchroParameter.CompteRendu;
            // An error flagged in the bag by any step makes the report a warning instead of an
            // info entry.
            if (oSynchroParameter.Flag_Erreur)
                fBag.Batch.Journal.AjouterWarning(fMessageJournal_session);
            else
                fBag.Batch.Journal.AjouterInfo(fMessageJournal_session);
            fBag.AddTraceOut("claRfxSynchroCRM_Synchroniser_CRM_Batch");
        }
    }
}
