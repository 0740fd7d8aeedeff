/*
 * Generic event payload that pairs a value of type Tdata with a callback taking Taction, both
 * fixed at construction since their setters are protected.
 */
using System;

namespace CalreVo.Wpf
{
    public class NotificationEventArgs<Tdata, Taction> : EventArgs
    {
        private Tdata m_data;
        private Action<Taction> m_Completed;
        public Tdata data
        {
            get
            {
                return m_data;
            }

            protected set
            {
                m_data = value;
            }
        }

        public Action<Taction> Completed
        {
            get
            {
                return m_Completed;
            }

            protected set
            {
                m_Completed = value;
            }
        }
        /// <summary>
        /// Neither argument is checked, so data and Completed may be null and must be tested before
        /// use.
        /// </summary>
        public NotificationEventArgs(Tdata p_Tdata, Action<Taction> p_action)
        {
            this.data = p_Tdata;
            this.Completed = p_action;
        }
    }
}
