/*
 * Holds application-wide information: product names, licence parameters, display formats, and
 * mutable flags for the trace, journal, batch and VSW modes, along with the SQL Server instance
 * and timeout and the status texts. The administration flag is fixed by the constructor, and the
 * multi-session state is read once, at construction, through SystemTools.MultiSession. Neither can
 * change afterwards. Version_Produit is static, so every instance sees the same value, and it can
 * be set before any instance exists. The other settings start at the defaults given on their
 * fields until a caller assigns them.
 */
using System.Windows;
using CalreVo.Kernel;

namespace ReflexClient.Common
{
    public class claGlobalInfo
    {

        #region Constants

        // Info produit

        public const string NOM_PRODUIT = "ReflexClient";
        public const string NOM_PRODUIT_ETENDU = "ReflexClient";
        public const string NOM_PRODUIT_ADMIN = "ReflexClient-Administration";

        // Informations de licence
        public const byte LICENCE_IL = 1;
        public const byte LICENCE_VL = 1;
        public const byte LICENCE_NB_PARTIES = 1;
        public const bool LICENCE_AVECCRCE = false;

        public const string LICENCE_CLV = "LICENCE_KEY_PLACEHOLDER";
        public const string LICENCE_CEV = "Xylp";
        public const string LICENCE_COPYRIGHT = "2005-2020";

        // Constantes d'affichage
        public const float COULEUR_SEUIL_LUMINOSITE = 0.4f;
        /// <summary>
        /// Gives a two-digit day, month and year followed by the abbreviated weekday name, which is
        /// localised by the formatting culture.
        /// </summary>
        public const string ctFormatDateDataGrid = "dd/MM/yy ddd";
        /// <summary>
        /// The path is relative and uses a Windows separator, so it resolves against the working
        /// directory unless a caller combines it with a base folder.
        /// </summary>
        public const string ctXML_Phone = "xml\\phone.xml";

        #endregion Constants

        #region Private data

        /// <summary>
        /// Readonly: assigned only in the constructor, so one instance serves either the
        /// administration tool or the regular client, never both.
        /// </summary>
        private readonly bool m_LogicielAdmin;
        /// <summary>
        /// These mode flags all start false and are changed only through their setters.
        /// </summary>
        private bool m_ModeTrace, m_ModeTrace_Geolocalisation, m_ModeTrace_Agenda, m_ModeTrace_Contact, m_ModeJournal, m_ModeBatch, m_ModeVSW;
        /// <summary>
        /// Captured once at construction. Later changes in session state are not reflected.
        /// </summary>
        private readonly bool m_MultiSession;
        private static string m_Version_Produit = "";
        /// <summary>
        /// Starts at vrNone until a caller assigns a value.
        /// </summary>
        private eTernaire m_Geolocalisation_Auto_Activee = eTernaire.vrNone;
        private string m_SQLServer_Instance = "";
        /// <summary>
        /// Defaults to 15 when no caller overrides it.
        /// </summary>
        private int m_SQLServer_TimeOut_Server = 15;

        /// <summary>
        /// Three entries, all empty at start. Callers index into this array, so a replacement with
        /// fewer entries can cause out-of-range reads.
        /// </summary>
        private string[] m_Texte_Statut =
        {
            "", "", ""
        };

        #endregion

        #region Constructors / Destructors

        public claGlobalInfo(bool p_logiciel_Administration)
        {
            this.m_LogicielAdmin = p_logiciel_Administration;
            // The multi-session query runs here, once per instance.
            this.m_MultiSession = SystemTools.MultiSession();
        }

        #endregion Constructors / Destructors

        #region Public Properties

        public bool LogicielAdmin
        {
            get
            {
                return this.m_LogicielAdmin;
            }
        }

        public bool ModeTrace
        {
            get
            {
                return this.m_ModeTrace;
            }
            set
            {
                this.m_ModeTrace = value;
            }
        }

        public bool ModeTrace_Geolocalisation
        {
            get
            {
                return this.m_ModeTrace_Geolocalisation;
            }
            set
            {
                this.m_ModeTrace_Geolocalisation = value;
            }
        }

        public bool ModeTrace_Agenda
        {
            get
            {
                return this.m_ModeTrace_Agenda;
            }
            set
            {
                this.m_ModeTrace_Agenda = value;
            }
        }

        public bool ModeTrace_Contact
        {
            get
            {
                return this.m_ModeTrace_Contact;
            }
            set
            {
                this.m_ModeTrace_Contact = value;
            }
        }

        public bool ModeJournal
        {
            get
            {
                return this.m_ModeJournal;
            }
            set
            {
                this.m_ModeJournal = value;
            }
        }

        public bool ModeBatch
        {
            get
            {
                return this.m_ModeBatch;
            }
            set
            {
                this.m_ModeBatch = value;
            }
        }

        public bool ModeVSW
        {
            get
            {
                return this.m_ModeVSW;
            }
            set
            {
                this.m_ModeVSW = value;
            }
        }

        public bool MultiSession
        {
            get
            {
                return this.m_MultiSession;
            }
        }

        public static string Version_Produit
        {
            get
            {
                return claGlobalInfo.m_Version_Produit;
            }
            set
            {
                claGlobalInfo.m_Version_Produit = value;
            }
        }

        public eTernaire Geolocalisation_Auto_Activee
        {
            get
            {
                return this.m_Geolocalisation_Auto_Activee;
            }
            set
            {
                this.m_Geolocalisation_Auto_Activee = value;
            }
        }

        public string SQLServer_Instance
        {
            get
            {
                return this.m_SQLServer_Instance;
            }
            set
            {
                this.m_SQLServer_Instance = value;
            }
        }

        public int SQLServer_TimeOut_Server
        {
            get
            {
                return this.m_SQLServer_TimeOut_Server;
            }
            set
            {
                this.m_SQLServer_TimeOut_Server = value;
            }
        }

        /// <summary>
        /// The getter returns the stored array itself, not a copy, so writing to an element changes
        /// the shared status texts. The setter replaces the whole reference.
        /// </summary>
        public string[] Texte_Statut
        {
            get
            {
                return this.m_Texte_Statut;
            }
            set
            {
                this.m_Texte_Statut = value;
            }
        }

        #endregion Public Properties

    }
}
