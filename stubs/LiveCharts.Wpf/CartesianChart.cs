// Stand-in for LiveCharts.Wpf 0.9 (not served by the registry), with only the members ReflexClient
// calls. The cartesian chart draws column series: a stacked column series piles its values on those
// of the stacked series before it, a plain column series is drawn over the whole column; value labels
// and the axes' labels, titles and formatters are drawn as given. No animation, legend or tooltip.
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace LiveCharts.Wpf
{
    public class Axis : FrameworkElement
    {
        public string Title { get; set; }
        public IList<string> Labels { get; set; }
        public double LabelsRotation { get; set; }
        public Func<double, string> LabelFormatter { get; set; }
    }

    public class AxesCollection : List<Axis> { }

    public abstract class Series : FrameworkElement
    {
        public string Title { get; set; }
        public IChartValues Values { get; set; }
        public bool DataLabels { get; set; }
        public Func<ChartPoint, string> LabelPoint { get; set; }
        public Brush Fill { get; set; }
        public Brush Foreground { get; set; } = Brushes.Black;
    }

    public class ColumnSeries : Series
    {
        /// <summary>
        /// This value is only stored: labels are always drawn just above the bar, unlike
        /// LiveCharts, which places them according to this setting.
        /// </summary>
        public BarLabelPosition LabelsPosition { get; set; }
    }

    public class StackedColumnSeries : Series
    {
        /// <summary>
        /// StackMode is ignored in this stub: values are always piled as given, so Percentage does
        /// not scale each column to full height as it does in LiveCharts.
        /// </summary>
        public StackMode StackMode { get; set; }
    }

    public class CartesianChart : Canvas
    {
        private static readonly Brush[] s_palette =
            { Brushes.SteelBlue, Brushes.IndianRed, Brushes.SeaGreen, Brushes.Goldenrod, Brushes.SlateGray, Brushes.MediumPurple };
        private SeriesCollection m_series;

        public CartesianChart()
        {
            ClipToBounds = true;
            SizeChanged += (s, e) => Draw();
        }

        public AxesCollection AxisX { get; set; } = new AxesCollection();
        public AxesCollection AxisY { get; set; } = new AxesCollection();

        public SeriesCollection Series
        {
            get { return m_series; }
            set
            {
                if (m_series != null) m_series.CollectionChanged -= Series_Changed;
                m_series = value;
                if (m_series != null) m_series.CollectionChanged += Series_Changed;
                Draw();
            }
        }

        private void Series_Changed(object sender, NotifyCollectionChangedEventArgs e) => Draw();

        private void Draw()
        {
            Children.Clear();
            var all = (m_series ?? new SeriesCollection()).OfType<Series>().ToList();
            var values = all.Select(s => (s.Values ?? new ChartValues<double>()).ToArray()).ToList();
            int count = values.Count == 0 ? 0 : values.Max(v => v.Length);
            if (count == 0 || ActualWidth <= 0 || ActualHeight <= 0) return;

            // The top of each column: the stacked values piled up, or the tallest plain value.
            var tops = new double[count];
            for (int i = 0; i < count; i++)
            {
                double stacked = all.Select((s, k) => s is StackedColumnSeries && i < values[k].Length ? values[k][i] : 0).Sum();
                double plain = all.Select((s, k) => s is ColumnSeries && i < values[k].Length ? values[k][i] : 0).DefaultIfEmpty(0).Max();
                tops[i] = Math.Max(stacked, plain);
            }
            double max = Math.Max(tops.Max(), 1);
            // Only the first axis of each collection is read here, whereas LiveCharts can draw
            // several.
            Axis ax = AxisX.FirstOrDefault(), ay = AxisY.FirstOrDefault();
            double left = 50 + (ay?.Margin.Left ?? 0), bottom = 40, plotH = ActualHeight - bottom - 10;
            double slot = (ActualWidth - left - 10) / count, barW = slot * 0.7;

            if (ay != null)
            {
                for (int t = 0; t <= 4; t++)
                {
                    double v = max * t / 4;
                    Text(ay.LabelFormatter != null ? ay.LabelFormatter(v) : v.ToString("N0"), 2, 10 + plotH - plotH * t / 4 - 8, 0);
                }
                Text(ay.Title, Math.Max(0, left - 50), 0, 0);
            }
            for (int i = 0; i < count; i++)
            {
                double x = left + i * slot + (slot - barW) / 2, y = 10 + plotH;
                for (int k = 0; k < all.Count; k++)
                {
                    if (i >= values[k].Length) continue;
                    double v = values[k][i], h = plotH * v / max;
                    var brush = all[k].Fill ?? s_palette[k % s_palette.Length];
                    if (all[k] is StackedColumnSeries)
                    {
                        y -= h;
                        Bar(x, y, barW, h, brush);
                    }
                    else
                        Bar(x, 10 + plotH - h, barW, h, brush);
                    if (all[k].DataLabels)
                    {
                        var p = new ChartPoint { X = i, Y = v };
                        Text(all[k].LabelPoint != null ? all[k].LabelPoint(p) : v.ToString(), x, (all[k] is StackedColumnSeries ? y : 10 + plotH - h) - 16, 0);
                    }
                }
                if (ax?.Labels != null && i < ax.Labels.Count)
                    Text(ax.Labels[i], x, 12 + plotH, ax.LabelsRotation);
            }
            if (ax != null) Text(ax.Title, left + (ActualWidth - left) / 2, ActualHeight - 18, 0);
        }

        private void Bar(double x, double y, double w, double h, Brush fill)
        {
            // A negative value gives a zero-height bar here, whereas LiveCharts draws the column
            // downward from zero.
            var r = new System.Windows.Shapes.Rectangle { Width = w, Height = Math.Max(0, h), Fill = fill };
            SetLeft(r, x);
            SetTop(r, y);
            Children.Add(r);
        }

        private void Text(string text, double x, double y, double angle)
        {
            if (string.IsNullOrEmpty(text)) return;
            var t = new TextBlock { Text = text, FontSize = 11, RenderTransform = new RotateTransform(angle) };
            SetLeft(t, x);
            SetTop(t, y);
            Children.Add(t);
        }
    }
}
