namespace ReflexClient.Classes
{
    public partial class claRfxSynchroAgenda
    {
        // Trace names and the text key of the status shown while the agenda is synchronised.
        private const string REF_BAG = "claRfxSynchroAgenda.Synchroniser_Agenda_Interactif : ";
        private const string REF_APPEL = "claRfxSynchroAgenda.Synchroniser_Agenda_Interactif";
        private const string REF_PROC = "claRfxSynchroAgenda.Synchroniser_Agenda";
        private const string REF_BASE_CLIENTE = "claRfxSynchroAgenda_Statut_synchro";
        private const string REF_TABLE_AGENDA = "Synchronisation de l'agenda";

        /// <summary>The returns of the last synchronisation are cleared before a new one.</summary>
        private void Initialiser_Retours_Session()
        {
            _Message_Retour_Session = "";
            _Flag_Echec_Synchro_Agenda = false;
            _Flag_Synchro_Effectue = false;
            _Retour_Recharger_Agenda_Supabase = false;
        }
    }
}
