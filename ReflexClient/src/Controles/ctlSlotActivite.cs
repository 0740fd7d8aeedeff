using System.Data;
using System.Windows.Controls;
using ReflexClient.Common;

namespace ReflexClient.Controles
{
    /// <summary>
    /// Case d'une activité (tâche non planifiée) du module des activités. Son contexte est la ligne
    /// de l'évènement (DataRowView de dsAgendaEvt3.dtEvenement) ; le double clic (ouverture), le clic
    /// droit (menu) et le glisser vers l'agenda sont traités par viewModuleActivites.
    /// </summary>
    public class ctlSlotActivite : ContentControl
    {
        /// <summary>Identifiant de l'activité de la case (-1 sans ligne)</summary>
        public int Id_Enreg
        {
            get
            {
                DataRowView drv = DataContext as DataRowView;
                dsAgendaEvt3.dtEvenementRow dr = drv == null ? null : drv.Row as dsAgendaEvt3.dtEvenementRow;
                return dr == null ? -1 : dr.id_enreg;
            }
        }
    }
}
