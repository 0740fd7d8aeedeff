/*
 * Holds the bindable state of the main window model. This state covers text labels, status and
 * trace messages, a server-connection failure flag, automatic synchronisation switches with their
 * last-run and result texts, in-progress flags, and one access flag per screen or admin area.
 * Every scalar property returns its private field and writes through the inherited SetProperty,
 * passing that field by reference. The two Metro lists are plain auto-properties outside that
 * path. The class holds values only; no property reads or changes another.
 */
namespace ReflexClient
{
    using System.Collections.Generic;
    using CalreVo.Wpf.Metro;

    /// <summary>
    /// Inherits SetProperty from modelListeBase, and each setter below relies on it to store the
    /// new value, so changing the base type means every setter has to be rewritten.
    /// </summary>
    public class MainModel : ReflexClient.Models.modelListeBase
    {
        /// <summary>
        /// Text fields start as empty strings rather than null, so a freshly built model exposes an
        /// empty value for every label and message.
        /// </summary>
        string lib_Base = "";
        string msg_Statut_1 = "";
        string msg_Statut_2 = "";
        string msg_Statut_Trace = "";
        string lib_Version = "";
        string lib_User = "";
        string lib_Login = "";
        string lib_Env = "";
        string lib_Mode_saisie = "";
        /// <summary>
        /// All flags start false, so a fresh model reports no connection failure, no
        /// synchronisation enabled or running and no access granted until something sets them.
        /// </summary>
        bool echec_Connexion_Serveur = false;
        /// <summary>
        /// Each _SESSION flag has its own field beside the matching non-SESSION one, and nothing
        /// here keeps the pair in step, so setting one leaves the other unchanged.
        /// </summary>
        bool synchronisation_Auto_CRM_Active_SESSION = false;
        bool synchronisation_Auto_CRM_Active = false;
        /// <summary>
        /// Unlike CRM, agenda and contact, cubes have a single automatic-synchronisation flag with
        /// no _SESSION counterpart.
        /// </summary>
        bool synchronisation_Auto_Cubes_Active = false;
        bool synchronisation_Auto_Agenda_Active_SESSION = false;
        bool synchronisation_Auto_Agenda_Active = false;
        bool synchronisation_Auto_Contact_Active_SESSION = false;
        bool synchronisation_Auto_Contact_Active = false;
        /// <summary>
        /// CRM, agenda and contact each have a last-run text; only agenda and contact also carry a
        /// return text, and cubes have neither.
        /// </summary>
        string synchronisation_CRM_Texte_Derniere = "";
        string synchronisation_Agenda_Texte_Derniere = "";
        string synchronisation_Agenda_Texte_Retour = "";
        string synchronisation_Contact_Texte_Derniere = "";
        string synchronisation_Contact_Texte_Retour = "";
        /// <summary>
        /// The general running flag and the agenda-specific one are separate fields, and this class
        /// derives neither from the other.
        /// </summary>
        bool synchronisation_En_Cours = false;
        bool synchronisation_Agenda_En_Cours = false;
        /// <summary>
        /// Access flags are independent: Acces_Admin being false does not clear the Admin_Users,
        /// Admin_Profils, Admin_Param or Admin_Champs_param flags, so any dependency between them
        /// is left to the code that sets them.
        /// </summary>
        bool acces_Accueil = false;
        bool acces_CRM = false;
        bool acces_Module_Opportunites = false;
        bool acces_Cubes = false;
        bool acces_Synchro_Cubes = false;
        bool acces_Synchro_Agenda = false;
        bool acces_Synchro_Contacts = false;
        bool acces_Admin = false;
        bool acces_Admin_Users = false;
        bool acces_Admin_Profils = false;
        bool acces_Admin_Param = false;
        bool acces_Admin_Champs_param = false;

        /// <summary>
        /// Not initialised here, so both lists are null until assigned; their setters bypass
        /// SetProperty, so replacing a list skips whatever the base helper does on a change.
        /// </summary>
        public List<MetroColorMenuData> MetroAccentColors { get; set; }
        public List<MetroThemeMenuData> MetroThemes { get; set; }

        /// <summary>
        /// Pattern shared by every property below: the getter returns the field, and the setter
        /// passes the field by reference with the new value, leaving the store to SetProperty.
        /// </summary>
        public string Lib_Base
        { 
            get => lib_Base; 
            set => SetProperty(ref lib_Base, value); 
        }
        public string Msg_Statut_1 
        { 
            get => msg_Statut_1; 
            set => SetProperty(ref msg_Statut_1, value); 
        }
        public string Msg_Statut_2 
        { 
            get => msg_Statut_2; 
            set => SetProperty(ref msg_Statut_2, value); 
        }
        public string Msg_Statut_Trace 
        { 
            get => msg_Statut_Trace; 
            set => SetProperty(ref msg_Statut_Trace, value); 
        }
        public string Lib_Version 
        { 
            get => lib_Version; 
            set => SetProperty(ref lib_Version, value); 
        }
        public string Lib_User 
        { 
            get => lib_User; 
            set => SetProperty(ref lib_User, value); 
        }
        public string Lib_Login 
        { 
            get => lib_Login; 
            set => SetProperty(ref lib_Login, value); 
        }
        public string Lib_Env 
        { 
            get => lib_Env; 
            set => SetProperty(ref lib_Env, value); 
        }
        public string Lib_Mode_saisie 
        { 
            get => lib_Mode_saisie; 
            set => SetProperty(ref lib_Mode_saisie, value); 
        }
        /// <summary>
        /// Holds only the failure flag; nothing in this class ties it to the status messages or
        /// clears it on its own.
        /// </summary>
        public bool Echec_Connexion_Serveur 
        { 
            get => echec_Connexion_Serveur; 
            set => SetProperty(ref echec_Connexion_Serveur, value); 
        }
        public bool Synchronisation_Auto_CRM_Active_SESSION 
        { 
            get => synchronisation_Auto_CRM_Active_SESSION; 
            set => SetProperty(ref synchronisation_Auto_CRM_Active_SESSION, value); 
        }
        public bool Synchronisation_Auto_CRM_Active 
        { 
            get => synchronisation_Auto_CRM_Active; 
            set => SetProperty(ref synchronisation_Auto_CRM_Active, value); 
        }
        public bool Synchronisation_Auto_Cubes_Active 
        { 
            get => synchronisation_Auto_Cubes_Active; 
            set => SetProperty(ref synchronisation_Auto_Cubes_Active, value); 
        }
        public bool Synchronisation_Auto_Agenda_Active_SESSION 
        { 
            get => synchronisation_Auto_Agenda_Active_SESSION; 
            set => SetProperty(ref synchronisation_Auto_Agenda_Active_SESSION, value); 
        }
        public bool Synchronisation_Auto_Agenda_Active 
        { 
            get => synchronisation_Auto_Agenda_Active; 
            set => SetProperty(ref synchronisation_Auto_Agenda_Active, value); 
        }
        public bool Synchronisation_Auto_Contact_Active_SESSION 
        { 
            get => synchronisation_Auto_Contact_Active_SESSION; 
            set => SetProperty(ref synchronisation_Auto_Contact_Active_SESSION, value); 
        }
        public bool Synchronisation_Auto_Contact_Active 
        { 
            get => synchronisation_Auto_Contact_Active; 
            set => SetProperty(ref synchronisation_Auto_Contact_Active, value); 
        }
        public string Synchronisation_CRM_Texte_Derniere 
        { 
            get => synchronisation_CRM_Texte_Derniere; 
            set => SetProperty(ref synchronisation_CRM_Texte_Derniere, value); 
        }
        public string Synchronisation_Agenda_Texte_Derniere 
        { 
            get => synchronisation_Agenda_Texte_Derniere; 
            set => SetProperty(ref synchronisation_Agenda_Texte_Derniere, value); 
        }
        public string Synchronisation_Agenda_Texte_Retour 
        { 
            get => synchronisation_Agenda_Texte_Retour; 
            set => SetProperty(ref synchronisation_Agenda_Texte_Retour, value); 
        }
        public string Synchronisation_Contact_Texte_Derniere 
        { 
            get => synchronisation_Contact_Texte_Derniere; 
            set => SetProperty(ref synchronisation_Contact_Texte_Derniere, value); 
        }
        public string Synchronisation_Contact_Texte_Retour 
        { 
            get => synchronisation_Contact_Texte_Retour; 
            set => SetProperty(ref synchronisation_Contact_Texte_Retour, value); 
        }
        public bool Synchronisation_En_Cours 
        { 
            get => synchronisation_En_Cours; 
            set => SetProperty(ref synchronisation_En_Cours, value); 
        }
        public bool Synchronisation_Agenda_En_Cours 
        { 
            get => synchronisation_Agenda_En_Cours; 
            set => SetProperty(ref synchronisation_Agenda_En_Cours, value); 
        }
        public bool Acces_Accueil 
        { 
            get => acces_Accueil; 
            set => SetProperty(ref acces_Accueil, value); 
        }
        public bool Acces_CRM 
        { 
            get => acces_CRM; 
            set => SetProperty(ref acces_CRM, value); 
        }
        public bool Acces_Module_Opportunites 
        { 
            get => acces_Module_Opportunites; 
            set => SetProperty(ref acces_Module_Opportunites, value); 
        }
        public bool Acces_Cubes 
        { 
            get => acces_Cubes; 
            set => SetProperty(ref acces_Cubes, value); 
        }
        public bool Acces_Synchro_Cubes 
        { 
            get => acces_Synchro_Cubes; 
            set => SetProperty(ref acces_Synchro_Cubes, value); 
        }
        public bool Acces_Synchro_Agenda 
        { 
            get => acces_Synchro_Agenda; 
            set => SetProperty(ref acces_Synchro_Agenda, value); 
        }
        public bool Acces_Synchro_Contacts 
        { 
            get => acces_Synchro_Contacts; 
            set => SetProperty(ref acces_Synchro_Contacts, value); 
        }
        public bool Acces_Admin 
        { 
            get => acces_Admin; 
            set => SetProperty(ref acces_Admin, value); 
        }
        public bool Acces_Admin_Users 
        { 
            get => acces_Admin_Users; 
            set => SetProperty(ref acces_Admin_Users, value); 
        }
        public bool Acces_Admin_Profils 
        { 
            get => acces_Admin_Profils; 
            set => SetProperty(ref acces_Admin_Profils, value); 
        }
        public bool Acces_Admin_Param 
        { 
            get => acces_Admin_Param; 
            set => SetProperty(ref acces_Admin_Param, value); 
        }
        /// <summary>
        /// The property name keeps the mixed-case Champs_param of its field, and any reference by
        /// name has to match it exactly.
        /// </summary>
        public bool Acces_Admin_Champs_param 
        { 
            get => acces_Admin_Champs_param; 
            set => SetProperty(ref acces_Admin_Champs_param, value); 
        }
    }
}
