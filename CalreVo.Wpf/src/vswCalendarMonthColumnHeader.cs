/*
 * A month column header control with no members of its own; its static constructor keys the
 * default style to this type, so a theme style supplies its look.
 */
using System.Printing;
using System.Windows;
using System.Windows.Controls;

namespace CalreVo.Wpf {
	public class vswCalendarMonthColumnHeader : vswCalendarObject
	{
		static vswCalendarMonthColumnHeader()
		{
			DefaultStyleKeyProperty.OverrideMetadata(typeof(vswCalendarMonthColumnHeader), new FrameworkPropertyMetadata(typeof(vswCalendarMonthColumnHeader)));
		}
		
		public vswCalendarMonthColumnHeader()
		{
		}
	}
}
