/*
 * Carries the arguments of a WPF MessageBox call from the object raising an event to its handler:
 * the message, caption, icon, buttons, default result and options. It also carries a callback that
 * takes a MessageBoxResult, and a Result slot. Only the constructor and derived classes can set
 * the display fields, while Result stays publicly writable.
 */
using System;
using System.Windows;

namespace CalreVo.Wpf
{
    public class MvvmMessageBoxEventArgs : EventArgs
    {
        /// <summary>
        /// Callback typed on MessageBoxResult, stored exactly as passed: nothing here checks it for
        /// null or invokes it.
        /// </summary>
        private Action<MessageBoxResult> m_action;
        private string m_msg;
        private string m_title;
        private MessageBoxImage m_image;
        private MessageBoxButton m_button;
        private MessageBoxResult m_defaultResult;
        private MessageBoxOptions m_options;
        private MessageBoxResult m_result;

        public Action<MessageBoxResult> Action
        {
            get
            {
                return m_action;
            }

            protected set
            {
                m_action = value;
            }
        }

        public string Msg
        {
            get
            {
                return m_msg;
            }

            protected set
            {
                m_msg = value;
            }
        }

        public string Title
        {
            get
            {
                return m_title;
            }

            protected set
            {
                m_title = value;
            }
        }

        public MessageBoxImage Image
        {
            get
            {
                return m_image;
            }

            protected set
            {
                m_image = value;
            }
        }

        public MessageBoxButton Button
        {
            get
            {
                return m_button;
            }

            protected set
            {
                m_button = value;
            }
        }

        public MessageBoxResult DefaultResult
        {
            get
            {
                return m_defaultResult;
            }

            protected set
            {
                m_defaultResult = value;
            }
        }

        public MessageBoxOptions Options
        {
            get
            {
                return m_options;
            }

            protected set
            {
                m_options = value;
            }
        }

        /// <summary>
        /// Result is the only property with a public setter, so whoever handles the event can write
        /// the chosen result back; the constructor starts it at None.
        /// </summary>
        public MessageBoxResult Result
        {
            get
            {
                return m_result;
            }

            set
            {
                m_result = value;
            }
        }

        /// <summary>
        /// Only the callback and message are required, so a call like (a, "Saved") yields an empty
        /// title, Information icon, OK button, None as default result and no options.
        /// </summary>
        public MvvmMessageBoxEventArgs(Action<MessageBoxResult> p_action, string p_msg, string p_title = "", MessageBoxImage p_image = MessageBoxImage.Information, MessageBoxButton p_button = MessageBoxButton.OK, MessageBoxResult p_defaultResult = MessageBoxResult.None, MessageBoxOptions p_options = MessageBoxOptions.None)
        {
            m_action = p_action;
            Msg = p_msg;
            Title = p_title;
            Image = p_image;
            Button = p_button;
            DefaultResult = p_defaultResult;
            Options = p_options;
            Result = MessageBoxResult.None;
        }
    }
}
