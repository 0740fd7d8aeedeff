' Event handlers of the cube window: they turn user actions on the pivot grid, the axis and filter
' panels, the date panels and the chart tab into recalculation requests, context-menu calls and
' chart updates. Most panel handlers are guarded by _FormulaireCharge, and many also by
' _FormulaireGele, so that values set in code while the form loads or is frozen do not start a
' recalculation. Right-clicks and double-clicks on the grid first record the clicked cell or
' header in the shared fields _CellClic, _HeaderBoxClic, _RowHeaderClic and _ColumnHeaderClic, and
' the context-menu actions then read those fields. While the cube is built, progress goes to a
' wait window that runs on its own thread, and the BuildConfirm handler may close that window, ask
' the user, and reopen it.
#Region "Imports"

Imports System.ComponentModel
Imports System.Threading
Imports ReflexClient.AppLayer.dicTypeExportFichier
Imports ReflexClient.BusinessLayer.Dictionnaire
Imports ReflexClient.BusinessLayer.Dictionnaire.ServerEnums
Imports ReflexClient.ClientApp.App
Imports ReflexClient.Common
Imports ReflexClient.Common.ControlHelper
Imports ReflexClient.Common.ReflexSerializationHelper
Imports ReflexClient.DatabaseAccess
Imports ReflexCube
Imports CalreVo.Kernel

#End Region

Partial Public Class frmCube
   Inherits System.Windows.Forms.Form

#Region "Systeme"
#Region "Cycle de vie / activation / fermeture/version / ..."

   ''' <summary>
   ''' When the context menu closes, each top-level menu item that has at least one
   ''' VSToolStripAreaMenuItem among its sub-items has MenuContextuel_Action_Trier detached from its
   ''' Click event; any exception from the removal is ignored.
   ''' </summary>
   Private Sub cms_Cube_Closing(sender As Object, e As ToolStripDropDownClosingEventArgs) _
      Handles cms_Cube.Closing
      For Each lMenuitem As ToolStripItem In cms_Cube.Items
         If TypeOf lMenuitem Is ToolStripMenuItem Then
            Dim lMenu As ToolStripMenuItem = DirectCast(lMenuitem, ToolStripMenuItem)
            For Each lSousMenu As ToolStripItem In lMenu.DropDownItems
               ' The handler is detached once for every matching sub-item found, so one top-level
               ' item can go through RemoveHandler several times.
               If TypeOf lSousMenu Is CalreVo.Controls.VSToolStripAreaMenuItem Then
                  ' enlever les Handlers 
                  Try
                     RemoveHandler lMenuitem.Click, AddressOf MenuContextuel_Action_Trier
                  Catch ex As Exception
                  End Try

               End If
            Next lSousMenu

         End If

      Next lMenuitem


   End Sub


#End Region

#Region "Demande de rechargement de la liste"

   'Ask to reload List of documents
   Public Sub Raise_Recharger_Liste_Documents()
      ' The event carries the reload request code and the current document's Id_Doc, with an empty
      ' string as its third argument.
      RaiseEvent Recharger_Liste_Documents(Me, New ActionRequestEventArgs(eActionRequest.demande_rechargement_liste, _WinCube.Doc.Id_Doc, ""))
   End Sub

#End Region

#End Region

#Region "Evenements"
#Region "Evénement du composant CUBE"

   ''' <summary>
   ''' Relays cube build progress to the wait window, or cancels the build when the user has asked
   ''' the wait window to stop. e is ByRef, so setting e.Cancel is seen by the cube component.
   ''' </summary>
   Private Sub _oCube_ProcessingStep(ByVal sender As Object, ByRef e As VSCubeProcessingStepEventArgs) _
      Handles _oCube.ProcessingStep
      ' No wait window, or one whose handle is not created yet, means there is nowhere to report
      ' to; Invoke on a control without a handle would throw, so the step is skipped.
      If _frmAttente Is Nothing Then Exit Sub
      If _frmAttente.IsHandleCreated = False Then Exit Sub
      If _frmAttente.ArretDemande Then
         e.Cancel = True
      Else
         ' The wait window belongs to another thread, so the step text and percentage are passed
         ' through Invoke to its progress delegate and not set directly.
         _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, e.StepText, e.StepPourcent)
      End If
   End Sub

   ''' <summary>
   ''' Called by the cube before drawing when the result is oversized or large. There are two modes:
   ''' lAskOui True (capacity exceeded) offers an export of the table to Excel or to the warehouse
   ''' instead of display, or cancellation; lAskOui False (large but allowed) asks only whether to
   ''' continue. lArr is set when the build goes on, so the timer and wait window are restarted at
   ''' the end.
   ''' </summary>
   Private Sub _oCube_BuildConfirm(ByVal sender As Object, ByRef e As VSCubeBuildConfirmEventArgs) _
      Handles _oCube.BuildConfirm
      Dim lMsg As String
      Dim lCaption As String
      Dim lArr As Boolean = False
      Dim lAskOui As Boolean = True
      Dim lResult As eMsgBoxResult
      Dim lPourcentage As Integer = 0
      Dim lEta As String = ""
      ' Error numbers 5 to 8 are the capacity errors named in the comments beside each Case; all
      ' of them keep lAskOui True and so lead to the export offer.
      Select Case e.ErrorNumber
         Case 5 'ColumnAxis.VM.eErrors.MaxCountExceeded
            lMsg = _oLocal.GetText(Asy.IdRes, "_#1348", "Le nombre de colonnes a été dépassé") + ". "
            lMsg += ControlChars.NewLine & _
                    _oLocal.GetText(Asy.IdRes, "_#1389", "Le tableau a %1 colonnes (pour un maximum de %2) sur %3 lignes", _
                                    _oCube.ColumnAxis.VisibleCount, _oCube.ColumnAxis.MaxCount, _oCube.RowAxis.VisibleCount) & "."
         Case 6 'RowAxis.eErrors.MaxCountExceeded
            lMsg = _oLocal.GetText(Asy.IdRes, "_#1349", "Le nombre de lignes a été dépassé") + ". "
            lMsg += ControlChars.NewLine & _
                    _oLocal.GetText(Asy.IdRes, "_#1390", "Le tableau a %1 colonnes sur %2 lignes (pour un maximum de %3)", _
                                    _oCube.ColumnAxis.VisibleCount, _oCube.RowAxis.VisibleCount, _oCube.RowAxis.MaxCount) & "."
         Case 7 'VSCube.eErrors.MaxColumnsExceeded
            lMsg = _oLocal.GetText(Asy.IdRes, "_#1391", "Le nombre de cellules (%1) a été dépassé.", _oCube.MaxCellsCount) + ". "
            lMsg += ControlChars.NewLine & _
                    _oLocal.GetText(Asy.IdRes, "_#1392", "Le tableau aurait plus de %1 colonnes", _oCube.ColumnAxis.VisibleCount) & "."
         Case 8 'VSCube.eErrors.MaxRowsExceeded
            lMsg = _oLocal.GetText(Asy.IdRes, "_#1391", "Le nombre de cellules (%1) a été dépassé.", _oCube.MaxCellsCount) + ". "
            lMsg += ControlChars.NewLine & _
                    _oLocal.GetText(Asy.IdRes, "_#1393", "Le tableau aurait %1 colonnes et plus de %2 lignes", _oCube.ColumnAxis.VisibleCount, _oCube.RowAxis.VisibleCount) & "."
         Case Else
            ' Without a listed error, the cell count alone decides: above MaxCellsCount it is
            ' treated as over capacity. Example: with MaxCellsCount 1,000,000 and CellsCount
            ' 1,200,000 the message shows both numbers formatted with "#,###" and the export offer
            ' follows.
            If e.CellsCount > _oCube.MaxCellsCount Then
               lMsg = _oLocal.GetText(Asy.IdRes, "_#0776", "Le nombre de cellules (%1) est trop grand (limité à %2)", e.CellsCount.ToString("#,###"), _oCube.MaxCellsCount.ToString("#,###")) + ". "
               lMsg += ControlChars.NewLine & _
                       _oLocal.GetText(Asy.IdRes, "_#1394", "Le tableau a %1 colonnes sur %2 lignes", _oCube.ColumnAxis.VisibleCount, _oCube.RowAxis.VisibleCount) & "."
            ElseIf e.CellsCount > 10000 Then
               lAskOui = False
               lMsg = _oLocal.GetText(Asy.IdRes, "_#0652", "%1 cellules seront générées, souhaitez-vous continuer ?", e.CellsCount.ToString("#,###"))
               lMsg += ControlChars.NewLine & "(" & _
                       _oLocal.GetText(Asy.IdRes, "_#1394", "Le tableau a %1 colonnes sur %2 lignes", _oCube.ColumnAxis.VisibleCount, _oCube.RowAxis.VisibleCount) & ")"
            Else
               Exit Sub
            End If
      End Select

      ' arreter le chronometre
      _Chrono.Stop()
      '1ère étape , fermeture de la fenêtre d'attente si elle est ouverte pour recalcul ( cas de coherence)
      If _frmAttente IsNot Nothing AndAlso _frmAttente.IsHandleCreated Then
         ' The wait window's text and percentage are saved before it is closed so they can be put
         ' back on the new wait window if the build goes on.
         lEta = _frmAttente.EtatProgression
         lPourcentage = _frmAttente.PourcentageProgression
         Me.Formulaire_Fermer_Fenetre_Attente()
         ' The form is shown again so the modal question appears over a visible window.
         Me.Show()
      End If

      If lAskOui Then
         lCaption = _oLocal.GetText(Asy.IdRes, "_#1347", "Dépassement de capacité du tableau.")
         ' The generic "too large" lead-in is placed before the specific message built above, and
         ' the export question names the spreadsheet software set in the user's global settings.
         lMsg = _oLocal.GetText(Asy.IdRes, "_#1395", "Le tableau résultant est trop grand pour être affiché") & "; " & ControlChars.NewLine & lMsg
         lMsg += ControlChars.NewLine & ControlChars.NewLine & _
                 _oLocal.GetText(Asy.IdRes, "_#1396", "Pour palier à cette limitation d'affichage, voulez-vous transférer ce tableau dans %1", _oBag.UserGlobalSettings.Tableur.NomLogiciel)
         lMsg += ControlChars.NewLine & "(" & _
              _oLocal.GetText(Asy.IdRes, "_#1400", "attention, extrêmement long") & ") ?"

         ' The Yes and No buttons carry the descriptions of the two export types (ADO_Excel and
         ' ADO_Entrepot), and the third button is Cancel; the chosen export type decides which
         ' branch of the Select runs.
         lResult = frmMsgBox.ShowMsg(lMsg, "", _WinCube.dicTypeExportFichier(eTypeExportFichier.ADO_Excel).Description, _WinCube.dicTypeExportFichier(eTypeExportFichier.ADO_Entrepot).Description, _
                                     _oLocal.GetText(Asy.IdRes, "_#0426", "Annuler"), eMsgBoxIcon.Question, lCaption)
         Select Case lResult
            Case eMsgBoxResult.eYes
               ' An export choice selects that export type and sets e.NoDrawing, so the cube goes
               ' on computing without drawing the grid; lArr then reopens the wait window.
               Me.Formulaire_Export_Selectionner(eTypeExportFichier.ADO_Excel)
               e.NoDrawing = True
               lArr = True
            Case eMsgBoxResult.eNo
               Me.Formulaire_Export_Selectionner(eTypeExportFichier.ADO_Entrepot)
               e.NoDrawing = True
               lArr = True
            Case Else
               'stopper le dessin
               e.Cancel = True

         End Select
      Else

         lCaption = _oLocal.GetText(Asy.IdRes, "_#0653", "Construction du cube")
         ' Only the No-slot button ("Continue") and Cancel have labels here, so eNo means
         ' "continue" and any other result cancels the build.
         lResult = frmMsgBox.ShowMsg(lMsg, "", "", _oLocal.GetText(Asy.IdRes, "_#1397", "Continuer"), _
                                     _oLocal.GetText(Asy.IdRes, "_#0426", "Annuler"), eMsgBoxIcon.Question, lCaption)
         If lResult = eMsgBoxResult.eNo Then
            lArr = True
         Else
            'stopper le dessin
            e.Cancel = True

         End If

      End If

      ' The build continues: restart the timer, create a fresh auto-reset handle in slot 0 of
      ' _EventHandle, and start the wait-window thread with the "Calcul du cube" caption.
      If lArr = True Then

         _Chrono.Start()
         _EventHandle(0) = New EventWaitHandle(False, EventResetMode.AutoReset)
         Dim LThread As New Thread(AddressOf Me.Cube_Thread_Fenetre_Attente)
         LThread.Start(_oLocal.GetText(Asy.IdRes, "_#0539", "Calcul du cube"))
         ' The calling thread blocks until a handle in _EventHandle is signalled; the Invoke just
         ' below uses _frmAttente, so that window must exist with a created handle by the time
         ' WaitAny returns.
         WaitHandle.WaitAny(_EventHandle)
         ' Restores the progress saved before the dialog. If no wait window was open, lEta is
         ' "" and lPourcentage is 0.
         _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, lEta, lPourcentage)
      End If

   End Sub

   ''' <summary>
   ''' A right-click on the empty background clears all four click fields, so context-menu actions
   ''' see no cell or header, then opens cms_Cube at the mouse position.
   ''' </summary>
   Private Sub _oCube_BackgroundClick(ByVal sender As Object, ByVal e As VSCubeCellClicEventArgs) _
      Handles _oCube.BackgroundClick
      If e.MouseButton = System.Windows.Forms.MouseButtons.Right Then
         _CellClic = Nothing
         _HeaderBoxClic = Nothing
         _RowHeaderClic = Nothing
         _ColumnHeaderClic = Nothing
         cms_Cube.Show(_oCube, e.X, e.Y)
      End If
   End Sub

   ''' <summary>
   ''' A right-click on a column header records the header box and its header as the column target
   ''' and clears the cell and row targets before opening the menu, so that no value from an earlier
   ''' click is left over.
   ''' </summary>
   Private Sub _oCube_ColumnHeaderClick(ByVal sender As Object, ByVal e As VSCubeHeaderClicEventArgs) _
      Handles _oCube.ColumnHeaderClick
      If e.MouseButton = System.Windows.Forms.MouseButtons.Right Then
         _CellClic = Nothing
         _HeaderBoxClic = e.HeaderBox
         _RowHeaderClic = Nothing
         _ColumnHeaderClic = e.HeaderBox.Header
         cms_Cube.Show(_oCube, e.X, e.Y)
      End If
   End Sub

   ''' <summary>
   ''' Mirror of the column case: the clicked header becomes the row target, and the cell and column
   ''' targets are cleared.
   ''' </summary>
   Private Sub _oCube_RowHeaderClick(ByVal sender As Object, ByVal e As VSCubeHeaderClicEventArgs) _
      Handles _oCube.RowHeaderClick
      If e.MouseButton = System.Windows.Forms.MouseButtons.Right Then
         _CellClic = Nothing
         _HeaderBoxClic = e.HeaderBox
         _RowHeaderClic = e.HeaderBox.Header
         _ColumnHeaderClic = Nothing
         cms_Cube.Show(_oCube, e.X, e.Y)
      End If
   End Sub

   ''' <summary>
   ''' Sets the same click fields as the right-click on a column header, then runs the column
   ''' double-click action directly, with no check of the mouse button.
   ''' </summary>
   Private Sub _oCube_ColumnHeaderDoubleClick(ByVal sender As Object, ByVal e As VSCubeHeaderClicEventArgs) _
      Handles _oCube.ColumnHeaderDoubleClick
      _CellClic = Nothing
      _HeaderBoxClic = e.HeaderBox
      _RowHeaderClic = Nothing
      _ColumnHeaderClic = e.HeaderBox.Header
      MenuContextuel_DoubleClic_ColumnAxis()
   End Sub

   ''' <summary>
   ''' Row counterpart: records the row header, then runs the row-axis double-click action.
   ''' </summary>
   Private Sub _oCube_RowHeaderDoubleClick(ByVal sender As Object, ByVal e As VSCubeHeaderClicEventArgs) Handles _oCube.RowHeaderDoubleClick
      _CellClic = Nothing
      _HeaderBoxClic = e.HeaderBox
      _RowHeaderClic = e.HeaderBox.Header
      _ColumnHeaderClic = Nothing
      MenuContextuel_DoubleClic_RowAxis()
   End Sub

   ''' <summary>
   ''' A right-click on a data cell records the cell along with its row and column headers, so menu
   ''' actions can work on either axis, and clears the header-box target.
   ''' </summary>
   Private Sub _oCube_CellClick(ByVal sender As Object, ByVal e As VSCubeCellClicEventArgs) _
      Handles _oCube.CellClick
      If e.MouseButton = System.Windows.Forms.MouseButtons.Right Then
         _CellClic = e.Cell
         _HeaderBoxClic = Nothing
         _RowHeaderClic = e.Cell.RowHeader
         _ColumnHeaderClic = e.Cell.ColumnHeader
         cms_Cube.Show(_oCube, e.X, e.Y)
      End If
   End Sub

   ''' <summary>
   ''' Records the cell and both of its headers as the right-click does, then runs the data
   ''' double-click action whatever the mouse button.
   ''' </summary>
   Private Sub _oCube_CellDoubleClick(ByVal sender As Object, ByVal e As VSCubeCellClicEventArgs) Handles _oCube.CellDoubleClick
      _CellClic = e.Cell
      _HeaderBoxClic = Nothing
      _RowHeaderClic = e.Cell.RowHeader
      _ColumnHeaderClic = e.Cell.ColumnHeader
      MenuContextuel_DoubleClic_Data()
   End Sub

#End Region

#Region "Axe et Barre de totaux"

   ''' <summary>
   ''' Has no Handles clause, so it runs only where it is attached with AddHandler; sender is typed
   ''' as the category panel control. Without a field name there is nothing to move back; otherwise
   ''' the field leaves its axis for the available list, and the panel's Name is passed as the
   ''' source.
   ''' </summary>
   Private Sub btn_RAZ_Cat_Click(ByVal sender As CtlPanelCategorieCube, ByVal e As EventArgs)
      If String.IsNullOrEmpty(sender.FieldName) Then Exit Sub
      Construction_Deplacer_AxeVersDispo(sender.FieldName, sender.Name)
   End Sub

   Private Sub btn_Configurer_Cat_Click(ByVal sender As CtlPanelCategorieCube, ByVal e As EventArgs)
      ' Only a measure field opens the measures window; clicks on other category panels do
      ' nothing.
      If sender.IsMeasureField = True Then Formulaire_Ouvrir_Fenetre_Mesures(True)
   End Sub

   'Panel Ligne/Colonne
   Private Sub Chk_Sum_Cat_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
      ' Changing a total checkbox reloads the row-sort combobox and re-lays out the
      ' score/distribution checkboxes before asking for a recalculation, so the recalculation sees
      ' the updated choices.
      If _FormulaireCharge AndAlso _FormulaireGele = False Then
         Construction_Charger_Combobox_Tri_Ligne()
         Construction_Agencer_Check_Score_Repartition()
         Formulaire_Demande_Recalcul()
      End If
   End Sub

   'Panel Represetnation
   Private Sub Chk_Score_Cat_R_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
      ' This handler and the next one check only _FormulaireCharge, so they still request a
      ' recalculation while the form is frozen.
      If _FormulaireCharge Then
         Formulaire_Demande_Recalcul()
      End If
   End Sub

   Private Sub Chk_Barre_Cat_R_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
      If _FormulaireCharge Then
         Formulaire_Demande_Recalcul()
      End If
   End Sub

   Private Sub cbo_SortName_Cat_R_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
      If _FormulaireCharge AndAlso _FormulaireGele = False Then
         ' The row sort name triggers a recalculation only when the document's table configuration
         ' limits the rows; otherwise the change is not recalculated here.
         If _WinCube.Doc.ConfigTableau.LimiterLignes = True Then
            Formulaire_Demande_Recalcul()
         End If
      End If
   End Sub

   Private Sub cbo_SortOrder_Cat_R_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
      If _FormulaireCharge AndAlso _FormulaireGele = False Then
         ' Same rule as the sort name: a row sort order change leads to a recalculation only when
         ' LimiterLignes is True.
         If _WinCube.Doc.ConfigTableau.LimiterLignes = True Then
            Formulaire_Demande_Recalcul()
         End If
      End If
   End Sub

   'panel colonne
   Private Sub cbo_SortName_Cat_C_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
      ' Column sort name changes reload the row-sort combobox before recalculating; there is no
      ' freeze check here, unlike the column sort order handler below.
      If _FormulaireCharge Then
         Construction_Charger_Combobox_Tri_Ligne()
         Formulaire_Demande_Recalcul()
      End If
   End Sub

   Private Sub cbo_SortOrder_Cat_C_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
      If _FormulaireCharge AndAlso _FormulaireGele = False Then
         ' Changing the column sort order re-lays out the score/distribution checkboxes before
         ' recalculating.
         Construction_Agencer_Check_Score_Repartition()
         Formulaire_Demande_Recalcul()
      End If
   End Sub

   'Panel Ligce + Colonne
   Private Sub Chk_Sum_xx_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
      ' Same sequence as the row/column total checkbox: reload the row sort choices, re-lay out
      ' the score checkboxes, then recalculate.
      If _FormulaireCharge = True AndAlso _FormulaireGele = False Then
         Construction_Charger_Combobox_Tri_Ligne()
         Construction_Agencer_Check_Score_Repartition()
         Formulaire_Demande_Recalcul()
      End If
   End Sub

   'panel ligne + colonne+ representation
   Private Sub Chk_Score_xx_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
      If _FormulaireCharge = True Then
         Formulaire_Demande_Recalcul()
      End If
   End Sub

#End Region

#Region "Axe Filtres"

   ''' <summary>
   ''' Filters 0 to 4 share one body with filters 5 to 9 below: once a filter text is validated,
   ''' recalculation is requested and the selection panel is re-laid out. Only _FormulaireCharge is
   ''' checked.
   ''' </summary>
   Private Sub txt_Filtre0_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre0.Validated,
      txt_Filtre1.Validated,
      txt_Filtre2.Validated, txt_Filtre3.Validated, txt_Filtre4.Validated
      If _FormulaireCharge Then
         Formulaire_Demande_Recalcul()
         Construction_Agencer_Pan_Selection()
      End If
   End Sub

   Private Sub txt_Filtre5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre5.Validated,
      txt_Filtre6.Validated,
      txt_Filtre7.Validated, txt_Filtre8.Validated, txt_Filtre9.Validated
      If _FormulaireCharge Then
         Formulaire_Demande_Recalcul()
         Construction_Agencer_Pan_Selection()
      End If
   End Sub

   ''' <summary>
   ''' Each filter box's left button opens the category picker for that filter's index, 0 to 9; the
   ''' index must match the box's number.
   ''' </summary>
   Private Sub txt_Filtre0_LeftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre0.LeftButtonClick
      Selection_Ouvrir_Picker_Categorie_Filtre(0)
   End Sub

   Private Sub txt_Filtre1_LeftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre1.LeftButtonClick
      Selection_Ouvrir_Picker_Categorie_Filtre(1)
   End Sub

   Private Sub txt_Filtre2_LeftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre2.LeftButtonClick
      Selection_Ouvrir_Picker_Categorie_Filtre(2)
   End Sub

   Private Sub txt_Filtre3_LeftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre3.LeftButtonClick
      Selection_Ouvrir_Picker_Categorie_Filtre(3)
   End Sub

   Private Sub txt_Filtre4_LeftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre4.LeftButtonClick
      Selection_Ouvrir_Picker_Categorie_Filtre(4)
   End Sub

   Private Sub txt_Filtre5_LeftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre5.LeftButtonClick
      Selection_Ouvrir_Picker_Categorie_Filtre(5)
   End Sub

   Private Sub txt_Filtre6_LeftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre6.LeftButtonClick
      Selection_Ouvrir_Picker_Categorie_Filtre(6)
   End Sub

   Private Sub txt_Filtre7_LeftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre7.LeftButtonClick
      Selection_Ouvrir_Picker_Categorie_Filtre(7)
   End Sub

   Private Sub txt_Filtre8_LeftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre8.LeftButtonClick
      Selection_Ouvrir_Picker_Categorie_Filtre(8)
   End Sub

   Private Sub txt_Filtre9_LeftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre9.LeftButtonClick
      Selection_Ouvrir_Picker_Categorie_Filtre(9)
   End Sub

   ''' <summary>
   ''' Each filter box's first right button opens the value picker, with the filter box itself
   ''' passed in.
   ''' </summary>
   Private Sub txt_Filtre0_Rightbutton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre0.RightButtonClick
      Selection_Ouvrir_Picker_Valeur_Filtre(txt_Filtre0)
   End Sub

   Private Sub txt_Filtre1_Rightbutton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre1.RightButtonClick
      Selection_Ouvrir_Picker_Valeur_Filtre(txt_Filtre1)
   End Sub

   Private Sub txt_Filtre2_Rightbutton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre2.RightButtonClick
      Selection_Ouvrir_Picker_Valeur_Filtre(txt_Filtre2)
   End Sub

   Private Sub txt_Filtre3_Rightbutton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre3.RightButtonClick
      Selection_Ouvrir_Picker_Valeur_Filtre(txt_Filtre3)
   End Sub

   Private Sub txt_Filtre4_Rightbutton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre4.RightButtonClick
      Selection_Ouvrir_Picker_Valeur_Filtre(txt_Filtre4)
   End Sub

   Private Sub txt_Filtre5_Rightbutton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre5.RightButtonClick
      Selection_Ouvrir_Picker_Valeur_Filtre(txt_Filtre5)
   End Sub

   Private Sub txt_Filtre6_Rightbutton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre6.RightButtonClick
      Selection_Ouvrir_Picker_Valeur_Filtre(txt_Filtre6)
   End Sub

   Private Sub txt_Filtre7_Rightbutton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre7.RightButtonClick
      Selection_Ouvrir_Picker_Valeur_Filtre(txt_Filtre7)
   End Sub

   Private Sub txt_Filtre8_Rightbutton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre8.RightButtonClick
      Selection_Ouvrir_Picker_Valeur_Filtre(txt_Filtre8)
   End Sub

   Private Sub txt_Filtre9_Rightbutton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre9.RightButtonClick
      Selection_Ouvrir_Picker_Valeur_Filtre(txt_Filtre9)
   End Sub

   ''' <summary>
   ''' Each filter box's second right button clears that filter's value through
   ''' Construction_RAZ_Filtre_Valeur; these handlers take no parameters.
   ''' </summary>
   Private Sub txt_Filtre0_RightButton2_Click() Handles txt_Filtre0.RightButton2Click
      Construction_RAZ_Filtre_Valeur(txt_Filtre0)
   End Sub

   Private Sub txt_Filtre1_RightButton2_Click() Handles txt_Filtre1.RightButton2Click
      Construction_RAZ_Filtre_Valeur(txt_Filtre1)
   End Sub

   Private Sub txt_Filtre2_RightButton2_Click() Handles txt_Filtre2.RightButton2Click
      Construction_RAZ_Filtre_Valeur(txt_Filtre2)
   End Sub

   Private Sub txt_Filtre3_RightButton2_Click() Handles txt_Filtre3.RightButton2Click
      Construction_RAZ_Filtre_Valeur(txt_Filtre3)
   End Sub

   Private Sub txt_Filtre4_RightButton2_Click() Handles txt_Filtre4.RightButton2Click
      Construction_RAZ_Filtre_Valeur(txt_Filtre4)
   End Sub

   Private Sub txt_Filtre5_RightButton2_Click() Handles txt_Filtre5.RightButton2Click
      Construction_RAZ_Filtre_Valeur(txt_Filtre5)
   End Sub

   Private Sub txt_Filtre6_RightButton2_Click() Handles txt_Filtre6.RightButton2Click
      Construction_RAZ_Filtre_Valeur(txt_Filtre6)
   End Sub

   Private Sub txt_Filtre7_RightButton2_Click() Handles txt_Filtre7.RightButton2Click
      Construction_RAZ_Filtre_Valeur(txt_Filtre7)
   End Sub

   Private Sub txt_Filtre8_RightButton2_Click() Handles txt_Filtre8.RightButton2Click
      Construction_RAZ_Filtre_Valeur(txt_Filtre8)
   End Sub

   Private Sub txt_Filtre9_RightButton2_Click() Handles txt_Filtre9.RightButton2Click
      Construction_RAZ_Filtre_Valeur(txt_Filtre9)
   End Sub


#End Region

#Region "Commercial Pan_Select"

   ' Type de facturation
   Private Sub chk_cde_x_chechedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_Cde_commerciale.CheckedChanged,
      chk_Cde_production.CheckedChanged,
      chk_Cde_dossier_histo.CheckedChanged, chk_Cde_dossier_clos.CheckedChanged, chk_Cde_Autre.CheckedChanged
      ' Any billing-type checkbox requests a recalculation, but not while the form is loading or
      ' frozen.
      If _FormulaireCharge AndAlso _FormulaireGele = False Then
         Formulaire_Demande_Recalcul()
      End If

   End Sub

#End Region

#Region "Devis_Pan_Select"
   ' devis
   Private Sub chk_devis_x_chechedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_Devis_accepte.CheckedChanged, chk_Devis_renouvellement.CheckedChanged
      ' Quote status checkboxes follow the same load and freeze guard as the billing checkboxes.
      If _FormulaireCharge AndAlso _FormulaireGele = False Then
         Formulaire_Demande_Recalcul()
      End If
   End Sub
#End Region

#Region "Opportunite_Pan_Select"
   ' etape
   Private Sub chk_opport_x_checkedchanged(ByVal sender As Object, ByVal e As System.EventArgs) _
      Handles chk_Opport_Ouvert.CheckedChanged, chk_Opport_Perdu.CheckedChanged, chk_Opport_Gagne.CheckedChanged,
      chk_Opport_Abandon.CheckedChanged
      ' Opportunity outcome checkboxes follow the same rule; the stage combobox below also re-lays
      ' out the selection panel.
      If _FormulaireCharge AndAlso _FormulaireGele = False Then
         Formulaire_Demande_Recalcul()
      End If
   End Sub

   ' etape
   Private Sub cbo_Opport_Etape_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cbo_Opport_Etape.SelectedIndexChanged
      If _FormulaireCharge AndAlso _FormulaireGele = False Then
         Formulaire_Demande_Recalcul()
         Construction_Agencer_Pan_Selection()
      End If
   End Sub

#End Region

#Region "Pan_Temporel"

#Region " Dates + Periode"
   ' dates précises du
   Private Sub txt_Filtre_Dates1_Validated(ByVal sender As Object, ByVal e As EventArgs) _
      Handles txt_FiltreAnneeDeb.Validated, txt_FiltreTrimestreDeb.Validated, txt_FiltreMoisDeb.Validated,
      txt_FiltreAnneeFin.Validated, txt_FiltreTrimestreFin.Validated,
      txt_FiltreMoisFin.Validated
      ' Year, quarter and month bounds: validation requests a recalculation and re-lays out the
      ' temporal panel, guarded only by _FormulaireCharge.
      If _FormulaireCharge Then
         Formulaire_Demande_Recalcul()
         Construction_Agencer_Pan_Temporel()
      End If
   End Sub

   Private Sub txt_Filtre_Dates2_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles _
      txt_FiltreJourDeb.Validated, txt_FiltreSemDeb.Validated,
      txt_FiltreJourFin.Validated, txt_FiltreSemFin.Validated
      ' Day and week bounds follow the same path as the year/quarter/month fields.
      If _FormulaireCharge Then
         Formulaire_Demande_Recalcul()
         Construction_Agencer_Pan_Temporel()
      End If
   End Sub

   Private Sub txt_FiltreDate_x_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles _
      dat_FiltreDateDu.Validated, dat_FiltreDateAu.Validated
      ' Exact date bounds only request a recalculation; the temporal panel is not re-laid out.
      If _FormulaireCharge Then
         Formulaire_Demande_Recalcul()
      End If
   End Sub


   'period(es)
   Private Sub chk_Periodes_x_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
      Handles chk_FiltrePeriodeEnCours.CheckedChanged, chk_FiltreNbPeriodes.CheckedChanged
      ' Switching between current period and number of periods recalculates, then re-lays out the
      ' temporal panel, which can depend on the chosen mode.
      If _FormulaireCharge AndAlso _FormulaireGele = False Then
         Formulaire_Demande_Recalcul()
         Construction_Agencer_Pan_Temporel()

      End If
   End Sub

   Private Sub cbo_Periode_x_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cbo_FiltreNbPeriodes.SelectedIndexChanged
      ' The period unit combobox and the period count below use the same guard and sequence as the
      ' period checkboxes.
      If _FormulaireCharge AndAlso _FormulaireGele = False Then
         Formulaire_Demande_Recalcul()
         Construction_Agencer_Pan_Temporel()
      End If
   End Sub

   Private Sub upd_FiltreNbPeriodes_ValueChanged(sender As System.Object, e As System.EventArgs) Handles upd_FiltreNbPeriodes.ValueChanged
      If _FormulaireCharge AndAlso _FormulaireGele = False Then
         Formulaire_Demande_Recalcul()
         Construction_Agencer_Pan_Temporel()
      End If
   End Sub
#End Region

#Region "Pan_Annee référence"
   Private Sub rad_AnneeRef_x_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _
      rad_AnneeRef_Encours.CheckedChanged, rad_AnneeRef_Forcee.CheckedChanged
      ' The reference year is set first so the recalculation and the panel layout that follow use
      ' the new value.
      If _FormulaireCharge AndAlso _FormulaireGele = False Then
         Construction_Definir_AnneeRef()
         Formulaire_Demande_Recalcul()
         Construction_Agencer_Pan_Temporel()
      End If
   End Sub

   Private Sub txt_AnneeRef_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles txt_AnneeRef.Validated
      ' Typing a reference year redefines it before the recalculation; unlike the radio buttons,
      ' the freeze flag is not checked and the panel is not re-laid out.
      If _FormulaireCharge Then
         Construction_Definir_AnneeRef()
         Formulaire_Demande_Recalcul()
      End If
   End Sub

#End Region

#Region " Pan_Date du jour"

   Private Sub chk_xxx_ACeJour_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chk_AnneeACeJour.CheckedChanged
      If _FormulaireCharge AndAlso _FormulaireGele = False Then
         ' Checking "to date" fills the date with the day before the client base's current date
         ' (base date 15th gives the 14th); unchecking clears the date. The recalculation then
         ' uses whichever state was set.
         If chk_AnneeACeJour.Checked = True Then
            dat_AnneeACeJour.BoxDate = _oBaseCliente.UserBaseSettings.Date_jour_base.AddDays(-1)
         Else
            dat_AnneeACeJour.SetNullDate()
         End If

         Formulaire_Demande_Recalcul()
         Construction_Agencer_Pan_Temporel()
      End If
   End Sub

   Private Sub dat_AnneeACeJour_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles dat_AnneeACeJour.Validated
      ' Editing the "to date" date only requests a recalculation.
      If _FormulaireCharge Then
         Formulaire_Demande_Recalcul()
      End If

   End Sub


#End Region

#End Region


#Region "Graphique"

   ''' <summary>
   ''' Keeps the two navigation menu items checked in step with the active tab, builds the chart on
   ''' the first visit to the chart tab, and hides any chart tooltip left open when going back to
   ''' the table.
   ''' </summary>
   Private Sub ongr_Principal_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ongr_Principal.SelectedIndexChanged
      ' gestion des checkboxmenu
      mnu_AllerTableau.Checked = (ongr_Principal.SelectedTab Is ong_Tableau)
      mnu_AllerGraphique.Checked = (ongr_Principal.SelectedTab Is ong_Graphique)

      ' switch sur le tabs et lazyloading 1ere creation controls etc...
      If ongr_Principal.SelectedTab Is ong_Graphique Then
         ' premiere apparition du Une 1er graphe ,il faut le construire
         If _Flag_Graph_OK = False Then
            ' The construction panel button is checked before the panels are shown, so the
            ' construction panel is the one displayed; _Flag_Graph_OK prevents this from happening
            ' again on later visits.
            btn_ts_ChoixPanelGraphique_Construction.Checked = True
            Me.Formulaire_Gerer_Affichage_Panels_Graphique()
         End If
      Else
         ' on retre au tableau , on vérifie si on a un tooltip d'affiché
         If _iChart IsNot Nothing Then _iChart.Cacher_Tooltip()
      End If
   End Sub

#Region "Graphic_Pan_Select"

   ''' <summary>
   ''' The label is refreshed on every change, even during load; the recalculation is requested only
   ''' once the form is loaded.
   ''' </summary>
   Private Sub trk_Opport_Probabilite_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trk_Opport_Probabilite.ValueChanged
      Me.Selection_Set_Libelle_Probabilite()
      If _FormulaireCharge Then Me.Formulaire_Demande_Recalcul()
   End Sub

   Public Sub Selection_Set_Libelle_Probabilite()
      ' Integer division rounds the value down to a multiple of 5 for display: 37 gives "35 %" and
      ' 40 gives "40 %".
      lbl_Opport_Probabilite.Text = (((trk_Opport_Probabilite.Value \ 5) * 5).ToString & " %")
   End Sub

#End Region

#Region "Treeview des catégories disponibles"


   ''' <summary>
   ''' Starts a drag only for a left-button drag of a node that is not a group and whose Name is a
   ''' key of _dt_CatDispo. The node name is sent as string data, and _DragObjectName records where
   ''' the drag came from so drop targets can tell sources apart.
   ''' </summary>
   Private Sub tvw_disponible_ItemDrag(sender As System.Object, e As System.Windows.Forms.ItemDragEventArgs) Handles tvw_Disponible.ItemDrag
      Dim lNodeName As String = CType(e.Item, TreeNode).Name
      bar_Status_Msg.Text = ""
      'lancer le drag and drop fictif
      If MouseButtons = Windows.Forms.MouseButtons.Left AndAlso CType(e.Item, TreeNode).Tag.ToString <> "groupe" Then
         If _dt_CatDispo.Rows.Contains(lNodeName) Then
            _DragObjectName = "tvw_Disponible"
            DoDragDrop(lNodeName, DragDropEffects.Move)

         End If
      End If
   End Sub

   ''' <summary>
   ''' Only data that carries the TreeNode format, conversions allowed, gets the Move effect on
   ''' entry; any other data gets None.
   ''' </summary>
   Private Sub tvw_disponible_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvw_Disponible.DragEnter
      'si c'est un drop de type data, alors on inhibe
      If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then
         e.Effect = DragDropEffects.Move
      Else
         e.Effect = DragDropEffects.None
      End If
   End Sub

   Private Sub tvw_disponible_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvw_Disponible.DragOver
      ' Every DragOver sets the effect to Move, whatever the data.
      e.Effect = DragDropEffects.Move
   End Sub

   Private Sub tvw_disponible_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvw_Disponible.DragDrop
      ' Only drags from a panel, whose recorded source name starts with "pan_", are handled: the
      ' dropped string is the field name, which goes back to the available list. The source name
      ' is then cleared so a later drop is not taken for a panel drag.
      If _DragObjectName.StartsWith("pan_") Then
         Me.Construction_Deplacer_AxeVersDispo(CStr(e.Data.GetData("System.String")), _DragObjectName)
         _DragObjectName = ""
      End If

   End Sub

#End Region

#Region "Treeview des catégories disponibles"

   Private Sub tvw_Graphic_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvw_Graph.AfterSelect
      ' Changes made in code during load or freeze do not move the button panel.
      If _FormulaireCharge = False OrElse _FormulaireGele Then Exit Sub
      Dim lEnumType As dicGraphGroupCube.eGraphTypeCube
      ' An unknown or non-matching node Tag gives Aucun, matched without regard to case. If e.Node
      ' is Nothing, TryParse is not called and lEnumType keeps the enum's default value.
      If e.Node IsNot Nothing AndAlso [Enum].TryParse(Of dicGraphGroupCube.eGraphTypeCube)(CStr(e.Node.Tag), True, lEnumType) = False Then
         lEnumType = dicGraphGroupCube.eGraphTypeCube.Aucun
      End If
      ' The button panel is positioned for the chosen chart group.
      Me.Graph_Positionner_Panel_Boutons(lEnumType)

   End Sub

   Private Sub Graph_flp_Buttons_Click(sender As Object, e As CtlButtonStripClicEventArgs) Handles flp_Graph_Buttons.ButtonClick
      ' Order matters here: the chosen chart is stored in the document configuration as an
      ' integer, then applied, then its data recomputed, and last the form is marked as modified.
      If _FormulaireCharge = False OrElse _FormulaireGele Then Exit Sub
      Dim lEnumGraph As dicGraphCube.eGraphCube
      ' A button key that does not parse as a chart type is stored as Aucun.
      If [Enum].TryParse(Of dicGraphCube.eGraphCube)(CStr(e.Key), True, lEnumGraph) = False Then
         lEnumGraph = dicGraphCube.eGraphCube.Aucun
      End If
      _WinCube.Doc.ConfigGraphique.Id_Graphique = CInt(lEnumGraph)

      'appliquer la selection 
      Me.Graph_Selectionner(lEnumGraph)

      ' recalcul de données
      Me.Graph_Calculer()
      ' FORMULAIRE recalcul de données
      Me.Formulaire_Signaler_Modification()
   End Sub

   Private Sub cbo_GraphicAbscisse_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cbo_Graph_Abscisse.SelectedIndexChanged
      If _FormulaireCharge = False OrElse _FormulaireGele Then Exit Sub

      ' Changing the abscissa is ignored until a chart type is selected in the tree.
      If tvw_Graph.SelectedNode Is Nothing Then Exit Sub

      ' The selected key is stored as the document's abscissa code before the layout and data are
      ' recomputed, since both steps follow it.
      _WinCube.Doc.ConfigGraphique.Axe_Abscisse.Code = CType(cbo_Graph_Abscisse.SelectedKey, String)

      ' recalcul de données
      Me.Graph_Agencer()
      ' The layout is redone before the data are recalculated, and the form is then flagged as
      ' modified rather than fully recalculated.
      Me.Graph_Calculer()
      ' FORMULAIRE recalcul de données
      Me.Formulaire_Signaler_Modification()
   End Sub

#End Region

#End Region

#End Region

End Class
