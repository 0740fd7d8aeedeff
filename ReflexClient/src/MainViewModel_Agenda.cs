/*
 * Closes whichever of the detail windows WinDetailRdv, WinDetailAbsence, WinDetailTache and
 * WinDetailAnnonce currently has a default instance.
 */
using ReflexClient.Fenetres;

namespace ReflexClient
{
    public partial class MainViewModel
    {
        private void Agenda_Fermer_Fenetres_Detail()
        {
            // Each window is checked separately, so a missing instance never stops the others from
            // closing.
            if (WinDetailRdv.DefInstance != null)
            {
                WinDetailRdv.DefInstance.Close();
            }
            if (WinDetailAbsence.DefInstance != null)
            {
                WinDetailAbsence.DefInstance.Close();
            }
            if (WinDetailTache.DefInstance != null)
            {
                WinDetailTache.DefInstance.Close();
            }
            if (WinDetailAnnonce.DefInstance != null)
            {
                WinDetailAnnonce.DefInstance.Close();
            }
        }
    }
}
