' Checks the product licence at startup and copies the options it grants into the UserLicence of
' the shared bag. Controler_Licence has to run first, because it creates the licence manager that
' the properties, the dialogs and the option methods all read. The check validates the licence,
' then takes one of three paths: evaluation, named licence (which may open a configuration dialog
' and loads a user) or single-seat. Each failing path shows the About window and returns False.
Imports CalreVo.Kernel
Imports ReflexClient.Common


Public Class claWin2Licence
    '-----------------------------------------------------------------------------
    ' Déclarations des variables
    '-----------------------------------------------------------------------------
    Private _oBag As ReflexClient.Common.claBag
    ''' <summary>
    ''' Nothing until Controler_Licence creates and configures it.
    ''' </summary>
    Private _oLicenceManager As claLicenceManager


    ''' <summary>
    ''' Set only on the named-licence path, and read afterwards by f_Definir_Options_Licence_Nommee.
    ''' </summary>
    Private _oUserLN As CalreVo.Kernel.claUserLN
    ''' <summary>
    ''' The bag is only stored here. The option methods later write the granted licence options into
    ''' it.
    ''' </summary>
    Public Sub New(ByVal p_Bag As ReflexClient.Common.claBag)
        _oBag = p_Bag
    End Sub


    '-----------------------------------------------------------------------------
    ' Propriétés
    '-----------------------------------------------------------------------------
    Public ReadOnly Property Evaluation_Activee() As Boolean
        Get
            Return _oLicenceManager.Eval.Activee
        End Get
    End Property

    Public ReadOnly Property Licence_Modifiee() As Boolean
        Get
            Return _oLicenceManager.LicenceModifiee
        End Get
    End Property
    '-----------------------------------------------------------------------------
    ' Interface publique
    '-----------------------------------------------------------------------------


    Public Sub Afficher_Fenetre_Apropos(Optional ByVal p_Demarrage_Application As Boolean = True)

        ' Receives the current licence manager and the startup flag. Controler_Licence opens this
        ' window on every failure and during evaluation.
        Dim _oFenApropos As New frmAProposDe(_oLicenceManager, p_Demarrage_Application)
        _oFenApropos.Texte_Copyright = "2005-2020"
        _oFenApropos.Logo = My.Resources.ReflexClient_4_100
        _oFenApropos.IconPng = My.Resources.ReflexClient_4_16
        _oFenApropos.BackColorLogo = Color.White
        _oFenApropos.DicUrl.Add("ReflexClient", "www.editeur.example")

        ' The window is modal, and it is disposed explicitly because ShowDialog does not dispose a
        ' form when it closes.
        _oFenApropos.RechercheMAJActivee = False
        _oFenApropos.ShowDialog()
        _oFenApropos.Dispose()
    End Sub

    ''' <summary>
    ''' Returns True only when the write-rights check passes and the user confirms with OK.
    ''' Cancelling or closing the window gives False.
    ''' </summary>
    Public Function Afficher_Fenetre_Config_Licence_Nommee() As Boolean

        ' Must run before Ecriture_Fichier_CA_possible is read, because that property reflects the
        ' result of this check.
        _oLicenceManager.Verifier_Droits_Ecriture_Fichier_CA()

        If _oLicenceManager.Ecriture_Fichier_CA_possible = False Then Return False

        Dim _oFenConfigLicNom As New frmConfigLicenceNommee(_oLicenceManager, "ReflexClient")
        _oFenConfigLicNom.Formulaire_Configurer()
        Dim res As DialogResult = _oFenConfigLicNom.ShowDialog()
        _oFenConfigLicNom.Dispose()

        If res = Windows.Forms.DialogResult.OK Then Return True Else Return False

    End Function


    Public Function Controler_Licence() As Boolean

        _oLicenceManager = New CalreVo.Kernel.claLicenceManager

        ' All settings are assigned before the first VL call, which relies on them.
        With _oLicenceManager
            .LIC_IL = 1
            .LIC_VL = 1
            .LIC_CLV = "<LICENCE_VERIFICATION_KEY>"
            .LIC_NbParties = 1
            .LIC_AvecCRCE = False
            .Nom_Produit = "ReflexClient"
            .Nom_Version = claGlobalInfo.Version_Produit
            .LIC_CEV = "<LICENCE_EVAL_CODE>"
            .Texte_Application = "ReflexClient"


            .Icon = My.Resources.ReflexClient
            .Version_Application = claGlobalInfo.Version_Produit
            .SLN_Actif = True ' Licence nommée explicite
            .SLN_DAC = 6
        End With

        '' Verifications de la licence Evaluation/ Monoposte
        If _oLicenceManager.VL("0000") = False Then
            Afficher_Fenetre_Apropos()
            Return False
        ElseIf _oLicenceManager.Eval.Activee = True Then
            Afficher_Fenetre_Apropos()
            If _oLicenceManager.LicenceModifiee AndAlso Not _oLicenceManager.VL("0000") Then
                Afficher_Fenetre_Apropos()
                Return False
                '' on relance la fenêtre a propos pour permettre de reconfigurer la licence
            End If
        End If
        ' Eval.Activee is read again here instead of reusing the earlier answer, so the branch
        ' follows the state left after the About window.
        If _oLicenceManager.Eval.Activee = True Then
            f_Definir_Options_Licence_Evaluation()
            Return True
        ElseIf _oLicenceManager.SLN_Client Then
            Return f_Controler_Licence_Nommee()
        Else
            f_Definir_Options_Licence_Monoposte()
            Return True
        End If

    End Function

    Private Function f_Controler_Licence_Nommee() As Boolean

        ' The configuration dialog opens only when SLN_Path is blank. For example, if the path is
        ' empty and the user cancels, the About window is shown and False is returned. If a path
        ' exists or the dialog is confirmed, the user is loaded.
        If String.IsNullOrWhiteSpace(_oLicenceManager.SLN_Path) AndAlso
                Not Afficher_Fenetre_Config_Licence_Nommee() Then
            Afficher_Fenetre_Apropos()
            Return False
        Else
            _oUserLN = _oLicenceManager.Charger_User_Licence_Nommee()
            If _oUserLN.Valide = False Then
                Afficher_Fenetre_Apropos()
                Return False
            Else


                ' Going over the limit only produces a warning. The options are still set and True
                ' is still returned.
                If _oUserLN.EnDepassement_DFA Then
                    f_AffMsg(_oUserLN.Texte_Depassement, MsgBoxStyle.Exclamation, "ReflexClient")
                End If


                ' Définir les options de la licence
                f_Definir_Options_Licence_Nommee()
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Définir les options de la licence  (Evaluation)
    ''' </summary>
    Private Sub f_Definir_Options_Licence_Evaluation()
        ' Evaluation grants a fixed set: every option except consolidation, plus all cube options.
        _oBag.UserLicence.Option_Creation_Serveur = True
        _oBag.UserLicence.Option_Consolidation = False
        _oBag.UserLicence.Option_Mesures_Externes = True
        _oBag.UserLicence.Option_CRM = True ' jeton 3
        ReflexCube.claAppCubeProvider.Autoriser_Toutes_Options_Cube(_oBag)
    End Sub

    ''' <summary>
    ''' Définir les options de la licence  (Monoposte)
    ''' </summary>
    Private Sub f_Definir_Options_Licence_Monoposte()
        With _oLicenceManager.Options
            ' Bool options (1,1), (1,2) and (1,3) map to server creation, consolidation and
            ' external measures. CRM is granted when token 3 has a count above zero.
            _oBag.UserLicence.Option_Creation_Serveur = .GetOptionBool(1, 1)
            _oBag.UserLicence.Option_Consolidation = .GetOptionBool(1, 2)
            _oBag.UserLicence.Option_Mesures_Externes = .GetOptionBool(1, 3)
            _oBag.UserLicence.Option_CRM = (.GetOptionJeton(3) > 0)
            ReflexCube.claAppCubeProvider.Definir_Options_Cle_Activation(_oBag, _oLicenceManager.Options)
        End With

    End Sub

    ''' <summary>
    ''' Définir les options de la licence  (Nommee)
    ''' </summary>
    Private Sub f_Definir_Options_Licence_Nommee()
        ' Uses the same option mapping as the single-seat path, but read from the loaded named
        ' user, with CRM tied to owning token 3.
        _oBag.UserLicence.Option_Creation_Serveur = _oUserLN.Get_OptionBool(1, 1)
        _oBag.UserLicence.Option_Consolidation = _oUserLN.Get_OptionBool(1, 2)
        _oBag.UserLicence.Option_Mesures_Externes = _oUserLN.Get_OptionBool(1, 3)
        _oBag.UserLicence.Option_CRM = _oUserLN.Possede_Jeton(3)

        ReflexCube.claAppCubeProvider.Definir_Options_Cle_Activation(_oBag, _oUserLN)
    End Sub

    Private Function f_AffMsg(ByVal p_msg As String, _
                          ByVal p_style As MsgBoxStyle, _
                          ByVal p_title As String) As MsgBoxResult
        ' An empty message is replaced by the stack trace text, so something is always shown or
        ' logged.
        If String.IsNullOrWhiteSpace(p_msg) Then p_msg = SystemTools.GetStacktrace(False, True)

        ' Critical messages are also written to the application log, in both interactive and batch
        ' mode.
        If p_style = MsgBoxStyle.Critical Then g_AppLayer.Ajouter_Info_Journal(p_msg)

        ' In batch mode no box appears: the message goes to the batch journal and Abort is
        ' returned instead of a user's answer.
        If _oBag.GlobalInfo.ModeBatch Then
            _oBag.Batch.Journal.AjouterInfo(p_msg)
            Return MsgBoxResult.Abort
        Else
            Return MsgBox(p_msg, p_style, p_title)
        End If
    End Function

End Class
