using System.Windows.Controls;

namespace ReflexClient.Controles
{
    /// <summary>
    /// Case d'une activité (tâche non planifiée) du module des activités. Son contexte est la ligne
    /// de l'évènement (DataRowView de dsAgendaEvt3.dtEvenement) ; le double clic (ouverture), le clic
    /// droit (menu) et le glisser vers l'agenda sont traités par viewModuleActivites.
    /// </summary>
    public class ctlSlotActivite : ContentControl
    {
    }
}
