using System;
using CalreVo.Kernel;

namespace ReflexClient.Common
{
    /// <summary>
    /// The user's spreadsheet settings, kept in the user's global settings file: the software used
    /// for exports, the spreadsheet relay (port, use in multi-session) and, for each software, the
    /// date and day formats written in exported cells. The formats default to those of the
    /// software in the user's language (French codes for "fr", English ones otherwise).
    /// </summary>
    public class claTableurSettings
    {
        private const string SECTION_TABLEUR = "Tableur";
        private const string SECTION_EXCEL = "Excel";
        private const string SECTION_OPENOFFICE = "OpenOffice";
        private const string KEY_LOGICIEL = "logiciel";
        private const string KEY_RELAIS = "relais";
        private const string KEY_NUMERO_PORT = "numero_port";
        private const string KEY_FORMAT_DATE = "format_date";
        private const string KEY_FORMAT_JOUR = "format_jour";

        private readonly claXmlIniManager m_XmlManager;

        public claTableurSettings(claXmlIniManager p_XmlManager)
        {
            m_XmlManager = p_XmlManager;
            Numero_Port = Numero_Port_DEFAUT;
        }

        public eVSLogicielTableur Logiciel { get; set; } = eVSLogicielTableur.Microsoft_Excel;

        public string NomLogiciel
        {
            get { return Logiciel == eVSLogicielTableur.Microsoft_Excel ? "Microsoft Excel" : "OpenOffice Calc"; }
        }

        /// <summary>Exports go through the spreadsheet relay of the workstation.</summary>
        public bool Relais { get; set; }

        public int Numero_Port { get; set; }

        /// <summary>Port of the spreadsheet relay when the user has not chosen one.</summary>
        public int Numero_Port_DEFAUT
        {
            get { return 9100; }
        }

        public string Format_DateDefaut { get; set; } = "";

        /// <summary>One letter, repeated by the exports to give the day name ("d" gives "ddd").</summary>
        public string Format_Jour { get; set; } = "";

        public void Load(string p_Language)
        {
            int l_Valeur;
            Logiciel = int.TryParse(m_XmlManager.GetValue(SECTION_TABLEUR, KEY_LOGICIEL, "0"), out l_Valeur) && l_Valeur == (int)eVSLogicielTableur.OpenOffice_Calc
                ? eVSLogicielTableur.OpenOffice_Calc : eVSLogicielTableur.Microsoft_Excel;
            Relais = m_XmlManager.GetValue(SECTION_TABLEUR, KEY_RELAIS, "False").Equals("True", StringComparison.OrdinalIgnoreCase);
            Numero_Port = int.TryParse(m_XmlManager.GetValue(SECTION_TABLEUR, KEY_NUMERO_PORT, ""), out l_Valeur) ? l_Valeur : Numero_Port_DEFAUT;

            string l_Section = Logiciel == eVSLogicielTableur.Microsoft_Excel ? SECTION_EXCEL : SECTION_OPENOFFICE;
            string[] l_Defaut = Formats_Defaut(Logiciel, p_Language);
            Format_DateDefaut = m_XmlManager.GetValue(l_Section, KEY_FORMAT_DATE, l_Defaut[0]);
            Format_Jour = m_XmlManager.GetValue(l_Section, KEY_FORMAT_JOUR, l_Defaut[1]);
        }

        public void Save()
        {
            m_XmlManager.SetValue(SECTION_TABLEUR, KEY_LOGICIEL, ((int)Logiciel).ToString());
            m_XmlManager.SetValue(SECTION_TABLEUR, KEY_RELAIS, Relais.ToString());
            m_XmlManager.SetValue(SECTION_TABLEUR, KEY_NUMERO_PORT, Numero_Port.ToString());
        }

        /// <summary>Gives the Excel formats back their defaults for the language.</summary>
        public void Reset_Excel(string p_Language)
        {
            Reset(SECTION_EXCEL, eVSLogicielTableur.Microsoft_Excel, p_Language);
        }

        /// <summary>Gives the OpenOffice formats back their defaults for the language.</summary>
        public void Reset_OpenOffice(string p_Language)
        {
            Reset(SECTION_OPENOFFICE, eVSLogicielTableur.OpenOffice_Calc, p_Language);
        }

        private void Reset(string p_Section, eVSLogicielTableur p_Logiciel, string p_Language)
        {
            string[] l_Defaut = Formats_Defaut(p_Logiciel, p_Language);
            m_XmlManager.SetValue(p_Section, KEY_FORMAT_DATE, l_Defaut[0]);
            m_XmlManager.SetValue(p_Section, KEY_FORMAT_JOUR, l_Defaut[1]);
            if (p_Logiciel == Logiciel)
            {
                Format_DateDefaut = l_Defaut[0];
                Format_Jour = l_Defaut[1];
            }
        }

        /// <summary>Date and day format codes of the software in the language.</summary>
        private static string[] Formats_Defaut(eVSLogicielTableur p_Logiciel, string p_Language)
        {
            bool l_Francais = string.Equals(p_Language, "fr", StringComparison.OrdinalIgnoreCase);
            if (p_Logiciel == eVSLogicielTableur.Microsoft_Excel)
                return l_Francais ? new[] { "jj/mm/aaaa", "j" } : new[] { "dd/mm/yyyy", "d" };
            return l_Francais ? new[] { "JJ/MM/AAAA", "J" } : new[] { "DD/MM/YYYY", "D" };
        }
    }
}
