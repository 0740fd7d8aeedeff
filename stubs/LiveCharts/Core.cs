// Stand-in for LiveCharts 0.9 core (not served by the registry), with only the members ReflexClient
// calls: the series collection, the chart values and the point handed to label formatters.
using System.Collections.Generic;
using System.Collections.ObjectModel;

namespace LiveCharts
{
    public enum StackMode { Values, Percentage }

    public enum BarLabelPosition { Top, Parallel, Merged, Perpendicular }

    /// <summary>The values of one series, as numbers.</summary>
    public interface IChartValues : IEnumerable<double> { }

    public class ChartValues<T> : ObservableCollection<T>, IChartValues
    {
        IEnumerator<double> IEnumerable<double>.GetEnumerator()
        {
            foreach (var v in this) yield return System.Convert.ToDouble(v);
        }
    }

    /// <summary>A point of a series: X is its index, Y its value.</summary>
    public class ChartPoint
    {
        public double X { get; set; }
        public double Y { get; set; }
    }

    public class SeriesCollection : ObservableCollection<object> { }
}
