/*
 * Holds one calendar's identifier, display name and a flag for whether it is the main calendar;
 * only the name can change after construction.
 */
using System;

namespace CalreVo.Sync
{
    public class claCalend
    {
        private string m_id;
        private string m_nom;
        private bool m_estPrincipal;
        public string IdCalend
        {
            get
            {
                return m_id;
            }
        }
        public string Nom
        {
            get
            {
                return m_nom;
            }
            set
            {
                m_nom = value;
            }
        }
        public bool EstPrincipal
        {
            get
            {
                return m_estPrincipal;
            }
        }
        public claCalend(string p_id, string p_nom, bool p_est_calend_principal)
        {
            // Both id and name must be non-empty: a null or empty value for either throws
            // ArgumentNullException, and no field is assigned.
            if (!string.IsNullOrEmpty(p_id) && !string.IsNullOrEmpty(p_nom))
            {
                m_id = p_id;
                m_nom = p_nom;
                m_estPrincipal = p_est_calend_principal;
                return;
            }
            throw new ArgumentNullException();
        }
        public override string ToString()
        {
            // The format string comes from StringTable and receives the id, name and main-calendar
            // flag, in that order.
            return string.Format(StringTable.sj(6642), m_id, m_nom, m_estPrincipal);
        }
    }
}
