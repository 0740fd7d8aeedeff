/*
 * A data grid check box column binds each cell to a named field and keeps a private boolean filter
 * for that same field. The constructor wires the binding and the filter. A change to FilterText
 * only tells the owning grid that filtering changed. BuildFilter turns the three-state
 * FilterIsChecked into filter text or clears it, and FilterExpression then exposes the result.
 * SetFormat and GetValeur_Export use the same string-to-boolean converter, so text columns
 * display, filter and export as booleans. SetFormat casts the Binding set by the constructor, so
 * it relies on that binding still being a Binding.
 */
using System;
using System.ComponentModel;
using System.Linq.Expressions;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;

namespace CalreVo.Wpf
{
    /// <summary>
    /// Colonne select check box en mode Wpf
    /// </summary>
    public class vswDataGridCheckBoxColumn : DataGridCheckBoxColumn, IvswDataGridColumn
    {
        /// <summary>
        /// Created once in the constructor and never replaced. SetFormat, BuildFilter and
        /// FilterExpression all read or change this one instance.
        /// </summary>
        private vswFilter m_Filter;
       
        /// <summary>
        /// Constructeur avec définition du nom du champ à trier
        /// </summary>
        /// <param name="p_FieldName">Exemple : System.ColumnName</param>
        public vswDataGridCheckBoxColumn(string p_FieldName)
        {
            // One field name drives both the cell binding path and the filter. The filter is typed
            // Boolean with Equal as its default operator, so a checked or unchecked state becomes
            // an equality test.
            FieldName = p_FieldName;
            m_Filter = new vswFilter();
            m_Filter.FieldName = p_FieldName;
            m_Filter.ColumnType = eVswDataType.Boolean;
            m_Filter.DefaultOperator = eVswFilterOperator.Equal;
            MinWidth = 30;
            // SetFormat later casts this back to Binding to attach a converter, so replacing it
            // with another BindingBase type would make that cast fail.
            Binding = new Binding(p_FieldName);
            // The registered default for this property is false, so this line is what makes the
            // filter check box visible on every new column.
            FilterCheckIsVisible = true;
        }

        /// <summary>
        /// Starts empty but is always overwritten by the constructor.
        /// </summary>
        private string m_FieldName = "";
        /// <summary>
        /// Nom du champ à trier ou à faire l'objet d'un filtre
        /// </summary>
        public string FieldName
        {
            get { return m_FieldName; }
            set { m_FieldName = value; }
        }
         
        // IvswDataGridColumn
        public string HeaderText
        {
            get { return this.Header.ToString(); }
            // Setting replaces any existing header content with plain text, and the getter returns
            // that text through ToString.
            set { this.Header = value; }
        }
        public string FilterExpression
        {
            // Returns whatever the last BuildFilter call left in the filter. Reading it does not
            // rebuild anything, so a changed FilterIsChecked has no effect here until BuildFilter
            // runs again.
            get { return m_Filter.FilterExpression; }
        }
        public double ActualWidth
        {
            get { return base.ActualWidth; }
        }
        /// <summary>
        /// Explicit interface member forwarding to the column's own Visibility, so callers through
        /// the interface and through the class see the same value.
        /// </summary>
        System.Windows.Visibility IvswDataGridColumn.Visibility
        {
            get { return Visibility; }
            set { Visibility = value; }
        }
        private bool m_ExportVisible = true;
        /// <summary>
        /// Widget visible en export
        /// </summary>
        public bool ExportVisible
        {
            get { return m_ExportVisible; }
            set { m_ExportVisible = value; }
        }
        /// <summary>
        /// Index de la colonne
        /// </summary>
        public int DisplayIndex
        {
            get { return base.DisplayIndex; }
        }

        /// <summary>
        /// Texte du filtre
        /// </summary>       
        [Description("FilterText")]
        [System.ComponentModel.Category("Controle")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public string FilterText
        {
            get { return (string)GetValue(FilterProperty); }
            set { SetValue(FilterProperty, value); }
        }
        /// <summary>
        /// Filter string value
        /// </summary>
        public static readonly DependencyProperty FilterProperty =
            DependencyProperty.Register(nameof(FilterText),
            typeof(string), typeof(vswDataGridCheckBoxColumn), new FrameworkPropertyMetadata(string.Empty, 
            FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, 
            new PropertyChangedCallback(OnFilterTextChanged)));
       
        /// <summary>
        /// Raises the owning grid's filter-changed event and does nothing more; the filter text is
        /// not rebuilt here. DataGridOwner is null while the column is not yet in a grid, and then
        /// no event is raised. The cast assumes the owner is a vswDataGrid.
        /// </summary>
        private static void OnFilterTextChanged(DependencyObject p_Sender, DependencyPropertyChangedEventArgs p_E)
        {
            var column = (vswDataGridCheckBoxColumn)p_Sender;
            vswDataGrid dataGridOwner = (vswDataGrid)column.DataGridOwner;
            if (dataGridOwner != null)
            {
                dataGridOwner.Raise_FilterChanged(new EventArgs());
            }
        }

        /// <summary>
        /// Champ en cours d'édition
        /// </summary>    
        [Description("FilterEditing")]
        [System.ComponentModel.Category("Controle")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public bool FilterEditing
        {
            get { return (bool)GetValue(FilterEditingProperty); }
            set { SetValue(FilterEditingProperty, value); }
        }
        /// <summary>
        /// Is In Edit Mode FilterIsEditingProperty dependency property
        /// </summary>
        public static readonly DependencyProperty FilterEditingProperty =
            DependencyProperty.Register(nameof(FilterEditing),
            typeof(bool), typeof(vswDataGridCheckBoxColumn), new FrameworkPropertyMetadata(false, 
            FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, 
            new PropertyChangedCallback(OnFilterEditingChanged)));
        
        private static void OnFilterEditingChanged(DependencyObject p_Sender, DependencyPropertyChangedEventArgs p_E)
        {
        }

        /// <summary>
        /// Visible du check box
        /// </summary>   
        [Description("FilterCheckIsVisible")]
        [System.ComponentModel.Category("Controle")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public bool FilterCheckIsVisible
        {
            get { return (bool)GetValue(FilterCheckIsVisibleProperty); }
            set { SetValue(FilterCheckIsVisibleProperty, value); }
        }
        /// <summary>
        /// Visible du check box
        /// </summary>
        public static readonly DependencyProperty FilterCheckIsVisibleProperty =
            DependencyProperty.Register(nameof(FilterCheckIsVisible),
            typeof(bool), typeof(vswDataGridCheckBoxColumn), new FrameworkPropertyMetadata(false, 
            FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, 
            new PropertyChangedCallback(OnFilterCheckIsVisibleChanged)));
       
        private static void OnFilterCheckIsVisibleChanged(DependencyObject p_Sender, DependencyPropertyChangedEventArgs p_E)
        {
        }

        /// <summary>
        /// Check box état
        /// </summary>
        [Description("FilterIsChecked")]
        [System.ComponentModel.Category("Controle")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public bool? FilterIsChecked
        {
            // Null is the indeterminate state. BuildFilter treats it as "no filter", and it is
            // also the registered default.
            get { return (bool?)GetValue(FilterIsCheckedProperty); }
            set { SetValue(FilterIsCheckedProperty, value); }
        }
        /// <summary>
        /// Check box état
        /// </summary>
        public static readonly DependencyProperty FilterIsCheckedProperty =
            DependencyProperty.Register(nameof(FilterIsChecked),
            typeof(bool?), typeof(vswDataGridCheckBoxColumn), new FrameworkPropertyMetadata(null,
            FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, 
            new PropertyChangedCallback(OnFilterIsCheckedChanged)));
        
        private static void OnFilterIsCheckedChanged(DependencyObject p_Sender, DependencyPropertyChangedEventArgs p_E)
        {
        }

        /// <summary>
        /// Colonne select ou filtre
        /// </summary>      
        [Description("IsSelectColumn")]
        [System.ComponentModel.Category("Controle")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public bool IsSelectColumn
        {
            // When true, BuildFilter ignores FilterIsChecked and always clears the filter.
            get { return (bool)GetValue(IsSelectColumnProperty); }
            set { SetValue(IsSelectColumnProperty, value); }
        }
        /// <summary>
        /// Colonne select ou filtre
        /// </summary>
        public static readonly DependencyProperty IsSelectColumnProperty =
            DependencyProperty.Register(nameof(IsSelectColumn),
            typeof(bool), typeof(vswDataGridCheckBoxColumn), new FrameworkPropertyMetadata(false, 
            FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        /// <summary>
        /// Définition d'un format de sortie sur la valeur des cellules de la colonne
        /// </summary>         
        public void SetFormat(bool p_StringToBoolean = false)
        {
            // The cast flag is always overwritten, but a converter is only ever added. Calling
            // with false after true clears the flag and leaves the earlier converter on the
            // binding.
            m_Filter.ColumnCast = p_StringToBoolean;
            if (p_StringToBoolean)
            {
                ((Binding)Binding).Converter = new vswDataGridStringToBooleanConverter();
            }
        }

        /// <summary>
        /// Valeur exportée: la case cochée ou non (une colonne texte "1"/"0" est lue comme un booléen).
        /// </summary>
        public object GetValeur_Export(object p_oValeur_brute)
        {
            // Real booleans pass through unchanged. Any other value goes through the same
            // converter used by the binding, with the invariant culture, so a string-stored column
            // exports the same state the grid shows.
            if (p_oValeur_brute is bool)
                return p_oValeur_brute;
            return new vswDataGridStringToBooleanConverter().Convert(p_oValeur_brute, typeof(bool), null, System.Globalization.CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// Reconstruit le filtre de la colonne à partir de l'état du check box
        /// </summary>
        public bool BuildFilter()
        {
            // A select column is only used for picking rows. It never filters, so its filter is
            // emptied and the method reports success.
            if (IsSelectColumn)
            {
                m_Filter.Clear();
                return true;
            }
            var isChecked = FilterIsChecked;
            // The indeterminate check box means "show all": the filter is cleared and the method
            // returns true.
            if (isChecked == null)
            {
                m_Filter.Clear();
                return true;
            }
            // With a value present, ToString gives "True" or "False"; for example, checked gives
            // "True". That text is passed by reference, so the filter may rewrite it, but the
            // local copy is not read afterwards. The return value is exactly what the filter's own
            // BuildFilter returns.
            string filterValue = FilterIsChecked.ToString();
            return m_Filter.BuildFilter(ref filterValue);;
        }
    }
}
