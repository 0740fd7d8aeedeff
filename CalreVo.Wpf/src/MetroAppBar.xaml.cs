/*
 * Bar control that turns routed events from its buttons into two events: CheckedChanged for radio
 * buttons and ButtonClick for plain buttons, each carrying the button in AppBarEventArgs.
 * f_ButtonCheck has the shape of a routed-event handler; it sorts the event's original source and
 * calls OnCheckedChanged or OnButtonClick. SelectButton lets callers select a radio button by key.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows;
using System.Windows.Controls;

namespace CalreVo.Wpf {
  public partial class MetroAppBar : MetroBaseBar {

    [Browsable(true)]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
    public event AppBarEventHandler CheckedChanged;

    // Wywołanie wszystkich delegatów add_
    protected void OnCheckedChanged(AppBarEventArgs e) {
      // Copying the delegate to a local first means a subscriber removed after the null test
      // cannot leave a null delegate to be invoked.
      var handler = CheckedChanged;
      if (handler != null)
        handler(this, e);
    }

    [Browsable(true)]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
    public event AppBarEventHandler ButtonClick;

    // Wywołanie wszystkich delegatów add_
    protected void OnButtonClick(AppBarEventArgs e) {
      var handler = ButtonClick;
      if (handler != null)
        handler(this, e);
    }

    
    #region  static - Orientation
    [Description("Orientation")]
    [Category("Controle")]
    [Browsable(true)]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
    public Orientation Orientation {
      get { return (Orientation)GetValue(OrientationProperty); }
      set { SetValue(OrientationProperty, value); }
    }
    /// <summary>
    /// Defaults to Horizontal, re-renders on change, and binds two-way unless a binding says
    /// otherwise.
    /// </summary>
    public static readonly DependencyProperty OrientationProperty 
      = DependencyProperty.Register("Orientation", typeof(Orientation), typeof(MetroAppBar),
          new FrameworkPropertyMetadata(Orientation.Horizontal,
            FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, new PropertyChangedCallback(f_OnPropertyChangedOrientation)));
    
    private static void f_OnPropertyChangedOrientation(DependencyObject p_Control, DependencyPropertyChangedEventArgs e) {
    }
    #endregion // static - Orientation

    /// <summary>
    /// A key that matches nothing, or a match that is not a MetroAppRadioButton, is ignored without
    /// error.
    /// </summary>
    public void SelectButton(Object p_ButtonKey) {
      var l_Button = f_FindButton(p_ButtonKey);
      if (l_Button != null) {
        if (l_Button is MetroAppRadioButton)
          (l_Button as MetroAppRadioButton).Select();
      }
    }

    private void f_ButtonCheck(object sender, RoutedEventArgs e) {
      // A source that is not a DependencyObject cannot be passed to the lookups, so the event is
      // dropped.
      var dependencyObject = e.OriginalSource as DependencyObject;
      if (dependencyObject == null)
        return;

      // The radio-button lookup runs first, so a source matched by both lookups raises only
      // CheckedChanged, and a source matched by neither raises nothing.
      var radioButton = WpfHelper.FindParent<MetroAppRadioButton>(dependencyObject);
      if (radioButton != null) {
        OnCheckedChanged(new AppBarEventArgs(radioButton));
        return;
      }
      var button = WpfHelper.FindParent<MetroAppButton>(dependencyObject);
      if (button != null) {
        OnButtonClick(new AppBarEventArgs(button));
        return;
      }
    }


    public MetroAppBar() {
      InitializeComponent();
    }
  }
}
