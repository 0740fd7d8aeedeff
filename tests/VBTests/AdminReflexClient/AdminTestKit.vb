Imports System.Reflection

''' <summary>What the 001 tests share: the user's answers to the windows the program opens, and the
''' start sequence of the program carried on past its licence check.</summary>
Friend Module AdminTestKit

    ''' <summary>
    ''' Runs p_Action and answers each modal window it opens: a message box gets Yes and its text is
    ''' recorded; any other dialog is recorded as "[type]" followed by the windows open under
    ''' it, then handed to p_Pilote when given (which must close it), or else cancelled.
    ''' </summary>
    Friend Function Fenetres(ByVal p_Action As Action, Optional ByVal p_Pilote As Action(Of Form) = Nothing) As List(Of String)
        Dim lVues As New List(Of String)
        Dim lVus As New HashSet(Of Form)
        Dim lBoites As New Timer With {.Interval = 100}
        Dim lDialogues As New Timer With {.Interval = 150}
        AddHandler lBoites.Tick, Sub()
                                     For Each lForm In Application.OpenForms.Cast(Of Form).ToList()
                                         If lForm.GetType().Name = "MessageBoxForm" AndAlso lForm.Visible AndAlso lVus.Add(lForm) Then
                                             lVues.Add(CStr(lForm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(lForm)))
                                             lForm.DialogResult = DialogResult.Yes
                                         End If
                                     Next
                                 End Sub
        AddHandler lDialogues.Tick, Sub()
                                        For Each lForm In Application.OpenForms.Cast(Of Form).ToList()
                                            If lForm.Modal AndAlso lForm.Visible AndAlso lForm.GetType().Name <> "MessageBoxForm" AndAlso lVus.Add(lForm) Then
                                                lVues.Add("[" & lForm.GetType().Name & "] " & String.Join(",", Application.OpenForms.Cast(Of Form).Where(Function(f) f IsNot lForm AndAlso f.Visible).Select(Function(f) f.GetType().Name)))
                                                lDialogues.Stop()
                                                If p_Pilote Is Nothing Then lForm.DialogResult = DialogResult.Cancel Else p_Pilote(lForm)
                                                lDialogues.Start()
                                            End If
                                        Next
                                    End Sub
        lBoites.Start()
        lDialogues.Start()
        Try
            p_Action()
        Finally
            lBoites.Dispose()
            lDialogues.Dispose()
        End Try
        Return lVues
    End Function

    ''' <summary>
    ''' The start as the program runs it (session bag, windows layer, application layer and licence
    ''' check, list of the bases), carried on past the licence check as it would go once a licence is
    ''' accepted: here the check refuses and its About dialog is closed. Returns the main window, shown.
    ''' </summary>
    Friend Function FenetrePrincipale(ByVal p_Vues As List(Of String)) As AdminReflexClient.frmMainAdmin
        Dim lFenetre As AdminReflexClient.frmMainAdmin = Nothing
        p_Vues.AddRange(Fenetres(Sub()
                                     Dim lBag As New ReflexClient.Common.claBag(True)
                                     AdminReflexClient.g_WinLayer = New AdminReflexClient.claWin2Layer
                                     AdminReflexClient.g_WinLayer.Initialiser_Application(lBag)
                                     AdminReflexClient.g_WinLayer.Mettre_a_jour_Liste_Bases()
                                     lFenetre = New AdminReflexClient.frmMainAdmin(lBag)
                                     lFenetre.Show()
                                 End Sub))
        Return lFenetre
    End Function

    ''' <summary>Clicks p_Bouton as the user does, shown or not (the panels of a base stay hidden
    ''' while no server answers); returns what the click opened.</summary>
    Friend Function Cliquer(ByVal p_Bouton As Button) As List(Of String)
        Return Fenetres(Sub() GetType(Button).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(p_Bouton, {EventArgs.Empty}))
    End Function

End Module
