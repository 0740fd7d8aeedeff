// Stand-in for ToastNotifications 2 (not served by the registry), with only the members ReflexClient
// calls. A notifier shows its notifications stacked in one borderless window that its position
// provider places against a corner of the owner window; its lifetime supervisor closes each one after
// its time (not while the mouse freezes it) and the oldest ones past the maximum count.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Threading;
using ToastNotifications.Core;
using ToastNotifications.Lifetime;
using ToastNotifications.Position;

namespace ToastNotifications.Core
{
    public class MessageOptions
    {
        public object Tag { get; set; }
        public bool? FreezeOnMouseEnter { get; set; }
        public bool? UnfreezeOnMouseLeave { get; set; }
        public bool? ShowCloseButton { get; set; }
    }

    public interface INotification
    {
        int Id { get; set; }
        string Message { get; }
        NotificationDisplayPart DisplayPart { get; }
        void Close();
    }

    public abstract class NotificationBase : INotification
    {
        protected NotificationBase(string message, MessageOptions options)
        {
            Message = message;
            Options = options ?? new MessageOptions();
        }

        public int Id { get; set; }
        public string Message { get; }
        public MessageOptions Options { get; }
        public abstract NotificationDisplayPart DisplayPart { get; }

        internal Action<INotification> CloseAction;
        internal bool Frozen;
        internal DateTime ShownAt;

        public void Close() => CloseAction?.Invoke(this);
    }

    /// <summary>The control showing a notification; its data context is the notification.</summary>
    public class NotificationDisplayPart : UserControl
    {
        public INotification Notification { get; private set; }

        public void Bind<T>(T notification) where T : INotification
        {
            Notification = notification;
            DataContext = notification;
            if (notification is NotificationBase n)
            {
                MouseEnter += (s, e) => { if (n.Options.FreezeOnMouseEnter == true) n.Frozen = true; };
                MouseLeave += (s, e) =>
                {
                    if (n.Options.UnfreezeOnMouseLeave == true && n.Frozen) { n.Frozen = false; n.ShownAt = DateTime.Now; }
                };
            }
        }
    }

    public class NotificationDisplayOptions
    {
        public double Width { get; set; } = 250;
        public bool TopMost { get; set; } = true;
    }
}

namespace ToastNotifications.Lifetime
{
    public interface INotificationsLifetimeSupervisor
    {
        /// <summary>Takes a new notification; returns those to close to keep within the count.</summary>
        IEnumerable<NotificationBase> Push(NotificationBase notification, IList<NotificationBase> shown);
        /// <summary>Those whose time is over at <paramref name="now"/>.</summary>
        IEnumerable<NotificationBase> Expired(IList<NotificationBase> shown, DateTime now);
    }

    public class MaximumNotificationCount
    {
        public int Count { get; }
        private MaximumNotificationCount(int count) { Count = count; }
        public static MaximumNotificationCount FromCount(int count) => new MaximumNotificationCount(count);
        public static MaximumNotificationCount UnlimitedNotifications() => new MaximumNotificationCount(int.MaxValue);
    }

    public class TimeAndCountBasedLifetimeSupervisor : INotificationsLifetimeSupervisor
    {
        private readonly TimeSpan m_lifetime;
        private readonly MaximumNotificationCount m_max;

        public TimeAndCountBasedLifetimeSupervisor(TimeSpan notificationLifetime, MaximumNotificationCount maximumNotificationCount)
        {
            m_lifetime = notificationLifetime;
            m_max = maximumNotificationCount;
        }

        public IEnumerable<NotificationBase> Push(NotificationBase notification, IList<NotificationBase> shown)
        {
            notification.ShownAt = DateTime.Now;
            int over = shown.Count + 1 - m_max.Count;
            return over > 0 ? shown.Take(over).ToList() : new List<NotificationBase>();
        }

        public IEnumerable<NotificationBase> Expired(IList<NotificationBase> shown, DateTime now) =>
            shown.Where(n => !n.Frozen && now - n.ShownAt >= m_lifetime).ToList();
    }
}

namespace ToastNotifications.Position
{
    public enum Corner { TopRight, TopLeft, BottomRight, BottomLeft, TopCenter, BottomCenter }

    public interface IPositionProvider
    {
        Window ParentWindow { get; }
        Point GetPosition(double actualPopupWidth, double actualPopupHeight);
    }

    public class WindowPositionProvider : IPositionProvider
    {
        private readonly Corner m_corner;
        private readonly double m_offsetX, m_offsetY;

        public WindowPositionProvider(Window parentWindow, Corner corner, double offsetX, double offsetY)
        {
            ParentWindow = parentWindow;
            m_corner = corner;
            m_offsetX = offsetX;
            m_offsetY = offsetY;
        }

        public Window ParentWindow { get; }

        public Point GetPosition(double actualPopupWidth, double actualPopupHeight)
        {
            double left = ParentWindow.Left, top = ParentWindow.Top;
            double width = ParentWindow.ActualWidth, height = ParentWindow.ActualHeight;
            double x, y;
            switch (m_corner)
            {
                case Corner.TopLeft: x = left + m_offsetX; break;
                case Corner.BottomLeft: x = left + m_offsetX; break;
                case Corner.TopCenter:
                case Corner.BottomCenter: x = left + (width - actualPopupWidth) / 2 + m_offsetX; break;
                default: x = left + width - actualPopupWidth - m_offsetX; break;
            }
            bool top_ = m_corner == Corner.TopLeft || m_corner == Corner.TopRight || m_corner == Corner.TopCenter;
            y = top_ ? top + m_offsetY : top + height - actualPopupHeight - m_offsetY;
            return new Point(x, y);
        }
    }
}

namespace ToastNotifications
{
    public class NotifierConfiguration
    {
        public INotificationsLifetimeSupervisor LifetimeSupervisor { get; set; }
        public IPositionProvider PositionProvider { get; set; }
        public NotificationDisplayOptions DisplayOptions { get; } = new NotificationDisplayOptions();
        public Dispatcher Dispatcher { get; set; }
    }

    public class Notifier : IDisposable
    {
        private readonly NotifierConfiguration m_cfg = new NotifierConfiguration();
        private readonly List<NotificationBase> m_shown = new List<NotificationBase>();
        private readonly StackPanel m_stack = new StackPanel();
        private Window m_window;
        private DispatcherTimer m_timer;
        private int m_lastId;

        public Notifier(Action<NotifierConfiguration> configureAction)
        {
            configureAction?.Invoke(m_cfg);
            if (m_cfg.LifetimeSupervisor == null)
                m_cfg.LifetimeSupervisor = new TimeAndCountBasedLifetimeSupervisor(TimeSpan.FromSeconds(5), MaximumNotificationCount.UnlimitedNotifications());
            if (m_cfg.Dispatcher == null)
                m_cfg.Dispatcher = Dispatcher.CurrentDispatcher;
        }

        public void Notify<T>(Func<INotification> createNotification) where T : INotification
        {
            m_cfg.Dispatcher.Invoke(() =>
            {
                var n = (NotificationBase)createNotification();
                n.Id = ++m_lastId;
                n.CloseAction = x => Remove((NotificationBase)x);
                foreach (var old in m_cfg.LifetimeSupervisor.Push(n, m_shown))
                    Remove(old);
                m_shown.Add(n);
                m_stack.Children.Add(n.DisplayPart);
                Show();
            });
        }

        private void Show()
        {
            if (m_window == null)
            {
                m_window = new Window
                {
                    WindowStyle = WindowStyle.None, AllowsTransparency = true, ShowInTaskbar = false,
                    Background = null, SizeToContent = SizeToContent.Height,
                    Width = m_cfg.DisplayOptions.Width, Topmost = m_cfg.DisplayOptions.TopMost, Content = m_stack
                };
                if (m_cfg.PositionProvider?.ParentWindow?.IsVisible == true)
                    m_window.Owner = m_cfg.PositionProvider.ParentWindow;
                m_window.SizeChanged += (s, e) => Place();
                m_timer = new DispatcherTimer(TimeSpan.FromMilliseconds(200), DispatcherPriority.Normal,
                    (s, e) => { foreach (var n in m_cfg.LifetimeSupervisor.Expired(m_shown, DateTime.Now)) Remove(n); }, m_cfg.Dispatcher);
            }
            m_window.Show();
            m_timer.Start();
            Place();
        }

        private void Place()
        {
            if (m_window == null || m_cfg.PositionProvider == null) return;
            var p = m_cfg.PositionProvider.GetPosition(m_window.ActualWidth, m_window.ActualHeight);
            m_window.Left = p.X;
            m_window.Top = p.Y;
        }

        private void Remove(NotificationBase n)
        {
            if (!m_shown.Remove(n)) return;
            m_stack.Children.Remove(n.DisplayPart);
            if (m_shown.Count == 0 && m_window != null)
            {
                m_timer.Stop();
                m_window.Hide();
            }
        }

        public void Dispose()
        {
            m_timer?.Stop();
            m_window?.Close();
            m_window = null;
            m_shown.Clear();
        }
    }
}
