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
        private string fs = "";
        private string fu = "";
        private vswFilter fr;
        private string e = "";
        private eVswDataType ft;
        private bool f = true;
        private string g = "";
        private string k = "";
        private DateTime l = DateTime.MinValue;
        private DateTime m = new DateTime(9999, 12, 31);
        private bool h;
        private bool i = false;
        private bool j = false;
        #endregion

        #region Variables Publiques
        public static readonly DependencyProperty FilterProperty = DependencyProperty.Register("FilterText", typeof(string), typeof(vswDataGridDateTimeColumn), new FrameworkPropertyMetadata(string.Empty, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, new PropertyChangedCallback(OnChanged)));
        /// <summary>Identifie la posibilité d'editer le filtre associé à la colonne.</summary>
        public static readonly DependencyProperty FilterEditingProperty = DependencyProperty.Register("FilterEditing", typeof(bool), typeof(vswDataGridDateTimeColumn), new FrameworkPropertyMetadata(false, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        public static readonly DependencyProperty FilterCheckIsVisibleProperty = DependencyProperty.Register("FilterCheckIsVisible", typeof(bool), typeof(vswDataGridDateTimeColumn), new FrameworkPropertyMetadata(false, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        public static readonly DependencyProperty FilterIsCheckedProperty = DependencyProperty.Register("FilterIsChecked", typeof(bool?), typeof(vswDataGridDateTimeColumn), new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        public static readonly DependencyProperty IsSelectColumnProperty = DependencyProperty.Register("IsSelectColumn", typeof(bool), typeof(vswDataGridDateTimeColumn), new FrameworkPropertyMetadata(false, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        #endregion
        #endregion

        #region Constructeurs / Destructeurs
        public vswDataGridDateTimeColumn(string p_FieldName)
        {
            this.FieldName = p_FieldName;
            this.fr = new vswFilter();
            this.fr.FieldName = p_FieldName;
            this.ft = eVswDataType.DateTime;
            this.fr.ColumnType = this.ft;
            this.fr.DefaultOperator = eVswFilterOperator.Like;
            this.MinWidth = 30;
        }
        #endregion

        #region Propriétés
        #region IvswDataGridColumn
        public eVswDataType ColumnType
        {
            get { return ft; }
        }
        public string Format_DateTime
        {
            get { return fu; }
        }
        public string Format_DateOnly
        {
            get { return this.e; }
        }

        public string HeaderText
        {
            get { return this.Header.ToString(); }
            set { this.Header = value; }
        }
        public new double ActualWidth
        {
            get { return base.ActualWidth; }
        }
        public new int DisplayIndex
        {
            get { return base.DisplayIndex; }
        }
        Visibility IvswDataGridColumn.Visibility
        {
            get { return this.Visibility; }
            set { this.Visibility = value; }
        }
        #endregion

        public vswFilter Filter
        {
            get { return this.fr; }
            set { this.fr = value; }
        }

        public string FilterExpression
        {
            get { return this.fr.FilterExpression; }
        }

        public string FieldName
        {
            get { return this.fs; }
            set { this.fs = value; }
        }

        public bool ExportVisible
        {
            get { return this.f; }
            set { this.f = value; }
        }

        public string ExportFormat
        {
            get { return this.g; }
            set { this.g = value; }
        }

        /// <summary>Date minimale possible, tous les dates inferieures ou égales à cette valeur seront exportées vides.</summary>
        public DateTime MinDate
        {
            get { return this.l; }
            set { this.l = value; }
        }

        public bool IsUtcTime
        {
            get { return this.h; }
            set { this.h = value; }
        }

        public bool IsCalendarStart
        {
            get { return this.i; }
            set { this.i = value; }
        }

        public bool IsCalendarEnd
        {
            get { return this.j; }
            set { this.j = value; }
        }

        public string AllDayColumn
        {
            get { return this.k; }
            set { this.k = value; }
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

        public bool BuildFilter()
        {
            string s = this.FilterText;
            var ret = this.fr.BuildFilter(ref s);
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
            this.ft = p_Type;
            this.fr.ColumnType = p_Type;
            this.fu = p_Format_DateTime ?? "";
            this.e = p_Format_DateOnly ?? "";

            if ((this.i || this.j) && !string.IsNullOrWhiteSpace(this.k))
                BuildBinding_Calendar();
            else if (p_Type == eVswDataType.Date)
                BuildBinding();
            else
                BuildBinding_Date();
        }

        private void BuildBinding()
        {
            this.Binding = new System.Windows.Data.Binding(this.fs);
            this.Binding.StringFormat = "";

            if (string.IsNullOrWhiteSpace(this.fu))
            {
                this.fu = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern;
            }
            ((System.Windows.Data.Binding)this.Binding).Converter = new vswDataGridDateTimeConverter(this.fu, l, m, h);
        }
        private void BuildBinding_Date()
        {
            this.Binding = new System.Windows.Data.Binding(this.fs);
            this.Binding.StringFormat = "";

            if (string.IsNullOrWhiteSpace(this.fu))
            {
                this.fu = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern + " " + System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern;
            }
            ((System.Windows.Data.Binding)this.Binding).Converter = new vswDataGridDateTimeConverter(this.fu, l, m, h);
        }
        private void BuildBinding_Calendar()
        {
            this.Binding = new System.Windows.Data.Binding();

            if (string.IsNullOrWhiteSpace(this.fu))
            {
                this.fu = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern + " " + System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern;
            }

            if (string.IsNullOrWhiteSpace(this.e))
            {
                this.e = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern;
            }

            (this.Binding as System.Windows.Data.Binding).Converter = new vswDataGridCalendarDateTimeConverter()
            {
                FieldName = this.fs,
                Format_DateTime = this.fu,
                Format_DateOnly = this.e,
                MinDate = this.l,
                IsCalendarEnd = this.j,
                AllDayColumnName = this.k
            };
        }

        public string GetFormat_Export(bool p_Invariant)
        {
            return ExportFormat;
        }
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

            if (this.i == true || this.j == true)
            {
                if (p_oValeur_AllDay is bool && (bool)p_oValeur_AllDay == true)
                {
                    isAllDay = true;
                    if (this.j == true)
                    {
                        da = da.Date.AddDays(-1);
                    }
                    else
                    {
                        da = da.Date;
                    }
                }
            }

            if (da <= this.l)
            {
                p_Forcer_FormatStandard = true;
                return string.Empty;
            }

            if (this.h == true || this.i == true || this.j == true)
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
