/*
 * Formats a date column of a DataRowView for grid display, and returns an empty string for any row
 * it cannot read. The row decides whether the value is all-day. All-day values print with the
 * date-only format, one day earlier when IsCalendarEnd is set; other values are treated as UTC and
 * printed in local time with the date-time format. Set the public fields before binding, since
 * every Convert call reads them.
 */
using System;
using System.Data;
using System.Globalization;
using System.Windows.Data;
namespace CalreVo.Wpf
{
  [ValueConversion( typeof( DateTime ), typeof( string ) )]
  public class vswDataGridCalendarDateTimeConverter : IValueConverter
  {
    public bool IsCalendarEnd = false;
    public string Format_DateTime = "";
    public string Format_DateOnly = "";
    public DateTime MinDate = DateTime.MinValue;
    public string FieldName = "";
    public string AllDayColumnName = "";
    public object Convert( object value , Type targetType , object parameter , CultureInfo culture )
    {
      DataRowView lv_Row;
      DateTime lv_Date = DateTime.MinValue;
      bool lv_AllDay = false;
      if ( value == null )
        return string.Empty;
      try
      {
        lv_Row = value as DataRowView;
        if ( lv_Row.Row[ FieldName ] is DateTime )
          lv_Date = (DateTime)lv_Row.Row[ FieldName ];
        else
          return string.Empty;
        // Values at or below MinDate show as blank, so the default DateTime.MinValue hides unset
        // dates.
        if ( lv_Date <= MinDate )
          return string.Empty;
        // When the table has no column named AllDayColumnName the value counts as all-day. A
        // column holding neither bool nor int gives an empty result, and an int counts only when
        // it equals 1.
        if ( lv_Row.Row.Table.Columns.Contains( AllDayColumnName ) )
        {
          if ( lv_Row.Row[ AllDayColumnName ] is bool )
            lv_AllDay = (bool)lv_Row.Row[ AllDayColumnName ];
          else
            if ( lv_Row.Row[ AllDayColumnName ] is int )
            lv_AllDay = ( (int)lv_Row.Row[ AllDayColumnName ] == 1 ) ;
          else
            return string.Empty;
        }
        else
          lv_AllDay = true;
        if ( lv_AllDay ) 
        {
          if ( IsCalendarEnd )
            return lv_Date.AddDays( -1 ).ToString( Format_DateOnly );
          else
            return lv_Date.ToString( Format_DateOnly );
        }
        else
          return TimeZoneInfo.ConvertTimeFromUtc( lv_Date , TimeZoneInfo.Local ).ToString( Format_DateTime );
      }
      catch ( Exception )
      {
        return string.Empty;
      }
    }

    public object ConvertBack( object value , Type targetType , object parameter , CultureInfo culture )
    {
      throw new NotImplementedException();
    }
  }
}
