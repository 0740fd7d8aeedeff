/*
 * Defines a DataGrid text column that shows date or date-and-time values, carries a vswFilter for
 * that field and turns raw values into export values. The constructor sets up the filter with the
 * field name, but the cell binding is only built when SetFormat is called. SetFormat chooses one
 * of three binding builders, and each one hands the current format, MinDate and calendar or UTC
 * settings to a converter when it is created. GetValeur_Export applies the same MinDate, all-day
 * and UTC rules to values being exported.
 */
using System;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;

namespace CalreVo.Wpf
{
    public class vswDataGridDateTimeColumn : DataGridTextColumn, IvswDataGridColumn
    {
        #region Déclarations

        #region Variables Privées
        private string m_FieldName = "";
        private string m_Format_DateTime = "";
        /// <summary>
        /// Created in the constructor, so Filter and FilterExpression have a target from the start
        /// unless the Filter setter replaces it.
        /// </summary>
        private vswFilter m_Filter;
        /// <summary>
        /// Used only by the calendar binding, which falls back to the short date pattern when this
        /// is blank.
        /// </summary>
        private string m_Format_DateOnly = "";
        /// <summary>
        /// Starts as DateTime and is changed only by SetFormat, which also copies the new type into
        /// the filter.
        /// </summary>
        private eVswDataType m_ColumnType;
        private bool m_ExportVisible = true;
        private string m_ExportFormat = "";
        private string m_AllDayColumn = "";
        /// <summary>
        /// Dates at or below this value are shown and exported blank. The default of MinValue
        /// blanks only MinValue itself.
        /// </summary>
        private DateTime m_MinDate = DateTime.MinValue;
        /// <summary>
        /// Has no setter and is passed only to the non-calendar converters.
        /// </summary>
        private DateTime m_MaxDate = new DateTime(9999, 12, 31);
        private bool m_IsUtcTime;
        private bool m_IsCalendarStart = false;
        private bool m_IsCalendarEnd = false;
        #endregion

        #region Variables Publiques
        /// <summary>
        /// Registered under the name FilterText rather than FilterProperty, and binds two-way by
        /// default.
        /// </summary>
        public static readonly DependencyProperty FilterProperty = DependencyProperty.Register("FilterText", typeof(string), typeof(vswDataGridDateTimeColumn), new FrameworkPropertyMetadata(string.Empty, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, new PropertyChangedCallback(OnChanged)));
        /// <summary>Identifie la posibilité d'editer le filtre associé à la colonne.</summary>
        public static readonly DependencyProperty FilterEditingProperty = DependencyProperty.Register("FilterEditing", typeof(bool), typeof(vswDataGridDateTimeColumn), new FrameworkPropertyMetadata(false, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        public static readonly DependencyProperty FilterCheckIsVisibleProperty = DependencyProperty.Register("FilterCheckIsVisible", typeof(bool), typeof(vswDataGridDateTimeColumn), new FrameworkPropertyMetadata(false, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        /// <summary>
        /// Nullable, with a default of null, so the filter check can have a third, undetermined
        /// state.
        /// </summary>
        public static readonly DependencyProperty FilterIsCheckedProperty = DependencyProperty.Register("FilterIsChecked", typeof(bool?), typeof(vswDataGridDateTimeColumn), new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        public static readonly DependencyProperty IsSelectColumnProperty = DependencyProperty.Register("IsSelectColumn", typeof(bool), typeof(vswDataGridDateTimeColumn), new FrameworkPropertyMetadata(false, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        #endregion
        #endregion

        #region Constructeurs / Destructeurs
        /// <summary>
        /// Only the filter and the field name are set up here; Binding stays unset until SetFormat
        /// runs.
        /// </summary>
        public vswDataGridDateTimeColumn(string p_FieldName)
        {
            this.FieldName = p_FieldName;
            this.m_Filter = new vswFilter();
            this.m_Filter.FieldName = p_FieldName;
            this.m_ColumnType = eVswDataType.DateTime;
            this.m_Filter.ColumnType = this.m_ColumnType;
            // The filter's default operator for this column is Like.
            this.m_Filter.DefaultOperator = eVswFilterOperator.Like;
            this.MinWidth = 30;
        }
        #endregion

        #region Propriétés
        #region IvswDataGridColumn
        public eVswDataType ColumnType
        {
            get { return m_ColumnType; }
        }
        public string Format_DateTime
        {
            get { return m_Format_DateTime; }
        }
        public string Format_DateOnly
        {
            get { return this.m_Format_DateOnly; }
        }

        /// <summary>
        /// The getter returns the header's string form, whatever object was assigned to Header.
        /// </summary>
        public string HeaderText
        {
            get { return this.Header.ToString(); }
            set { this.Header = value; }
        }
        /// <summary>
        /// These read-only new members expose the base column values through IvswDataGridColumn.
        /// </summary>
        public new double ActualWidth
        {
            get { return base.ActualWidth; }
        }
        public new int DisplayIndex
        {
            get { return base.DisplayIndex; }
        }
        /// <summary>
        /// The explicit implementation forwards to the column's own Visibility, so setting it
        /// through the interface hides or shows the column.
        /// </summary>
        Visibility IvswDataGridColumn.Visibility
        {
            get { return this.Visibility; }
            set { this.Visibility = value; }
        }
        #endregion

        public vswFilter Filter
        {
            get { return this.m_Filter; }
            set { this.m_Filter = value; }
        }

        public string FilterExpression
        {
            get { return this.m_Filter.FilterExpression; }
        }

        public string FieldName
        {
            get { return this.m_FieldName; }
            set { this.m_FieldName = value; }
        }

        public bool ExportVisible
        {
            get { return this.m_ExportVisible; }
            set { this.m_ExportVisible = value; }
        }

        public string ExportFormat
        {
            get { return this.m_ExportFormat; }
            set { this.m_ExportFormat = value; }
        }

        /// <summary>Date minimale possible, tous les dates inferieures ou égales à cette valeur seront exportées vides.</summary>
        public DateTime MinDate
        {
            // The value is captured by a converter only when SetFormat builds the binding, so set
            // it before calling SetFormat.
            get { return this.m_MinDate; }
            set { this.m_MinDate = value; }
        }

        /// <summary>
        /// Shifts exported values from UTC to local time and is passed to the non-calendar
        /// converters. Calendar columns are converted on export whether or not this is set.
        /// </summary>
        public bool IsUtcTime
        {
            get { return this.m_IsUtcTime; }
            set { this.m_IsUtcTime = value; }
        }

        public bool IsCalendarStart
        {
            get { return this.m_IsCalendarStart; }
            set { this.m_IsCalendarStart = value; }
        }

        public bool IsCalendarEnd
        {
            get { return this.m_IsCalendarEnd; }
            set { this.m_IsCalendarEnd = value; }
        }

        /// <summary>
        /// Names the row field that holds the all-day flag. A calendar binding is built only when
        /// this is not blank.
        /// </summary>
        public string AllDayColumn
        {
            get { return this.m_AllDayColumn; }
            set { this.m_AllDayColumn = value; }
        }

        /// <summary>Gets/Sets the string associated with the FilterProperty dependency property.</summary>
        [Description("FilterText"), Category("Controle"), Browsable(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public string FilterText
        {
            get { return (string)GetValue(FilterProperty); }
            set { SetValue(FilterProperty, value); }
        }

        private static void OnChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
        }

        /// <summary>Gets/Sets the bool associated with the FilterEditingProperty dependency property.</summary>
        [Description("FilterEditing"), Category("Controle"), Browsable(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public bool FilterEditing
        {
            get { return (bool)GetValue(FilterEditingProperty); }
            set { SetValue(FilterEditingProperty, value); }
        }

        /// <summary>Gets/Sets the bool associated with the FilterCheckIsVisibleProperty dependency property.</summary>
        [Description("FilterCheckIsVisible"), Category("Controle"), Browsable(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public bool FilterCheckIsVisible
        {
            get { return (bool)GetValue(FilterCheckIsVisibleProperty); }
            set { SetValue(FilterCheckIsVisibleProperty, value); }
        }

        /// <summary>Gets/Sets the bool associated with the FilterIsCheckedProperty dependency property.</summary>
        [Description("FilterIsChecked"), Category("Controle"), Browsable(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public bool? FilterIsChecked
        {
            get { return (bool?)GetValue(FilterIsCheckedProperty); }
            set { SetValue(FilterIsCheckedProperty, value); }
        }

        /// <summary>Gets/Sets the bool associated with the IsSelectColumnProperty dependency property.</summary>
        [Description("IsSelectColumn"), Category("Controle"), Browsable(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public bool IsSelectColumn
        {
            get { return (bool)GetValue(IsSelectColumnProperty); }
            set { SetValue(IsSelectColumnProperty, value); }
        }
        #endregion

        #region Fonctions / Sub

        /// <summary>
        /// The filter may rewrite the text it is given through the ref parameter, so the result is
        /// written back into FilterText to keep the bound filter box in step.
        /// </summary>
        public bool BuildFilter()
        {
            string s = this.FilterText;
            var ret = this.m_Filter.BuildFilter(ref s);
            this.FilterText = s;
            return ret;
        }

        /// <summary>
        /// Donne le type (date seule, date et heure) et les formats de la colonne et de son filtre, et
        /// construit la liaison de ses cellules: les dates de début/fin d'agenda suivent la colonne
        /// journée entière.
        /// </summary>
        public void SetFormat(eVswDataType p_Type, string p_Format_DateTime, string p_Format_DateOnly)
        {
            // The type and formats are replaced on every call, so a default filled in by an
            // earlier call is discarded.
            this.m_ColumnType = p_Type;
            this.m_Filter.ColumnType = p_Type;
            this.m_Format_DateTime = p_Format_DateTime ?? "";
            this.m_Format_DateOnly = p_Format_DateOnly ?? "";

            // The calendar case is checked first, so a calendar column with an all-day field uses
            // the calendar converter whatever p_Type is. Otherwise Date gets a date-only default
            // and every other type gets a date-and-time default.
            if ((this.m_IsCalendarStart || this.m_IsCalendarEnd) && !string.IsNullOrWhiteSpace(this.m_AllDayColumn))
                BuildBinding_Calendar();
            else if (p_Type == eVswDataType.Date)
                BuildBinding();
            else
                BuildBinding_Date();
        }

        private void BuildBinding()
        {
            this.Binding = new System.Windows.Data.Binding(this.m_FieldName);
            // The converter does all formatting, so the binding's own StringFormat is cleared.
            this.Binding.StringFormat = "";

            if (string.IsNullOrWhiteSpace(this.m_Format_DateTime))
            {
                // The default is written back into the field, so Format_DateTime returns the
                // format actually in use after SetFormat.
                this.m_Format_DateTime = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern;
            }
            ((System.Windows.Data.Binding)this.Binding).Converter = new vswDataGridDateTimeConverter(this.m_Format_DateTime, m_MinDate, m_MaxDate, m_IsUtcTime);
        }
        private void BuildBinding_Date()
        {
            this.Binding = new System.Windows.Data.Binding(this.m_FieldName);
            this.Binding.StringFormat = "";

            if (string.IsNullOrWhiteSpace(this.m_Format_DateTime))
            {
                // Same as BuildBinding except that the default format adds the current culture's
                // short time pattern to its short date pattern.
                this.m_Format_DateTime = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern + " " + System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern;
            }
            ((System.Windows.Data.Binding)this.Binding).Converter = new vswDataGridDateTimeConverter(this.m_Format_DateTime, m_MinDate, m_MaxDate, m_IsUtcTime);
        }
        private void BuildBinding_Calendar()
        {
            // A binding with no path gets the whole row item, so the converter can read both
            // FieldName and the all-day field from it.
            this.Binding = new System.Windows.Data.Binding();

            if (string.IsNullOrWhiteSpace(this.m_Format_DateTime))
            {
                this.m_Format_DateTime = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern + " " + System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern;
            }

            if (string.IsNullOrWhiteSpace(this.m_Format_DateOnly))
            {
                this.m_Format_DateOnly = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern;
            }

            (this.Binding as System.Windows.Data.Binding).Converter = new vswDataGridCalendarDateTimeConverter()
            {
                FieldName = this.m_FieldName,
                Format_DateTime = this.m_Format_DateTime,
                Format_DateOnly = this.m_Format_DateOnly,
                MinDate = this.m_MinDate,
                IsCalendarEnd = this.m_IsCalendarEnd,
                AllDayColumnName = this.m_AllDayColumn
            };
        }

        /// <summary>
        /// Returns ExportFormat for both values of p_Invariant.
        /// </summary>
        public string GetFormat_Export(bool p_Invariant)
        {
            return ExportFormat;
        }
        /// <summary>
        /// Returns either an empty string with p_Forcer_FormatStandard set to true, or a DateTime
        /// with it set to false. p_oValeur_AllDay counts only when it is a boxed bool equal to
        /// true.
        /// </summary>
        public object GetValeur_Export(object p_oValeur_brute, object p_oValeur_AllDay, out bool p_Forcer_FormatStandard)
        {
            DateTime da;
            p_Forcer_FormatStandard = false;

            var isAllDay = false;
            if (p_oValeur_brute == null)
            {
                p_Forcer_FormatStandard = true;
                return string.Empty;
            }
            else if (p_oValeur_brute is DateTime)
            {
                da = (DateTime)p_oValeur_brute;
            }
            else if (DateTime.TryParse(Convert.ToString(p_oValeur_brute), out da) == false)
            {
                p_Forcer_FormatStandard = true;
                return string.Empty;
            }

            // For an all-day calendar entry the time is dropped. An end value is also moved back
            // one day, so an end stored at midnight of day 11 exports as day 10.
            if (this.m_IsCalendarStart == true || this.m_IsCalendarEnd == true)
            {
                if (p_oValeur_AllDay is bool && (bool)p_oValeur_AllDay == true)
                {
                    isAllDay = true;
                    if (this.m_IsCalendarEnd == true)
                    {
                        da = da.Date.AddDays(-1);
                    }
                    else
                    {
                        da = da.Date;
                    }
                }
            }

            // The check runs after the all-day adjustment and before the time-zone shift, so it
            // compares the stored value rather than the local one.
            if (da <= this.m_MinDate)
            {
                p_Forcer_FormatStandard = true;
                return string.Empty;
            }

            // All-day values skip the shift so their date does not move. Other values from UTC or
            // calendar columns are converted to local time.
            if (this.m_IsUtcTime == true || this.m_IsCalendarStart == true || this.m_IsCalendarEnd == true)
            {
                if (!isAllDay)
                {
                    da = TimeZoneInfo.ConvertTimeFromUtc(da, TimeZoneInfo.Local);
                }
            }
            return da;
        }
        #endregion
    }
}
