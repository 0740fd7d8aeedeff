/*
 * A WPF user control for a slot label that carries a table/record id pair and a code string, and
 * exposes add and remove icons as dependency properties. The constructor builds default plus and
 * minus icons from the MahApps Material icon pack. Clicks on the left button are re-raised as
 * LeftButtonClick with the control as sender. A mouse press on the name label raises the same
 * event, but only while IsAddSlot is true.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.ComponentModel;
using ReflexClient.ViewModels;

namespace ReflexClient.Controles
{
	    /// <summary>
	    ///     Logique d'interaction pour CtlSlotLabel.xaml
	    /// </summary>
	    public partial class ctlSlotLabel : UserControl
	{
		    private string _code;

		    public ctlSlotLabel()
		    {
			    InitializeComponent();
			    // Starts at (0, 0) so Id_Table and Id_Enreg can be read on a fresh control;
			    // assigning null later makes both getters throw.
			    Id_table_et_enreg = new Tuple<short, int>(0, 0);
			    // Each instance gets its own Canvas, since one element can have only one visual
			    // parent and cannot be shared through a static default value.
			    AddIcon = new Canvas
			    {
				    Children = { new MahApps.Metro.IconPacks.PackIconMaterial { Width =12, Height = 12, Kind = MahApps.Metro.IconPacks.PackIconMaterialKind.Plus } }
			    };
			    Code = string.Empty;
			    RemoveIcon = new Canvas
			    {
				    Children = { new MahApps.Metro.IconPacks.PackIconMaterial { Width =12, Height = 12, Kind = MahApps.Metro.IconPacks.PackIconMaterialKind.Minus } }
			    };
		    }

		    public Tuple<short, int> Id_table_et_enreg { get; set; }

		    public short Id_Table => Id_table_et_enreg.Item1;

		    public int Id_Enreg => Id_table_et_enreg.Item2;

		    public string Code { get => _code; set => _code = value; }

		    [Description("IsAddSlot")]
		    [Category("Controle")]
		    [Browsable(true)]
		    [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		    public bool IsAddSlot
		    {
			    get => (bool)GetValue(IsAddSlotProperty);
			    set => SetValue(IsAddSlotProperty, value);
		    }

		    /// <summary>
		    /// Binds two-way by default, so a binding on IsAddSlot also writes changes back to its
		    /// source.
		    /// </summary>
		    public static readonly DependencyProperty IsAddSlotProperty =
			    DependencyProperty.Register("IsAddSlot", typeof(bool), typeof(ctlSlotLabel),
				    new FrameworkPropertyMetadata
				    (
					    false, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, OnCoeurChanged
				    ));

		    private static void OnCoeurChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
		    {
		    }

		    [Description("MinusIcon")]
		    [Category("Controle")]
		    [Browsable(true)]
		    [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		    public object RemoveIcon
		    {
			    get => GetValue(RemoveIconProperty);
			    set => SetValue(RemoveIconProperty, value);
		    }

		    public static readonly DependencyProperty RemoveIconProperty =
			    DependencyProperty.Register("RemoveIcon", typeof(object), typeof(ctlSlotLabel),
				    new FrameworkPropertyMetadata
				    (
					    null, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault
				    ));

		    [Description("AddIcon")]
		    [Category("Controle")]
		    [Browsable(true)]
		    [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		    public object AddIcon
		    {
			    get => GetValue(AddIconProperty);
			    set => SetValue(AddIconProperty, value);
		    }

		    public static readonly DependencyProperty AddIconProperty =
			    DependencyProperty.Register("AddIcon", typeof(object), typeof(ctlSlotLabel),
				    new FrameworkPropertyMetadata
				    (
					    null, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault
				    ));

		    [Browsable(true)]
		    [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		    public event RoutedEventHandler LeftButtonClick;

		    /// <summary>
		    /// Replaces the sender with this control but passes the original event args unchanged.
		    /// </summary>
		    private void Btn_gauche_Click(object sender, RoutedEventArgs e)
		    {
			    LeftButtonClick?.Invoke(this, e);
		    }

		    /// <summary>
		    /// Fires for any mouse button, not only the left one. It leaves e.Handled untouched, so
		    /// the press keeps routing to the label and its children.
		    /// </summary>
		    private void LBL_name_PreviewMouseDown(object sender, MouseButtonEventArgs e)
		    {
			    if (IsAddSlot)
				    LeftButtonClick?.Invoke(this, e);
		    }
	    }
}
