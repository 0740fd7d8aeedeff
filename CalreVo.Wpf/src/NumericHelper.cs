/*
 * Tests whether values parse as numbers or booleans, and converts strings, objects and characters
 * to numbers. Each method stands alone with no shared state, and failed parses give false or zero
 * rather than exceptions.
 */
using System;
using System.Windows;
using System.Windows.Controls;

namespace CalreVo.Wpf
{
    public static class NumericHelper
    {
        /// <summary>
        /// Booleans count as numeric too: "true" fails the number parse but passes the bool
        /// fallback.
        /// </summary>
        public static bool IsNumeric(object expression)
        {
            if (expression == null)
                return false;

            if (expression is string)
            {
                System.Globalization.CultureInfo culture;
                if (((string)expression).StartsWith(""))
                    culture = new System.Globalization.CultureInfo("");
                else
                    culture = System.Globalization.CultureInfo.InvariantCulture;

                if (double.TryParse((string)expression, System.Globalization.NumberStyles.Any, culture, out double result))
                    return true;
            }
            else
            {
                // Non-string values are formatted with ToString and parsed with the current
                // culture's default number style.
                if (double.TryParse(expression.ToString(), out double result))
                    return true;
            }

            if (bool.TryParse(expression.ToString(), out bool result2))
                return true;

            return false;
        }

        public static double Val(string expression)
        {
            if (expression == null)
                return 0;

            // Tries ever shorter prefixes and returns the longest that parses: "12ab" tries
            // "12ab", then "12a", then "12", giving 12. Input with no parsable prefix returns 0.
            for (int i = expression.Length; i > 0; --i)
            {
                if (!double.TryParse(expression.Substring(0, i), out double d))
                    continue;
                return d;
            }

            return 0;
        }

        public static double Val(object expression)
        {
            if (expression == null)
                return 0;

            if (double.TryParse(expression.ToString(), out double d))
                return d;

            // True maps to -1 and false to 0.
            if (bool.TryParse(expression.ToString(), out bool b))
                return b ? -1 : 0;

            // A date string yields only its day of the month.
            if (DateTime.TryParse(expression.ToString(), out DateTime dt))
                return dt.Day;

            return 0;
        }

        public static int Val(char expression)
        {
            // Digits '0' to '9' give their value, and any other character gives 0.
            if (int.TryParse(expression.ToString(), out int i))
                return i;
            return 0;
        }
    }
}
