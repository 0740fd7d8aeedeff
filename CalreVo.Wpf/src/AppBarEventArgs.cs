/*
 * Event data that gives subscribers the MetroBaseButton behind an app bar or menu bar event.
 */
using System;
using System.Windows;

namespace CalreVo.Wpf {
  public class AppBarEventArgs : EventArgs {
    #region Fields

    private MetroBaseButton m_Button;
    #endregion // Fields

    #region Constructors

    /// <summary>
    /// Stores the argument as given, including null.
    /// </summary>
    public AppBarEventArgs(MetroBaseButton p_Button) {
      Button = p_Button;
    }
    #endregion // Constructors

    #region Properties

    public MetroBaseButton Button {
      get { return m_Button; }
      set { m_Button = value; }
    }
    #endregion // Properties
  } // AppBarEventArgs
}
