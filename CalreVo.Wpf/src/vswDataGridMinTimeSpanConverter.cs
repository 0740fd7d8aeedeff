/*
 * Shows a minute count as a signed duration, either as total hours and minutes or through a
 * TimeSpan custom format passed to the constructor.
 */
using System;
using System.Globalization;
using System.Windows.Data;
namespace CalreVo.Wpf
{
  [ValueConversion( typeof( string ) , typeof( string ) )]
  public class vswDataGridMinTimeSpanConverter : IValueConverter
  {
    private string Format;
    private bool ZeroValueVisible;
    public vswDataGridMinTimeSpanConverter(string p_Format, bool p_ZeroValueVisible )
    {
      Format = p_Format;
      ZeroValueVisible = p_ZeroValueVisible;  
    }
    public object Convert( object value , Type targetType , object parameter , System.Globalization.CultureInfo culture )
    {
      string lv_Return;
      Decimal lv_Value;
      if ( !decimal.TryParse( System.Convert.ToString( value ) , out lv_Value ) )
        return string.Empty;
      // Zero is hidden unless ZeroValueVisible was passed as true; unparsable input is always
      // blank.
      if ( lv_Value == 0 )
        if ( !ZeroValueVisible )
          return string.Empty;
      TimeSpan lv_TimeSpan = TimeSpan.FromMinutes( System.Convert.ToDouble( Math.Abs( lv_Value ) ) );
      if ( string.IsNullOrWhiteSpace( Format ) )
      {
        // Hours are not capped at 23 here, so 1530 minutes gives "25:30".
        double lv_TotalHours = Math.Floor( lv_TimeSpan.TotalHours );
        lv_Return = lv_TotalHours + ( ":" ) + lv_TimeSpan.Minutes.ToString().PadLeft( 2 , '0' );
      }
      else
        lv_Return = lv_TimeSpan.ToString( Format );
      // The TimeSpan was built from the absolute value, so the sign is added back here: -90 gives
      // "-1:30".
      if ( lv_Value < 0 )
        lv_Return = ( "-" ) + lv_Return;
      return lv_Return;
    }

    public object ConvertBack( object value , Type targetType , object parameter , CultureInfo culture )
    {
      throw new NotImplementedException();
    }
  }
}
