' Declares the control's own key, validation and text-change events; sharing names with
' UserControl's inherited events, they shadow those, so subscribers bind to these.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports CalreVo.CSUtils.VSUtils

Partial Public Class VsCodeLibellePicker
  Inherits UserControl

#Region "Events"

  Public Event KeyPress As  KeyPressEventHandler
  Public Event KeyDown As  KeyEventHandler 'KeyEventHandler
  Public Event KeyUp As  KeyEventHandler  'KeyEventHandler
  ''' <summary>
  ''' Handlers can set Cancel on the CancelEventArgs to report failed validation.
  ''' </summary>
  Public Event Validating As  CancelEventHandler ' CancelEventHandler
  Public Event Validated As  EventHandler  'EventHandler
  Public Event TextChanged As  EventHandler  'EventHandler

#End Region

End Class  'VsCodeLibellePicker
