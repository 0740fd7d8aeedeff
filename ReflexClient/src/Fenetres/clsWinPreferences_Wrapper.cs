using System.IO;
using CalreVo.Kernel;
using ReflexClient.AppLayer;
using ReflexClient.Common;

namespace ReflexClient.Fenetres
{
    /// <summary>
    /// Liens des préférences vers les journaux de synchronisation, ouverts dans la visionneuse des
    /// journaux (ConsoleViewLib) : CRM, le journal de l'application où elle écrit ; agenda et
    /// contacts, les journaux de leurs sessions (noms donnés par claAppSynchroAgenda et
    /// claAppSynchroContact).
    /// </summary>
    public class clsWinPreferences_Wrapper
    {
        private readonly ClaAppLayer _oBaseCliente;
        private readonly ConsoleViewLib _oConsole;

        public clsWinPreferences_Wrapper(claBag p_oBag, ClaAppLayer p_oBaseCliente)
        {
            _oBaseCliente = p_oBaseCliente;
            _oConsole = new ConsoleViewLib(p_oBag, p_oBaseCliente);
        }

        public void Navigate_Journal_Synchro_crm(WindowBase p_Owner)
        {
            _oConsole.m_OpenCurrentLogFile(true, p_Owner);
        }

        public void Navigate_Journal_Synchro_agenda(WindowBase p_Owner)
        {
            Ouvrir("Base " + _oBaseCliente.Nom_BaseClient + " - ", p_Owner);
        }

        public void Navigate_Journal_Synchro_contact(WindowBase p_Owner)
        {
            const string prefixe = "Reflex_Client_";
            string nom = _oBaseCliente.Nom_BaseClient ?? "";
            if (nom.Length < prefixe.Length) return;
            Ouvrir("Base " + nom.Substring(prefixe.Length) + " - ", p_Owner);
        }

        /// <summary>Un nom nu de claJournal : dans le dossier de l'utilisateur, avec ".log".</summary>
        private void Ouvrir(string p_NomJournal, WindowBase p_Owner)
        {
            string fichier = Path.Combine(claXmlIniManager.Get_UserAppData_Path(), p_NomJournal + ".log");
            _oConsole.m_OpenLogFile(fichier, Path.GetFileName(fichier), false, true, true, p_Owner);
        }
    }
}
