/*
 * Defines a DataGrid template column that carries its own filter state for the IvswDataGridColumn
 * interface. The filter text and related flags are dependency properties that bind two-way by
 * default, so templates can edit them in place. BuildFilter hands the current text to a private
 * filter object, and FilterExpression reads that object's result. Width, display index and
 * visibility are passed through from the base column to satisfy the interface.
 */
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
namespace CalreVo.Wpf
{
  public class vswDataGridTemplateColumn : DataGridTemplateColumn , IvswDataGridColumn
  {
    private string iv_FieldName = "";
    private vswFilter iv_Filter;
    /// <summary>
    /// Registered under the name "FilterText", matching the CLR wrapper, so bindings use FilterText
    /// even though the field is named FilterProperty. AffectsRender requests a redraw on change;
    /// the change callbacks of this and the next three properties have empty bodies.
    /// </summary>
    public static readonly DependencyProperty FilterProperty = DependencyProperty.Register( ( "FilterText" ) , typeof( string ) , typeof( vswDataGridTemplateColumn ) ,
      new FrameworkPropertyMetadata( string.Empty , FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault , OnFilterChanged ) );
    public static readonly DependencyProperty FilterEditingProperty = DependencyProperty.Register( ( "FilterEditing" ) , typeof( bool ) , typeof( vswDataGridTemplateColumn ) ,
      new FrameworkPropertyMetadata( false , FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault , OnFilterEditingChanged ) );
    public static readonly DependencyProperty FilterCheckIsVisibleProperty = DependencyProperty.Register( ( "FilterCheckIsVisible" ) , typeof( bool ) , typeof( vswDataGridTemplateColumn ) ,
      new FrameworkPropertyMetadata( false , FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault , OnFilterCheckIsVisibleChanged ) );
    /// <summary>
    /// Nullable so a three-state check box can bind to it; it starts as null.
    /// </summary>
    public static readonly DependencyProperty FilterIsCheckedProperty = DependencyProperty.Register( ( "FilterIsChecked" ) , typeof( bool? ) , typeof( vswDataGridTemplateColumn ) ,
      new FrameworkPropertyMetadata( null , FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault , OnFilterIsCheckedChanged ) );
    /// <summary>
    /// Unlike the other filter properties, this one registers no change callback.
    /// </summary>
    public static readonly DependencyProperty IsSelectColumnProperty = DependencyProperty.Register( ( "IsSelectColumn" ) , typeof( bool ) , typeof( vswDataGridTemplateColumn ) ,
      new FrameworkPropertyMetadata( false , FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault ) );

    /// <summary>
    /// A plain field rather than a dependency property, so ExportVisible cannot be a binding
    /// target; it starts false.
    /// </summary>
    private bool iv_ExportVisible = false;
    public vswDataGridTemplateColumn( string p_FieldName )
    {
      FieldName = p_FieldName;
      MinWidth = 30;
      // Each column creates its own filter object, so filter state is never shared between
      // columns.
      iv_Filter = new vswFilter();
      iv_Filter.DefaultOperator = eVswFilterOperator.Equal;
    }
    public string FieldName
    {
      get { return iv_FieldName; }
      set { iv_FieldName = value; }
    }
    public string HeaderText
    {
      // Header is read through ToString, so a non-string header returns its string form.
      get { return this.Header.ToString(); }
      set { this.Header = value; }
    }
    public string FilterExpression
    {
      get { return iv_Filter.FilterExpression; }
    }
    /// <summary>
    /// This and DisplayIndex hide the base members instead of overriding them, so code holding this
    /// column type can only read them through these members.
    /// </summary>
    public double ActualWidth
    {
      get { return base.ActualWidth; }
    }
    public bool ExportVisible
    {
      get { return iv_ExportVisible; }
      set { iv_ExportVisible = value; }
    }
    public int DisplayIndex
    {
      get { return base.DisplayIndex; }
    }
    [Description( "FilterText" ), Category( "Controle" ), Browsable( true ), DesignerSerializationVisibility( DesignerSerializationVisibility.Visible )]
    public string FilterText
    {
      get { return (string)GetValue( FilterProperty ); }
      set { SetValue( FilterProperty , value ); }
    }
    private static void OnFilterChanged( DependencyObject d , DependencyPropertyChangedEventArgs e )
    { }
    [Description( "FilterEditing" ), Category( "Controle" ), Browsable( true ), DesignerSerializationVisibility( DesignerSerializationVisibility.Visible )]
    public bool FilterEditing
    {
      get { return (bool)GetValue( FilterEditingProperty ); }
      set { SetValue( FilterEditingProperty , value ); }
    }
    private static void OnFilterEditingChanged( DependencyObject d , DependencyPropertyChangedEventArgs e )
    { }
    [Description( "FilterCheckIsVisible" ), Category( "Controle" ), Browsable( true ), DesignerSerializationVisibility( DesignerSerializationVisibility.Visible )]
    public bool FilterCheckIsVisible
    {
      get { return (bool)GetValue( FilterCheckIsVisibleProperty ); }
      set { SetValue( FilterCheckIsVisibleProperty , value ); }
    }
    private static void OnFilterCheckIsVisibleChanged( DependencyObject d , DependencyPropertyChangedEventArgs e )
    { }
    [Description( "FilterIsChecked" ), Category( "Controle" ), Browsable( true ), DesignerSerializationVisibility( DesignerSerializationVisibility.Visible )]
    public bool? FilterIsChecked
    {
      get { return (bool?)GetValue( FilterIsCheckedProperty ); }
      set { SetValue( FilterIsCheckedProperty , value ); }
    }
    private static void OnFilterIsCheckedChanged( DependencyObject d , DependencyPropertyChangedEventArgs e )
    { }
    [Description( "IsSelectColumn" ), Category( "Controle" ), Browsable( true ), DesignerSerializationVisibility( DesignerSerializationVisibility.Visible )]
    public bool IsSelectColumn
    {
      get { return (bool)GetValue( IsSelectColumnProperty ); }
      set { SetValue( IsSelectColumnProperty , value ); }
    }
    /// <summary>
    /// The filter object receives the text by reference and may rewrite it. The resulting text is
    /// stored back into FilterText, and through the two-way default it also reaches the bound
    /// source. The return value is the filter object's validity result.
    /// </summary>
    public bool BuildFilter()
    {
      string lv_Text;
      bool lv_IsValid;
      lv_Text = FilterText;
      lv_IsValid = iv_Filter.BuildFilter( ref lv_Text );
      FilterText = lv_Text;
      return lv_IsValid;
    }
    /// <summary>
    /// An explicit implementation that forwards to the column's own Visibility, so setting it
    /// through the interface shows or hides the column.
    /// </summary>
    Visibility IvswDataGridColumn.Visibility
    {
      get { return Visibility; }
      set { Visibility = value; }
    }
  }
}
