/*
 * Renders a minute count as text of days, hours and minutes, using three caption texts supplied to
 * the constructor. The sign is dropped, and a zero or unparsable value yields an empty string.
 */
using System;
using System.Globalization;
using System.Windows.Data;
namespace CalreVo.Wpf
{
  [ValueConversion( typeof( string ) , typeof( string ) )]
  public class vswDataGridCalendarTimeSpanConverter : IValueConverter
  {
    private string TimeMultipleTxt = ( "" );
    private string TimeOneTxt = ( "" );
    private string TimeSeperator = ( "" );
    public vswDataGridCalendarTimeSpanConverter( string p_textes )
    {
      // Part 0 follows the hour part, part 1 a one-day count and part 2 a count above one day;
      // with fewer than three parts all three stay empty and only numbers appear.
      string[] lv_Texts = p_textes.Split( new char[] { ';' } );
      if ( lv_Texts.Length >= 3 )
      {
        TimeMultipleTxt = lv_Texts[ 0 ];
        TimeOneTxt = lv_Texts[ 1 ];
        TimeSeperator = lv_Texts[ 2 ];
      }
    }
    public object Convert( object value , Type targetType , object parameter , System.Globalization.CultureInfo culture )
    {
      string lv_Return;
      Decimal lv_Value;
      if ( !decimal.TryParse( System.Convert.ToString( value ) , out lv_Value ) )
        return string.Empty;
      TimeSpan lv_TimeSpan = TimeSpan.FromMinutes( System.Convert.ToDouble( Math.Abs( lv_Value ) ) );
      double lv_TotalDays = Math.Floor( lv_TimeSpan.TotalDays );
      // Only whole day counts above one get the third text, so 3000 minutes starts as "2 " plus
      // TimeSeperator and, with zero minutes left, adds " 2 " plus TimeMultipleTxt through the
      // hour-only branch.
      if ( lv_TotalDays > 1 )
        lv_Return = lv_TotalDays.ToString() + ( " " ) + TimeSeperator;
      else
        if ( lv_TimeSpan.TotalDays > 0 )
        lv_Return = ( "" );
      else
        lv_Return = ( "" );
      // A count of exactly one day takes the second text instead, so 1530 minutes gives "1 " plus
      // TimeOneTxt, followed by " 1:30 " plus TimeMultipleTxt.
      if ( lv_TimeSpan.Days == 1 )
        lv_Return = lv_TotalDays.ToString() + ( " " ) + TimeOneTxt;
      if ( lv_TimeSpan.Minutes > 0 )
      {
        if ( lv_Return.Length > 0 )
          lv_Return += ( " " );
        lv_Return += lv_TimeSpan.Hours.ToString() + ( ":" ) + 
          lv_TimeSpan.Minutes.ToString().PadLeft( 2 , '0' ) + 
          ( " " ) + TimeMultipleTxt;
      }
      else
        if ( lv_TimeSpan.Hours > 0 )
      {
        if ( lv_Return.Length > 0 )
          lv_Return += ( " " );
        lv_Return += lv_TimeSpan.Hours.ToString() + ( " " ) + TimeMultipleTxt;
      }
      return lv_Return;
    }

    public object ConvertBack( object value , Type targetType , object parameter , CultureInfo culture )
    {
      throw new NotImplementedException();
    }
  }
}
