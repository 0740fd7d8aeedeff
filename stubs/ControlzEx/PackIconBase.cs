// Stand-in for ControlzEx's PackIconBase (the library is not served): only the members ReflexClient calls.
// A pack icon is a plain WPF Control whose Data is the path text its Kind maps to in the index the
// derived class hands in; it draws nothing itself (a style or template may draw Data).
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;

namespace ControlzEx
{
    public abstract class PackIconBase : Control
    {
        protected internal abstract void UpdateData();
    }

    public abstract class PackIconBase<TKind> : PackIconBase
    {
        private static Lazy<IDictionary<TKind, string>> _dataIndex;

        protected PackIconBase(Func<IDictionary<TKind, string>> dataIndexFactory)
        {
            if (dataIndexFactory == null) throw new ArgumentNullException(nameof(dataIndexFactory));
            if (_dataIndex == null)
                _dataIndex = new Lazy<IDictionary<TKind, string>>(dataIndexFactory);
            UpdateData();
        }

        public static readonly DependencyProperty KindProperty = DependencyProperty.Register(
            nameof(Kind), typeof(TKind), typeof(PackIconBase<TKind>),
            new PropertyMetadata(default(TKind), (d, e) => ((PackIconBase)d).UpdateData()));

        public TKind Kind
        {
            get { return (TKind)GetValue(KindProperty); }
            set { SetValue(KindProperty, value); }
        }

        private static readonly DependencyPropertyKey DataPropertyKey = DependencyProperty.RegisterReadOnly(
            nameof(Data), typeof(string), typeof(PackIconBase<TKind>), new PropertyMetadata(""));

        public static readonly DependencyProperty DataProperty = DataPropertyKey.DependencyProperty;

        /// <summary>Path data of the current Kind.</summary>
        public string Data
        {
            get { return (string)GetValue(DataProperty); }
            private set { SetValue(DataPropertyKey, value); }
        }

        protected internal override void UpdateData()
        {
            string data = null;
            _dataIndex?.Value?.TryGetValue(Kind, out data);
            Data = data;
        }
    }
}
