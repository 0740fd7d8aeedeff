using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace CalreVo.Wpf
{
    /// <summary>
    /// Base of the calendar's days, entries and headers: a selectable element that reports its clicks.
    /// A left click selects it (Ctrl toggles it), a right click selects it too; both raise SelectedChanged
    /// and then Click or RightClick. A double click raises DoubleClick.
    /// </summary>
    public class vswCalendarObject : UserControl
    {
        public static readonly DependencyProperty IsSelectedProperty = DependencyProperty.Register(
            nameof(IsSelected), typeof(bool), typeof(vswCalendarObject),
            new FrameworkPropertyMetadata(false, (d, e) => ((vswCalendarObject)d).OnSelectionChanged()));

        public bool IsSelected
        {
            get { return (bool)GetValue(IsSelectedProperty); }
            set { SetValue(IsSelectedProperty, value); }
        }

        public event vswClickEventHandler SelectedChanged;
        public event vswClickEventHandler Click;
        public event vswClickEventHandler RightClick;
        public event EventHandler DoubleClick;

        /// <summary>Called when IsSelected changes, to show the new state.</summary>
        internal virtual void OnSelectionChanged()
        {
        }

        /// <summary>Adds this element to the selection being dragged over (as a Shift click does).</summary>
        public void ExtendSelection()
        {
            IsSelected = true;
            SelectedChanged?.Invoke(this, new vswClickEventArgs(false, true, false));
        }

        protected override void OnMouseLeftButtonDown(MouseButtonEventArgs e)
        {
            base.OnMouseLeftButtonDown(e);
            if (e.ClickCount == 2)
            {
                DoubleClick?.Invoke(this, EventArgs.Empty);
                return;
            }
            var args = new vswClickEventArgs(Keyboard.Modifiers.HasFlag(ModifierKeys.Control), Keyboard.Modifiers.HasFlag(ModifierKeys.Shift), false);
            IsSelected = args.Control ? !IsSelected : true;
            SelectedChanged?.Invoke(this, args);
            Click?.Invoke(this, args);
        }

        protected override void OnMouseRightButtonDown(MouseButtonEventArgs e)
        {
            base.OnMouseRightButtonDown(e);
            var args = new vswClickEventArgs(false, false, true);
            IsSelected = true;
            SelectedChanged?.Invoke(this, args);
            RightClick?.Invoke(this, args);
        }
    }
}
