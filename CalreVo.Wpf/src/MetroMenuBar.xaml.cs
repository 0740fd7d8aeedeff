/*
 * Menu bar control that exposes a bindable collection of MetroBaseButton items and reports
 * radio-button checks through CheckedChanged, with the button in AppBarEventArgs. f_ButtonCheck
 * has the shape of a routed-event handler; it resolves the radio button for the event's original
 * source and raises the event, and any other source raises nothing.
 */
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media.Effects;


namespace CalreVo.Wpf {
  public partial class MetroMenuBar : UserControl {
    [Browsable(true)]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
    public event AppBarEventHandler CheckedChanged;

    // Wywołanie wszystkich delegatów add_
    protected void OnCheckedChanged(AppBarEventArgs e) {
      // The local copy keeps the null test and the call on the same delegate.
      var handler = CheckedChanged;
      if (handler != null)
        handler(this, e);
    }

    #region  static - Items

    [Description("Items")]
    [Category("Controle")]
    [Browsable(true)]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
    public ObservableCollection<MetroBaseButton> Items {
      get { return (ObservableCollection<MetroBaseButton>)GetValue(ItemsProperty); }
      set { SetValue(ItemsProperty, value); }
    }

    public static readonly DependencyProperty ItemsProperty
      = DependencyProperty.Register("Items", typeof(ObservableCollection<MetroBaseButton>), typeof(MetroMenuBar),
          new FrameworkPropertyMetadata(
            null,
            FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
            new PropertyChangedCallback(f_OnPropertyChangedItems)));

    private static void f_OnPropertyChangedItems(DependencyObject p_Control, DependencyPropertyChangedEventArgs e) {
    }
    #endregion // static - Items

    public MetroMenuBar() {
      InitializeComponent();
      // The registered default is null, so without this Items would read as null; creating the
      // collection here also gives each instance its own list instead of a shared one.
      Items = new ObservableCollection<MetroBaseButton>();
    }

    private void f_ButtonCheck(object sender, RoutedEventArgs e) {
      var dependencyObject = e.OriginalSource as DependencyObject;
      if (dependencyObject == null)
        return;

      // Only MetroAppRadioButton sources count here; unlike in MetroAppBar, a plain MetroAppButton
      // raises no event.
      var radioButton = WpfHelper.FindParent<MetroAppRadioButton>(dependencyObject);
      if (radioButton != null) {
        OnCheckedChanged(new AppBarEventArgs(radioButton));
        return;
      }
    }
 
  }
}
