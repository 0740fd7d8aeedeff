' Arranges and drives the cube update configuration form, adapting it to the selected data source
' type and database engine. The active source type lives in _Type_Client_Source; for gateway
' types, the type behind the gateway lives in _SourceDonnees_Passerelle.
' Formulaire_Agencer_Source_Base reads both, so Formulaire_Set_SourceDonnees_Passerelle must run
' before the layout is refreshed. Connection tests and the automatic parameter update share the
' _oBaseERP connection: they connect, copy its values into the text boxes, then call
' Deconnexion_Base_Source. Cube panels in flp_Synchro_Cubes are rebuilt from a cube list and wired
' to shared click handlers, and Formulaire_Forcer_Cubes_Parent enforces parent-cube dependencies
' across them.
Imports System.ComponentModel
Imports System.Net.Mail
Imports System.Configuration
Imports ReflexClient.AppLayer.claAppRoot
Imports ReflexClient.AppLayer
Imports ReflexClient.Common
Imports ReflexClient.Common.portions2
Imports System.Runtime.InteropServices
Imports CalreVo
Imports CalreVo.Controls
Imports CalreVo.Shell
Imports ReflexClient.Application_Messages
Imports eSerializationFormat = CalreVo.Common.Serialization.claBagSerialization.eSerializationFormat

Partial Public Class frmCubeMaj
    Inherits System.Windows.Forms.Form


#Region "*** Définitions des constantes ***"

#End Region

#Region "*** Définitions des routines ***"

#End Region

#Region "*** Routines généralisées pour cette classe ***"

    ''' <summary>
    ''' Shows the database-source group and hides the file group. For the two gateway types, the
    ''' effective type becomes _SourceDonnees_Passerelle, so the currency panel and parameter list
    ''' follow the source behind the gateway. For example, "passerelle" with a gateway target of
    ''' "prosper" shows the currency panel and loads the Prosper parameters.
    ''' </summary>
    Private Sub Formulaire_Agencer_Source_Base()
        Dim l_Type_Source As String = _Type_Client_Source
        grp_SourceBase.Visible = True
        grp_SourceFichier.Visible = False
        Select Case l_Type_Source
            Case "passerelle"
                l_Type_Source = _SourceDonnees_Passerelle
                txt_SourceDonnees_Passerelle.Visible = True
                txt_CodSocieteERP.Visible = True
                txt_CodSocieteERP.Enabled = False
                txt_IdEnvERP.Visible = True
                txt_IdEnvERP.Enabled = False
                txt_IdEnvERP.ReadOnly = False
                lbl_Env_Consolide.Visible = False
                txt_Lib_Env_Consolide.Visible = False
                btn_ImporterConfigPasserelle.Visible = True
            ' The consolidated gateway hides the company and environment fields and shows the
            ' remote consolidated environment label instead;
            ' Tester_Connexion_Base_Passerelle_Consolidee fills that label.
            Case "passerelle_conso"
                l_Type_Source = _SourceDonnees_Passerelle
                txt_SourceDonnees_Passerelle.Visible = False
                txt_CodSocieteERP.Visible = False
                txt_IdEnvERP.Visible = False
                lbl_Env_Consolide.Visible = True
                txt_Lib_Env_Consolide.Visible = True
                btn_ImporterConfigPasserelle.Visible = False
            ' Direct sources such as "prileza" keep their own type. The company code is editable,
            ' while the environment id is shown read-only because Tester_Connexion_Base_ERP fills
            ' it from the connected base.
            Case Else
                txt_SourceDonnees_Passerelle.Visible = False
                txt_CodSocieteERP.Visible = True
                txt_CodSocieteERP.Enabled = True
                txt_IdEnvERP.Visible = True
                txt_IdEnvERP.Enabled = True
                txt_IdEnvERP.ReadOnly = True
                lbl_Env_Consolide.Visible = False
                txt_Lib_Env_Consolide.Visible = False
                btn_ImporterConfigPasserelle.Visible = False
        End Select

        ' Only PrileZa and Prosper sources, direct or behind a gateway, use a currency.
        Select Case l_Type_Source
            Case "prileza"
                pan_Devise.Visible = True
            Case "prosper"
                pan_Devise.Visible = True
            Case Else
                pan_Devise.Visible = False
        End Select

        ' Reloads the parameter panel with the effective type, so any change of source or gateway
        ' target rebuilds its controls.
        flp_Parametres.Charger_Controles(l_Type_Source)
        btn_MajAutoParametres.Enabled = True

    End Sub

    ''' <summary>
    ''' Adapts the connection fields to the selected engine key. p_Changement_Combo True means the
    ''' engine was just switched, so defaults overwrite whatever was typed; with False, non-empty
    ''' values are kept and only empty ones get defaults.
    ''' </summary>
    Private Sub Formulaire_Agencer_Moteur(ByVal p_Changement_Combo As Boolean)

        Select Case CStr(cbo_Moteur.SelectedKey)
            Case "ora"
                txt_Datasourcename.Visible = True
                txt_Databasename.Visible = True
                txt_Login.Visible = True
                txt_Password.Visible = True

                txt_Datasourcename.LabelText = "Data Source Name"
                txt_Databasename.LabelText = "DataBase Name"

                pan_Oracle_Driver.Visible = True
                ' For example, with p_Changement_Combo False and a Data Source Name already typed,
                ' that value stays and only empty fields are prefilled.
                If txt_Datasourcename.BoxText.Length = 0 OrElse p_Changement_Combo Then txt_Datasourcename.BoxText = "server:1521/database"
                If txt_Databasename.BoxText.Length = 0 OrElse p_Changement_Combo Then txt_Databasename.BoxText = "atlas"
                ' In a single-line If, every statement after Then is conditional, so the password
                ' is reset only together with the login.
                If txt_Login.BoxText.Length = 0 OrElse p_Changement_Combo Then txt_Login.BoxText = "atlas" : txt_Password.BoxText = "atlas"

                txt_Datasourcename.Focus()

            ' Every key other than "ora" (the combos here only offer "sql") hides login and
            ' password, yet still fills them from the application settings so the connection has
            ' credentials to use.
            Case Else
                txt_Datasourcename.Visible = True
                txt_Databasename.Visible = True
                txt_Login.Visible = False
                txt_Password.Visible = False

                pan_Oracle_Driver.Visible = False

                txt_Datasourcename.LabelText = g_Local.GetText(Asy.IdRes, "_#0870", "Machine [\Instance]") 'Nom du serveur SQL ["Machine [\Instance]"]
                txt_Databasename.LabelText = g_Local.GetText(Asy.IdRes, "_#0871", "Nom de la base") 'Nom de la base

                ' Both statements belong to the single-line If, so the server name and the
                ' consolidated environment label are cleared only on an engine change.
                If p_Changement_Combo Then txt_Datasourcename.BoxText = "" : txt_Lib_Env_Consolide.BoxText = ""
                ' Forces the "reflexclient" prefix that the gateway tests validate. The comparison
                ' ignores case, so "ReflexClient12" is kept while "atlas" is replaced by
                ' "reflexclient".
                If Not txt_Databasename.BoxText.ToLower.StartsWith("reflexclient") Then txt_Databasename.BoxText = "reflexclient"

                ' Prosper defaults to company code "1"; the consolidated gateway has no single
                ' company and uses environment id "-1".
                If _Type_Client_Source = "prosper" Then
                    txt_CodSocieteERP.BoxText = "1"
                ElseIf _Type_Client_Source = "passerelle_conso" Then
                    txt_CodSocieteERP.BoxText = ""
                    txt_IdEnvERP.BoxText = "-1"
                End If
                txt_Login.BoxText = My.Settings.PasserelleUserId
                txt_Password.BoxText = My.Settings.PasserelleConsoPassword

                txt_Datasourcename.Focus()

        End Select

    End Sub

    ''' <summary>
    ''' The keys added here are the ones Formulaire_Agencer_Source_Base switches on, and index 0
    ''' preselects "prileza". "prosper" is not offered as a direct source in this combo.
    ''' </summary>
    Public Sub Formulaire_Charger_Combo_SourceDonnees()

        cbo_SourceDonnees.ClearKeys()
        cbo_SourceDonnees.AddKey("PrileZa / VoluPrim", "prileza")
        cbo_SourceDonnees.AddKey(g_Local.GetText(Asy.IdRes, "_#1172", "Fichier"), "fichier")
        cbo_SourceDonnees.AddKey(g_Local.GetText(Asy.IdRes, "_#1066", "Passerelle"), "passerelle")
        cbo_SourceDonnees.AddKey(g_Local.GetText(Asy.IdRes, "_#2046", "Passerelle Consolidation"), "passerelle_conso")
        cbo_SourceDonnees.SelectedIndex = 0

    End Sub
    ''' <summary>
    ''' Stores the gateway target and shows its display name; an empty or unknown key clears the
    ''' text box. The tests call this with String.Empty before connecting, so a failed attempt
    ''' leaves no stale target.
    ''' </summary>
    Public Sub Formulaire_Set_SourceDonnees_Passerelle(p_SourceDonnees As String)

        _SourceDonnees_Passerelle = p_SourceDonnees
        Select Case _SourceDonnees_Passerelle
            Case "prileza"
                txt_SourceDonnees_Passerelle.BoxText = "PrileZa / VoluPrim"
            Case "prosper"
                txt_SourceDonnees_Passerelle.BoxText = "Prosper"
            Case "fichier"
                txt_SourceDonnees_Passerelle.BoxText = g_Local.GetText(Asy.IdRes, "_#1172", "Fichier")
            Case Else
                txt_SourceDonnees_Passerelle.BoxText = ""
        End Select

    End Sub
    ''' <summary>
    ''' Each branch adds exactly one engine after ClearKeys, so the count is 1 and the combo ends up
    ''' disabled, locking the engine that matches the source.
    ''' </summary>
    Public Sub Formulaire_Charger_Combo_Moteurs()

        cbo_Moteur.ClearKeys()
        Select Case _Type_Client_Source
            Case "prileza"
                cbo_Moteur.AddKey("Oracle", "ora")
            Case "prosper"
                cbo_Moteur.AddKey("SQL Server", "sql")
            Case Else
                cbo_Moteur.AddKey("SQL Server", "sql")
        End Select
        cbo_Moteur.SelectedIndex = 0
        If cbo_Moteur.Keys.Count = 1 Then cbo_Moteur.Enabled = False Else cbo_Moteur.Enabled = True

    End Sub

    ''' <summary>
    ''' Each file type is added with its Id converted to Integer as the key, and the first entry is
    ''' preselected.
    ''' </summary>
    Private Sub Formulaire_Charger_Combo_TypeFichier()

        cbo_TypeFichier.ClearKeys()
        For Each oTypeFichier As dicTypeExportFichier.claTypeExportFichier In _dicTypeFichier.Values
            cbo_TypeFichier.AddKey(oTypeFichier.Description, CInt(oTypeFichier.Id))
        Next
        cbo_TypeFichier.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Rebuilds one check-and-buttons panel per cube in the user's list. Old handlers are detached
    ''' and tooltips removed first, so repeated calls do not stack handlers on controls about to be
    ''' discarded.
    ''' </summary>
    Public Sub Formulaire_Charger_Panneaux_Cubes()

        Me.Formulaire_Deconnecter_Evenements_Panneaux_Cubes()
        _ToolTip_Panneaux_Cubes.RemoveAll()
        ' Disposing a control removes it from its parent's collection, so repeatedly disposing
        ' index 0 empties the panel; the Clear that follows then finds nothing left.
        Do While flp_Synchro_Cubes.Controls.Count > 0
            flp_Synchro_Cubes.Controls(0).Dispose()
        Loop
        flp_Synchro_Cubes.Controls.Clear()

        Dim l_Panneau As CtlPanelChkButton
        For Each l_TypeCube As eTypeCube In g_WinUser.Liste_Cube_User
            l_Panneau = New CtlPanelChkButton()
            l_Panneau.Id = l_TypeCube
            l_Panneau.CheckBox.LabelText = ReflexCube.claAppCubeProvider.dt_CubeInfoLicence.GetNomCube(l_TypeCube)
            l_Panneau.Button1.Text = g_Local.GetText(Asy.IdRes, "_#2008", "Configuration mesures et axes...")
            l_Panneau.Button2.Text = g_Local.GetText(Asy.IdRes, "_#2009", "Restrictions...")
            ' A flow break after each panel puts every cube on its own row.
            flp_Synchro_Cubes.SetFlowBreak(l_Panneau, True)
            ' All panels share the same four handlers, so a handler must work out from its own
            ' arguments which panel raised it.
            AddHandler l_Panneau.CheckBox.CheckedChanged, AddressOf Me.chk_CheckboxCube_CheckedChanged
            AddHandler l_Panneau.Button1.Click, AddressOf Me.btn_ConfigAvance_Click
            AddHandler l_Panneau.Button2.Click, AddressOf Me.btn_Restrictions_Click
            AddHandler l_Panneau.Button3.Click, AddressOf Me.btn_Delete_1_cube_Click
            _ToolTip_Panneaux_Cubes.SetToolTip(l_Panneau.Button1, g_Local.GetText(Asy.IdRes, "_#2070", "Créer, modifier les mesures et les axes configurables"))
            _ToolTip_Panneaux_Cubes.SetToolTip(l_Panneau.Button2, g_Local.GetText(Asy.IdRes, "_#2074", "Ajouter des restrictions d'accès aux données"))
            _ToolTip_Panneaux_Cubes.SetToolTip(l_Panneau.Button3, g_Local.GetText(Asy.IdRes, "_#2071", "Effacer toutes les données de ce cube"))
            flp_Synchro_Cubes.Controls.Add(l_Panneau)
        Next

    End Sub

    ''' <summary>
    ''' Variant for a consolidated base: the cubes come from _Liste_Cubes_Conso, the
    ''' measures-and-axes button is deactivated, and no tooltips are set, since RemoveAll already
    ''' cleared the previous ones.
    ''' </summary>
    Public Sub Formulaire_Charger_Panneaux_Cubes_Base_Consolidee()

        Me.Formulaire_Deconnecter_Evenements_Panneaux_Cubes()
        _ToolTip_Panneaux_Cubes.RemoveAll()
        Do While flp_Synchro_Cubes.Controls.Count > 0
            flp_Synchro_Cubes.Controls(0).Dispose()
        Loop
        flp_Synchro_Cubes.Controls.Clear()

        Dim l_Panneau As CtlPanelChkButton
        For Each l_TypeCube As eTypeCube In _Liste_Cubes_Conso
            l_Panneau = New CtlPanelChkButton()
            l_Panneau.Id = l_TypeCube
            l_Panneau.CheckBox.LabelText = ReflexCube.claAppCubeProvider.dt_CubeInfoLicence.GetNomCube(l_TypeCube)
            l_Panneau.Deactivate_Button1()
            l_Panneau.Button2.Text = g_Local.GetText(Asy.IdRes, "_#2009", "Restrictions...")
            flp_Synchro_Cubes.SetFlowBreak(l_Panneau, True)
            AddHandler l_Panneau.CheckBox.CheckedChanged, AddressOf Me.chk_CheckboxCube_CheckedChanged
            AddHandler l_Panneau.Button1.Click, AddressOf Me.btn_ConfigAvance_Click
            AddHandler l_Panneau.Button2.Click, AddressOf Me.btn_Restrictions_Click
            AddHandler l_Panneau.Button3.Click, AddressOf Me.btn_Delete_1_cube_Click
            flp_Synchro_Cubes.Controls.Add(l_Panneau)
        Next

    End Sub

    ''' <summary>
    ''' Enforces parent-cube dependencies: each checked cube forces the panel of its TypeCubeParent
    ''' to be checked and read-only. The first loop releases earlier locks, so after a child is
    ''' unchecked and this runs again, the parent stays checked but becomes editable.
    ''' </summary>
    Private Sub Formulaire_Forcer_Cubes_Parent()

        Dim l_Pan_SuperCube As CtlPanelChkButton
        Dim l_Pan_SubCube As CtlPanelChkButton
        Dim l_TypeCube As eTypeCube
        Dim l_CubeInfoLigne As dsCubeSchema.dtCubeInfoRow

        ' The typed loop variable casts every control, which holds because both loaders add only
        ' CtlPanelChkButton panels to flp_Synchro_Cubes.
        For Each l_Pan_SuperCube In flp_Synchro_Cubes.Controls
            If l_Pan_SuperCube.CheckBox_Active Then l_Pan_SuperCube.CheckBox.ReadOnly = False
        Next

        For Each l_Pan_SuperCube In flp_Synchro_Cubes.Controls
            If l_Pan_SuperCube.CheckBox_Active Then
                If l_Pan_SuperCube.CheckBox.Checked Then
                    l_TypeCube = CType(l_Pan_SuperCube.Id, eTypeCube)
                    l_CubeInfoLigne = ReflexCube.claAppCubeProvider.dt_CubeInfoLicence.FindByTypeCube(l_TypeCube)
                    ' Example: if cube B has parent A and B is checked, the inner loop finds A's
                    ' panel by Id, then checks and locks it.
                    If l_CubeInfoLigne.TypeCubeParent <> eTypeCube.None Then
                        For Each l_Pan_SubCube In flp_Synchro_Cubes.Controls
                            If l_Pan_SubCube.Id = l_CubeInfoLigne.TypeCubeParent Then
                                l_Pan_SubCube.CheckBox.Checked = True
                                l_Pan_SubCube.CheckBox.ReadOnly = True
                            End If
                        Next
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Builds a two-column table bound to the import/export cube combo: id stores the cube type in
    ''' an Int16 column and libelle its display name. An empty cube list leaves no selection (-1).
    ''' </summary>
    Private Sub Formulaire_Charger_Combo_TypeCube()

        dt_ImportExport_TypeCube = New System.Data.DataTable()
        Dim l_Nouvelle_Ligne As System.Data.DataRow
        With dt_ImportExport_TypeCube
            .Columns.Add("id", GetType(System.Int16))
            .Columns.Add("libelle", GetType(System.String))
            For Each l_TYpeCube As eTypeCube In g_WinUser.Liste_Cube_User
                l_Nouvelle_Ligne = .NewRow
                l_Nouvelle_Ligne("id") = l_TYpeCube
                l_Nouvelle_Ligne("libelle") = ReflexCube.claAppCubeProvider.dt_CubeInfoLicence.GetNomCube(l_TYpeCube)
                .Rows.Add(l_Nouvelle_Ligne)
            Next
        End With

        With cbo_ImportExport_TypeCube
            .DataSource = dt_ImportExport_TypeCube
            .DisplayMember = "libelle"
            .ValueMember = "id"
            If g_WinUser.Liste_Cube_User.Count > 0 Then .SelectedIndex = 0 Else .SelectedIndex = -1
        End With

    End Sub

    ''' <summary>
    ''' Dirty check returning at the first difference: a connection snapshot rebuilt from the
    ''' current fields against _BaseInfoDepart, then the cube-list flag, then the currency
    ''' (case-insensitive, so "eur" against "EUR" is not a change), then the parameter panel.
    ''' </summary>
    Private Function Formulaire_Est_Modifie() As Boolean

        Dim l_BaseInfoCopy As claDataBaseInfo = Connexion_Construire_BaseInfo()

        If Not _BaseInfoDepart.CompareTo(l_BaseInfoCopy) Then Return True
        If _ListeCubeModifiee Then Return True
        If String.Compare(_DeviseDepart, txt_Devise.BoxText, True) <> 0 Then Return True
        If flp_Parametres.Changed Then Return True
        Return False

    End Function

    ''' <summary>
    ''' Returns True on both paths: declining the confirmation skips saving but still lets the
    ''' caller go on. When saving, general settings, parameters and cubes are stored in that order.
    ''' </summary>
    Private Function Formulaire_Saisie_Enregistrer(ByVal p_Confirmer As Boolean) As Boolean

        If p_Confirmer Then
            If MsgBox(g_Local.GetText(Asy.IdRes, "_#2010", "Voulez-vous enregistrer les modifications apportées à la configuration ?"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, Me.Text) = MsgBoxResult.No Then
                Return True
            End If
        End If

        Sauver_Configuration_Generale()
        Sauver_Configuration_Parametres()
        Sauver_Configuration_Cubes()
        ' Consolidated-base detection is rerun after saving, so the application layer reflects the
        ' configuration just stored.
        g_AppLayer.Detecter_Base_Consolidee()
        Return True

    End Function

    ''' <summary>
    ''' Opens an interactive connection, using the consolidated path for "passerelle_conso", loads
    ''' the parameters from the source, then disconnects. The cursor and status line are reset
    ''' whether or not the connection succeeded.
    ''' </summary>
    Private Sub Action_Mise_A_Jour_Automatique_Parametres()

        f_Afficher_Action_en_cours("")
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        Dim l_Connexion_OK As Boolean
        If _Type_Client_Source = "passerelle_conso" Then
            l_Connexion_OK = Connexion_Source_Base_Consolidee_Interactif()
        Else
            l_Connexion_OK = Connexion_Source_Base_Interactif(False)
        End If

        If l_Connexion_OK Then
            Charger_Parametres_Depuis_ERP()
            Deconnexion_Base_Source()
        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        f_Afficher_Action_en_cours("")

    End Sub

    ''' <summary>
    ''' The cube built from _oBag is kept in _App_cube and handed to the advanced dialog; if NewCube
    ''' returns Nothing, no dialog opens. The dialog is disposed explicitly because a form shown
    ''' with ShowDialog is not disposed on close.
    ''' </summary>
    Private Sub Action_Ouvrir_Fenetre_Avance(ByVal p_TypeCube As eTypeCube)
        Dim l_Fenetre As frmCubeMajAvance
        l_Fenetre = New frmCubeMajAvance()
        _App_cube = ReflexCube.claAppCubeProvider.NewCube(_oBag, p_TypeCube, False, False)
        If _App_cube Is Nothing = False Then
            l_Fenetre.Formulaire_Configurer(_oBag, _App_cube)
            l_Fenetre.ShowDialog()
            l_Fenetre.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Opens the restrictions dialog for the panel's cube. When the connection fields needed by the
    ''' current source are empty, the dialog's syntax test is disabled; file sources leave it
    ''' enabled.
    ''' </summary>
    Private Sub Action_Ouvrir_Fenetre_Restrictions(ByVal p_Panneau As CtlPanelChkButton)

        Dim l_Fenetre As frmCubeMajRestrictions
        Dim l_TypeCube As eTypeCube = CType(p_Panneau.Id, eTypeCube)
        l_Fenetre = New frmCubeMajRestrictions(Me)
        _App_cube = ReflexCube.claAppCubeProvider.NewCube(_oBag, l_TypeCube, False, False)

        If _App_cube Is Nothing = False Then
            l_Fenetre.Formulaire_Configurer(_oBag, _Type_Client_Source, _App_cube)

            If _Type_Client_Source = "passerelle_conso" Then
                If txt_Datasourcename.BoxText.Length = 0 OrElse txt_Databasename.BoxText.Length = 0 Then
                    l_Fenetre.Formulaire_Desactiver_Test_Syntaxe()
                End If
            ElseIf _Type_Client_Source = "fichier" Then

            Else
                ' The name fields count only when visible, while login, password and company code
                ' are always required for non-consolidated database sources.
                If (txt_Datasourcename.Visible AndAlso txt_Datasourcename.BoxText.Length = 0) OrElse
                 (txt_Databasename.Visible AndAlso txt_Databasename.BoxText.Length = 0) OrElse
                  txt_Login.BoxText.Length = 0 OrElse txt_Password.BoxText.Length = 0 OrElse txt_CodSocieteERP.BoxText.Length = 0 Then
                    l_Fenetre.Formulaire_Desactiver_Test_Syntaxe()
                End If
            End If

            l_Fenetre.ShowDialog()
            l_Fenetre.Dispose()

            ' After the dialog closes, the restrictions button shows a warning icon exactly when
            ' the cube still has restrictions.
            If Tester_Presence_Restriction(l_TypeCube) Then
                p_Panneau.Button2.Image = My.Resources.resImages.Warning
            Else
                p_Panneau.Button2.Image = Nothing
            End If

        End If
    End Sub

    ''' <summary>
    ''' Returns False only when the company list cannot be loaded; the error message uses the field
    ''' label as its title. Cancelling the picker leaves the company code unchanged but still
    ''' returns True.
    ''' </summary>
    Private Function Action_Ouvrir_Picker_Societe_ERP() As Boolean

        Dim ds As New System.Data.DataSet
        If Not _oBaseERP.Fill_Liste_CodeLibelle_Societe(ds) Then
            f_AffMsg(_oBaseERP.ErrorMsg, MsgBoxStyle.Critical, txt_CodSocieteERP.LabelText)
            Return False
        End If

        ' A single company is selected without showing the picker; if its "code" cannot be read,
        ' the empty Catch falls through to the picker.
        If ds.Tables(0).Rows.Count = 1 Then
            Try
                txt_CodSocieteERP.BoxText = CStr(ds.Tables(0).Rows(0)("code"))
                Return True
            Catch
            End Try
        End If

        Dim l_Fenetre As New frmPickerStandard
        l_Fenetre.Text = g_Local.GetText(Asy.IdRes, "_#0013", "Liste des sociétés")
        l_Fenetre.ds_CodeLibelle = ds
        l_Fenetre.Formulaire_Configurer(_oBag, eSchemaTable.None)
        l_Fenetre.StartPosition = FormStartPosition.CenterParent
        If l_Fenetre.ShowDialog() = DialogResult.OK Then
            txt_CodSocieteERP.BoxText = l_Fenetre._Code_Choisi
        End If
        l_Fenetre.Dispose() : l_Fenetre = Nothing
        Return True

    End Function

    ''' <summary>
    ''' Tests a direct ERP connection. Login is required but the password is not checked. On
    ''' success, the gateway target is cleared, the environment id is copied, and the company name
    ''' is added to the message when known. The connection is closed before the message box appears.
    ''' </summary>
    Private Function Tester_Connexion_Base_ERP() As Boolean

        Dim l_Resultat = True

        f_Afficher_Action_en_cours("")

        If ((txt_Datasourcename.Visible AndAlso txt_Datasourcename.BoxText.Length = 0) OrElse
         (txt_Databasename.Visible AndAlso txt_Databasename.BoxText.Length = 0) OrElse
          txt_Login.BoxText.Length = 0) Then
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0559", "Veuillez renseigner tous les champs avant de tester la connexion."), MsgBoxStyle.Exclamation, Me.Text)
            Return False
        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        If Connexion_Source_Base_Interactif(True) = False Then

            f_Afficher_Action_en_cours("")
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

            Return False
        End If

        ' A direct ERP connection has no gateway target, so any target left from an earlier
        ' gateway test is cleared.
        Formulaire_Set_SourceDonnees_Passerelle(String.Empty)

        txt_IdEnvERP.BoxText = CStr(_oBaseERP.Id_Env_ERP)

        Dim l_Message As String = g_Local.GetText(Asy.IdRes, "_#0560", "Connexion avec la base %1 réalisée avec succès.", New String() {g_Local.GetText(Asy.IdRes, "_#1069", "ERP")})

        If _oBaseERP.Raison_Sociale_ERP.Length > 0 Then
            l_Message = l_Message & vbCrLf & vbCrLf & g_Local.GetText(Asy.IdRes, "_#1068", "Société ERP ") & " : [" & _oBaseERP.Code_Societe_ERP & "] " & _oBaseERP.Raison_Sociale_ERP
        End If

        Deconnexion_Base_Source()
        f_Afficher_Action_en_cours("")
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        MsgBox(l_Message, MsgBoxStyle.Information, "")

        Return l_Resultat

    End Function

    ''' <summary>
    ''' Tests a gateway base. claDataBaseInfo rejects invalid names: a server-base name gets its own
    ''' message, and any other invalid name gets the prefix-and-number message.
    ''' </summary>
    Private Function Tester_Connexion_Base_Passerelle() As Boolean

        Dim l_Resultat = True

        f_Afficher_Action_en_cours("")

        If ((txt_Datasourcename.Visible AndAlso txt_Datasourcename.BoxText.Length = 0) OrElse
         (txt_Databasename.Visible AndAlso txt_Databasename.BoxText.Length = 0)) Then
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0559", "Veuillez renseigner tous les champs avant de tester la connexion."), MsgBoxStyle.Exclamation, Me.Text)
            Return False
        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        If claDataBaseInfo.IsValidDataBaseName(txt_Databasename.BoxText) = False Then
            If claDataBaseInfo.IsValidServerDataBaseName(txt_Databasename.BoxText) Then
                MsgBox(g_Local.GetText(Asy.IdRes, "_#1975", "La base doit être une base cliente et non une base serveur."), MsgBoxStyle.Exclamation, Me.Text)
            Else
                MsgBox(g_Local.GetText(Asy.IdRes, "_#1976", "Le nom de la base doit commencer par '%1' et être suivi d'un numéro.", New String() {"reflexclient"}), MsgBoxStyle.Exclamation, Me.Text)
            End If
            Return False
        End If

        ' Target and company code are cleared before connecting, so a failed attempt leaves them
        ' empty rather than showing values from an earlier base.
        Formulaire_Set_SourceDonnees_Passerelle(String.Empty)
        txt_CodSocieteERP.BoxText = ""

        If Connexion_Source_Base_Interactif(False) = False Then

            f_Afficher_Action_en_cours("")
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

            Return False
        End If

        ' On success, target, company code and environment id come from the gateway connection,
        ' and the form is re-laid out because the target drives the currency panel and parameter
        ' list.
        Formulaire_Set_SourceDonnees_Passerelle(_oBaseERP.Type_Source_Passerelle)
        txt_CodSocieteERP.BoxText = _oBaseERP.Code_Societe_ERP

        txt_IdEnvERP.BoxText = CStr(_oBaseERP.Id_Env_ERP)

        Formulaire_Agencer_Source()

        Dim l_Message As String = g_Local.GetText(Asy.IdRes, "_#0560", "Connexion avec la base %1 réalisée avec succès.", New String() {g_Local.GetText(Asy.IdRes, "_#1066", "Passerelle")})
        If _oBaseERP.Raison_Sociale_ERP.Length > 0 Then
            l_Message = l_Message & vbCrLf & vbCrLf & g_Local.GetText(Asy.IdRes, "_#1068", "Société ERP ") & " : [" & _oBaseERP.Code_Societe_ERP & "] " & _oBaseERP.Raison_Sociale_ERP
        End If

        Deconnexion_Base_Source()
        f_Afficher_Action_en_cours("")
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        MsgBox(l_Message, MsgBoxStyle.Information, "")

        Return l_Resultat

    End Function

    ''' <summary>
    ''' Consolidated variant of the gateway test: same name validation, but it connects through the
    ''' consolidated path and does not touch the company code.
    ''' </summary>
    Private Function Tester_Connexion_Base_Passerelle_Consolidee() As Boolean

        Dim l_Resultat = True

        f_Afficher_Action_en_cours("")

        If ((txt_Datasourcename.Visible AndAlso txt_Datasourcename.BoxText.Length = 0) OrElse
         (txt_Databasename.Visible AndAlso txt_Databasename.BoxText.Length = 0)) Then
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0559", "Veuillez renseigner tous les champs avant de tester la connexion."), MsgBoxStyle.Exclamation, Me.Text)
            Return False
        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        If claDataBaseInfo.IsValidDataBaseName(txt_Databasename.BoxText) = False Then
            If claDataBaseInfo.IsValidServerDataBaseName(txt_Databasename.BoxText) Then
                MsgBox(g_Local.GetText(Asy.IdRes, "_#1975", "La base doit être une base cliente et non une base serveur."), MsgBoxStyle.Exclamation, Me.Text)
            Else
                MsgBox(g_Local.GetText(Asy.IdRes, "_#1976", "Le nom de la base doit commencer par '%1' et être suivi d'un numéro.", New String() {"reflexclient"}), MsgBoxStyle.Exclamation, Me.Text)
            End If
            Return False
        End If

        Formulaire_Set_SourceDonnees_Passerelle(String.Empty)

        If Connexion_Source_Base_Consolidee_Interactif() = False Then

            f_Afficher_Action_en_cours("")
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

            Return False
        End If

        ' The remote environment label filled here is visible only for "passerelle_conso", as set
        ' in Formulaire_Agencer_Source_Base.
        txt_Lib_Env_Consolide.BoxText = _oBaseERP.Lib_Env_Distant
        Formulaire_Set_SourceDonnees_Passerelle(_oBaseERP.Type_Source_Passerelle)
        Formulaire_Agencer_Source()

        Dim l_Message As String = g_Local.GetText(Asy.IdRes, "_#0560", "Connexion avec la base %1 réalisée avec succès.", New String() {g_Local.GetText(Asy.IdRes, "_#1066", "Passerelle")})
        If _oBaseERP.Raison_Sociale_ERP.Length > 0 Then
            l_Message = l_Message & vbCrLf & vbCrLf & g_Local.GetText(Asy.IdRes, "_#1068", "Société ERP ") & " : [" & _oBaseERP.Code_Societe_ERP & "] " & _oBaseERP.Raison_Sociale_ERP
        End If

        ' The connection is closed before the success message, so it is not held open while the
        ' dialog waits for the user.
        Deconnexion_Base_Source()
        f_Afficher_Action_en_cours("")
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        MsgBox(l_Message, MsgBoxStyle.Information, "")

        Return l_Resultat

    End Function

#End Region

End Class
