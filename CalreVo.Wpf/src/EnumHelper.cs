/*
 * Turns an enum value into display text, using its Description attribute when present and
 * otherwise its name.
 */
using System;
using System.ComponentModel;
using System.Linq;
using System.Reflection;

namespace CalreVo.Wpf
{
	public static class EnumHelper
	{
		public static string GetDescription(Enum value)
		{
			// A combined flags value like "A, B" matches no member, so it falls back to that name.
			var attribute = value.GetType().GetMember(value.ToString()).FirstOrDefault()?.GetCustomAttribute(typeof(DescriptionAttribute)) as DescriptionAttribute;
			return attribute != null ? attribute.Description : value.ToString();
		}

	}
}
