using System.Windows;
using System.Windows.Data;
using System.ComponentModel;
using System.Windows.Controls;
using System;
using CalreVo.Kernel;

namespace CalreVo.Wpf
{
    public class vswDataGridTextColumn : DataGridTextColumn, IvswDataGridColumn
    {
        #region "1.Local "
        private string vFieldName = "";
        private eVswDataType vColumnType;
        private vswFilter vFilter;
        private string vFormat = "";
        private string vLeftUnit = "";
        private string vRightUnit = "";
        private int vDecimalDigits = 2;
        private bool vThousandsVisible = false;
        private bool vZeroValueVisible = true;
        private bool vExportVisible = true;
        private string vExportFormat = "";
        private string vExportRightUnit = "";
        private bool vExportFullText = false;
        #endregion

        #region "2.Constructeurs / Destructeurs"
        public vswDataGridTextColumn(string p_FieldName)
        {
            this.FieldName = p_FieldName;
            this.MinWidth = 30; vColumnType = eVswDataType.String;
            vFilter = new vswFilter(); vFilter.FieldName = p_FieldName; vFilter.ColumnType = this.vColumnType; vFilter.DefaultOperator = eVswFilterOperator.Like;
            this.Binding = new Binding(p_FieldName);
        }
        #endregion

        #region "3.PROPRIETE / Get Set"
        /// <summary>Récupère le type de la colonne</summary>
        public eVswDataType ColumnType
        { get { return vColumnType; } }
        /// <summary>Recupère le format d'affichage de la colonne</summary>
        public string Format
        { get { return vFormat; } }
        /// <summary>Propriété Header exposée</summary>
        public string HeaderText
        { get { return this.Header.ToString(); } set { this.Header = value; } }
        /// <summary>Propriété Width exposée</summary>
        public double ActualWidth
        { get { return base.ActualWidth; } }
        /// <summary>Propriété DisplayIndex exposée</summary>
        public int DisplayIndex
        { get { return base.DisplayIndex; } }
        /// <summary>Propriété Visibility exposée</summary>
        Visibility IvswDataGridColumn.Visibility
        { get { return this.Visibility; } set { this.Visibility = value; } }
        /// <summary>Vous permet d'accéder au filter s'il y en a un</summary>
        public vswFilter Filter
        { get { return vFilter; } set { vFilter = value; } }
        /// <summary>Récupère le critère du filtre</summary>
        public string FilterExpression
        { get { return vFilter.FilterExpression; } }
        /// <summary>correspondance colonne de la datagrid avec le champ en base de données</summary>
        public string FieldName
        { get { return vFieldName; } set { vFieldName = value; } }
        /// <summary>Affichage des séparateurs de milliers</summary>
        public bool ThousandsVisible
        { get { return vThousandsVisible; } set { vThousandsVisible = value; } }
        /// <summary>0 visible</summary>
        public bool ZeroValueVisible
        { get { return vZeroValueVisible; } set { vZeroValueVisible = value; } }
        /// <summary>Unité à gauche du nombre</summary>
        public string LeftUnit
        { get { return vLeftUnit; } set { vLeftUnit = value; } }
        /// <summary>Unité à droite du nombre</summary>
        public string RightUnit
        { get { return vRightUnit; } set { vRightUnit = value; } }
        /// <summary>Nombre de chiffres après la virgule</summary>
        public int DecimalDigits
        { get { return vDecimalDigits; } set { vDecimalDigits = value; } }
        /// <summary>Permet d'exporter la colonne ou pas</summary>
        public bool ExportVisible
        { get { return vExportVisible; } set { vExportVisible = value; } }
        /// <summary>Format d'affichage pour l'export</summary>
        public string ExportFormat
        { get { return vExportFormat; } set { vExportFormat = value; } }
        /// <summary>Unité à droite du nombre pour l'export</summary>
        public string ExportRightUnit
        { get { return vExportRightUnit; } set { vExportRightUnit = value; } }
        /// <summary>Exporte les colonnes txet sur toute les lignes du fichier</summary>
        public bool ExportFullText
        { get { return vExportFullText; } set { vExportFullText = value; } }
        #region FilterText
        /// <summary>
        /// Gets or sets the filter text.
        /// The dependencyProperty for the FilterText
        /// </summary>
        public static readonly DependencyProperty FilterProperty =
            DependencyProperty.Register("FilterText", typeof(string),
                typeof(vswDataGridTextColumn),
                new FrameworkPropertyMetadata(string.Empty,
                FrameworkPropertyMetadataOptions.AffectsRender
                | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                new PropertyChangedCallback(OnFilterTextPropertyChanged)));
        //Static callback function
        private static void OnFilterTextPropertyChanged(DependencyObject p_sender, DependencyPropertyChangedEventArgs p_colArg)
        { }
        [Description("FilterText"), Category("Controle"), Browsable(true), DesignerSerializationVisibility
        (DesignerSerializationVisibility.Visible)]
        /// <summary>
        /// Gets or sets the FilterText property - dependency property
        /// </summary>
        public string FilterText
        {
            get { return (string)GetValue(FilterProperty); }
            set { SetValue(FilterProperty, value); }
        }
        #endregion

        #region FilterEditing
        /// <summary>
        /// Gets or sets the filter editing.
        /// it determines if the filter is editting it or not.
        /// The dependencyProperty for the FilterEditing
        /// </summary>
        public static readonly DependencyProperty FilterEditingProperty =
            DependencyProperty.Register("FilterEditing",
                typeof(bool), typeof(vswDataGridTextColumn),
                new FrameworkPropertyMetadata(false,
                FrameworkPropertyMetadataOptions.AffectsRender
                | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        [Description("FilterEditing"), Category("Controle"), Browsable(true), DesignerSerializationVisibility
        (DesignerSerializationVisibility.Visible)]
        /// <summary>
        /// Gets or sets the FilterEditing property - dependency property
        /// </summary>
        public bool FilterEditing
        {
            get { return (bool)GetValue(FilterEditingProperty); }
            set { SetValue(FilterEditingProperty, value); }
        }
        #endregion

        #region FilterCheckIsVisible
        /// <summary>
        /// Gets or sets the filter check is visible.
        /// it determines if the filter is visible or not.
        /// The dependencyProperty for the FilterCheckIsVisible
        /// </summary>
        public static readonly DependencyProperty FilterCheckIsVisibleProperty =
            DependencyProperty.Register("FilterCheckIsVisible",
                typeof(bool), typeof(vswDataGridTextColumn),
                new FrameworkPropertyMetadata(false,
                FrameworkPropertyMetadataOptions.AffectsRender
                | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        [Description("FilterCheckIsVisible"), Category("Controle"), Browsable(true), DesignerSerializationVisibility
        (DesignerSerializationVisibility.Visible)]
        /// <summary>
        /// Gets or sets the FilterCheckIsVisible property - dependency property
        /// </summary>
        public bool FilterCheckIsVisible
        {
            get { return (bool)GetValue(FilterCheckIsVisibleProperty); }
            set { SetValue(FilterCheckIsVisibleProperty, value); }
        }
        #endregion

        #region FilterIsChecked
        /// <summary>
        /// Gets or sets the filter is checked.
        /// it specifies that the filter is unchecked
        /// or is null or is checked.
        /// The dependencyProperty for the FilterIsChecked
        /// </summary>
        public static readonly DependencyProperty FilterIsCheckedProperty =
            DependencyProperty.Register("FilterIsChecked",
                typeof(bool?),
                typeof(vswDataGridTextColumn),
                new FrameworkPropertyMetadata(null,
                FrameworkPropertyMetadataOptions.AffectsRender
                | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        [Description("FilterIsChecked"), Category("Controle"), Browsable(true), DesignerSerializationVisibility
        (DesignerSerializationVisibility.Visible)]
        /// <summary>
        /// Gets or sets the FilterIsChecked property - dependency property
        /// </summary>
        public bool? FilterIsChecked
        {
            get { return (bool?)GetValue(FilterIsCheckedProperty); }
            set { SetValue(FilterIsCheckedProperty, value); }
        }
        #endregion

        #region "IsSelectColumn"
        /// <summary>
        /// Gets or sets the is select column.
        /// it specifies whether the column must be selected or not.
        /// it sets true to IsSelected property on column generation.
        /// By default it is false (it means that the colum
        /// is not selected by default).
        /// The dependencyProperty for the IsSelectColumn
        /// </summary>
        public static readonly DependencyProperty IsSelectColumnProperty =
            DependencyProperty.Register("IsSelectColumn",
            typeof(bool), typeof(vswDataGridTextColumn), new FrameworkPropertyMetadata(false,
            FrameworkPropertyMetadataOptions.AffectsRender
            | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        [Description("IsSelectColumn")]
        [Category("Controle"), Browsable(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        /// <summary>
        /// Gets or sets the IsSelectColumn property - dependency property
        /// </summary>
        public bool IsSelectColumn
        {
            get { return (bool)GetValue(IsSelectColumnProperty); }
            set { SetValue(IsSelectColumnProperty, value); }
        }
        #endregion
        #endregion

        #region "4.METHODE"
        /// <summary>Construit le filtre</summary>
        public bool BuildFilter()
        {
            string v_FilterText = FilterText;
            bool v_ReturnValue = vFilter.BuildFilter(ref v_FilterText);
            FilterText = v_FilterText;
            return v_ReturnValue;
        }
        /// <summary>
        /// Donne le type et le format de la colonne (et de son filtre) et met en forme ses cellules.
        /// </summary>
        public void SetFormat(eVswDataType p_Type, string p_Format)
        {
            this.vColumnType = p_Type;
            this.vFormat = p_Format ?? string.Empty;
            this.vFilter.ColumnType = p_Type;

            switch (p_Type)
            {
                case eVswDataType.Integer:
                    SetStringFormat_Int();
                    break;
                case eVswDataType.Decimal:
                case eVswDataType.Pourcent:
                    SetStringFormat_Double();
                    break;
                case eVswDataType.MinTimeSpan:
                case eVswDataType.IntTimeSpan:
                    SetStringFormat_Duration();
                    break;
                case eVswDataType.Text:
                    SetStringFormat_Text();
                    break;
            }
        }

        /// <summary>
        /// La cellule est de type String. S'affiche sans format
        /// </summary>
        public void SetFormat_String_NR()
        {

        }
        /// <summary>
        /// La cellule sera de type minTimeSpan
        /// </summary>
        public void SetFormat_DureeCal()
        {
            this.vColumnType = eVswDataType.MinTimeSpan;
            vFormat = string.Empty;
            this.vFilter.ColumnType = vColumnType;
            this.Binding.StringFormat = string.Empty;
            ((Binding)Binding).Converter = new vswDataGridCalendarTimeSpanConverter(vRightUnit);
        }
        /// <summary>
        /// Gère la mise en forme texte de la colonne et son alignement.
        /// </summary>
        private void SetStringFormat_Text()
        {
            this.Binding.StringFormat = string.Empty;
            ((Binding)Binding).Converter = new vswDataGridTextConverter();
        }
        /// <summary>
        /// Gère la mise en forme entier de la colonne et son alignement.
        /// </summary>
        private void SetStringFormat_Int()
        {
            if (String.IsNullOrWhiteSpace(vFormat))
            {
                //definit le format de la colonne (L'affichage style 2020)
                this.vFormat = (ThousandsVisible) ? "#,0;\\( #,0 \\)" : "0;\\( 0 \\)";
                //ajoute les unités si elles existe
                if (LeftUnit.Length > 0) { vFormat = "\"" + LeftUnit + "\" " + vFormat; }
                if (RightUnit.Length > 0) { vFormat = vFormat + " \"" + RightUnit + "\""; }
            }
            //definit si on veux affiché les 0 ou l'épuree en caractère
            if (!this.ZeroValueVisible) { this.Binding.StringFormat = vFormat + ";" + vFormat + ";\" \""; }
            else { this.Binding.StringFormat = vFormat; }
            //verifit si on doit aligner la colonne a droid ou non
            Set_ColumnAlignment_AlignDecimals();
        }
        /// <summary>
        /// Gère la mise en forme double de la colonne et son alignement.
        /// </summary>
        private void SetStringFormat_Double()
        {
            if (String.IsNullOrWhiteSpace(vFormat))// Build decimal format string
            {
                // decimal format with a zero for each decimal after the coma (style 2020)
                this.vFormat = (ThousandsVisible) ? "#,0.".PadRight(DecimalDigits + 4, '0') : "0.".PadRight(DecimalDigits + 2, '0');
                // add units to the format string
                if (LeftUnit.Length > 0) { vFormat = "\"" + LeftUnit + "\" " + vFormat; }
                if (RightUnit.Length > 0) { vFormat = vFormat + " \"" + RightUnit + "\""; }
            }
            //definit si on veux affiché les 0 ou l'épuree en caractère
            if (!this.ZeroValueVisible) { this.Binding.StringFormat = vFormat + ";" + vFormat + ";\" \""; }
            else { this.Binding.StringFormat = vFormat; }
            //verifit si on doit aligner la colonne a droid ou non
            Set_ColumnAlignment_AlignDecimals();
        }
        /// <summary>
        /// Gère la mise en forme durée de la colonne et son alignement.
        /// </summary>
        private void SetStringFormat_Duration()
        {
            this.Binding.StringFormat = string.Empty;
            ((Binding)Binding).Converter = new vswDataGridMinTimeSpanConverter(vFormat, this.vZeroValueVisible);
        }
        /// <summary>
        /// Verifie si alignement desimales doit se faire, si oui met la colonne à droite
        /// </summary>
        private void Set_ColumnAlignment_AlignDecimals()
        {
            if (this.DataGridOwner != null)
            {
                this.CellStyle = this.DataGridOwner.FindResource("ContenuEntierOuEcartSurDecimales") as System.Windows.Style;
            }
        }
        /// <summary>
        /// Retourne le format d'export
        /// </summary>
        public string GetFormat_Export(bool p_Invariant)
        {
            string v_Format = string.Empty;
            eVswDataType v_Type = this.vColumnType;
            string p_oFormat = string.Empty;
            switch (v_Type)
            {
                case eVswDataType.String:
                    p_oFormat = "@";
                    break;
                case eVswDataType.Boolean:
                    break;
                default:
                    string v_Decimal = default(string);
                    string v_Thousands = default(string);
                    if (p_Invariant)
                    {
                        v_Decimal = System.Globalization.NumberFormatInfo.InvariantInfo.NumberDecimalSeparator;
                        v_Thousands = System.Globalization.NumberFormatInfo.InvariantInfo.NumberGroupSeparator;
                    }
                    else
                    {
                        v_Decimal = System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator;
                        v_Thousands = System.Globalization.NumberFormatInfo.CurrentInfo.NumberGroupSeparator;
                    }
                    // Add basic negative unique forma to format string
                    if (!string.IsNullOrWhiteSpace(vExportRightUnit)) { v_Format = "\"" + vExportRightUnit + "\" "; }
                    string v_NoDecimals = "#" + v_Thousands + "##0" + v_Format + "-#" + v_Thousands + "##0" + v_Format + ";[Red]#" + v_Format;

                    switch (v_Type)
                    {
                        case eVswDataType.Integer:
                            p_oFormat = v_NoDecimals;
                            break;
                        case eVswDataType.Decimal:
                            if (DecimalDigits > 0)
                            {
                                string v_DecimalFormat = v_Decimal + new string('0', vDecimalDigits);
                                p_oFormat = "#" + v_Thousands + "##0" + v_DecimalFormat + v_Format + "-#" + v_Thousands + "##0" + v_DecimalFormat + v_Format + ";[Red]#" + v_DecimalFormat + v_Format;
                            }
                            else
                            {
                                p_oFormat = v_NoDecimals;
                            }
                            break;
                        case eVswDataType.Pourcent:
                            if (vDecimalDigits > 0)
                            {
                                p_oFormat = "0" + v_Decimal + new string('0', vDecimalDigits) + "%";
                            }
                            else
                            {
                                p_oFormat = "0%";
                            }
                            break;
                        case eVswDataType.MinTimeSpan:
                            p_oFormat = "D.HH:MM";
                            break;
                        default:
                            break;
                    }
                    break;
            }
            return p_oFormat;
        }
        /// <summary>
        /// Retourne une valeur en fonction du type de la colonne pour l'export
        /// </summary>
        public object GetValeur_Export(object p_oValeur_brute, out bool p_Forcer_FormatStandard)
        {
            p_Forcer_FormatStandard = false;
            object v_ValeurAExporter = null;
            eVswDataType v_Type = this.vColumnType;
            if (v_Type == eVswDataType.String)
            {
                v_ValeurAExporter = Convert.ToString(p_oValeur_brute).Trim();
                return v_ValeurAExporter;
            }
            switch (v_Type)
            {
                case eVswDataType.MinTimeSpan:
                    double v_ValeurAExporter_MinTimeSpan = 0;
                    if (double.TryParse(Convert.ToString(p_oValeur_brute), out v_ValeurAExporter_MinTimeSpan))
                    {
                        v_ValeurAExporter = v_ValeurAExporter_MinTimeSpan / 1440;
                    }
                    else
                    {
                        v_ValeurAExporter = 0;
                    }
                    break;
                case eVswDataType.Pourcent:
                    double v_ValeurAExporter_Pourcent = 0;
                    if (double.TryParse(Convert.ToString(p_oValeur_brute), out v_ValeurAExporter_Pourcent))
                    {
                        v_ValeurAExporter = v_ValeurAExporter_Pourcent / 100;
                    }
                    else
                    {
                        v_ValeurAExporter = 0;
                    }
                    break;
                case eVswDataType.Text:
                    if (vExportFullText)
                    { v_ValeurAExporter = CalreVo.Kernel.StringTools.ConvertRTF_ToText(Convert.ToString(p_oValeur_brute).Trim()); }
                    else
                    { v_ValeurAExporter = CalreVo.Kernel.StringTools.Get_1stLine(Convert.ToString(p_oValeur_brute).Trim(), replaceVerticalTab: true); }
                    break;
                default:
                    v_ValeurAExporter = p_oValeur_brute;
                    break;
            }
            return v_ValeurAExporter;
        }
        #endregion
    }
}
