''' <summary>
''' ctlButtonsStrip : un groupe (strip) de CtlPanelButtonsStrips, son libellé suivi d'une rangée
''' de boutons image. Un clic sur un bouton lève ButtonClick avec la clé du bouton.
''' </summary>
Public Class ctlButtonsStrip
  Inherits FlowLayoutPanel

  Private ReadOnly _Key As Object
  Private ReadOnly _StripLabel As Label
  Private ReadOnly _ToolTip As ToolTip

  Public Event ButtonClick(ByVal sender As Object, ByVal e As CtlButtonStripClicEventArgs)

  Public Sub New(ByVal p_Key As Object)
    _Key = p_Key
    Me.AutoSize = True
    Me.WrapContents = True
    Me.Margin = New Padding(2)

    _StripLabel = New Label With {.AutoSize = True, .Margin = New Padding(3, 8, 3, 3)}
    _ToolTip = New ToolTip()
    Me.Controls.Add(_StripLabel)
    Me.SetFlowBreak(_StripLabel, True)
  End Sub

  ''' <summary>Clé du strip, donnée à AddStrip.</summary>
  Public ReadOnly Property Key() As Object
    Get
      Return _Key
    End Get
  End Property

  ''' <summary>Libellé du groupe, affiché au-dessus des boutons.</summary>
  Public ReadOnly Property StripLabel() As Label
    Get
      Return _StripLabel
    End Get
  End Property

  ''' <summary>Ajoute un bouton image ; sa clé revient dans ButtonClick.</summary>
  Public Sub AddButton(ByVal p_Key As Object, ByVal p_Image As Drawing.Image, ByVal p_ToolTipText As String)
    Dim btn As New Button With {.Image = p_Image, .Tag = p_Key, .Size = New Size(40, 40), .FlatStyle = FlatStyle.Flat}
    btn.FlatAppearance.BorderSize = 0
    _ToolTip.SetToolTip(btn, p_ToolTipText)
    AddHandler btn.Click, AddressOf Bouton_Click
    Me.Controls.Add(btn)
  End Sub

  Private Sub Bouton_Click(ByVal sender As Object, ByVal e As EventArgs)
    RaiseEvent ButtonClick(Me, New CtlButtonStripClicEventArgs(_Key, CType(sender, Button).Tag))
  End Sub

  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then _ToolTip.Dispose()
    MyBase.Dispose(disposing)
  End Sub

End Class

''' <summary>
''' Clic sur un bouton d'un CtlPanelButtonsStrips : clé du strip, clé du bouton, et rang du strip
''' dans le panel (renseigné par le panel).
''' </summary>
Public Class CtlButtonStripClicEventArgs
  Inherits EventArgs

  Public ReadOnly StripKey As Object
  Public ReadOnly Key As Object
  Public StripIndex As Integer = -1

  Public Sub New(ByVal p_StripKey As Object, ByVal p_Key As Object)
    StripKey = p_StripKey
    Key = p_Key
  End Sub

End Class
