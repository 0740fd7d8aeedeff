/*
 * A set of static read-only text properties for the task detail screen, each returning its own
 * name through nameof. The value is fixed at compile time, needs no lookup and is never null, so
 * callers always get a non-empty string they can display or pass on as a key.
 */
namespace ReflexClient
{
    /// <summary>
    /// Textes de la fiche tâche. Leur fichier de ressources n'est pas dans les sources : chaque
    /// texte est sa clé, comme GetText montre la clé d'un texte absent.
    /// </summary>
    internal static class Localizer
    {
        /// <summary>
        /// Renaming any of these properties also changes the text it returns, because nameof yields
        /// the identifier itself; for example, ERR_ID_Caption returns "ERR_ID_Caption".
        /// </summary>
        public static string ERR_ID_Caption => nameof(ERR_ID_Caption);
        public static string VM_DetailTache_Id => nameof(VM_DetailTache_Id);
        public static string VM_DetailTache_ModeNouveau => nameof(VM_DetailTache_ModeNouveau);
        public static string VM_DetailTache_ModeVisualisation => nameof(VM_DetailTache_ModeVisualisation);
        public static string VM_DetailTache_Priorite => nameof(VM_DetailTache_Priorite);
        public static string VM_DetailTache_Statut => nameof(VM_DetailTache_Statut);
        /// <summary>
        /// Related entries share a stem and differ only by a suffix such as _Caption, _Detail or
        /// Corps, and their returned strings differ in exactly the same way, e.g.
        /// VM_DetailTache_Message_AucunTypeTache versus
        /// VM_DetailTache_Message_AucunTypeTache_Detail.
        /// </summary>
        public static string VM_DetailTache_Message_AucunTypeTache_Caption => nameof(VM_DetailTache_Message_AucunTypeTache_Caption);
        public static string VM_DetailTache_Message_AucunTypeTache => nameof(VM_DetailTache_Message_AucunTypeTache);
        public static string VM_DetailTache_Message_AucunTypeTache_Detail => nameof(VM_DetailTache_Message_AucunTypeTache_Detail);
        public static string VM_DetailTache_Message_tacheSauvegardee => nameof(VM_DetailTache_Message_tacheSauvegardee);
        public static string VM_DetailTache_Message_tacheMiseAjour => nameof(VM_DetailTache_Message_tacheMiseAjour);
        public static string VM_DetailTache_Message_TacheAnonymiserImpossible_Caption => nameof(VM_DetailTache_Message_TacheAnonymiserImpossible_Caption);
        public static string VM_DetailTache_Message_TacheAnonymisee => nameof(VM_DetailTache_Message_TacheAnonymisee);
        public static string VM_DetailTache_Message_TacheReactiverImpossible_Caption => nameof(VM_DetailTache_Message_TacheReactiverImpossible_Caption);
        public static string VM_DetailTache_Message_TacheReactivee => nameof(VM_DetailTache_Message_TacheReactivee);
        /// <summary>
        /// These expression-bodied properties are evaluated on every read, but nameof is a
        /// constant, so every call returns the same text.
        /// </summary>
        public static string VM_DetailTache_Message_ConfirmationCreation => nameof(VM_DetailTache_Message_ConfirmationCreation);
        public static string VM_DetailTache_Message_ConfirmationCreationCorps => nameof(VM_DetailTache_Message_ConfirmationCreationCorps);
        public static string VM_DetailTache_Message_ConfirmationModification => nameof(VM_DetailTache_Message_ConfirmationModification);
        public static string VM_DetailTache_Message_ConfirmationModificationCorps => nameof(VM_DetailTache_Message_ConfirmationModificationCorps);
        public static string VM_DetailTache_Message_ConfirmationAnonymisation => nameof(VM_DetailTache_Message_ConfirmationAnonymisation);
        public static string VM_DetailTache_Message_AnonymisationNonAutorisee => nameof(VM_DetailTache_Message_AnonymisationNonAutorisee);
        public static string VM_DetailTache_Message_ConfirmationAnonymisationCorps => nameof(VM_DetailTache_Message_ConfirmationAnonymisationCorps);
        public static string VM_DetailTache_Message_ConfirmationAnonymisationDetail => nameof(VM_DetailTache_Message_ConfirmationAnonymisationDetail);
        public static string VM_DetailTache_Message_ConfirmationReactivation => nameof(VM_DetailTache_Message_ConfirmationReactivation);
        public static string VM_DetailTache_Message_ReactivationNonAutorisee => nameof(VM_DetailTache_Message_ReactivationNonAutorisee);
        public static string VM_DetailTache_Message_ConfirmationReactivationCorps => nameof(VM_DetailTache_Message_ConfirmationReactivationCorps);
        public static string VM_DetailTache_Message_ConfirmationReactivationDetail => nameof(VM_DetailTache_Message_ConfirmationReactivationDetail);
        /// <summary>
        /// A new entry takes one line of the same form. Because the property name must be a valid
        /// C# identifier, a key containing spaces or dashes cannot be written here.
        /// </summary>
        public static string VM_DetailTache_Message_Mandatory => nameof(VM_DetailTache_Message_Mandatory);
        public static string VM_DetailTache_Message_MandatoryTechnicien => nameof(VM_DetailTache_Message_MandatoryTechnicien);
        public static string VM_DetailTache_Message_Mandatory_Caption => nameof(VM_DetailTache_Message_Mandatory_Caption);
    }
}
