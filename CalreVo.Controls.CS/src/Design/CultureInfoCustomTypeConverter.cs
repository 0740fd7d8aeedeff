using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;

namespace CalreVo.Controls.Design
{
    /// <summary>
    /// Do not show .NetneutralCultures in the CultureInfo drop down box within Design Time Forms.
    /// </summary>
    class CultureInfoCustomTypeConverter : System.ComponentModel.CultureInfoConverter
    {
        /// <summary>
        /// The list is built on the first call and reused afterwards.
        /// </summary>
        TypeConverter.StandardValuesCollection values;

        public override System.ComponentModel.TypeConverter.StandardValuesCollection GetStandardValues(System.ComponentModel.ITypeDescriptorContext context)
        {
            // The base result is discarded; only the filtered list is returned.
            base.GetStandardValues(context);

            if (values == null)
            {
                List<System.Globalization.CultureInfo> specificOnly = new List<System.Globalization.CultureInfo>(System.Globalization.CultureInfo.GetCultures(System.Globalization.CultureTypes.AllCultures));
                // Removes neutral cultures, leaving specific cultures and the invariant culture.
                specificOnly.RemoveAll(c => c.IsNeutralCulture);
                // Sorts by display name using the current culture, with nulls first. The cache
                // keeps this order even if the current culture changes later.
                specificOnly.Sort((c1, c2) => (c1 != null)
                                                  ? ((c2 != null)
                                                        ? System.Globalization.CultureInfo.CurrentCulture.CompareInfo.Compare(c1.DisplayName, c2.DisplayName, System.Globalization.CompareOptions.StringSort)
                                                        : 1)
                                                  : ((c2 == null) ? 0 : -1));
                values = new StandardValuesCollection(specificOnly);
            }
            return values;
        }

        /// <summary>
        /// Not changed from the base classes code.  This is used to serialize the selected value into the control's property.
        /// </summary>
        /// <param name="context"></param>
        /// <param name="culture"></param>
        /// <param name="value"></param>
        /// <param name="destinationType"></param>
        /// <returns></returns>
        public override object ConvertTo(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, System.Type destinationType)
        {
            return base.ConvertTo(context, culture, value, destinationType);
        }

        /// <summary>
        /// Not changed from the base classes code.
        /// </summary>
        /// <param name="context"></param>
        /// <param name="culture"></param>
        /// <param name="value"></param>
        /// <returns></returns>
        public override object ConvertFrom(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
        {
            return base.ConvertFrom(context, culture, value);
        }
    }//end class CultureInfoCustomTypeConverter
}//end namespace CalreVo.Controls.Design
