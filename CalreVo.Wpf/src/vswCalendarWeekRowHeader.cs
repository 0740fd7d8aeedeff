/*
 * A week row header control with no members of its own; its static constructor keys the default
 * style to this type.
 */
using System.Printing;
using System.Windows;
using System.Windows.Controls;

namespace CalreVo.Wpf {
	public class vswCalendarWeekRowHeader : vswCalendarObject
	{
		static vswCalendarWeekRowHeader()
		{
			DefaultStyleKeyProperty.OverrideMetadata(typeof(vswCalendarWeekRowHeader), new FrameworkPropertyMetadata(typeof(vswCalendarWeekRowHeader)));
		}
		
		public vswCalendarWeekRowHeader()
		{
		}
	}
}
