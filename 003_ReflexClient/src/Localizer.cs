namespace ReflexClient
{
    /// <summary>
    /// Textes de la fiche tâche. Leur fichier de ressources n'est pas dans les sources : chaque
    /// texte est écrit d'après son nom, comme ceux de la fiche absence ({0} : le titre, le numéro,
    /// la priorité ou le statut de la tâche).
    /// </summary>
    internal static class Localizer
    {
        public static string ERR_ID_Caption => "Erreur";
        public static string VM_DetailTache_Id => "Tâche n° {0}";
        public static string VM_DetailTache_ModeNouveau => "Nouvelle tâche";
        public static string VM_DetailTache_ModeVisualisation => "Tâche";
        public static string VM_DetailTache_Priorite => "Priorité {0}";
        public static string VM_DetailTache_Statut => "Statut {0}";
        public static string VM_DetailTache_Message_AucunTypeTache_Caption => "Tâche impossible";
        public static string VM_DetailTache_Message_AucunTypeTache => "Aucun type de tâche créé.";
        public static string VM_DetailTache_Message_AucunTypeTache_Detail => "Veuillez en ajouter un au préalable.";
        public static string VM_DetailTache_Message_tacheSauvegardee => "Tâche {0} ajoutée.";
        public static string VM_DetailTache_Message_tacheMiseAjour => "Tâche modifiée.";
        public static string VM_DetailTache_Message_TacheAnonymiserImpossible_Caption => "Suppression impossible";
        public static string VM_DetailTache_Message_TacheAnonymisee => "Tâche annulée.";
        public static string VM_DetailTache_Message_TacheReactiverImpossible_Caption => "Réactivation impossible";
        public static string VM_DetailTache_Message_TacheReactivee => "Tâche réactivée.";
        public static string VM_DetailTache_Message_ConfirmationCreation => "Ajouter Tâche";
        public static string VM_DetailTache_Message_ConfirmationCreationCorps => "Voulez-vous enregistrer la nouvelle tâche « {0} » ?";
        public static string VM_DetailTache_Message_ConfirmationModification => "Modification de la tâche";
        public static string VM_DetailTache_Message_ConfirmationModificationCorps => "Voulez-vous enregistrer les modifications de la tâche « {0} » ?";
        public static string VM_DetailTache_Message_ConfirmationAnonymisation => "Confirmez-vous la suppression de cette tâche ?";
        public static string VM_DetailTache_Message_AnonymisationNonAutorisee => "Vous n'êtes pas autorisé à annuler cette tâche.";
        public static string VM_DetailTache_Message_ConfirmationAnonymisationCorps => "Vous êtes sur le point de transférer une tâche dans les tâches annulées.";
        public static string VM_DetailTache_Message_ConfirmationAnonymisationDetail => "Voulez-vous confirmer ?";
        public static string VM_DetailTache_Message_ConfirmationReactivation => "Confirmez-vous la réactivation de cette tâche ?";
        public static string VM_DetailTache_Message_ReactivationNonAutorisee => "Vous n'êtes pas autorisé à réactiver cette tâche.";
        public static string VM_DetailTache_Message_ConfirmationReactivationCorps => "Vous êtes sur le point de réactiver la tâche « {0} ».";
        public static string VM_DetailTache_Message_ConfirmationReactivationDetail => "Elle ne sera pas référencée comme nouvelle tâche.";
        public static string VM_DetailTache_Message_Mandatory => "Le titre de la tâche est obligatoire.";
        public static string VM_DetailTache_Message_MandatoryTechnicien => "L'agenda de la tâche est obligatoire.";
        public static string VM_DetailTache_Message_Mandatory_Caption => "Saisie obligatoire";
    }
}
