/*
 * A month row header control with no members of its own; its static constructor keys the default
 * style to this type.
 */
using System.Printing;
using System.Windows;
using System.Windows.Controls;

namespace CalreVo.Wpf
{
	public  class vswCalendarMonthRowHeader : vswCalendarObject
	{
		static vswCalendarMonthRowHeader()
		{
			DefaultStyleKeyProperty.OverrideMetadata(typeof(vswCalendarMonthRowHeader), new FrameworkPropertyMetadata(typeof(vswCalendarMonthRowHeader)));
		}
		
		public vswCalendarMonthRowHeader()
		{
		}
	}
}
