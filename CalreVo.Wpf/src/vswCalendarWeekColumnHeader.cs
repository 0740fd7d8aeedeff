/*
 * A week column header control with no members of its own; its static constructor keys the default
 * style to this type.
 */
using System.Printing;
using System.Windows;
using System.Windows.Controls;

namespace CalreVo.Wpf {
	public class vswCalendarWeekColumnHeader : vswCalendarObject
	{
		static vswCalendarWeekColumnHeader()
		{
			DefaultStyleKeyProperty.OverrideMetadata(typeof(vswCalendarWeekColumnHeader), new FrameworkPropertyMetadata(typeof(vswCalendarWeekColumnHeader)));
		}
		
		public vswCalendarWeekColumnHeader()
		{
		}
	}
}
