using System;
using System.Globalization;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Media;

namespace CalreVo.Wpf
{
    public delegate void AppBarEventHandler(object sender, AppBarEventArgs e);

    /// <summary>Kinds of the PackIconVsw icons.</summary>
    public enum PackIconVswKind
    {
        SyncOff,
        Happy,
        Sad,
        StarAndTimer
    }

    public static class DateHelper
    {
        /// <summary>True when the text reads as a date in the current culture.</summary>
        public static bool IsDate(string p_Value)
        {
            return DateTime.TryParse(p_Value, out _);
        }
    }

    /// <summary>A row of a vswDataGrid.</summary>
    public class vswDataGridRow : DataGridRow
    {
    }

    /// <summary>Shows a long text column (memo, RTF) by its first line.</summary>
    [ValueConversion(typeof(string), typeof(string))]
    public class vswDataGridTextConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            if (value == null || value == DBNull.Value)
                return string.Empty;
            return CalreVo.Kernel.StringTools.Get_1stLine(System.Convert.ToString(value).Trim(), replaceVerticalTab: true);
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            throw new NotImplementedException();
        }
    }

    /// <summary>Shows a text column holding "1"/"0" (or true/false) as a check box.</summary>
    [ValueConversion(typeof(string), typeof(bool))]
    public class vswDataGridStringToBooleanConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            string text = System.Convert.ToString(value).Trim();
            if (bool.TryParse(text, out bool flag))
                return flag;
            return double.TryParse(text, NumberStyles.Any, CultureInfo.InvariantCulture, out double number) && number != 0;
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            return value is bool && (bool)value ? "1" : "0";
        }
    }

    /// <summary>
    /// Shows a date column with its format; dates at or below the minimum or at or above the maximum
    /// show empty, and UTC values are shown in local time.
    /// </summary>
    [ValueConversion(typeof(DateTime), typeof(string))]
    public class vswDataGridDateTimeConverter : IValueConverter
    {
        private readonly string _Format;
        private readonly DateTime _MinDate;
        private readonly DateTime _MaxDate;
        private readonly bool _IsUtcTime;

        public vswDataGridDateTimeConverter(string p_Format, DateTime p_MinDate, DateTime p_MaxDate, bool p_IsUtcTime)
        {
            _Format = p_Format;
            _MinDate = p_MinDate;
            _MaxDate = p_MaxDate;
            _IsUtcTime = p_IsUtcTime;
        }

        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            if (!(value is DateTime))
                return string.Empty;
            var date = (DateTime)value;
            if (date <= _MinDate || date >= _MaxDate)
                return string.Empty;
            if (_IsUtcTime)
                date = TimeZoneInfo.ConvertTimeFromUtc(DateTime.SpecifyKind(date, DateTimeKind.Unspecified), TimeZoneInfo.Local);
            return date.ToString(_Format);
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            throw new NotImplementedException();
        }
    }
}

namespace CalreVo.Wpf.Fenetres
{
    public static class flowDocumentScrollViewerExtension
    {
        /// <summary>The ScrollViewer inside a viewer's template, or null before the template is applied.</summary>
        public static ScrollViewer FindScrollViewer(System.Windows.DependencyObject p_Viewer)
        {
            if (p_Viewer is ScrollViewer viewer)
                return viewer;
            for (int i = 0; p_Viewer != null && i < VisualTreeHelper.GetChildrenCount(p_Viewer); i++)
            {
                var found = FindScrollViewer(VisualTreeHelper.GetChild(p_Viewer, i));
                if (found != null)
                    return found;
            }
            return null;
        }
    }
}

namespace CalreVo.Wpf.Metro
{
    /// <summary>A theme of the client's theme menu: its title and the action that applies it.</summary>
    public class MetroThemeMenuData
    {
        public string Title { get; set; }
        public Action ChangeAction { get; set; }
    }

    /// <summary>An accent colour of the client's colour menu: its title, brush and the action that applies it.</summary>
    public class MetroColorMenuData
    {
        public string Title { get; set; }
        public Brush ColorBrush { get; set; }
        public Action ChangeAction { get; set; }
    }
}

namespace DB
{
    /// <summary>
    /// The filter's hidden texts: a(n) stands for text number n, kept hidden. This helper decodes
    /// nothing and holds no text: it returns an empty string for every number.
    /// </summary>
    public static class vswFilter
    {
        public static string a(int n)
        {
            return string.Empty;
        }
    }
}

namespace CalreVo.Wpf
{
    /// <summary>A titled separator between groups of fields: its Text above a line.</summary>
    public class vswSeparator : UserControl
    {
        public static readonly System.Windows.DependencyProperty TextProperty = System.Windows.DependencyProperty.Register(
            nameof(Text), typeof(string), typeof(vswSeparator), new System.Windows.PropertyMetadata(string.Empty));

        public vswSeparator()
        {
            var title = new TextBlock();
            title.SetBinding(TextBlock.TextProperty, new Binding(nameof(Text)) { Source = this });
            Content = new StackPanel { Children = { title, new Separator() } };
        }

        public string Text
        {
            get { return (string)GetValue(TextProperty); }
            set { SetValue(TextProperty, value); }
        }
    }
}
