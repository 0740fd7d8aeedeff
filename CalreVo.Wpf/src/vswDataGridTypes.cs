using System.Windows;

namespace CalreVo.Wpf
{
    /// <summary>
    /// Type of the values of a grid column or filter. Names that other parts use for the same type share
    /// its value.
    /// </summary>
    public enum eVswDataType
    {
        String,
        Text,
        Integer,
        Decimal,
        Pourcent,
        Date,
        DateTime,
        Boolean,
        MinTimeSpan,
        IntTimeSpan,
        Time,
        EString = String,
        dtText = String,
        Memo = Text,
        RTF = Text,
        Number = Decimal,
        Percent = Pourcent
    }

    /// <summary>Syntax a vswFilter writes: a DataView row filter (the default) or SQL Server.</summary>
    public enum eVswFilterEngine
    {
        DataView,
        SQLServer,
        SQL = SQLServer
    }

    public enum eVswFilterOperator
    {
        Auto,
        Like,
        Equal,
        StartsWith,
        StartsWithNumber_LikeString
    }

    /// <summary>What the grid and its export read from each of its columns.</summary>
    public interface IvswDataGridColumn
    {
        string FieldName { get; set; }
        string HeaderText { get; set; }
        string FilterExpression { get; }
        string FilterText { get; set; }
        double ActualWidth { get; }
        int DisplayIndex { get; }
        Visibility Visibility { get; set; }
        bool ExportVisible { get; set; }
        bool BuildFilter();
    }

    public delegate void vswProcessingStepEventHandler(object sender, ref vswProcessingStepEventArgs e);

    /// <summary>Progress of a long grid operation (export); setting Cancel stops it.</summary>
    public class vswProcessingStepEventArgs : System.EventArgs
    {
        public vswProcessingStepEventArgs(int p_StepValue, string p_StepMessage)
        {
            StepValue = p_StepValue;
            StepMessage = p_StepMessage;
        }

        public int StepValue { get; }
        public string StepMessage { get; }
        public bool Cancel { get; set; }
    }
}
