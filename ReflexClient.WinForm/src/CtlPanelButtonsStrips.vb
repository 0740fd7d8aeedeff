''' <summary>
''' CtlPanelButtonsStrips : groupe de boutons
''' </summary>
''' <remarks>Deux niveau existent : les groupes ou strips et les boutons:
''' Les groupes sont composé d'un ensemble de boutons et de leur libellé
''' ce qui permet d'afficher plusieurs groupes ainsi que de dissimuler les 
''' groupes non utilisés </remarks>
Public Class CtlPanelButtonsStrips
  Inherits FlowLayoutPanel

  'Variables d'état
  Private _LastStrip As ctlButtonsStrip

  ''' <summary>
  ''' Réfère à l'utilisateur de faire le traitement nécessaire
  ''' </summary>
  ''' <remarks>Réemise par le bar de boutons</remarks>
  Public Event ButtonClick(ByVal sender As Object, ByVal e As CtlButtonStripClicEventArgs)

  Public Sub New()

    ' Cet appel est nécessaire au concepteur
    InitializeComponent()

    Me.BackColor = Color.White
    Me.BorderStyle = BorderStyle.FixedSingle
  End Sub


  ''' <summary>
  ''' Efface complètement le panel de ses composants
  ''' </summary>
  Public Sub Clear()

    ' Every child must be a ctlButtonsStrip or the cast in this loop fails. Handlers are detached
    ' before the strips are removed so that they stop raising into this panel.
    For Each l_btnStrip As ctlButtonsStrip In Me.Controls
      Try
        RemoveHandler l_btnStrip.ButtonClick, AddressOf Evt_Button_Click
      Catch ex As Exception

      End Try
    Next

    Dim l_Strips(Me.Controls.Count - 1) As Control
    Me.Controls.CopyTo(l_Strips, 0)

    Me.Controls.Clear()

    For Each l_Strip As Control In l_Strips
      l_Strip.Dispose()
    Next

  End Sub


  ''' <summary>
  ''' Ajoute un groupe de boutons (strip) au panel
  ''' </summary>
  ''' <param name="p_Key">Clé qui représente le strip. Sera envoyée lors 
  ''' des événements liés au bouton</param>
  ''' <param name="p_LabelText">Libellé du Groupe de bouton</param>
  ''' <remarks>Ajoute un bandeau de boutons au panel. Le bandeau n'est 
  ''' pas rendu visible par cette opération si un bandeau plus grand que
  ''' le dernier existe, il sera caché</remarks>
  Public Sub AddStrip(ByVal p_Key As Object, ByVal p_LabelText As String)

    ' AddButton always targets the strip added last. Calling it before any AddStrip fails on
    ' Nothing.
    _LastStrip = New ctlButtonsStrip(p_Key)

    _LastStrip.StripLabel.Text = p_LabelText
    Me.Controls.Add(_LastStrip)
    ' Each strip is placed on its own row.
    Me.SetFlowBreak(_LastStrip, True)

    AddHandler _LastStrip.ButtonClick, AddressOf Evt_Button_Click

  End Sub

  ''' <summary>
  ''' Ajoute un bouton au groupe (strip) en cours
  ''' </summary>
  ''' <param name="p_Key">Clé du bouton, sera retournée lors des événements
  ''' liés au bouton</param>
  ''' <param name="p_Image">Image à placer dans le bouton</param>
  ''' <param name="p_ToolTipText">Texte à afficher comme tooltip du bouton</param>
  Public Sub AddButton(ByVal p_Key As Object, ByVal p_Image As Drawing.Image, ByVal p_ToolTipText As String)

    _LastStrip.AddButton(p_Key, p_Image, p_ToolTipText)

  End Sub

  Public Sub HideAllStrips()

    For Each l_btnStrip As ctlButtonsStrip In Me.Controls
      l_btnStrip.Hide()
    Next

  End Sub

  ''' <summary>
  ''' Other strips are not hidden, so call HideAllStrips first to show a single one. Only the first
  ''' strip with an equal key is shown, and nothing happens when none matches.
  ''' </summary>
  Public Sub ShowStrip(ByVal p_Key As Object)

    For Each l_btnStrip As ctlButtonsStrip In Me.Controls
      If l_btnStrip.Key = p_Key Then
        l_btnStrip.Show()
        Return
      End If
    Next

  End Sub

  Private Sub Evt_Button_Click(ByVal sender As Object, ByVal e As CtlButtonStripClicEventArgs)

    ' The index follows the order of AddStrip calls and counts hidden strips too.
    e.StripIndex = Me.Controls.GetChildIndex(sender)

    RaiseEvent ButtonClick(Me, e)

  End Sub

End Class
