using System;
using System.Collections.Generic;
using System.Linq;

namespace CalreVo.Wpf
{
    /// <summary>
    /// Message bus between view models, views and screens: a recipient registers an action for a
    /// message type and a token (the context); Send runs the actions registered for the exact type of
    /// the message and an equal token, in the order they were registered.
    /// </summary>
    public class Messenger
    {
        private class Registration
        {
            public object Recipient;
            public Type MessageType;
            public object Token;
            public Delegate Action;
        }

        private readonly List<Registration> _Registrations = new List<Registration>();

        public static Messenger Default { get; } = new Messenger();

        public void Register<TMessage>(object recipient, Action<TMessage> action, object token)
        {
            lock (_Registrations)
                _Registrations.Add(new Registration { Recipient = recipient, MessageType = typeof(TMessage), Token = token, Action = action });
        }

        public void Send<TMessage>(TMessage message, object token)
        {
            List<Registration> targets;
            lock (_Registrations)
                targets = _Registrations.Where(r => r.MessageType == typeof(TMessage) && Equals(r.Token, token)).ToList();
            foreach (var r in targets)
                ((Action<TMessage>)r.Action)(message);
        }

        /// <summary>Removes every registration of the recipient for this message type.</summary>
        public void Unregister<TMessage>(object recipient)
        {
            lock (_Registrations)
                _Registrations.RemoveAll(r => r.Recipient == recipient && r.MessageType == typeof(TMessage));
        }
    }
}
