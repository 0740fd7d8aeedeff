/*
 * A WPF icon control that maps each PackIconVswKind value to a one-character string and passes
 * that mapping to the PackIconBase base class as a method.
 */
using ControlzEx;
using System.Collections.Generic;
using System.Windows;

namespace CalreVo.Wpf
{
    public class PackIconVsw : PackIconBase<PackIconVswKind>
    {
        public PackIconVsw()
            : base(Kinds)
        {
        }

        static PackIconVsw()
        {
            // Makes WPF resolve a style keyed to PackIconVsw itself rather than the base class
            // style.
            DefaultStyleKeyProperty.OverrideMetadata(typeof(PackIconVsw), new FrameworkPropertyMetadata(typeof(PackIconVsw)));
        }

        /// <summary>
        /// Builds a new dictionary on each call.
        /// </summary>
        private static IDictionary<PackIconVswKind, string> Kinds()
        {
            return new Dictionary<PackIconVswKind, string>
            {
                { PackIconVswKind.SyncOff, "\uebc8" },
                { PackIconVswKind.Happy, "\uF35C" },
                { PackIconVswKind.Sad, "\uE754" },
                { PackIconVswKind.StarAndTimer, "\uED65" }
            };
        }
    }
}
